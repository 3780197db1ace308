' Loads ArtikelOMDPictures rows into Items as Tab_ArtikelOMDPictures objects, from either MySQL or
' an OleDb (Access) connection. The constructor sets up the SET database group and calls Fill,
' which picks the dialect from dbSet.IsMySQL and stores its result in OK. Each dialect method
' builds a SELECT with its own identifier quoting and adds the raw filter and order clauses. It
' then hands the SQL to a _U method, which runs it and maps each row field by field. Errors go to
' msgError and leave the result False.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_ArtikelOMDPicturesList_Base
    Public Property DBGrp As String
    Public Property OK As Boolean
    Public Property Items As List(Of Tab_ArtikelOMDPictures)

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        DBGrp = "SET"
        OK = False
        Items = New List(Of Tab_ArtikelOMDPictures)
        Dim sProc As String = "Sub Tab_ArtikelOMDPicturesList.new " & sFilter
        Try
            ' DB_Check_Init runs for the SET group before Fill reads dbSet.
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sProc As String = "Function Tab_ArtikelOMDPicturesList.Fill "
        Dim result As Boolean = False
        Try
            If dbSet.IsMySQL Then
                result = Fill_MySQL(sFilter, sOrderBy)
            Else
                result = Fill_Access(sFilter, sOrderBy)
            End If
            ' OK mirrors the last Fill result, so callers can test it after construction, where no
            ' return value is available.
            OK = result
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return result
    End Function

    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sProc As String = "Function Tab_ArtikelOMDPicturesList.Fill " & sFilter
        Dim result As Boolean = False
        Try
            OK = False
            ' Items is cleared here and not in Fill_MySQL_U, so a direct call to Fill_MySQL_U
            ' appends to rows already loaded.
            Items.Clear()
            Dim sSQL As String = "SELECT `GUID`, `IdentNr`, `url`, `urlThumbnail`, `type`, `use`, `substituteId`, `description`, `sortOrder`, `size`, `filename`, `OMDTime`, `BildID`, `DownloadTime`, `Beschreibung`, `DateiEndung`  FROM ArtikelOMDPictures "
            ' The filter is inserted verbatim, so any values in it must already be escaped, as
            ' SqlText does in Tab_ArtikelOMDPictures.
            If c_len(sFilter) <> 0 Then sSQL = sSQL & " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then sSQL = sSQL & " ORDER BY " & sOrderBy
            result = Fill_MySQL_U(sSQL)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return result
    End Function

    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim sProc As String = "Function Tab_ArtikelOMDPicturesList.Fill_U "
        Dim result As Boolean = False
        Dim tbl As DataTable
        Dim conn As MySqlConnection
        Try
            tbl = New DataTable
            conn = dbSet.getConnMySQL()
            If Not IsNothing(conn) Then
                ' The result becomes True whenever the query succeeds, even with zero rows. In
                ' that case nothing is added to Items.
                If DT_FromSQL_MySQL(conn, tbl, SQL, "ArtikelOMDPictures", "ArtikelOMDPictures") Then
                    For Each row As Object In tbl.Rows
                        Dim dr As New Tab_ArtikelOMDPictures
                        dr.GUID = c_str(row("GUID"))
                        dr.IdentNr = c_str(row("IdentNr"))
                        dr.url = c_str(row("url"))
                        dr.urlThumbnail = c_str(row("urlThumbnail"))
                        dr.type = c_str(row("type"))
                        dr.use = c_str(row("use"))
                        ' Every name read here must be in the SELECT column list. A missing column
                        ' makes the row indexer throw, and the load then reports False.
                        dr.substituteId = c_bool(row("substituteId"))
                        dr.description = c_str(row("description"))
                        dr.sortOrder = c_int(row("sortOrder"))
                        dr.size = c_int(row("size"))
                        dr.filename = c_str(row("filename"))
                        dr.OMDTime = c_Date(row("OMDTime"))
                        dr.BildID = c_int(row("BildID"))
                        dr.DownloadTime = c_Date(row("DownloadTime"))
                        dr.Beschreibung = c_str(row("Beschreibung"))
                        dr.DateiEndung = c_str(row("DateiEndung"))
                        Items.Add(dr)
                    Next
                    ' This is reached only after every row has been mapped. A conversion failure
                    ' jumps to the Catch and returns False.
                    result = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return result
    End Function

    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sProc As String = "Function Tab_ArtikelOMDPicturesList.Fill_Access " & sFilter
        Dim result As Boolean = False
        Try
            OK = False
            Items.Clear()
            ' Square brackets quote the names for Access, as backticks do for MySQL, so names such
            ' as use, size and type are read as columns.
            Dim sSQL As String = "SELECT [GUID], [IdentNr], [url], [urlThumbnail], [type], [use], [substituteId], [description], [sortOrder], [size], [filename], [OMDTime], [BildID], [DownloadTime], [Beschreibung], [DateiEndung]  FROM ArtikelOMDPictures "
            If c_len(sFilter) <> 0 Then sSQL = sSQL & " WHERE " & sFilter
            If Len(sOrderBy) <> 0 Then sSQL = sSQL & " ORDER BY " & sOrderBy
            result = Fill_Access_U(sSQL)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return result
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim sProc As String = "Function Tab_ArtikelOMDPicturesList.Fill_Access_U "
        Dim result As Boolean = False
        Dim tbl As DataTable
        Dim conn As OleDbConnection
        Try
            tbl = New DataTable
            conn = dbSet.getConnOleDB()
            If Not IsNothing(conn) Then
                ' The mapping is the same as on the MySQL path. A column change must be made in
                ' both loops and in both SELECT lists.
                If DT_FromSQL_Access(conn, tbl, SQL, "ArtikelOMDPictures", "ArtikelOMDPictures") Then
                    For Each row As Object In tbl.Rows
                        Dim dr As New Tab_ArtikelOMDPictures
                        dr.GUID = c_str(row("GUID"))
                        dr.IdentNr = c_str(row("IdentNr"))
                        dr.url = c_str(row("url"))
                        dr.urlThumbnail = c_str(row("urlThumbnail"))
                        dr.type = c_str(row("type"))
                        dr.use = c_str(row("use"))
                        dr.substituteId = c_bool(row("substituteId"))
                        dr.description = c_str(row("description"))
                        dr.sortOrder = c_int(row("sortOrder"))
                        dr.size = c_int(row("size"))
                        dr.filename = c_str(row("filename"))
                        dr.OMDTime = c_Date(row("OMDTime"))
                        dr.BildID = c_int(row("BildID"))
                        dr.DownloadTime = c_Date(row("DownloadTime"))
                        dr.Beschreibung = c_str(row("Beschreibung"))
                        dr.DateiEndung = c_str(row("DateiEndung"))
                        Items.Add(dr)
                    Next
                    ' Like the MySQL path, this is True even for an empty result and False if any
                    ' row fails to convert.
                    result = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return result
    End Function
End Class
