Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of Mitarb, read from MySQL or Access as dbAdressen.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_MitarbList_Base
    Public Property DBGrp As String = "ADRESSEN"
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_Mitarb)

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
                SQL = "SELECT `Nr`, `Grp`, `Matchcode`, `Name1`, `Straße`, `S-PLZ`, `S-Ort`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Austrittsdatum`, `Eintrittsdatum`, `GoogleCalEmail`, `GoogleCalPasswd`, `GoogleCalReToken`, `GoogleCalToken`, `GoogleCalTokenEndTime`, `GoogleCalLastSyncTime`, `GoogleCalVersion`, `GoogleCalNextSyncToken` FROM Mitarb "
            Else
                SQL = "SELECT [Nr], [Grp], [Matchcode], [Name1], [Straße], [S-PLZ], [S-Ort], [Tel1], [Tel2], [Tel3], [Tel4], [Austrittsdatum], [Eintrittsdatum], [GoogleCalEmail], [GoogleCalPasswd], [GoogleCalReToken], [GoogleCalToken], [GoogleCalTokenEndTime], [GoogleCalLastSyncTime], [GoogleCalVersion], [GoogleCalNextSyncToken] FROM Mitarb "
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
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "Mitarb", "Mitarb") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "Mitarb", "Mitarb") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_Mitarb
            it.Nr = c_int(dr("Nr"))
            it.Grp = c_str(dr("Grp"))
            it.Matchcode = c_str(dr("Matchcode"))
            it.Name1 = c_str(dr("Name1"))
            it.Strasse = c_str(dr("Straße"))
            it.SPLZ = c_str(dr("S-PLZ"))
            it.SOrt = c_str(dr("S-Ort"))
            it.Tel1 = c_str(dr("Tel1"))
            it.Tel2 = c_str(dr("Tel2"))
            it.Tel3 = c_str(dr("Tel3"))
            it.Tel4 = c_str(dr("Tel4"))
            it.Austrittsdatum = c_Date(dr("Austrittsdatum"))
            it.Eintrittsdatum = c_Date(dr("Eintrittsdatum"))
            it.GoogleCalEmail = c_str(dr("GoogleCalEmail"))
            it.GoogleCalPasswd = c_str(dr("GoogleCalPasswd"))
            it.GoogleCalReToken = c_str(dr("GoogleCalReToken"))
            it.GoogleCalToken = c_str(dr("GoogleCalToken"))
            it.GoogleCalTokenEndTime = c_Date(dr("GoogleCalTokenEndTime"))
            it.GoogleCalLastSyncTime = c_Date(dr("GoogleCalLastSyncTime"))
            it.GoogleCalVersion = c_int(dr("GoogleCalVersion"))
            it.GoogleCalNextSyncToken = c_str(dr("GoogleCalNextSyncToken"))
            Items.Add(it)
        Next
        Return True
    End Function
End Class
