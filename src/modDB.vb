Imports System.Data.Common
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Database helpers shared by the Tab and Query classes: the DB object of each group, reading
''' columns, date parameters and the common SQL statements.
''' </summary>
Public Module modDB
    ''' <summary>
    ''' Creates the global DB object of the group on first use, from the host's connection string
    ''' of that name. dbSet, the group SET, is made on every call.
    ''' </summary>
    Public Sub DB_Check_Init(sDBGrp As String)
        Select Case UCase(sDBGrp)
            Case "ADRESSEN" : If dbAdressen Is Nothing Then dbAdressen = New DB(sDBGrp)
            Case "DATEN" : If dbDaten Is Nothing Then dbDaten = New DB(sDBGrp)
            Case "MATERIAL" : If dbMaterial Is Nothing Then dbMaterial = New DB(sDBGrp)
            Case "BRIEFE" : If dbBriefe Is Nothing Then dbBriefe = New DB(sDBGrp)
            Case "BESTELL" : If dbBestell Is Nothing Then dbBestell = New DB(sDBGrp)
            Case "HWINI" : If dbHWINI Is Nothing Then dbHWINI = New DB(sDBGrp)
            Case "PROJEKT" : If dbProjekt Is Nothing Then dbProjekt = New DB(sDBGrp)
            Case "ANGEBOT" : If dbAngebot Is Nothing Then dbAngebot = New DB(sDBGrp)
            Case "AUFTRAG" : If dbAuftrag Is Nothing Then dbAuftrag = New DB(sDBGrp)
            Case "LIEFERS" : If dbLiefers Is Nothing Then dbLiefers = New DB(sDBGrp)
            Case "RECHNUNG" : If dbRechnung Is Nothing Then dbRechnung = New DB(sDBGrp)
            Case "GUTSCHR" : If dbGutschr Is Nothing Then dbGutschr = New DB(sDBGrp)
            Case "WARTUNG" : If dbWartung Is Nothing Then dbWartung = New DB(sDBGrp)
        End Select
        If dbSet Is Nothing Then dbSet = New DB("SET")
    End Sub

    ''' <summary>The column's text, "" for NULL; iLen cuts it to that length, 0 = no limit.</summary>
    Public Function Col_Str(dr As Object, sCol As String, Optional iLen As Integer = 0) As String
        Return c_left(c_str(dr(sCol)), iLen)
    End Function
    Public Function Col_int(dr As IDataRecord, sCol As String) As Integer
        Return c_int(dr(sCol))
    End Function
    Public Function Col_dbl(dr As IDataRecord, sCol As String) As Double
        Return c_dbl(dr(sCol))
    End Function
    Public Function Col_bool(dr As IDataRecord, sCol As String) As Boolean
        Return c_bool(dr(sCol))
    End Function
    ''' <summary>NULL gives getDBNullDate (Date.MinValue).</summary>
    Public Function Col_date(dr As IDataRecord, sCol As String) As Date
        Return c_Date(dr(sCol))
    End Function
    ''' <summary>A time of day: MySQL TIME arrives as TimeSpan, Access as DateTime.</summary>
    Public Function col_Time(dr As IDataRecord, sCol As String) As Date
        Return c_Time(dr(sCol)).Value
    End Function

    ''' <summary>Adds exactly one parameter "@" &amp; sName; an unset date is stored as NULL.</summary>
    Public Sub CmdPars_AddDate(cmd As OleDbCommand, sName As String, d As Date)
        cmd.Parameters.Add("@" & sName, OleDbType.Date).Value = If(d = getDBNullDate(), CObj(DBNull.Value), d)
    End Sub
    Public Sub CmdPars_AddDate(cmd As MySqlCommand, sName As String, d As Date)
        cmd.Parameters.Add("@" & sName, MySqlDbType.DateTime).Value = If(d = getDBNullDate(), CObj(DBNull.Value), d)
    End Sub
    Public Sub CmdPars_AddTime(cmd As OleDbCommand, sName As String, d As Date)
        cmd.Parameters.Add("@" & sName, OleDbType.Date).Value = Date.FromOADate(0).Add(d.TimeOfDay)
    End Sub
    Public Sub CmdPars_AddTime(cmd As MySqlCommand, sName As String, d As Date)
        cmd.Parameters.Add("@" & sName, MySqlDbType.Time).Value = d.TimeOfDay
    End Sub

    ''' <summary>
    ''' SELECT {sFelder or *} FROM sTable [WHERE sFilter] [ORDER BY sOrderBy] [Limit n [Offset m]].
    ''' Every * in the filter becomes %; Offset only goes with Limit.
    ''' </summary>
    Public Function SQL_getSelectStr(sTable As String, sFilter As String, sOrderBy As String, Optional sFelder As String = "", Optional iLimit As Integer = 0, Optional iOffset As Integer = 0) As String
        Dim sSQL As String = "SELECT " & If(Len(sFelder) <> 0, sFelder, "*") & " FROM " & sTable
        If Len(sFilter) <> 0 Then sSQL &= " WHERE " & Replace(sFilter, "*", "%")
        If Len(sOrderBy) <> 0 Then sSQL &= " ORDER BY " & sOrderBy
        If iLimit > 0 Then
            sSQL &= " Limit " & iLimit
            If iOffset > 0 Then sSQL &= " Offset " & iOffset
        End If
        Return sSQL
    End Function
    ''' <summary>An empty filter deletes the whole table.</summary>
    Public Function SQL_GetDelStr(sTable As String, sFilter As String) As String
        Return "DELETE FROM " & sTable & If(Len(sFilter) <> 0, " WHERE " & sFilter, "")
    End Function
    Public Function SQL_getCountStr(sTable As String, sFilter As String) As String
        Return "SELECT COUNT(*) FROM " & sTable & If(Len(sFilter) <> 0, " WHERE " & sFilter, "")
    End Function

    ''' <summary>Rows of sTable matching sFilter ("" counts all), on either backend; 0 on error.</summary>
    Public Function DB_GetCount(db As DB, sTable As String, sFilter As String) As Integer
        Dim sSQL As String = SQL_getCountStr(sTable, sFilter)
        Try
            Using conn As DbConnection = If(db.IsMySQL, CType(db.getConnMySQL(), DbConnection), db.getConnOleDB())
                conn.Open()
                Using cmd As DbCommand = conn.CreateCommand()
                    cmd.CommandText = sSQL
                    Return c_int(cmd.ExecuteScalar())
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, sSQL)
        End Try
        Return 0
    End Function

    ''' <summary>The AutoNumber of the INSERT just run on this same open connection.</summary>
    Public Function OleDb_GetAutoID(conn As OleDbConnection) As Integer
        Using cmd As New OleDbCommand("SELECT @@IDENTITY", conn)
            Return c_int(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>Fills dt with the query's rows; True when the query ran, also with no rows.</summary>
    Public Function DT_FromSQL_MySQL(conn As MySqlConnection, ByRef dt As DataTable, sSQL As String, sTableName As String, Optional sSrcTable As String = "") As Boolean
        Return DT_Fill(New MySqlDataAdapter(sSQL, conn), dt, sSQL, sTableName)
    End Function
    Public Function DT_FromSQL_Access(conn As OleDbConnection, ByRef dt As DataTable, sSQL As String, sTableName As String, Optional sSrcTable As String = "") As Boolean
        Return DT_Fill(New OleDbDataAdapter(sSQL, conn), dt, sSQL, sTableName)
    End Function
    Private Function DT_Fill(da As DbDataAdapter, ByRef dt As DataTable, sSQL As String, sTableName As String) As Boolean
        Try
            If dt Is Nothing Then dt = New DataTable
            dt.TableName = sTableName
            Using da
                da.Fill(dt)
            End Using
            Return True
        Catch ex As Exception
            msgError(ex, sSQL)
            Return False
        End Try
    End Function
End Module
