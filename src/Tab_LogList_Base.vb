''' <summary>
''' Loads rows of the Log table into a list of Tab_Log objects, taking a MySQL or an Access path
''' depending on dbDaten.IsMySQL. The constructor initialises the database group and then calls
''' Fill. Fill hands off to Fill_MySQL or Fill_Access, which clear Items, build the SELECT with the
''' dialect's identifier quoting and pass it to the matching _U method. That method reads the rows
''' and appends one Tab_Log per row. OK holds the result of the last Fill, and errors are reported
''' through modSonst.msgError and become a False result instead of propagating.
''' </summary>
Public MustInherit Class Tab_LogList_Base
    Property DBGrp As String = "DATEN"
    Property OK As Boolean = False
    ''' <summary>
    ''' Only the _U methods add entries; the Fill_ paths clear the list first, but calling a _U
    ''' method directly appends to whatever is already there.
    ''' </summary>
    Property Items As New List(Of Tab_Log)

    ''' <summary>
    ''' sFilter nicht leer
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim sFunction As String = "Sub Tab_LogList.new " & sFilter
        Try
            ' The group must be initialised before Fill reads dbDaten's connection; DBGrp already
            ' holds "DATEN" because property initialisers run before the constructor body. An
            ' exception here skips Fill and leaves OK False.
            modDB.DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ein 	Function Tab_LogList_Base.Fill für die entsprechende Datenbank ausführen
    ''' </summary>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_LogList.Fill "
        Dim Rc As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                Rc = Fill_MySQL(sFilter, sOrderBy)
            Else
                Rc = Fill_Access(sFilter, sOrderBy)
            End If
            ' OK mirrors Rc, so it is False whenever the chosen branch failed, including when no
            ' connection was available.
            OK = Rc
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Rc
    End Function

    ''' <summary>
    ''' MySQL Fill_MySQL	 für Tab_LogList_Base
    ''' </summary>
    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_LogList.Fill " & sFilter
        Dim Rc As Boolean = False
        Try
            ' Resetting OK and clearing Items before querying means a failed reload leaves an
            ' empty list, not stale rows.
            OK = False
            Items.Clear()
            Dim SQL As String
            SQL = "SELECT `PNGUID`, `Version`, `Vorgang`, `StartDateTime`, `PC`, `Programmpfad`, `Datenpfad`, `PNBenutzer`, `WinBenutzer`, `EndeDateTime`  FROM Log "
            ' The filter is appended verbatim, so it must be MySQL syntax; an empty filter selects
            ' every row. For example, sFilter "PC = 'X'" gives "... FROM Log  WHERE PC = 'X'".
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            ' Len gives 0 for an empty or Nothing string, which converts to False, so no ORDER BY
            ' clause is added.
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            Rc = Fill_MySQL_U(SQL)
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Rc
    End Function

    ''' <summary>
    ''' MySQL Fill_MySQL_U	 for:Tab_LogList_Base
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim sFunction As String = "Function Tab_LogList.Fill_U "
        Dim Rc As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conndt As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL

            ' Without a connection the method returns False and Items is left unchanged.
            If Not IsNothing(conndt) Then
                If DT_FromSQL_MySQL(conndt, dt, SQL, "Log", "Log") Then
                    For Each dr As DataRow In dt.Rows
                        Dim dod As New Tab_Log
                        dod.PNGUID = c_str(dr("PNGUID"))
                        dod.Version = c_str(dr("Version"))
                        dod.Vorgang = c_str(dr("Vorgang"))
                        ' Date columns are converted with c_Date and text columns with c_str, one
                        ' raw cell at a time.
                        dod.StartDateTime = c_Date(dr("StartDateTime"))
                        dod.PC = c_str(dr("PC"))
                        dod.Programmpfad = c_str(dr("Programmpfad"))
                        dod.Datenpfad = c_str(dr("Datenpfad"))
                        dod.PNBenutzer = c_str(dr("PNBenutzer"))
                        dod.WinBenutzer = c_str(dr("WinBenutzer"))
                        dod.EndeDateTime = c_Date(dr("EndeDateTime"))

                        Items.Add(dod)
                    Next
                    ' Rc becomes True even when no row matched, so True means the query ran, not
                    ' that data was found.
                    Rc = True
                End If
            End If
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Rc
    End Function

    ''' <summary>
    ''' Access Fill_Access	 für Tab_LogList_Base
    ''' </summary>
    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFunction As String = "Function Tab_LogList.Fill_Access " & sFilter
        Dim Rc As Boolean = False
        Try
            OK = False
            Items.Clear()
            Dim SQL As String
            ' Same column list as the MySQL query but with bracket quoting; filter and order text
            ' must be Access SQL.
            SQL = "SELECT [PNGUID], [Version], [Vorgang], [StartDateTime], [PC], [Programmpfad], [Datenpfad], [PNBenutzer], [WinBenutzer], [EndeDateTime]  FROM Log "
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            Rc = Fill_Access_U(SQL)
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Rc
    End Function

    ''' <summary>
    ''' Access Fill_Access_U	 for:Tab_LogList_Base
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim sFunction As String = "Function Tab_LogList.Fill_Access_U "
        Dim Rc As Boolean = False
        Try
            Dim dt As New DataTable
            Dim conndt As OleDb.OleDbConnection = dbDaten.getConnOleDB

            If Not IsNothing(conndt) Then
                ' The row mapping duplicates the MySQL path, so a column change must be made in
                ' both SELECT strings and both loops.
                If DT_FromSQL_Access(conndt, dt, SQL, "Log", "Log") Then
                    For Each dr As DataRow In dt.Rows
                        Dim dod As New Tab_Log
                        dod.PNGUID = c_str(dr("PNGUID"))
                        dod.Version = c_str(dr("Version"))
                        dod.Vorgang = c_str(dr("Vorgang"))
                        dod.StartDateTime = c_Date(dr("StartDateTime"))
                        dod.PC = c_str(dr("PC"))
                        dod.Programmpfad = c_str(dr("Programmpfad"))
                        dod.Datenpfad = c_str(dr("Datenpfad"))
                        dod.PNBenutzer = c_str(dr("PNBenutzer"))
                        dod.WinBenutzer = c_str(dr("WinBenutzer"))
                        dod.EndeDateTime = c_Date(dr("EndeDateTime"))

                        Items.Add(dod)
                    Next
                    ' As in the MySQL path, an empty result still returns True.
                    Rc = True
                End If
            End If
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Rc
    End Function

End Class
