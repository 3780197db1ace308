' Loads rows of the LogU table into a list of Tab_LogU objects, choosing the MySQL or Access path
' by dbDaten.IsMySQL. The constructor initialises the DBGrp database group, then calls Fill, which
' sends the work to Fill_MySQL or Fill_Access. Each of those clears Items, resets OK, and builds a
' SELECT with optional WHERE and ORDER BY clauses. It then hands the statement to the matching _U
' method, which reads a DataTable and turns each row into a Tab_LogU. Exceptions are caught at
' every level and passed to msgError, so a failure shows up as a False return with OK left False
' rather than being thrown.
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_LogUList_Base

    ''' <summary>
    ''' Property initialisers run before the constructor body, so DB_Check_Init always sees this
    ''' value.
    ''' </summary>
    Public Property DBGrp As String = "DATEN"
    ''' <summary>
    ''' Each Fill_MySQL or Fill_Access call sets OK to False first, so it is True only after the
    ''' latest load succeeded.
    ''' </summary>
    Public Property OK As Boolean = False

    ''' <summary>
    ''' Items is cleared by each filtered Fill, so a repeated Fill replaces the list rather than
    ''' appending to it.
    ''' </summary>
    Public Property Items As New List(Of Tab_LogU)

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim sFunc As String = "Sub Tab_LogUList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_LogUList.Fill "
        Dim fn_return As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                fn_return = Fill_MySQL(sFilter, sOrderBy)
            Else
                fn_return = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return fn_return
    End Function

    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_LogUList.Fill " & sFilter
        Dim fn_return As Boolean = False
        Try
            OK = False
            Items.Clear()

            Dim sSQL As String = "SELECT `ID`, `PNGUID`, `DatumZeit`, `Nr`, `LogText`, `Funktion`, `kzError` "
            sSQL = sSQL & " FROM LogU "
            ' sFilter is inserted verbatim after WHERE, so it must be a complete condition in the
            ' active backend's syntax; for example "Nr = 5" yields "... FROM LogU  WHERE Nr = 5".
            If c_len(sFilter) Then sSQL = sSQL & " WHERE " & sFilter
            ' An empty sOrderBy has length 0, which converts to False, so the clause is skipped.
            If Len(sOrderBy) Then sSQL = sSQL & " ORDER BY " & sOrderBy
            fn_return = Fill_MySQL_U(sSQL)
            OK = fn_return

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return fn_return
    End Function

    ''' <summary>
    ''' This method is public and takes a full statement; it appends to Items without clearing it
    ''' and leaves OK untouched. The SELECT must return all seven columns read below, otherwise the
    ''' mapping throws, the method returns False, and rows added before the failure stay in Items.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim sFunc As String = "Function Tab_LogUList.Fill_U "
        Dim fn_return As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conn As MySqlConnection = dbDaten.getConnMySQL
            ' Without a connection the method returns False and leaves Items unchanged.
            If (Not IsNothing(conn)) Then
                If DT_FromSQL_MySQL(conn, dt, SQL, "LogU", "LogU") Then
                    For Each dr In dt.Rows
                        Dim m As New Tab_LogU
                        m.ID = c_int(dr("ID"))
                        m.PNGUID = c_str(dr("PNGUID"))
                        m.DatumZeit = c_Date(dr("DatumZeit"))
                        m.Nr = c_int(dr("Nr"))
                        m.LogText = c_str(dr("LogText"))
                        m.Funktion = c_str(dr("Funktion"))
                        m.kzError = c_bool(dr("kzError"))
                        Items.Add(m)
                    Next
                    ' The method returns True even when the query yields no rows, so an empty
                    ' Items with OK True means an empty result.
                    fn_return = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return fn_return
    End Function

    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_LogUList.Fill_Access " & sFilter
        Dim fn_return As Boolean = False
        Try
            OK = False
            Items.Clear()

            ' This is the same column list as the MySQL path but uses bracket quoting, so both
            ' paths fill identical fields.
            Dim sSQL As String = "SELECT [ID], [PNGUID], [DatumZeit], [Nr], [LogText], [Funktion], [kzError] "
            sSQL = sSQL & " FROM LogU "
            If c_len(sFilter) Then sSQL = sSQL & " WHERE " & sFilter
            If Len(sOrderBy) Then sSQL = sSQL & " ORDER BY " & sOrderBy
            fn_return = Fill_Access_U(sSQL)
            OK = fn_return

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return fn_return
    End Function

    ''' <summary>
    ''' This mirrors Fill_MySQL_U over an OleDb connection, with the same append-only behaviour and
    ''' failure handling.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim sFunc As String = "Function Tab_LogUList.Fill_Access_U "
        Dim fn_return As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB
            If (Not IsNothing(conn)) Then
                If DT_FromSQL_Access(conn, dt, SQL, "LogU", "LogU") Then
                    For Each dr In dt.Rows
                        Dim m As New Tab_LogU
                        m.ID = c_int(dr("ID"))
                        m.PNGUID = c_str(dr("PNGUID"))
                        m.DatumZeit = c_Date(dr("DatumZeit"))
                        m.Nr = c_int(dr("Nr"))
                        m.LogText = c_str(dr("LogText"))
                        m.Funktion = c_str(dr("Funktion"))
                        m.kzError = c_bool(dr("kzError"))
                        Items.Add(m)
                    Next
                    fn_return = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return fn_return
    End Function

End Class
