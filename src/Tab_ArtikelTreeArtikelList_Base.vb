' Loads rows of the ArtikelTreeArtikel table (NodeID, IdentNr, Sort) into Items as
' Tab_ArtikelTreeArtikel objects. The constructor runs DB_Check_Init for DBGrp and then Fill. Fill
' checks dbMaterial.IsMySQL and picks a path. That path builds a SELECT with the matching
' identifier quoting, adds an optional WHERE and ORDER BY, and hands the text to its _U method.
' The _U method reads the result into a DataTable and maps it row by row. Errors go to msgError
' and come back as False, never as exceptions.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public MustInherit Class Tab_ArtikelTreeArtikelList_Base

    Public Property DBGrp As String = "MATERIAL"
    ''' <summary>
    ''' Fill_MySQL and Fill_Access reset this to False, and Fill then sets it to their result. It
    ''' stays False after construction if loading failed, so callers check it instead of catching
    ''' exceptions.
    ''' </summary>
    Public Property OK As Boolean = False
    'Die Item Liste
    Public Property Items As New List(Of Tab_ArtikelTreeArtikel)

    'Konstruktor über Filter und OrderBy die Daten holen
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim rName As String = "Sub Tab_ArtikelTreeArtikelList.new " & sFilter

        ' Any exception from DB_Check_Init or Fill is reported and swallowed, so the constructor
        ' always returns an object, possibly with an empty Items list.
        Try
            'DB_UserName prüfen / ggf. neu anmelden
            DB_Check_Init(DBGrp)

            ' sFilter is pasted as raw text after WHERE, so it must be a complete condition in the
            ' active dialect: "NodeID = 5" gives "... FROM ArtikelTreeArtikel  WHERE NodeID = 5".
            Fill(sFilter, sOrderBy)

        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Füllt die Liste mit allen passenden Datensätzen
    ''' </summary>
    ''' <param name="sFilter">Die Bedingung ohne Where</param>
    ''' <returns></returns>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikelList.Fill "
        Dim bRet As Boolean = False

        Try
            ' aus der DB lesen
            If dbMaterial.IsMySQL Then
                bRet = Fill_MySQL(sFilter, sOrderBy)
            Else
                bRet = Fill_Access(sFilter, sOrderBy)
            End If
            OK = bRet
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    'MySQL
    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikelList.Fill " & sFilter
        Dim bRet As Boolean = False

        Try
            OK = False
            ' Clearing here makes a repeated Fill replace the list. Calling Fill_MySQL_U or
            ' Fill_Access_U directly does not clear it and appends instead.
            Items.Clear()

            Dim SQL As String

            SQL = "SELECT `NodeID`, `IdentNr`, `Sort` " &
                        " FROM ArtikelTreeArtikel "

            ' An empty filter adds no WHERE clause, so every row of the table is loaded.
            If c_len(sFilter) <> 0 Then SQL += " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then SQL += " ORDER BY " & sOrderBy

            bRet = Fill_MySQL_U(SQL)

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Public entry for any complete SELECT. The result must contain NodeID, IdentNr and Sort
    ''' columns, otherwise the column lookup throws mid-loop and returns False, but rows added
    ''' before that stay in Items. It neither clears Items nor sets OK.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikelList.Fill_U "
        Dim bRet As Boolean = False

        Try
            Dim dt As New DataTable

            Dim dbConnection As MySqlConnection = dbMaterial.getConnMySQL
            ' With no connection it returns False without any message.
            If Not IsNothing(dbConnection) Then
                If DT_FromSQL_MySQL(dbConnection, dt, SQL, "ArtikelTreeArtikel", "ArtikelTreeArtikel") Then

                    For Each row In dt.Rows
                        Dim dr As New Tab_ArtikelTreeArtikel

                        dr.NodeID = c_int(row("NodeID"))
                        dr.IdentNr = c_str(row("IdentNr"))
                        dr.Sort = c_int(row("Sort"))

                        Items.Add(dr)
                    Next
                    ' True even when the query matched no rows.
                    bRet = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function   ' Fill_MySQL_U

    'Access

    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikelList.Fill_Access " & sFilter
        Dim bRet As Boolean = False

        Try
            OK = False
            Items.Clear()

            Dim SQL As String

            ' Access quotes identifiers with square brackets where MySQL uses backticks; otherwise
            ' this mirrors Fill_MySQL.
            SQL = "SELECT [NodeID], [IdentNr], [Sort] " &
                        " FROM ArtikelTreeArtikel "

            If c_len(sFilter) <> 0 Then SQL += " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then SQL += " ORDER BY " & sOrderBy

            bRet = Fill_Access_U(SQL)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikelList.Fill_Access_U "
        Dim bRet As Boolean = False

        Try
            Dim dt As New DataTable

            Dim dbConnection As OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(dbConnection) Then
                If DT_FromSQL_Access(dbConnection, dt, SQL, "ArtikelTreeArtikel", "ArtikelTreeArtikel") Then

                    For Each row In dt.Rows
                        Dim dr As New Tab_ArtikelTreeArtikel

                        dr.NodeID = c_int(row("NodeID"))
                        dr.IdentNr = c_str(row("IdentNr"))
                        dr.Sort = c_int(row("Sort"))

                        Items.Add(dr)
                    Next
                    bRet = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function   ' Fill_Access_U

End Class
