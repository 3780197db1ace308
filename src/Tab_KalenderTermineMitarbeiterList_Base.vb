''' <summary>
''' Loads every row of the KalenderTermineMitarbeiter table that matches a filter into Items, with
''' one Tab_KalenderTermineMitarbeiter per row. The constructor calls DB_Check_Init and then Fill,
''' and Fill picks the MySQL or Access path from dbAdressen.IsMySQL. Each path clears Items and
''' resets OK, builds a SELECT with an optional WHERE and ORDER BY, and hands it to the matching _U
''' method. That method reads a DataTable and appends the rows. Errors are passed to msgError and
''' never rethrown, so callers must check OK or the Boolean result.
''' </summary>
Public MustInherit Class Tab_KalenderTermineMitarbeiterList_Base

#Region "Public Properties"

    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' False while a query runs and after any failure; it becomes True only when the _U method
    ''' reports success, which includes a result with no rows.
    ''' </summary>
    Public Property OK As Boolean = False
    ''' <summary>
    ''' Fill_MySQL and Fill_Access clear this list first, but the public _U methods only append to
    ''' it.
    ''' </summary>
    Public Property Items As New List(Of Tab_KalenderTermineMitarbeiter)

#End Region

#Region "New"

    Public Sub New(ByVal sFilter As String, Optional sOrderBy As String = "")

        Dim cSubName As String = "Sub Tab_KalenderTermineMitarbeiterList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try

    End Sub

#End Region

#Region "Füllen"

    Public Overloads Function Fill(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiterList.Fill "

        Dim bRet As Boolean = False

        Try

            If dbAdressen.IsMySQL Then
                bRet = Fill_MySQL(sFilter, sOrderBy)
            Else
                bRet = Fill_Access(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet

    End Function

    Private Overloads Function Fill_MySQL(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiterList.Fill " & sFilter

        Dim bRet As Boolean = False

        Try

            OK = False

            Items.Clear()

            Dim sSQL = "SELECT `KalID`, `MitarbeiterNr`  FROM KalenderTermineMitarbeiter "

            ' sFilter is pasted into the SQL as written, so it must use the backend's own syntax;
            ' e.g. "KalID = 5" gives "SELECT `KalID`, `MitarbeiterNr`  FROM
            ' KalenderTermineMitarbeiter  WHERE KalID = 5".
            If c_len(sFilter) <> 0 Then sSQL = sSQL & " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then sSQL = sSQL & " ORDER BY " & sOrderBy

            bRet = Fill_MySQL_U(sSQL)
            OK = bRet

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Can be called directly with any SELECT that returns KalID and MitarbeiterNr columns. It
    ''' neither clears Items nor sets OK.
    ''' </summary>
    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiterList.Fill_U "

        Dim bRet As Boolean = False

        Try

            Dim dt As New DataTable
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            ' With no connection it returns False and leaves Items untouched.
            If IsNothing(conn) Then Exit Try
            If DT_FromSQL_MySQL(conn, dt, SQL, "KalenderTermineMitarbeiter", "KalenderTermineMitarbeiter") Then


                For Each dr In dt.Rows

                    Dim it As New Tab_KalenderTermineMitarbeiter

                    it.KalID = c_int(dr("KalID"))
                    it.MitarbeiterNr = c_int(dr("MitarbeiterNr"))

                    Items.Add(it)

                Next

                ' True as soon as the table was read, even when it held zero rows.
                bRet = True

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet

    End Function

    Private Overloads Function Fill_Access(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiterList.Fill_Access " & sFilter

        Dim bRet As Boolean = False

        Try

            OK = False

            Items.Clear()

            ' Same query as the MySQL path, but it quotes the column names with brackets instead
            ' of backticks.
            Dim sSQL = "SELECT [KalID], [MitarbeiterNr]  FROM KalenderTermineMitarbeiter "

            If c_len(sFilter) <> 0 Then sSQL = sSQL & " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then sSQL = sSQL & " ORDER BY " & sOrderBy

            bRet = Fill_Access_U(sSQL)
            OK = bRet

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet

    End Function

    Public Function Fill_Access_U(ByVal SQL As String) As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiterList.Fill_Access_U "

        Dim bRet As Boolean = False

        Try

            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try
            If DT_FromSQL_Access(conn, dt, SQL, "KalenderTermineMitarbeiter", "KalenderTermineMitarbeiter") Then


                For Each dr In dt.Rows

                    Dim it As New Tab_KalenderTermineMitarbeiter

                    it.KalID = c_int(dr("KalID"))
                    it.MitarbeiterNr = c_int(dr("MitarbeiterNr"))

                    Items.Add(it)

                Next

                bRet = True

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRet

    End Function

#End Region

End Class
