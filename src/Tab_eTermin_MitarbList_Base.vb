''' <summary>
''' Loads rows of the eTermin_Mitarb table into Items as Tab_eTermin_Mitarb objects, each holding an
''' employee number, calendar ID, calendar name and sync flag. The constructor initialises the
''' ADRESSEN database group and then calls Fill, which picks the MySQL or Access path from
''' dbAdressen.IsMySQL. Each path clears Items, builds a SELECT from the caller's filter and sort
''' text, and passes it to the matching _U method, which runs the query and converts every row.
''' Errors are reported through msgError and turn into False rather than being thrown.
''' </summary>
Public MustInherit Class Tab_eTermin_MitarbList_Base

    ''' <summary>
    ''' Database group name passed to DB_Check_Init before the first query.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Set to False at the start of each Fill and to True only when the query succeeded, so it
    ''' reflects the most recent load.
    ''' </summary>
    Public Property OK As Boolean = False

    Public Property Items As List(Of Tab_eTermin_Mitarb) = New List(Of Tab_eTermin_Mitarb)

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim sFunc As String = "Sub Tab_eTermin_MitarbList.new " & sFilter

        Try
            ' Must run before Fill so that dbAdressen has a usable connection when the query runs.
            Call modDB.DB_Check_Init(DBGrp)
            Call Fill(sFilter, sOrderBy)

        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_eTermin_MitarbList.Fill "
        Dim bReturn As Boolean = False

        Try
            ' Both branches read the same columns and differ only in identifier quoting and
            ' connection type.
            If dbAdressen.IsMySQL Then
                bReturn = Fill_MySQL(sFilter, sOrderBy)
            Else
                bReturn = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bReturn
    End Function

    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_eTermin_MitarbList.Fill " & sFilter
        Dim bReturn As Boolean = False

        Try
            Me.OK = False
            Me.Items.Clear()

            ' sFilter and sOrderBy are appended as written, so they must use MySQL syntax; for
            ' example, Fill("MitarbNr = 5", "CalendarName") yields "... FROM eTermin_Mitarb  WHERE
            ' MitarbNr = 5 ORDER BY CalendarName".
            Dim sSQL As String = "SELECT `MitarbNr`, `CalendarID`, `CalendarName`, `SyncAktiv` " & _
                                 " FROM eTermin_Mitarb "
            If c_len(sFilter) Then sSQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then sSQL &= " ORDER BY " & sOrderBy
            bReturn = Fill_MySQL_U(sSQL)
            Me.OK = bReturn
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Runs any SQL it is given and appends the converted rows without clearing Items or touching
    ''' OK, so a direct call adds to whatever is already loaded. The query must return the four
    ''' columns read below.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim sFunc As String = "Function Tab_eTermin_MitarbList.Fill_U "
        Dim bReturn As Boolean = False

        Try
            Dim dt As New DataTable

            Dim myConn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            ' With no connection the method returns False and leaves Items unchanged.
            If IsNothing(myConn) = False Then
                If DT_FromSQL_MySQL(myConn, dt, SQL, "eTermin_Mitarb", "eTermin_Mitarb") Then
                    For Each dbRow In dt.Rows
                        Dim nrow As New Tab_eTermin_Mitarb
                        nrow.MitarbNr = c_int(dbRow("MitarbNr"))
                        nrow.CalendarID = c_int(dbRow("CalendarID"))
                        nrow.CalendarName = c_str(dbRow("CalendarName"))
                        nrow.SyncAktiv = c_bool(dbRow("SyncAktiv"))
                        Me.Items.Add(nrow)
                    Next
                    ' Still True when the query returned zero rows, as long as DT_FromSQL_MySQL
                    ' reported success.
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bReturn
    End Function

    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_eTermin_MitarbList.Fill_Access " & sFilter
        Dim bReturn As Boolean = False

        Try
            Me.OK = False
            Me.Items.Clear()

            ' Access uses square brackets for identifiers, so the filter and sort text must be
            ' Access SQL.
            Dim sSQL As String = "SELECT [MitarbNr], [CalendarID], [CalendarName], [SyncAktiv] " & _
                                 " FROM eTermin_Mitarb "
            If c_len(sFilter) Then sSQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then sSQL &= " ORDER BY " & sOrderBy
            bReturn = Fill_Access_U(sSQL)
            Me.OK = bReturn
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Same contract as Fill_MySQL_U: it appends rows without clearing Items and leaves OK
    ''' unchanged.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim sFunc As String = "Function Tab_eTermin_MitarbList.Fill_Access_U "
        Dim bReturn As Boolean = False

        Try
            Dim dt As New DataTable

            Dim myConn As System.Data.OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(myConn) = False Then
                If DT_FromSQL_Access(myConn, dt, SQL, "eTermin_Mitarb", "eTermin_Mitarb") Then
                    For Each dbRow In dt.Rows
                        Dim nrow As New Tab_eTermin_Mitarb
                        nrow.MitarbNr = c_int(dbRow("MitarbNr"))
                        nrow.CalendarID = c_int(dbRow("CalendarID"))
                        nrow.CalendarName = c_str(dbRow("CalendarName"))
                        nrow.SyncAktiv = c_bool(dbRow("SyncAktiv"))
                        Me.Items.Add(nrow)
                    Next
                    ' As with MySQL, an empty result still counts as success.
                    bReturn = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bReturn
    End Function

End Class
