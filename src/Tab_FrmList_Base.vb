Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of Frm, read from MySQL or Access as dbBriefe.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_FrmList_Base
    Public Property DBGrp As String = "BRIEFE"
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_Frm)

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
            If dbBriefe.IsMySQL Then
                SQL = "SELECT `ID`, `FrmName`, `Beschreibung`, `PageLeftMargin`, `PageRightMargin`, `PageTopMargin`, `PageBottomMargin`, `ErstelltDat`, `ErstelltUser`, `ErstelltWinUser`, `GeaendertDat`, `GeaendertUser`, `GeaendertWinUser`, `PageHeight`, `PageWidth`, `PageFormat` FROM Frm "
            Else
                SQL = "SELECT [ID], [FrmName], [Beschreibung], [PageLeftMargin], [PageRightMargin], [PageTopMargin], [PageBottomMargin], [ErstelltDat], [ErstelltUser], [ErstelltWinUser], [GeaendertDat], [GeaendertUser], [GeaendertWinUser], [PageHeight], [PageWidth], [PageFormat] FROM Frm "
            End If
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            OK = If(dbBriefe.IsMySQL, Fill_MySQL_U(SQL), Fill_Access_U(SQL))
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
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "Frm", "Frm") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "Frm", "Frm") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_Frm
            it.ID = c_int(dr("ID"))
            it.FrmName = c_str(dr("FrmName"))
            it.Beschreibung = c_str(dr("Beschreibung"))
            it.PageLeftMargin = c_dbl(dr("PageLeftMargin"))
            it.PageRightMargin = c_dbl(dr("PageRightMargin"))
            it.PageTopMargin = c_dbl(dr("PageTopMargin"))
            it.PageBottomMargin = c_dbl(dr("PageBottomMargin"))
            it.ErstelltDat = c_Date(dr("ErstelltDat"))
            it.ErstelltUser = c_str(dr("ErstelltUser"))
            it.ErstelltWinUser = c_str(dr("ErstelltWinUser"))
            it.GeaendertDat = c_Date(dr("GeaendertDat"))
            it.GeaendertUser = c_str(dr("GeaendertUser"))
            it.GeaendertWinUser = c_str(dr("GeaendertWinUser"))
            it.PageHeight = c_dbl(dr("PageHeight"))
            it.PageWidth = c_dbl(dr("PageWidth"))
            it.PageFormat = c_str(dr("PageFormat"))
            Items.Add(it)
        Next
        Return True
    End Function
End Class
