' Loads, inserts, updates and deletes rows of the FrmFld table, where each row describes one field
' placed on a page: its position and size, border, font, colours, data source settings, group,
' size mode and file name. Each public operation checks dbBriefe.IsMySQL and hands off to an
' Access (OleDb) or MySQL twin. That twin builds the SQL, gets a connection from dbBriefe, runs
' the statement and closes the connection. The public properties are the shared state: reads fill
' them from the first matching row and set NoMatch, and Insert and Update write them back. Errors
' go to msgError instead of being thrown, so callers learn of failure only through the Boolean
' results and NoMatch.
Imports System
Imports System.Data.OleDb
Imports MySql
Imports MySql.Data
Imports MySql.Data.MySqlClient


''' <summary>
''' Must be inherited. Each instance holds one FrmFld row in its properties, and the properties keep
''' their defaults (zero, empty string, False) until a read finds a row or the caller assigns them.
''' </summary>
Public MustInherit Class Tab_FrmFld_Base
    ''' <summary>
    ''' Database group that both constructors pass to DB_Check_Init.
    ''' </summary>
    Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' Table name used in every SELECT, INSERT, UPDATE and DELETE built here.
    ''' </summary>
    Property TableName As String = "FrmFld"

    ''' <summary>
    ''' True after a read that found no row, or that failed before reading. The results of Read,
    ''' ReadByFilter and ReadData are all simply Not NoMatch.
    ''' </summary>
    Property NoMatch As Boolean = False
    ''' <summary>
    ''' Key of the row. Read and the ID constructor set it before querying, and Update uses it both
    ''' as a SET value and in the WHERE clause. Insert neither sends it nor reads it back, so it
    ''' keeps its old value after an insert.
    ''' </summary>
    Property ID As Integer = 0
    Property PageID As Integer = 0
    Property FldName As String = ""
    Property ControlType As Integer = 0
    Property Left As Double = 0
    Property Top As Double = 0
    Property Width As Double = 0
    Property Height As Double = 0
    Property BorderColor As Integer = 0
    Property BorderWidth As Integer = 0
    Property Controlsource As String = ""
    Property DefaultValue As String = ""
    Property FldFormat As String = ""
    Property FontName As String = ""
    Property FontBold As Boolean = False
    Property FontItalic As Boolean = False
    Property FontSize As Double = 0
    Property ForeColor As Integer = 0
    Property TextAlign As Integer = 0
    Property Multiline As Boolean = False
    Property RowSource As String = ""
    Property RowSourceType As String = ""
    Property Grp As String = ""
    Property SizeMode As Integer = 0
    Property FileName As String = ""

    ''' <summary>
    ''' Prepares the database group only. No row is loaded, so the properties stay at their
    ''' defaults.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Loads the row with the given ID at once. No exception reaches the caller, so check NoMatch
    ''' afterwards to see whether the row was found.
    ''' </summary>
    Public Sub New(ByVal _ID As Integer)
        Dim strFunc As String = "Sub Tab_FrmFld.new "
        Dim strWhere As String

        Try
            DB_Check_Init(DBGrp)
            ID = _ID
            ' ID is an Integer, so the filter is plain digits; for example, 42 gives the filter ID
            ' = 42.
            strWhere = "ID = " & ID
            ReadByFilter(strWhere)

        Catch ex As Exception
            ' ReadByFilter catches its own errors, so this handler mainly covers a failure in
            ' DB_Check_Init. It marks the object as not loaded.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Loads the row with the given ID into this object and returns True if it was found. On no
    ''' match the ID property still holds the requested value, while the other properties keep
    ''' whatever they held before.
    ''' </summary>
    Public Function Read(ByVal _ID As Integer) As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Read "
        Dim strWhere As String

        Try
            ID = _ID
            strWhere = "ID = " & ID
            ReadByFilter(strWhere)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
        ' End Function Tab_FrmFld.Read
    End Function


    ''' <summary>
    ''' Loads the first row matching a WHERE filter into the properties; sOrderBy is passed to
    ''' SQL_getSelectStr along with the filter. When several rows match, only the first row returned
    ''' is loaded. For example, a filter PageID = 3 on a page with three fields gives one object
    ''' holding just the first of them.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.ReadByFilter " & sFilter

        Try
            ' The provider is chosen on every call from dbBriefe.IsMySQL. Both branches leave
            ' their outcome in NoMatch, so their own return values are not needed here.
            If dbBriefe.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Reflects NoMatch as the chosen variant left it. If the provider check itself throws,
        ' NoMatch keeps its previous value.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Access variant of the filtered read, using an OleDbConnection and OleDbCommand from
    ''' dbBriefe.
    ''' </summary>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.ReadByFilterAccess " & sFilter
        Dim connAccess As OleDbConnection
        Dim strSelect As String

        Try
            ' Set before anything else, so that a missing connection or any failure before
            ' ReadData counts as no match.
            NoMatch = True
            connAccess = dbBriefe.getConnOleDB()
            ' If dbBriefe returns no connection, nothing more happens and the method returns
            ' False.
            If Not IsNothing(connAccess) Then
                ' The connection is disposed when this block ends, so this method owns the object
                ' it received and it cannot be used after the method returns.
                Using (connAccess)
                    ' Every read here passes the empty string and the two zeros to
                    ' SQL_getSelectStr unchanged.
                    strSelect = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmdAccess As New OleDbCommand(strSelect, connAccess)
                        Try
                            connAccess.Open()
                            Dim drAccess As OleDbDataReader
                            drAccess = cmdAccess.ExecuteReader()
                            ' ReadData consumes at most one row and sets NoMatch from whether it
                            ' got one.
                            ReadData(drAccess)
                            connAccess.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Same steps as the Access variant, using MySqlConnection and MySqlCommand, with the SELECT
    ''' text from the same SQL_getSelectStr call.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Read "
        Dim connMySQL As MySqlConnection
        Dim strSelect As String

        Try
            NoMatch = True
            connMySQL = dbBriefe.getConnMySQL()
            If Not IsNothing(connMySQL) Then
                Using (connMySQL)
                    strSelect = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmdMySQL As New MySqlCommand(strSelect, connMySQL)
                        Try
                            connMySQL.Open()
                            Dim drMySQL As MySqlDataReader
                            drMySQL = cmdMySQL.ExecuteReader()
                            ReadData(drMySQL)
                            connMySQL.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Copies the reader's next row into the properties, using one Col_ helper per column type, and
    ''' sets NoMatch. Only one dr.Read is done, so further rows are ignored. When there is no row,
    ''' only NoMatch changes and the other properties keep their previous values.
    ''' </summary>
    Public Function ReadData(dr As OleDbDataReader) As Boolean
        Dim strFunc As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' If a Col_ call throws partway through, for example on a missing column, the
            ' properties already assigned keep their new values and NoMatch keeps its previous
            ' value.
            If dr.Read Then
                ID = Col_int(dr, "ID")
                PageID = Col_int(dr, "PageID")
                FldName = Col_Str(dr, "FldName", 0)
                ControlType = Col_int(dr, "ControlType")
                Left = Col_dbl(dr, "Left")
                Top = Col_dbl(dr, "Top")
                Width = Col_dbl(dr, "Width")
                Height = Col_dbl(dr, "Height")
                BorderColor = Col_int(dr, "BorderColor")
                BorderWidth = Col_int(dr, "BorderWidth")
                Controlsource = Col_Str(dr, "Controlsource", 0)
                DefaultValue = Col_Str(dr, "DefaultValue", 0)
                FldFormat = Col_Str(dr, "FldFormat", 0)
                FontName = Col_Str(dr, "FontName", 0)
                FontBold = Col_bool(dr, "FontBold")
                FontItalic = Col_bool(dr, "FontItalic")
                FontSize = Col_dbl(dr, "FontSize")
                ForeColor = Col_int(dr, "ForeColor")
                TextAlign = Col_int(dr, "TextAlign")
                Multiline = Col_bool(dr, "Multiline")
                RowSource = Col_Str(dr, "RowSource", 0)
                RowSourceType = Col_Str(dr, "RowSourceType", 0)
                Grp = Col_Str(dr, "Grp", 0)
                SizeMode = Col_int(dr, "SizeMode")
                FileName = Col_Str(dr, "FileName", 0)
                ' Set last, so a row counts as found only after every column has been copied.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
        ' End Function Tab_ArtikelTree.ReadData
    End Function
    ''' <summary>
    ''' MySQL overload with the same column list and the same conversion helpers. When a column is
    ''' added or renamed, keep both overloads in step.
    ''' </summary>
    Public Function ReadData(dr As MySqlDataReader) As Boolean
        Dim strFunc As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If dr.Read Then
                ID = Col_int(dr, "ID")
                PageID = Col_int(dr, "PageID")
                FldName = Col_Str(dr, "FldName", 0)
                ControlType = Col_int(dr, "ControlType")
                Left = Col_dbl(dr, "Left")
                Top = Col_dbl(dr, "Top")
                Width = Col_dbl(dr, "Width")
                Height = Col_dbl(dr, "Height")
                BorderColor = Col_int(dr, "BorderColor")
                BorderWidth = Col_int(dr, "BorderWidth")
                Controlsource = Col_Str(dr, "Controlsource", 0)
                DefaultValue = Col_Str(dr, "DefaultValue", 0)
                FldFormat = Col_Str(dr, "FldFormat", 0)
                FontName = Col_Str(dr, "FontName", 0)
                FontBold = Col_bool(dr, "FontBold")
                FontItalic = Col_bool(dr, "FontItalic")
                FontSize = Col_dbl(dr, "FontSize")
                ForeColor = Col_int(dr, "ForeColor")
                TextAlign = Col_int(dr, "TextAlign")
                Multiline = Col_bool(dr, "Multiline")
                RowSource = Col_Str(dr, "RowSource", 0)
                RowSourceType = Col_Str(dr, "RowSourceType", 0)
                Grp = Col_Str(dr, "Grp", 0)
                SizeMode = Col_int(dr, "SizeMode")
                FileName = Col_Str(dr, "FileName", 0)
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
        ' End Function Tab_ArtikelTree.ReadData
    End Function

    ''' <summary>
    ''' Adds the current properties as a new row. Returns True only when the chosen variant ran its
    ''' statement without error.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Insert "
        Dim ret As Boolean = False

        Try
            If dbBriefe.IsMySQL Then
                ret = InsertMySQL()
            Else
                ret = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Access variant of Insert. The key column is not in the column list, so the new row's ID is
    ''' assigned by the database and is not read back.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.InsertAccess "
        Dim connAccess As OleDbConnection
        Dim strInsert As String
        Dim ret As Boolean = False

        Try
            connAccess = dbBriefe.getConnOleDB
            If Not IsNothing(connAccess) Then
                Using connAccess
                    ' OleDb binds ? placeholders by position, not by name. The Parameters.Add
                    ' calls below must therefore follow exactly the column order of this list, and
                    ' the @ names serve only as labels.
                    strInsert = "INSERT INTO " & TableName & " ([PageID], [FldName], [ControlType], [Left], [Top], [Width], [Height], [BorderColor], [BorderWidth], [Controlsource], [DefaultValue], [FldFormat], [FontName], [FontBold], [FontItalic], [FontSize], [ForeColor], [TextAlign], [Multiline], [RowSource], [RowSourceType], [Grp], [SizeMode], [FileName]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using cmdAccess As New OleDbCommand(strInsert, connAccess)
                        cmdAccess.Parameters.Add("@PageID", OleDbType.Integer).Value = PageID
                        ' String columns go through c_left with a length of 50 or 255 depending on
                        ' the column. RowSource is sent whole as LongVarChar.
                        cmdAccess.Parameters.Add("@FldName", OleDbType.VarChar).Value = c_left(FldName, 50)
                        cmdAccess.Parameters.Add("@ControlType", OleDbType.Integer).Value = ControlType
                        cmdAccess.Parameters.Add("@Left", OleDbType.Double).Value = Left
                        cmdAccess.Parameters.Add("@Top", OleDbType.Double).Value = Top
                        cmdAccess.Parameters.Add("@Width", OleDbType.Double).Value = Width
                        cmdAccess.Parameters.Add("@Height", OleDbType.Double).Value = Height
                        cmdAccess.Parameters.Add("@BorderColor", OleDbType.Integer).Value = BorderColor
                        cmdAccess.Parameters.Add("@BorderWidth", OleDbType.Integer).Value = BorderWidth
                        cmdAccess.Parameters.Add("@Controlsource", OleDbType.VarChar).Value = c_left(Controlsource, 255)
                        cmdAccess.Parameters.Add("@DefaultValue", OleDbType.VarChar).Value = c_left(DefaultValue, 255)
                        cmdAccess.Parameters.Add("@FldFormat", OleDbType.VarChar).Value = c_left(FldFormat, 50)
                        cmdAccess.Parameters.Add("@FontName", OleDbType.VarChar).Value = c_left(FontName, 50)
                        cmdAccess.Parameters.Add("@FontBold", OleDbType.Boolean).Value = FontBold
                        cmdAccess.Parameters.Add("@FontItalic", OleDbType.Boolean).Value = FontItalic
                        cmdAccess.Parameters.Add("@FontSize", OleDbType.Double).Value = FontSize
                        cmdAccess.Parameters.Add("@ForeColor", OleDbType.Integer).Value = ForeColor
                        cmdAccess.Parameters.Add("@TextAlign", OleDbType.Integer).Value = TextAlign
                        cmdAccess.Parameters.Add("@Multiline", OleDbType.Boolean).Value = Multiline
                        cmdAccess.Parameters.Add("@RowSource", OleDbType.LongVarChar).Value = RowSource
                        cmdAccess.Parameters.Add("@RowSourceType", OleDbType.VarChar).Value = c_left(RowSourceType, 255)
                        cmdAccess.Parameters.Add("@Grp", OleDbType.VarChar).Value = c_left(Grp, 50)
                        cmdAccess.Parameters.Add("@SizeMode", OleDbType.Integer).Value = SizeMode
                        cmdAccess.Parameters.Add("@FileName", OleDbType.VarChar).Value = c_left(FileName, 255)
                        Try
                            connAccess.Open()
                            ' ExecuteScalar only runs the statement here; its result is discarded.
                            cmdAccess.ExecuteScalar()
                            connAccess.Close()
                            ret = True
                        Catch ex As Exception
                            ' If Open succeeded but the statement failed, the connection is closed
                            ' before the error is reported. The Using block then disposes it.
                            If connAccess.State <> ConnectionState.Closed Then
                                connAccess.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
        ' End Function InsertAccess
    End Function
    ''' <summary>
    ''' MySQL variant of Insert. Here the @ names in the SQL are matched by name, so the order of
    ''' the AddWithValue calls does not matter, but every name in VALUES needs a matching parameter.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.InsertMySQL "
        Dim connMySQL As MySqlConnection
        Dim strInsert As String
        Dim ret As Boolean = False

        Try
            connMySQL = dbBriefe.getConnMySQL()
            If Not IsNothing(connMySQL) Then
                Using connMySQL
                    ' Backticks quote the column names, as the square brackets do in the Access
                    ' text, so that names such as Left, Top, Width and Height are read as
                    ' identifiers.
                    strInsert = "INSERT INTO " + TableName + " (`PageID`, `FldName`, `ControlType`, `Left`, `Top`, `Width`, `Height`, `BorderColor`, `BorderWidth`, `Controlsource`, `DefaultValue`, `FldFormat`, `FontName`, `FontBold`, `FontItalic`, `FontSize`, `ForeColor`, `TextAlign`, `Multiline`, `RowSource`, `RowSourceType`, `Grp`, `SizeMode`, `FileName`) VALUES (@PageID, @FldName, @ControlType, @Left, @Top, @Width, @Height, @BorderColor, @BorderWidth, @Controlsource, @DefaultValue, @FldFormat, @FontName, @FontBold, @FontItalic, @FontSize, @ForeColor, @TextAlign, @Multiline, @RowSource, @RowSourceType, @Grp, @SizeMode, @FileName)"
                    Using cmdMySQL As New MySqlCommand(strInsert, connMySQL)
                        ' AddWithValue takes the parameter type from the .NET value, so Double
                        ' properties go as doubles and Boolean properties as booleans.
                        cmdMySQL.Parameters.AddWithValue("@PageID", PageID)
                        cmdMySQL.Parameters.AddWithValue("@FldName", c_left(FldName, 50))
                        cmdMySQL.Parameters.AddWithValue("@ControlType", ControlType)
                        cmdMySQL.Parameters.AddWithValue("@Left", Left)
                        cmdMySQL.Parameters.AddWithValue("@Top", Top)
                        cmdMySQL.Parameters.AddWithValue("@Width", Width)
                        cmdMySQL.Parameters.AddWithValue("@Height", Height)
                        cmdMySQL.Parameters.AddWithValue("@BorderColor", BorderColor)
                        cmdMySQL.Parameters.AddWithValue("@BorderWidth", BorderWidth)
                        cmdMySQL.Parameters.AddWithValue("@Controlsource", c_left(Controlsource, 255))
                        cmdMySQL.Parameters.AddWithValue("@DefaultValue", c_left(DefaultValue, 255))
                        cmdMySQL.Parameters.AddWithValue("@FldFormat", c_left(FldFormat, 50))
                        cmdMySQL.Parameters.AddWithValue("@FontName", c_left(FontName, 50))
                        cmdMySQL.Parameters.AddWithValue("@FontBold", FontBold)
                        cmdMySQL.Parameters.AddWithValue("@FontItalic", FontItalic)
                        cmdMySQL.Parameters.AddWithValue("@FontSize", FontSize)
                        cmdMySQL.Parameters.AddWithValue("@ForeColor", ForeColor)
                        cmdMySQL.Parameters.AddWithValue("@TextAlign", TextAlign)
                        cmdMySQL.Parameters.AddWithValue("@Multiline", Multiline)
                        cmdMySQL.Parameters.AddWithValue("@RowSource", RowSource)
                        cmdMySQL.Parameters.AddWithValue("@RowSourceType", c_left(RowSourceType, 255))
                        cmdMySQL.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                        cmdMySQL.Parameters.AddWithValue("@SizeMode", SizeMode)
                        cmdMySQL.Parameters.AddWithValue("@FileName", c_left(FileName, 255))
                        Try
                            connMySQL.Open()
                            cmdMySQL.ExecuteScalar()
                            connMySQL.Close()
                            ret = True
                        Catch ex As Exception
                            If connMySQL.State <> ConnectionState.Closed Then
                                connMySQL.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
        ' End Function InsertMySQL
    End Function


    ''' <summary>
    ''' Writes part of the properties back to the row whose key equals the current ID.
    ''' </summary>
    Public Function Update() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Update "
        Dim ret As Boolean = False

        Try
            If dbBriefe.IsMySQL Then
                ret = UpdateMySQL()
            Else
                ret = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Access variant of Update, declared Public, unlike the MySQL variant.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Update "
        Dim connAccess As OleDbConnection
        Dim strUpdate As String
        Dim ret As Boolean = False

        Try
            connAccess = dbBriefe.getConnOleDB()
            If Not IsNothing(connAccess) Then
                Using connAccess
                    ' Only ID, PageID, FldName, Grp, SizeMode and FileName are written; the
                    ' position, size, border, font, colour and source columns stay as stored. The
                    ' WHERE uses the current ID; for example, with ID 17 the statement targets row
                    ' 17 and sets its ID to 17 again.
                    strUpdate = "UPDATE " & TableName & " SET  [ID] = ?, [PageID] = ?, [FldName] = ?, [Grp] = ?, [SizeMode] = ?, [FileName] = ?  WHERE ID = " & ID
                    Using cmdAccess As New OleDbCommand(strUpdate, connAccess)
                        ' Added in the order of the ? marks: ID first, then PageID, FldName, Grp,
                        ' SizeMode and FileName.
                        cmdAccess.Parameters.Add("@ID", OleDbType.Integer).Value = ID
                        cmdAccess.Parameters.Add("@PageID", OleDbType.Integer).Value = PageID
                        cmdAccess.Parameters.Add("@FldName", OleDbType.VarChar).Value = c_left(FldName, 50)
                        cmdAccess.Parameters.Add("@Grp", OleDbType.VarChar).Value = c_left(Grp, 50)
                        cmdAccess.Parameters.Add("@SizeMode", OleDbType.Integer).Value = SizeMode
                        cmdAccess.Parameters.Add("@FileName", OleDbType.VarChar).Value = c_left(FileName, 255)
                        Try
                            connAccess.Open()
                            cmdAccess.ExecuteScalar()
                            connAccess.Close()
                            ' True means only that the statement ran. A WHERE clause that matches
                            ' no row still gives True, because the affected row count is not
                            ' checked.
                            ret = True
                        Catch ex As Exception
                            If connAccess.State <> ConnectionState.Closed Then
                                connAccess.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
    End Function
    ''' <summary>
    ''' MySQL variant with the same six columns and the same WHERE on the current ID, using named
    ''' parameters.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.Update "
        Dim connMySQL As MySqlConnection
        Dim strUpdate As String
        Dim ret As Boolean = False

        Try
            connMySQL = dbBriefe.getConnMySQL()
            If Not IsNothing(connMySQL) Then
                Using connMySQL
                    strUpdate = "UPDATE " + TableName + " SET  `ID`=@ID, `PageID`=@PageID, `FldName`=@FldName, `Grp`=@Grp, `SizeMode`=@SizeMode, `FileName`=@FileName  WHERE ID = " & ID
                    Using cmdMySQL As New MySqlCommand(strUpdate, connMySQL)
                        cmdMySQL.Parameters.AddWithValue("@ID", ID)
                        cmdMySQL.Parameters.AddWithValue("@PageID", PageID)
                        cmdMySQL.Parameters.AddWithValue("@FldName", c_left(FldName, 50))
                        cmdMySQL.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                        cmdMySQL.Parameters.AddWithValue("@SizeMode", SizeMode)
                        cmdMySQL.Parameters.AddWithValue("@FileName", c_left(FileName, 255))
                        Try
                            connMySQL.Open()
                            cmdMySQL.ExecuteScalar()
                            connMySQL.Close()
                            ret = True
                        Catch ex As Exception
                            If connMySQL.State <> ConnectionState.Closed Then
                                connMySQL.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Deletes every row matching the filter, which goes unchanged into SQL_GetDelStr. For example,
    ''' the filter PageID = 3 removes all fields of page 3, not only the one loaded here. The
    ''' properties of this object are not changed.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.DeleteByFilter "
        Dim ret As Boolean = False

        Try
            If dbBriefe.IsMySQL Then
                ret = DeleteByFilterMySQL(sFilter)
            Else
                ret = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
    End Function
    ''' <summary>
    ''' Access variant of the delete. A filter that matches nothing still returns True, since only
    ''' errors make it False.
    ''' </summary>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.DeleteByFilterMySQL "
        Dim connAccess As OleDbConnection
        Dim strDelete As String
        Dim ret As Boolean = False

        Try
            connAccess = dbBriefe.getConnOleDB
            If Not IsNothing(connAccess) Then
                Using connAccess
                    strDelete = SQL_GetDelStr(TableName, sFilter)
                    Using cmdAccess As New OleDbCommand(strDelete, connAccess)
                        Try
                            connAccess.Open()
                            cmdAccess.ExecuteScalar()
                            connAccess.Close()
                            ret = True
                        Catch ex As Exception
                            If connAccess.State <> ConnectionState.Closed Then
                                connAccess.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
        ' End Function DeleteByFilterAccess
    End Function
    ''' <summary>
    ''' MySQL variant, using the same DELETE text from SQL_GetDelStr and the same close-then-report
    ''' handling on failure.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim strFunc As String = "Function Tab_FrmFld.DeleteByFilterAccess "
        Dim connMySQL As MySqlConnection
        Dim strDelete As String
        Dim ret As Boolean = False

        Try
            connMySQL = dbBriefe.getConnMySQL()
            If Not IsNothing(connMySQL) Then
                Using connMySQL
                    strDelete = SQL_GetDelStr(TableName, sFilter)
                    Using cmdMySQL As New MySqlCommand(strDelete, connMySQL)
                        Try
                            connMySQL.Open()
                            cmdMySQL.ExecuteScalar()
                            connMySQL.Close()
                            ret = True
                        Catch ex As Exception
                            If connMySQL.State <> ConnectionState.Closed Then
                                connMySQL.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return ret
        ' End Function DeleteByFilterMySQL
    End Function

End Class
' End Namespace IxneLia
