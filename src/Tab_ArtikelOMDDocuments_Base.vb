' Maps the ArtikelOMDDocuments table onto one in-memory record, with one property per column, and
' reads, inserts, updates and deletes that record in either MySQL or an OLE DB source. Each public
' operation checks dbSet.IsMySQL and hands the work to a MySQL or OLE DB twin; both twins build
' the same SQL in the matching provider syntax. Reads copy the first matching row into the
' properties and set NoMatch. Insert and Update write the current property values back, keyed on
' GUID. DB_Check_Init must run with DBGrp before any access, which both constructors do. Errors
' are caught and passed to msgError rather than thrown, so callers see failure only through the
' Boolean results or NoMatch.
Option Compare Text

Imports MySql.Data.MySqlClient
Imports IxneLia.modApp
Imports IxneLia.modGlobals
Imports IxneLia.modSonst

''' <summary>
''' Declared MustInherit, so it is used through a derived class. An instance holds one row at a time
''' and can be reused across reads; a read overwrites the properties only when it finds a row.
''' </summary>
Public MustInherit Class Tab_ArtikelOMDDocuments_Base
    ''' <summary>
    ''' Both DBGrp and TableName are settable. TableName is concatenated into every SQL statement,
    ''' so changing it points all reads and writes at another table, which must have the same
    ''' columns.
    ''' </summary>
    Public Property DBGrp As String = "SET"
    Public Property TableName As String = "ArtikelOMDDocuments"

    ''' <summary>
    ''' Set True at the start of every backend read and cleared only when a row is loaded; the GUID
    ''' constructor also sets it when construction throws. An object from the parameterless
    ''' constructor has False without having read anything.
    ''' </summary>
    Public Property NoMatch() As Boolean = False

    Public Property GUID As String = ""
    Public Property IdentNr As String = ""
    Public Property url As String = ""
    Public Property urlThumbnail As String = ""
    Public Property type As String = ""
    Public Property substituteId As Boolean = False
    Public Property description As String = ""
    Public Property sortOrder As Integer = 0
    Public Property size As Integer = 0
    Public Property filename As String = ""
    ''' <summary>
    ''' OMDTime and DownloadTime have no initializer, so until a read fills them they hold the
    ''' default Date value, and Insert or Update passes that value to CmdPars_AddDate as it is.
    ''' </summary>
    Public Property OMDTime As Date
    Public Property DateiName As String = ""
    Public Property DownloadTime As Date
    Public Property Beschreibung As String = ""
    Public Property DateiEndung As String = ""
    Public Property DateiNr As String = ""

    ''' <summary>
    ''' Runs no read; it only calls DB_Check_Init for the DBGrp group, so the object can be filled
    ''' by a later Read or ReadByFilter, or written as a new row.
    ''' </summary>
    Sub New()
        ' When objects are declared As New, Sub New Is called after the object Is created.
        ' Place here all other initialization code.
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Loads the row whose GUID equals _GUID. It does not chain to the parameterless constructor,
    ''' so it calls DB_Check_Init itself before building the filter. If no row matches, the backend
    ''' read leaves NoMatch True; if anything throws, NoMatch is forced True and the error goes to
    ''' msgError.
    ''' </summary>
    Sub New(_GUID As String)
        MyBase.New()
        Dim msgTag = "Sub Tab_ArtikelOMDDocuments.new "
        Try
            DB_Check_Init(DBGrp)
            ' GUID is set before the read, so on no match the object still carries the requested
            ' key, and a later Insert writes it.
            GUID = _GUID
            Dim sFilter = GuidFilter(GUID)
            ReadByFilter(sFilter)
        Catch ex As Exception
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the WHERE condition for one GUID, with the value quoted as a literal. Nothing becomes
    ''' an empty string. For MySQL the value goes through MySqlHelper.EscapeString; otherwise single
    ''' quotes are doubled, so ab'c yields GUID = 'ab''c' on the OLE DB path.
    ''' </summary>
    Private Function GuidFilter(_GUID As String) As String
        Dim sValue As String = If(_GUID, "")
        If dbSet.IsMySQL Then
            sValue = MySqlHelper.EscapeString(sValue)
        Else
            sValue = Replace(sValue, "'", "''")
        End If
        Return "GUID = '" & sValue & "'"
    End Function

    ''' <summary>
    ''' Re-reads this object by GUID and returns True when a row was found. Unlike the constructor
    ''' it does not set NoMatch when an exception is caught here, so the result then reflects
    ''' whatever NoMatch held before.
    ''' </summary>
    Function Read(_GUID As String) As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Read "
        Try
            GUID = _GUID
            Dim sFilter = GuidFilter(GUID)
            ReadByFilter(sFilter)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Takes arbitrary conditions: sFilter is raw SQL placed after WHERE and sOrderBy raw SQL
    ''' placed after ORDER BY, both concatenated rather than parameterised, so callers quote and
    ''' escape values themselves, as GuidFilter does. Only the first row returned is loaded, so
    ''' sOrderBy decides which row wins when several match; for example, an order of sortOrder loads
    ''' the lowest sortOrder.
    ''' </summary>
    Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.ReadByFilter " & sFilter
        Try
            If dbSet.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function


    ''' <summary>
    ''' OLE DB twin of ReadByFilterMySQL. The two build identical SQL and map the same columns, so
    ''' any column change has to be made in both.
    ''' </summary>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.ReadByFilterAccess " & sFilter
        Try
            ' Reset before connecting, so a missing connection, a failed query or an empty result
            ' all leave NoMatch True and the method returns False.
            NoMatch = True
            Using conn As OleDb.OleDbConnection = dbSet.getConnOleDB()
                If Not IsNothing(conn) Then
                    Dim sSQL = "SELECT * FROM " & TableName
                    ' Len returns 0 for an empty or Nothing filter, which converts to False, so no
                    ' WHERE is added and the first row of the whole table is read.
                    If Len(sFilter) Then
                        ' Every asterisk becomes a percent sign, so callers can write LIKE
                        ' patterns with *: IdentNr LIKE 'A1*' runs as IdentNr LIKE 'A1%'. The
                        ' replacement also applies inside quoted values, so a literal * in a
                        ' searched value cannot be matched.
                        sFilter = Replace(sFilter, "*", "%")
                        sSQL = sSQL & " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL = sSQL & " ORDER BY " & sOrderBy
                    End If
                    Using myCmd As New OleDb.OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As OleDb.OleDbDataReader
                            dr = myCmd.ExecuteReader()
                            ' The loop body runs at most once. Exit While after the first row
                            ' means later matches are ignored, and a read that finds no row keeps
                            ' the earlier property values.
                            While dr.Read()
                                GUID = Col_Str(dr, "GUID", 0)
                                IdentNr = Col_Str(dr, "IdentNr", 0)
                                url = Col_Str(dr, "url", 0)
                                urlThumbnail = Col_Str(dr, "urlThumbnail", 0)
                                type = Col_Str(dr, "type", 0)
                                substituteId = Col_bool(dr, "substituteId")
                                description = Col_Str(dr, "description", 0)
                                sortOrder = Col_int(dr, "sortOrder")
                                size = Col_int(dr, "size")
                                filename = Col_Str(dr, "filename", 0)
                                OMDTime = Col_date(dr, "OMDTime")
                                DateiName = Col_Str(dr, "DateiName", 0)
                                DownloadTime = Col_date(dr, "DownloadTime")
                                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                                DateiEndung = Col_Str(dr, "DateiEndung", 0)
                                DateiNr = Col_Str(dr, "DateiNr", 0)
                                NoMatch = False
                                Exit While
                            End While
                            ' Reached only when execution succeeds; on an exception the Using
                            ' blocks dispose the command and the connection.
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' MySQL counterpart of ReadByFilterAccess, with the same asterisk conversion, single-row load
    ''' and NoMatch handling.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Read "
        Try
            NoMatch = True
            Using conn As MySqlConnection = dbSet.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim sSQL = "SELECT * FROM " & TableName
                    If Len(sFilter) Then
                        sFilter = Replace(sFilter, "*", "%")
                        sSQL = sSQL & " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL = sSQL & " ORDER BY " & sOrderBy
                    End If
                    Using myCmd As New MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As MySqlDataReader
                            dr = myCmd.ExecuteReader()
                            While dr.Read()
                                GUID = Col_Str(dr, "GUID", 0)
                                IdentNr = Col_Str(dr, "IdentNr", 0)

                                url = Col_Str(dr, "url", 0)
                                urlThumbnail = Col_Str(dr, "urlThumbnail", 0)
                                type = Col_Str(dr, "type", 0)
                                substituteId = Col_bool(dr, "substituteId")
                                description = Col_Str(dr, "description", 0)
                                sortOrder = Col_int(dr, "sortOrder")
                                size = Col_int(dr, "size")
                                filename = Col_Str(dr, "filename", 0)
                                OMDTime = Col_date(dr, "OMDTime")
                                DateiName = Col_Str(dr, "DateiName", 0)
                                DownloadTime = Col_date(dr, "DownloadTime")
                                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                                DateiEndung = Col_Str(dr, "DateiEndung", 0)
                                DateiNr = Col_Str(dr, "DateiNr", 0)
                                ' Only a complete row copy clears NoMatch. An exception in any
                                ' Col_ call leaves NoMatch True, although some properties may
                                ' already have been overwritten.
                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function




    ''' <summary>
    ''' Writes all sixteen properties as a new row. The result is True when the statement ran
    ''' without an exception. It does not look for an existing row with the same GUID, so any
    ''' duplicate-key handling rests with the table.
    ''' </summary>
    Function Insert() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Insert "
        Dim Flag As Boolean = False
        Try
            If dbSet.IsMySQL Then
                Flag = InsertMySQL()
            Else
                Flag = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Flag
    End Function

    Private Function InsertAccess() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.InsertAccess "
        Dim Flag = False
        Try
            Using conn As OleDb.OleDbConnection = dbSet.getConnOleDB()
                If Not IsNothing(conn) Then
                    ' OLE DB binds ? placeholders by position, not by name. The Parameters.Add
                    ' calls below, including the CmdPars_AddDate calls, must therefore stay in the
                    ' same order as this column list; the @ names are only labels.
                    Dim sSQL = "INSERT INTO " & TableName & " ([GUID], [IdentNr], [url], [urlThumbnail], [type], [substituteId], [description], [sortOrder], [size], [filename], [OMDTime], [DateiName], [DownloadTime], [Beschreibung], [DateiEndung], [DateiNr]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using myCmd As New OleDb.OleDbCommand(sSQL, conn)

                        ' Text values go through c_left with a per-field length: GUID 36, IdentNr
                        ' 20, DateiName 255, DateiEndung 10 and the other text fields 50. url,
                        ' urlThumbnail and Beschreibung are sent whole as LongVarChar.
                        myCmd.Parameters.Add("@GUID", OleDb.OleDbType.VarChar).Value = c_left(GUID, 36)
                        myCmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = c_left(IdentNr, 20)

                        myCmd.Parameters.Add("@url", OleDb.OleDbType.LongVarChar).Value = url
                        myCmd.Parameters.Add("@urlThumbnail", OleDb.OleDbType.LongVarChar).Value = urlThumbnail
                        myCmd.Parameters.Add("@type", OleDb.OleDbType.VarChar).Value = c_left(type, 50)
                        myCmd.Parameters.Add("@substituteId", OleDb.OleDbType.Boolean).Value = substituteId
                        myCmd.Parameters.Add("@description", OleDb.OleDbType.VarChar).Value = c_left(description, 50)
                        myCmd.Parameters.Add("@sortOrder", OleDb.OleDbType.Integer).Value = sortOrder
                        myCmd.Parameters.Add("@size", OleDb.OleDbType.Integer).Value = size
                        myCmd.Parameters.Add("@filename", OleDb.OleDbType.VarChar).Value = c_left(filename, 50)
                        CmdPars_AddDate(myCmd, "OMDTime", OMDTime)
                        myCmd.Parameters.Add("@DateiName", OleDb.OleDbType.VarChar).Value = c_left(DateiName, 255)
                        CmdPars_AddDate(myCmd, "DownloadTime", DownloadTime)
                        myCmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        myCmd.Parameters.Add("@DateiEndung", OleDb.OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                        myCmd.Parameters.Add("@DateiNr", OleDb.OleDbType.VarChar).Value = c_left(DateiNr, 50)

                        Try
                            conn.Open()
                            ' ExecuteScalar runs a statement that returns no rows. Its result is
                            ' discarded, and only the absence of an exception counts as success.
                            myCmd.ExecuteScalar()
                            conn.Close()
                            Flag = True
                        Catch ex As Exception
                            ' Closes an open connection before reporting the error, so the error
                            ' path does not leave it open until disposal.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' MySQL twin of InsertAccess using named @ parameters. The order of the AddWithValue calls
    ''' does not affect binding, but each name must match a placeholder in the statement.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.InsertMySQL "
        Dim Flag = False
        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim sSQL = "INSERT INTO " & TableName & " (`GUID`, `IdentNr`, `url`, `urlThumbnail`, `type`, `substituteId`, `description`, `sortOrder`, `size`, `filename`, `OMDTime`, `DateiName`, `DownloadTime`, `Beschreibung`, `DateiEndung`, `DateiNr`) VALUES (@GUID, @IdentNr, @url, @urlThumbnail, @type, @substituteId, @description, @sortOrder, @size, @filename, @OMDTime, @DateiName, @DownloadTime, @Beschreibung, @DateiEndung, @DateiNr)"
                    Using myCmd As New MySqlCommand(sSQL, conn)

                        ' AddWithValue infers each MySQL type from the .NET value, so sortOrder
                        ' and size go as integers and substituteId as a boolean. The same c_left
                        ' lengths as on the OLE DB path apply.
                        myCmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                        myCmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))

                        myCmd.Parameters.AddWithValue("@url", url)
                        myCmd.Parameters.AddWithValue("@urlThumbnail", urlThumbnail)
                        myCmd.Parameters.AddWithValue("@type", c_left(type, 50))
                        myCmd.Parameters.AddWithValue("@substituteId", substituteId)
                        myCmd.Parameters.AddWithValue("@description", c_left(description, 50))
                        myCmd.Parameters.AddWithValue("@sortOrder", sortOrder)
                        myCmd.Parameters.AddWithValue("@size", size)
                        myCmd.Parameters.AddWithValue("@filename", c_left(filename, 50))
                        CmdPars_AddDate(myCmd, "OMDTime", OMDTime)
                        myCmd.Parameters.AddWithValue("@DateiName", c_left(DateiName, 255))
                        CmdPars_AddDate(myCmd, "DownloadTime", DownloadTime)
                        myCmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        myCmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                        myCmd.Parameters.AddWithValue("@DateiNr", c_left(DateiNr, 50))

                        Try
                            conn.Open()
                            myCmd.ExecuteScalar()
                            conn.Close()
                            Flag = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Flag
    End Function

    ''' <summary>
    ''' Rewrites every column except GUID for the row whose GUID equals the current property. True
    ''' means the statement ran; when no row has that GUID, nothing changes and the result is still
    ''' True.
    ''' </summary>
    Function Update() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Update "
        Dim flag = False
        Try
            If dbSet.IsMySQL Then
                flag = UpdateMySQL()
            Else
                flag = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return flag
    End Function

    ''' <summary>
    ''' Public, unlike its MySQL twin, so it can be called directly, which skips the backend check
    ''' in Update.
    ''' </summary>
    Function UpdateAccess() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Update "
        Dim flag = False
        Try
            Using conn As OleDb.OleDbConnection = dbSet.getConnOleDB()
                If Not IsNothing(conn) Then
                    ' GUID is the last placeholder, in the WHERE clause, so its parameter is added
                    ' last. Adding it earlier would shift every value one column along.
                    Dim sSQL = "UPDATE " & TableName & " SET  [IdentNr] = ?, [url] = ?, [urlThumbnail] = ?, [type] = ?, [substituteId] = ?, [description] = ?, [sortOrder] = ?, [size] = ?, [filename] = ?, [OMDTime] = ?, [DateiName] = ?, [DownloadTime] = ?, [Beschreibung] = ?, [DateiEndung] = ?, [DateiNr] = ?  WHERE GUID = ?"
                    Using myCmd As New OleDb.OleDbCommand(sSQL, conn)

                        myCmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = c_left(IdentNr, 20)

                        myCmd.Parameters.Add("@url", OleDb.OleDbType.LongVarChar).Value = url
                        myCmd.Parameters.Add("@urlThumbnail", OleDb.OleDbType.LongVarChar).Value = urlThumbnail
                        myCmd.Parameters.Add("@type", OleDb.OleDbType.VarChar).Value = c_left(type, 50)
                        myCmd.Parameters.Add("@substituteId", OleDb.OleDbType.Boolean).Value = substituteId
                        myCmd.Parameters.Add("@description", OleDb.OleDbType.VarChar).Value = c_left(description, 50)
                        myCmd.Parameters.Add("@sortOrder", OleDb.OleDbType.Integer).Value = sortOrder
                        myCmd.Parameters.Add("@size", OleDb.OleDbType.Integer).Value = size
                        myCmd.Parameters.Add("@filename", OleDb.OleDbType.VarChar).Value = c_left(filename, 50)
                        CmdPars_AddDate(myCmd, "OMDTime", OMDTime)
                        myCmd.Parameters.Add("@DateiName", OleDb.OleDbType.VarChar).Value = c_left(DateiName, 255)
                        CmdPars_AddDate(myCmd, "DownloadTime", DownloadTime)
                        myCmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        myCmd.Parameters.Add("@DateiEndung", OleDb.OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                        myCmd.Parameters.Add("@DateiNr", OleDb.OleDbType.VarChar).Value = c_left(DateiNr, 50)
                        ' Unlike the SET values, the key is not passed through c_left; it must
                        ' match the stored GUID exactly.
                        myCmd.Parameters.Add("@GUID", OleDb.OleDbType.VarChar).Value = GUID

                        Try
                            conn.Open()
                            myCmd.ExecuteScalar()
                            conn.Close()
                            flag = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return flag
    End Function
    Private Function UpdateMySQL() As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.Update "
        Dim flag = False
        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim sSQL = "UPDATE " & TableName & " SET  `IdentNr`=@IdentNr, `url`=@url, `urlThumbnail`=@urlThumbnail, `type`=@type, `substituteId`=@substituteId, `description`=@description, `sortOrder`=@sortOrder, `size`=@size, `filename`=@filename, `OMDTime`=@OMDTime, `DateiName`=@DateiName, `DownloadTime`=@DownloadTime, `Beschreibung`=@Beschreibung, `DateiEndung`=@DateiEndung, `DateiNr`=@DateiNr  WHERE GUID = @GUID"
                    Using myCmd As New MySqlCommand(sSQL, conn)

                        myCmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))

                        myCmd.Parameters.AddWithValue("@url", url)
                        myCmd.Parameters.AddWithValue("@urlThumbnail", urlThumbnail)
                        myCmd.Parameters.AddWithValue("@type", c_left(type, 50))
                        myCmd.Parameters.AddWithValue("@substituteId", substituteId)
                        myCmd.Parameters.AddWithValue("@description", c_left(description, 50))
                        myCmd.Parameters.AddWithValue("@sortOrder", sortOrder)
                        myCmd.Parameters.AddWithValue("@size", size)
                        myCmd.Parameters.AddWithValue("@filename", c_left(filename, 50))
                        CmdPars_AddDate(myCmd, "OMDTime", OMDTime)
                        myCmd.Parameters.AddWithValue("@DateiName", c_left(DateiName, 255))
                        CmdPars_AddDate(myCmd, "DownloadTime", DownloadTime)
                        myCmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        myCmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                        myCmd.Parameters.AddWithValue("@DateiNr", c_left(DateiNr, 50))
                        myCmd.Parameters.AddWithValue("@GUID", GUID)

                        Try
                            conn.Open()
                            myCmd.ExecuteScalar()
                            conn.Close()
                            flag = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return flag
    End Function

    ''' <summary>
    ''' Deletes every row matching sFilter, which is raw SQL placed after WHERE. Unlike
    ''' ReadByFilter, asterisks are not converted to percent signs. An empty filter leaves the
    ''' statement ending in WHERE, so callers must always pass a condition, quoted as GuidFilter
    ''' does. True means no exception occurred, not that any row was removed.
    ''' </summary>
    Function DeleteByFilter(sFilter As String) As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.DeleteByFilter "
        Dim flag = False
        Try
            If dbSet.IsMySQL Then
                flag = DeleteByFilterMySQL(sFilter)
            Else
                flag = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return flag
    End Function
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.DeleteByFilterMySQL "
        Dim Flag = False
        Try
            Using conn As OleDb.OleDbConnection = dbSet.getConnOleDB()
                If Not IsNothing(conn) Then
                    Using myCmd As New OleDb.OleDbCommand("Delete from " & TableName & " where " & sFilter, conn)
                        Try
                            conn.Open()
                            ' The result is ignored, so the number of deleted rows is not reported
                            ' to the caller.
                            myCmd.ExecuteScalar()
                            conn.Close()
                            Flag = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Flag
    End Function
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim msgTag = "Function Tab_ArtikelOMDDocuments.DeleteByFilterAccess "
        Dim Flag = False
        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL()
                If Not IsNothing(conn) Then
                    Using myCmd As New MySqlCommand("Delete  from " & TableName & " where " & sFilter, conn)
                        Try
                            conn.Open()
                            ' Same as the OLE DB path: the count of removed rows is discarded, and
                            ' success only means the statement did not throw.
                            myCmd.ExecuteScalar()
                            conn.Close()
                            Flag = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Flag
    End Function

End Class
