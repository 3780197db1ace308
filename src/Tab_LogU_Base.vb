Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' One line of a run's log (table LogU); PNGUID links it to the Log row of the run. ID is the
''' AutoIncrement key. Reading picks the MySQL or Access path from dbDaten.IsMySQL.
''' </summary>
Public MustInherit Class Tab_LogU_Base
    Public Property DBGrp As String = "DATEN"
    Public Property TableName As String = "LogU"
    ''' <summary>
    ''' True when the last read found no row; the fields then keep their earlier values.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property ID As Integer = 0
    Public Property PNGUID As String = ""
    Public Property DatumZeit As Date
    Public Property Nr As Integer = 0
    Public Property LogText As String = ""
    Public Property Funktion As String = ""
    Public Property kzError As Boolean = False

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
            If dbDaten.IsMySQL Then
                Using conn As MySqlConnection = dbDaten.getConnMySQL(), cmd As New MySqlCommand(sSQL, conn)
                    conn.Open()
                    Using dr As MySqlDataReader = cmd.ExecuteReader
                        ReadData(dr)
                    End Using
                End Using
            Else
                Using conn As OleDbConnection = dbDaten.getConnOleDB(), cmd As New OleDbCommand(sSQL, conn)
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
            PNGUID = Col_Str(dr, "PNGUID")
            DatumZeit = Col_date(dr, "DatumZeit")
            Nr = Col_int(dr, "Nr")
            LogText = Col_Str(dr, "LogText")
            Funktion = Col_Str(dr, "Funktion")
            kzError = Col_bool(dr, "kzError")
            NoMatch = False
        End If
    End Sub
End Class
