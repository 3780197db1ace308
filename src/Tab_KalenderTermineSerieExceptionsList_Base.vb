Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of KalenderTermineSerieExceptions, read from MySQL or Access as dbAdressen.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_KalenderTermineSerieExceptionsList_Base
    Public Property DBGrp As String = "ADRESSEN"
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_KalenderTermineSerieExceptions)

    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' sFilter and sOrderBy go into the SQL unchanged, so they must use the active dialect's quoting
    ''' (backticks for MySQL, brackets for Access). An empty filter loads every row.
    ''' </summary>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            OK = False
            Items.Clear()
            Dim SQL As String
            If dbAdressen.IsMySQL Then
                SQL = "SELECT `ExID`, `KalGUID`, `StartTime`, `EndTime`, `StartDate`, `EndDate`, `LastUpdated`, `Deleted`, `GoogleInstanceID`, `OldStartDateTime`, `OldEndDateTime`, `EntryID`, `GUID` FROM KalenderTermineSerieExceptions "
            Else
                SQL = "SELECT [ExID], [KalGUID], [StartTime], [EndTime], [StartDate], [EndDate], [LastUpdated], [Deleted], [GoogleInstanceID], [OldStartDateTime], [OldEndDateTime], [EntryID], [GUID] FROM KalenderTermineSerieExceptions "
            End If
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            OK = If(dbAdressen.IsMySQL, Fill_MySQL_U(SQL), Fill_Access_U(SQL))
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return OK
    End Function

    ''' <summary>
    ''' Takes a complete SELECT with the columns of Fill. True when the query ran, also with no rows.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "KalenderTermineSerieExceptions", "KalenderTermineSerieExceptions") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "KalenderTermineSerieExceptions", "KalenderTermineSerieExceptions") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_KalenderTermineSerieExceptions
            it.ExID = c_int(dr("ExID"))
            it.KalGUID = c_str(dr("KalGUID"))
            it.StartTime = c_Date(dr("StartTime"))
            it.EndTime = c_Date(dr("EndTime"))
            it.StartDate = c_Date(dr("StartDate"))
            it.EndDate = c_Date(dr("EndDate"))
            it.LastUpdated = c_Date(dr("LastUpdated"))
            it.Deleted = c_int(dr("Deleted"))
            it.GoogleInstanceID = c_str(dr("GoogleInstanceID"))
            it.OldStartDateTime = c_Date(dr("OldStartDateTime"))
            it.OldEndDateTime = c_Date(dr("OldEndDateTime"))
            it.EntryID = c_str(dr("EntryID"))
            it.GUID = c_str(dr("GUID"))
            Items.Add(it)
        Next
        Return True
    End Function
End Class
