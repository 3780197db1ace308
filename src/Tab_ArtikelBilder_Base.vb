Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' The picture link of an article (table ArtikelBilder): BildID points into Bilder, KzStandard
''' marks the article's default picture. ID is the AutoIncrement key: Insert does not write it and
''' does not read it back. Every operation picks the MySQL or Access path from dbMaterial.IsMySQL.
''' </summary>
Public MustInherit Class Tab_ArtikelBilder_Base
    Public Property DBGrp As String = "MATERIAL"
    Public Property TableName As String = "ArtikelBilder"
    ''' <summary>
    ''' True when the last read found no row; the fields then keep their earlier values.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property ID As Integer = 0
    Public Property IdentNr As String = ""
    Public Property BildID As Integer = 0
    Public Property BildSize As Double = 0
    Public Property KzStandard As Boolean = False

    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub
    Public Sub New(_ID As Integer)
        Try
            DB_Check_Init(DBGrp)
            Read(_ID)
        Catch ex As Exception : NoMatch = True : msgError(ex, "")
        End Try
    End Sub

    Public Function Read(_ID As Integer) As Boolean
        ID = _ID
        Return ReadByFilter("ID = " & ID)
    End Function
    ''' <summary>
    ''' Takes the first row of the filter and order (raw SQL of the active dialect).
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            NoMatch = True
            Dim sSQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
            If dbMaterial.IsMySQL Then
                Using conn As MySqlConnection = dbMaterial.getConnMySQL(), cmd As New MySqlCommand(sSQL, conn)
                    conn.Open()
                    Using dr As MySqlDataReader = cmd.ExecuteReader
                        ReadData(dr)
                    End Using
                End Using
            Else
                Using conn As OleDbConnection = dbMaterial.getConnOleDB(), cmd As New OleDbCommand(sSQL, conn)
                    conn.Open()
                    Using dr As OleDbDataReader = cmd.ExecuteReader
                        ReadData(dr)
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    Private Sub ReadData(dr As IDataReader)
        If dr.Read Then
            ID = Col_int(dr, "ID")
            IdentNr = Col_Str(dr, "IdentNr")
            BildID = Col_int(dr, "BildID")
            BildSize = Col_dbl(dr, "BildSize")
            KzStandard = Col_bool(dr, "KzStandard")
            NoMatch = False
        End If
    End Sub

    Public Function Insert() As Boolean
        If dbMaterial.IsMySQL Then
            Return Execute_MySQL("INSERT INTO " & TableName & " (`IdentNr`, `BildID`, `BildSize`, `KzStandard`) VALUES (@IdentNr, @BildID, @BildSize, @KzStandard)")
        Else
            Return Execute_Access("INSERT INTO " & TableName & " ([IdentNr], [BildID], [BildSize], [KzStandard]) VALUES (?, ?, ?, ?)")
        End If
    End Function
    ''' <summary>
    ''' Writes every field to the row of ID.
    ''' </summary>
    Public Function Update() As Boolean
        If dbMaterial.IsMySQL Then
            Return Execute_MySQL("UPDATE " & TableName & " SET `IdentNr`=@IdentNr, `BildID`=@BildID, `BildSize`=@BildSize, `KzStandard`=@KzStandard WHERE ID = " & ID)
        Else
            Return Execute_Access("UPDATE " & TableName & " SET [IdentNr] = ?, [BildID] = ?, [BildSize] = ?, [KzStandard] = ? WHERE ID = " & ID)
        End If
    End Function

    ''' <summary>
    ''' Runs the statement with the fields as parameters. Access binds the ? by position, so the
    ''' parameters follow the column order of Insert and Update.
    ''' </summary>
    Private Function Execute_MySQL(sSQL As String) As Boolean
        Try
            Using conn As MySqlConnection = dbMaterial.getConnMySQL(), cmd As New MySqlCommand(sSQL, conn)
                cmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))
                cmd.Parameters.AddWithValue("@BildID", BildID)
                cmd.Parameters.AddWithValue("@BildSize", BildSize)
                cmd.Parameters.AddWithValue("@KzStandard", KzStandard)
                conn.Open()
                cmd.ExecuteNonQuery()
                Return True
            End Using
        Catch ex As Exception : msgError(ex, sSQL)
        End Try
        Return False
    End Function
    Private Function Execute_Access(sSQL As String) As Boolean
        Try
            Using conn As OleDbConnection = dbMaterial.getConnOleDB(), cmd As New OleDbCommand(sSQL, conn)
                cmd.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(IdentNr, 20)
                cmd.Parameters.Add("@BildID", OleDbType.Integer).Value = BildID
                cmd.Parameters.Add("@BildSize", OleDbType.Double).Value = BildSize
                cmd.Parameters.Add("@KzStandard", OleDbType.Boolean).Value = KzStandard
                conn.Open()
                cmd.ExecuteNonQuery()
                Return True
            End Using
        Catch ex As Exception : msgError(ex, sSQL)
        End Try
        Return False
    End Function
End Class
