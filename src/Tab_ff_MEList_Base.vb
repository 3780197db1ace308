' Loads rows of table ff_ME into a list of Tab_ff_ME objects, using MySQL or Access SQL depending
' on the dbDaten backend flag. The constructor initializes the DATEN database group and calls
' Fill. Fill hands off to a backend builder, which clears Items and OK, composes the SELECT and
' passes it to a loader. The loader fills a DataTable and copies each row's DN_ME and ME columns
' into new items. OK mirrors the result of the last builder run.
Option Explicit On


Public MustInherit Class Tab_ff_MEList_Base

    Public Property DBGrp As String = "DATEN"
    Public Property OK As Boolean = False
    Public Property Items As List(Of Tab_ff_ME) = New List(Of Tab_ff_ME)

    ''' <summary>
    ''' Errors from initialization or filling go to msgError instead of being thrown, so a failed
    ''' construction leaves Items empty and OK False.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim sT As String = "Sub Tab_ff_MEList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if the backend fill fails or raises; OK itself is set only inside the backend
    ''' builders.
    ''' </summary>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_MEList.Fill "
        Dim bOK As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bOK = Fill_MySQL(sFilter, sOrderBy)
            Else
                bOK = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_MEList.Fill " & sFilter
        Dim bOK As Boolean = False
        Try
            OK = False
            Items.Clear()
            Dim SQL As String = "SELECT `DN_ME`, `ME`  FROM ff_ME "
            ' Filter and sort text are appended verbatim: filter ME = 'kg' with order DN_ME gives
            ' SELECT `DN_ME`, `ME` FROM ff_ME WHERE ME = 'kg' ORDER BY DN_ME.
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            bOK = Fill_MySQL_U(SQL)
            OK = bOK
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Adds to Items without clearing it, so a direct call after an earlier fill appends to the
    ''' existing entries; the SQL must return DN_ME and ME columns. Returns False when no connection
    ''' is available or the table load fails.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim sT As String = "Function Tab_ff_MEList.Fill_U "
        Dim bOK As Boolean = False

        Try
            Dim dt As DataTable = New DataTable()
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                If DT_FromSQL_MySQL(conn, dt, SQL, "ff_ME", "ff_ME") Then
                    For Each dr In dt.Rows
                        Dim _dr As Tab_ff_ME = New Tab_ff_ME()
                        _dr.DN_ME = c_str(dr("DN_ME"))
                        ' The database column ME is kept in property pME.
                        _dr.pME = c_str(dr("ME"))
                        Items.Add(_dr)
                    Next
                    bOK = True
                End If

            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function


    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_MEList.Fill_Access " & sFilter
        Dim bOK As Boolean = False
        Try
            OK = False
            Items.Clear()
            ' Same query as the MySQL path, with Access bracket quoting of the column names.
            Dim SQL As String = "SELECT [DN_ME], [ME]  FROM ff_ME "
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            bOK = Fill_Access_U(SQL)
            OK = bOK
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Access counterpart of Fill_MySQL_U, with the same append-without-clearing behaviour and the
    ''' same column requirements.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim sT As String = "Function Tab_ff_MEList.Fill_Access_U "
        Dim bOK As Boolean = False

        Try
            Dim dt As DataTable = New DataTable()
            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                If DT_FromSQL_Access(conn, dt, SQL, "ff_ME", "ff_ME") Then
                    For Each dr In dt.Rows
                        Dim _dr As Tab_ff_ME = New Tab_ff_ME()
                        _dr.DN_ME = c_str(dr("DN_ME"))
                        _dr.pME = c_str(dr("ME"))
                        Items.Add(_dr)
                    Next
                    bOK = True
                End If

            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function
End Class
