Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of FrmFld, read from MySQL or Access as dbBriefe.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_FrmFldList_Base
    ''' <summary>
    ''' Only the constructor uses DBGrp to initialise the group. Every query still goes through
    ''' dbBriefe, whatever this property holds.
    ''' </summary>
    Public Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' False until a Fill succeeds, and False again while a later Fill is running or after it
    ''' fails.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_FrmFld)

    ''' <summary>
    ''' Errors are shown with msgError and not rethrown, so a failed load yields an object whose OK
    ''' is False and whose Items is empty.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            ' An exception here skips Fill entirely.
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
            ' OK is set False first so that a caught exception leaves the object marked as not
            ' loaded. The Clear makes each Fill start from an empty list.
            OK = False
            Items.Clear()
            Dim SQL As String
            If dbBriefe.IsMySQL Then
                ' Quoting every column matters here, because names such as Left and Top are
                ' reserved words in MySQL and Access respectively.
                SQL = "SELECT `ID`, `PageID`, `FldName`, `ControlType`, `Left`, `Top`, `Width`, `Height`, `BorderColor`, `BorderWidth`, `Controlsource`, `DefaultValue`, `FldFormat`, `FontName`, `FontBold`, `FontItalic`, `FontSize`, `ForeColor`, `TextAlign`, `Multiline`, `RowSource`, `RowSourceType`, `Grp`, `SizeMode`, `FileName` FROM FrmFld "
            Else
                SQL = "SELECT [ID], [PageID], [FldName], [ControlType], [Left], [Top], [Width], [Height], [BorderColor], [BorderWidth], [Controlsource], [DefaultValue], [FldFormat], [FontName], [FontBold], [FontItalic], [FontSize], [ForeColor], [TextAlign], [Multiline], [RowSource], [RowSourceType], [Grp], [SizeMode], [FileName] FROM FrmFld "
            End If
            ' c_len of an empty or missing filter is 0, which skips the WHERE and selects every
            ' form field.
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            ' Without sOrderBy the rows come in whatever order the backend returns them.
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            ' OK mirrors the _U result, which is True whenever the query ran, even with no rows.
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
            ' With a null connection the query is not attempted, Items is left as it was, and the
            ' method returns False.
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "FrmFld", "FrmFld") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
            ' The OLE DB path behaves like the MySQL one: no connection means no rows added and
            ' False returned.
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "FrmFld", "FrmFld") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Each row becomes one Tab_FrmField entry by column name. A missing column throws mid-loop,
    ''' leaving earlier rows in Items while the caller reports the error and returns False.
    ''' </summary>
    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_FrmFld
            it.ID = c_int(dr("ID"))
            it.PageID = c_int(dr("PageID"))
            it.FldName = c_str(dr("FldName"))
            it.ControlType = c_int(dr("ControlType"))
            ' Position and size are read as doubles, colours, border width, alignment and control
            ' type as integers, and the font and multiline flags as booleans.
            it.Left = c_dbl(dr("Left"))
            it.Top = c_dbl(dr("Top"))
            it.Width = c_dbl(dr("Width"))
            it.Height = c_dbl(dr("Height"))
            it.BorderColor = c_int(dr("BorderColor"))
            it.BorderWidth = c_int(dr("BorderWidth"))
            it.Controlsource = c_str(dr("Controlsource"))
            it.DefaultValue = c_str(dr("DefaultValue"))
            it.FldFormat = c_str(dr("FldFormat"))
            it.FontName = c_str(dr("FontName"))
            it.FontBold = c_bool(dr("FontBold"))
            it.FontItalic = c_bool(dr("FontItalic"))
            it.FontSize = c_dbl(dr("FontSize"))
            it.ForeColor = c_int(dr("ForeColor"))
            it.TextAlign = c_int(dr("TextAlign"))
            it.Multiline = c_bool(dr("Multiline"))
            it.RowSource = c_str(dr("RowSource"))
            it.RowSourceType = c_str(dr("RowSourceType"))
            it.Grp = c_str(dr("Grp"))
            it.SizeMode = c_int(dr("SizeMode"))
            it.FileName = c_str(dr("FileName"))
            Items.Add(it)
        Next
        ' Reached for every table the query returned, including an empty one.
        Return True
    End Function
End Class
