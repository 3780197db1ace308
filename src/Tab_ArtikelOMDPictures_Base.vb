Option Compare Text

Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Base class for one row of the ArtikelOMDPictures table, held in public properties. It loads,
''' inserts, updates and deletes through either MySQL or OleDb (Access). The public methods check
''' dbSet.IsMySQL on each call and hand off to a private backend method. The two backend versions of
''' each operation build the same statement with different quoting and parameter styles.
''' </summary>
Public MustInherit Class Tab_ArtikelOMDPictures_Base
    ''' <summary>
    ''' Both constructors pass this to DB_Check_Init. VB runs property initializers before the rest
    ''' of the constructor body, so the call always receives "SET" here, whatever a derived class
    ''' assigns later.
    ''' </summary>
    Public Property DBGrp As String = "SET" ' Datenbank-Gruppe 
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE below, so changing it
    ''' redirects all reads and writes of the instance.
    ''' </summary>
    Public Property TableName As String = "ArtikelOMDPictures"

    ''' <summary>
    ''' Read state of the last load. Each backend read sets it True first and clears it only when a
    ''' row has been copied, and Read/ReadByFilter return Not NoMatch. A freshly built parameterless
    ''' instance reports False even though nothing was read.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    ''' <summary>
    ''' Row key. Update uses it only in its WHERE clause, and Insert sends it through c_left with
    ''' length 36.
    ''' </summary>
    Public Property GUID As String = ""
    Public Property IdentNr As String = ""
    Public Property url() As String = ""
    Public Property urlThumbnail() As String = ""
    Public Property type() As String = ""
    Public Property use() As String = ""
    Public Property substituteId() As Boolean = False
    Public Property description() As String = ""
    Public Property sortOrder() As Integer = 0
    Public Property size() As Integer = 0
    Public Property filename() As String = ""
    ''' <summary>
    ''' Has no initializer, so it holds the default Date value until a read or a caller sets it.
    ''' Both write paths pass it to CmdPars_AddDate rather than adding it directly.
    ''' </summary>
    Public Property OMDTime() As Date
    Public Property BildID() As Integer = 0
    Public Property DownloadTime() As Date
    Public Property Beschreibung() As String = ""
    Public Property DateiEndung() As String = ""

    ''' <summary>
    ''' Only prepares the database group. All properties keep their defaults, so a caller fills them
    ''' and then calls Insert, or calls Read later.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Loads the row whose GUID equals _GUID. ReadByFilter catches its own errors, so this Catch
    ''' mainly covers DB_Check_Init. In that case it forces NoMatch True so callers can test for a
    ''' failed construction.
    ''' </summary>
    Public Sub New(ByVal _GUID As String)
        Dim myTag As String = "Sub Tab_ArtikelOMDPictures.new "
        Try
            DB_Check_Init(DBGrp)
            GUID = _GUID
            ' Single quotes are doubled to keep the literal intact. For example, a'b becomes GUID
            ' = 'a''b'. ReadByFilter later turns any * in the value into %.
            Dim sFilter As String = "GUID = '" & Replace(GUID, "'", "''") & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception
            NoMatch = True
            msgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets GUID before reading. If no row matches, GUID keeps the requested value while every
    ''' other property keeps whatever it held before, so the return value must be checked before the
    ''' data is used.
    ''' </summary>
    Public Function Read(ByVal _GUID As String) As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Read "
        Try
            GUID = _GUID
            Dim sFilter As String = "GUID = '" & Replace(GUID, "'", "''") & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception
            msgError(ex)
        End Try
        ' True only when ReadByFilter copied a row into the properties.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' sFilter and sOrderBy are inserted verbatim as SQL WHERE and ORDER BY fragments, so callers
    ''' must quote and escape literal values themselves, as Read does. Only the first returned row
    ''' is loaded, and the result is reported through NoMatch.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.ReadByFilter " & sFilter
        Try
            If dbSet.IsMySQL Then
                ' Call discards the backend's Boolean; the outcome is taken from NoMatch on the
                ' next line instead.
                Call ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                Call ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' OleDb version of the single-row load. It is kept field-for-field identical to
    ''' ReadByFilterMySQL, so a column added to one must be added to the other.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.ReadByFilterAccess " & sFilter

        Try
            ' Set before anything can fail or return early, so a missing connection, a SQL error
            ' or an empty result all report "no match".
            NoMatch = True

            Dim myConnection As OleDbConnection = dbSet.getConnOleDB
            ' Without a connection it returns before any property is touched.
            If IsNothing(myConnection) Then Return False
            ' Using disposes the connection at the end even when the inner Catch skips the Close
            ' call.
            Using (myConnection)


                Dim mySQL As String = "SELECT * FROM " & TableName
                ' Len returns 0 for an empty or Nothing filter, which converts to False. With no
                ' filter the SELECT covers the whole table and the first row it returns is loaded.
                If Len(sFilter) Then
                    ' Applies to the entire fragment, including quoted literals. For example,
                    ' IdentNr LIKE 'AB*' becomes IdentNr LIKE 'AB%'.
                    sFilter = Replace(sFilter, "*", "%")
                    mySQL = mySQL & " WHERE " & sFilter
                End If

                ' Because the loop stops after one row, the ORDER BY decides which row is loaded.
                ' For example, "sortOrder" picks the row with the lowest sortOrder.
                If Len(sOrderBy) Then
                    mySQL = mySQL & " ORDER BY " & sOrderBy
                End If

                Using cmd As OleDbCommand = New OleDbCommand(mySQL, myConnection)
                    Try
                        myConnection.Open()
                        Dim dr As OleDbDataReader = cmd.ExecuteReader
                        ' Do While combined with the Exit Do below copies at most one row. Any
                        ' further rows from the filter are ignored.
                        Do While dr.Read
                            ' The column names passed to the Col_ helpers must match the table's
                            ' column names exactly, and each helper's type must match the property
                            ' it fills.
                            GUID = Col_Str(dr, "GUID")
                            IdentNr = Col_Str(dr, "IdentNr")
                            url = Col_Str(dr, "url")
                            urlThumbnail = Col_Str(dr, "urlThumbnail")
                            type = Col_Str(dr, "type")
                            use = Col_Str(dr, "use")
                            substituteId = Col_bool(dr, "substituteId")
                            description = Col_Str(dr, "description")
                            sortOrder = Col_int(dr, "sortOrder")
                            size = Col_int(dr, "size")
                            filename = Col_Str(dr, "filename")
                            OMDTime = Col_date(dr, "OMDTime")
                            BildID = Col_int(dr, "BildID")
                            DownloadTime = Col_date(dr, "DownloadTime")
                            Beschreibung = Col_Str(dr, "Beschreibung")
                            DateiEndung = Col_Str(dr, "DateiEndung")
                            ' Cleared only after every column has been assigned. If a helper
                            ' throws partway through, NoMatch stays True, but the properties
                            ' assigned before the failure already hold the new row's values.
                            NoMatch = False
                            Exit Do
                        Loop
                        myConnection.Close()
                    Catch ex As Exception
                        msgError(ex)
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MySQL version of the single-row load, with the same SQL building, wildcard translation and
    ''' one-row column mapping as the OleDb version.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Read "

        Try
            NoMatch = True

            Dim myConnection As MySqlConnection = dbSet.getConnMySQL
            If IsNothing(myConnection) Then Return False
            Using (myConnection)


                ' The SQL is built exactly as in ReadByFilterAccess: an optional WHERE with *
                ' turned into %, then an optional ORDER BY.
                Dim mySQL As String = "SELECT * FROM " & TableName
                If Len(sFilter) Then
                    sFilter = Replace(sFilter, "*", "%")
                    mySQL = mySQL & " WHERE " & sFilter
                End If

                If Len(sOrderBy) Then
                    mySQL = mySQL & " ORDER BY " & sOrderBy
                End If

                Using cmd As MySqlCommand = New MySqlCommand(mySQL, myConnection)
                    Try
                        myConnection.Open()
                        Dim dr As MySqlDataReader = cmd.ExecuteReader
                        ' Stops after the first row, so sOrderBy again decides which record is
                        ' loaded.
                        Do While dr.Read
                            GUID = Col_Str(dr, "GUID")
                            IdentNr = Col_Str(dr, "IdentNr")
                            url = Col_Str(dr, "url")
                            urlThumbnail = Col_Str(dr, "urlThumbnail")
                            type = Col_Str(dr, "type")
                            use = Col_Str(dr, "use")
                            substituteId = Col_bool(dr, "substituteId")
                            description = Col_Str(dr, "description")
                            sortOrder = Col_int(dr, "sortOrder")
                            size = Col_int(dr, "size")
                            filename = Col_Str(dr, "filename")
                            OMDTime = Col_date(dr, "OMDTime")
                            BildID = Col_int(dr, "BildID")
                            DownloadTime = Col_date(dr, "DownloadTime")
                            Beschreibung = Col_Str(dr, "Beschreibung")
                            DateiEndung = Col_Str(dr, "DateiEndung")
                            NoMatch = False
                            Exit Do
                        Loop
                        myConnection.Close()
                    Catch ex As Exception
                        msgError(ex)
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Writes the current property values as a new row. It returns True only when the backend
    ''' statement ran without an exception.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Insert "
        Dim ret As Boolean = False
        Try
            If dbSet.IsMySQL Then
                ret = InsertMySQL()
            Else
                ret = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' OleDb binds ? placeholders by position, not by the parameter names given to Add. The sixteen
    ''' parameters must therefore be added in exactly the order of the column list below.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.InsertAccess "
        Dim ret As Boolean = False
        Try
            Dim myConnection As OleDbConnection = dbSet.getConnOleDB
            If IsNothing(myConnection) Then Return False
            Using (myConnection)

                ' Square brackets quote every column name for Access, which covers names such as
                ' use, type and size.
                Dim mySQL As String = "INSERT INTO " & TableName &
                                      " ([GUID], [IdentNr], [url], [urlThumbnail], [type], [use], [substituteId], [description], [sortOrder], [size], [filename], [OMDTime], [BildID], [DownloadTime], [Beschreibung], [DateiEndung])" _
                                      & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                Using cmd As OleDbCommand = New OleDbCommand(mySQL, myConnection)

                    ' Most string values pass through c_left with a per-column length: 36 for
                    ' GUID, 20 for IdentNr, 50 for type, use, description and filename, and 10 for
                    ' DateiEndung. url, urlThumbnail and Beschreibung are sent as LongVarChar
                    ' without c_left.
                    cmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = c_left(GUID, 36)
                    cmd.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(IdentNr, 20)
                    cmd.Parameters.Add("@url", OleDbType.LongVarChar).Value = url
                    cmd.Parameters.Add("@urlThumbnail", OleDbType.LongVarChar).Value = urlThumbnail
                    cmd.Parameters.Add("@type", OleDbType.VarChar).Value = c_left(type, 50)
                    cmd.Parameters.Add("@use", OleDbType.VarChar).Value = c_left(use, 50)
                    cmd.Parameters.Add("@substituteId", OleDbType.Boolean).Value = substituteId
                    cmd.Parameters.Add("@description", OleDbType.VarChar).Value = c_left(description, 50)
                    cmd.Parameters.Add("@sortOrder", OleDbType.Integer).Value = sortOrder
                    cmd.Parameters.Add("@size", OleDbType.Integer).Value = size
                    cmd.Parameters.Add("@filename", OleDbType.VarChar).Value = c_left(filename, 50)
                    ' CmdPars_AddDate adds its parameter at this point in the collection, so in
                    ' the positional OleDb list it must stay between filename and BildID.
                    CmdPars_AddDate(cmd, "OMDTime", OMDTime)
                    cmd.Parameters.Add("@BildID", OleDbType.Integer).Value = BildID
                    CmdPars_AddDate(cmd, "DownloadTime", DownloadTime)
                    cmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung
                    cmd.Parameters.Add("@DateiEndung", OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                    Try
                        myConnection.Open()
                        ' ExecuteScalar runs the statement and its result is ignored. Success is
                        ' judged only by the absence of an exception.
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ' Set only after Open, execution and Close have all succeeded.
                        ret = True
                    Catch ex As Exception
                        ' 0 is ConnectionState.Closed. The connection is closed here only if Open
                        ' had succeeded before the failure.
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' The MySQL provider binds @ parameters by name, so the names in the VALUES list must match
    ''' those given to AddWithValue. AddWithValue infers each type from the .NET value instead of
    ''' naming a provider type.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.InsertMySQL "
        Dim ret As Boolean = False
        Try
            Dim myConnection As MySqlConnection = dbSet.getConnMySQL
            If IsNothing(myConnection) Then Return False
            Using (myConnection)

                ' Backticks quote the column names for MySQL, just as brackets do for Access.
                Dim mySQL As String = "INSERT INTO " & TableName &
                                      " (`GUID`, `IdentNr`, `url`, `urlThumbnail`, `type`, `use`, `substituteId`, `description`, `sortOrder`, `size`, `filename`, `OMDTime`, `BildID`, `DownloadTime`, `Beschreibung`, `DateiEndung`)" _
                                      & " VALUES (@GUID, @IdentNr, @url, @urlThumbnail, @type, @use, @substituteId, @description, @sortOrder, @size, @filename, @OMDTime, @BildID, @DownloadTime, @Beschreibung, @DateiEndung)"

                Using cmd As MySqlCommand = New MySqlCommand(mySQL, myConnection)

                    ' Applies the same c_left lengths as InsertAccess, so both backends store
                    ' identical values.
                    cmd.Parameters.AddWithValue("@GUID", c_left(GUID, 36))
                    cmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))
                    cmd.Parameters.AddWithValue("@url", url)
                    cmd.Parameters.AddWithValue("@urlThumbnail", urlThumbnail)
                    cmd.Parameters.AddWithValue("@type", c_left(type, 50))
                    cmd.Parameters.AddWithValue("@use", c_left(use, 50))
                    cmd.Parameters.AddWithValue("@substituteId", substituteId)
                    cmd.Parameters.AddWithValue("@description", c_left(description, 50))
                    cmd.Parameters.AddWithValue("@sortOrder", sortOrder)
                    cmd.Parameters.AddWithValue("@size", size)
                    cmd.Parameters.AddWithValue("@filename", c_left(filename, 50))
                    CmdPars_AddDate(cmd, "OMDTime", OMDTime)
                    cmd.Parameters.AddWithValue("@BildID", BildID)
                    CmdPars_AddDate(cmd, "DownloadTime", DownloadTime)
                    cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                    cmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                    Try
                        myConnection.Open()
                        ' As on the Access path, the statement's result is ignored, and success
                        ' means no exception was thrown.
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ret = True
                    Catch ex As Exception
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Writes every property except GUID to the row whose GUID matches, so the key itself cannot be
    ''' changed through Update.
    ''' </summary>
    Public Function Update() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Update "
        Dim ret As Boolean = False
        Try
            If dbSet.IsMySQL Then
                ret = UpdateMySQL()
            Else
                ret = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Unlike the other backend methods this one is Public, so it can be called directly and will
    ''' use OleDb regardless of dbSet.IsMySQL.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Update "
        Dim ret As Boolean = False
        Try
            Dim myConnection As OleDbConnection = dbSet.getConnOleDB
            If IsNothing(myConnection) Then Return False
            Using (myConnection)

                ' If no row has this GUID, nothing changes, yet the method still returns True,
                ' because only exceptions count as failure.
                Dim mySQL As String = "UPDATE " & TableName & " SET " & _
                                       " [IdentNr] = ?, [url] = ?, [urlThumbnail] = ?, [type] = ?, [use] = ?, [substituteId] = ?, [description] = ?, [sortOrder] = ?, [size] = ?, [filename] = ?, [OMDTime] = ?, [BildID] = ?, [DownloadTime] = ?, [Beschreibung] = ?, [DateiEndung] = ? " & _
                                       " WHERE GUID = ?"
                ' The parameters are added in SET order and GUID comes last, matching the
                ' positional ? placeholders, including the one in the WHERE clause.
                Using cmd As OleDbCommand = New OleDbCommand(mySQL, myConnection)

                    cmd.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(IdentNr, 20)
                    cmd.Parameters.Add("@url", OleDbType.LongVarChar).Value = url
                    cmd.Parameters.Add("@urlThumbnail", OleDbType.LongVarChar).Value = urlThumbnail
                    cmd.Parameters.Add("@type", OleDbType.VarChar).Value = c_left(type, 50)
                    cmd.Parameters.Add("@use", OleDbType.VarChar).Value = c_left(use, 50)
                    cmd.Parameters.Add("@substituteId", OleDbType.Boolean).Value = substituteId
                    cmd.Parameters.Add("@description", OleDbType.VarChar).Value = c_left(description, 50)
                    cmd.Parameters.Add("@sortOrder", OleDbType.Integer).Value = sortOrder
                    cmd.Parameters.Add("@size", OleDbType.Integer).Value = size
                    cmd.Parameters.Add("@filename", OleDbType.VarChar).Value = c_left(filename, 50)
                    CmdPars_AddDate(cmd, "OMDTime", OMDTime)
                    cmd.Parameters.Add("@BildID", OleDbType.Integer).Value = BildID
                    CmdPars_AddDate(cmd, "DownloadTime", DownloadTime)
                    cmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung
                    cmd.Parameters.Add("@DateiEndung", OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                    ' If turns a Nothing GUID into an empty string. Unlike Insert, GUID is not
                    ' passed through c_left here.
                    cmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = If(GUID, "")

                    Try
                        myConnection.Open()
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ret = True
                    Catch ex As Exception
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' MySQL version of Update, with named parameters, the same c_left lengths and the same
    ''' GUID-only WHERE clause.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.Update "
        Dim ret As Boolean = False
        Try
            Dim myConnection As MySqlConnection = dbSet.getConnMySQL
            If IsNothing(myConnection) Then Return False
            Using (myConnection)

                Dim mySQL As String = "UPDATE " & TableName & " SET " & _
                                       " `IdentNr`=@IdentNr, `url`=@url, `urlThumbnail`=@urlThumbnail, `type`=@type, `use`=@use, `substituteId`=@substituteId, `description`=@description, `sortOrder`=@sortOrder, `size`=@size, `filename`=@filename, `OMDTime`=@OMDTime, `BildID`=@BildID, `DownloadTime`=@DownloadTime, `Beschreibung`=@Beschreibung, `DateiEndung`=@DateiEndung " & _
                                       " WHERE GUID = @GUID"
                Using cmd As MySqlCommand = New MySqlCommand(mySQL, myConnection)

                    cmd.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))
                    cmd.Parameters.AddWithValue("@url", url)
                    cmd.Parameters.AddWithValue("@urlThumbnail", urlThumbnail)
                    cmd.Parameters.AddWithValue("@type", c_left(type, 50))
                    cmd.Parameters.AddWithValue("@use", c_left(use, 50))
                    cmd.Parameters.AddWithValue("@substituteId", substituteId)
                    cmd.Parameters.AddWithValue("@description", c_left(description, 50))
                    cmd.Parameters.AddWithValue("@sortOrder", sortOrder)
                    cmd.Parameters.AddWithValue("@size", size)
                    cmd.Parameters.AddWithValue("@filename", c_left(filename, 50))
                    CmdPars_AddDate(cmd, "OMDTime", OMDTime)
                    cmd.Parameters.AddWithValue("@BildID", BildID)
                    CmdPars_AddDate(cmd, "DownloadTime", DownloadTime)
                    cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                    cmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                    ' If(GUID, "") turns a Nothing GUID into an empty string. Because the
                    ' parameters are named, GUID's position in this list does not matter.
                    cmd.Parameters.AddWithValue("@GUID", If(GUID, ""))

                    Try
                        myConnection.Open()
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ret = True
                    Catch ex As Exception
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Deletes every row matched by sFilter, a raw SQL WHERE fragment used as given, without the *
    ''' to % translation done by reads. An empty filter leaves a bare "where", so the statement
    ''' fails, the error goes to msgError, and the method returns False.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.DeleteByFilter "
        Dim ret As Boolean = False
        Try
            If dbSet.IsMySQL Then
                ret = DeleteByFilterMySQL(sFilter)
            Else
                ret = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' OleDb delete. The filter is appended verbatim after "where", so any quoting of values is the
    ''' caller's job.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.DeleteByFilterMySQL "
        Dim ret As Boolean = False
        Try
            Dim myConnection As OleDbConnection = dbSet.getConnOleDB
            If IsNothing(myConnection) Then Return False
            Using (myConnection)
                Dim mySQL As String = "Delete from " & TableName & " where " & sFilter
                Using cmd As OleDbCommand = New OleDbCommand(mySQL, myConnection)

                    Try
                        myConnection.Open()
                        ' The number of deleted rows is not checked, so a filter that matches
                        ' nothing still returns True.
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ret = True
                    Catch ex As Exception
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' MySQL delete, built the same way as the Access version apart from the connection and command
    ''' types.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim myTag As String = "Function Tab_ArtikelOMDPictures.DeleteByFilterAccess "
        Dim ret As Boolean = False
        Try
            Dim myConnection As MySqlConnection = dbSet.getConnMySQL
            If IsNothing(myConnection) Then Return False
            Using (myConnection)
                Dim mySQL As String = "Delete  from " & TableName & " where " & sFilter
                Using cmd As MySqlCommand = New MySqlCommand(mySQL, myConnection)

                    Try
                        myConnection.Open()
                        ' As in the Access version, a filter that deletes no rows still leads to a
                        ' True result.
                        cmd.ExecuteScalar()
                        myConnection.Close()
                        ret = True
                    Catch ex As Exception
                        If myConnection.State <> 0 Then
                            myConnection.Close()
                        End If
                        msgError(ex)
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

End Class
