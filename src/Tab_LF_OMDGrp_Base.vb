' Maps one row of the LF_OMDGrp table onto public properties and moves it to and from either an
' Access database through OleDb or a MySQL database, chosen on each call by dbAdressen.IsMySQL.
' The public Read, ReadByFilter, Insert, Update and DeleteByFilter methods dispatch to a
' backend-specific twin. That twin builds the SQL from TableName, opens the connection it gets
' from dbAdressen, runs one statement and closes it. Reads copy the first matching row into the
' properties and set NoMatch. Writes send the current property values, so a caller loads or fills
' the properties first and then calls Insert or Update. Every method catches its exceptions and
' passes them to msgError, reporting failure through False or NoMatch instead of throwing.
Option Compare Text

Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Being MustInherit, it is only created through a derived class; the read and write methods all
''' work on the inherited property values, which act as the state shared between a read and a later
''' write.
''' </summary>
Public MustInherit Class Tab_LF_OMDGrp_Base

    ''' <summary>
    ''' Passed to DB_Check_Init by both constructors; its initializer runs before the constructor
    ''' body, so the call sees "ADRESSEN", and a value set in a derived constructor body arrives
    ''' only after DB_Check_Init has already run.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Every SELECT, INSERT, UPDATE and DELETE string is built by concatenating this name, so it
    ''' goes into the SQL text unquoted and unchanged.
    ''' </summary>
    Public Property TableName As String = "LF_OMDGrp"

    ''' <summary>
    ''' Set to True at the start of each backend read and back to False only after a row has been
    ''' copied into the properties; the keyed constructor also sets it on an exception, and Read and
    ''' ReadByFilter return its negation.
    ''' </summary>
    Public Property NoMatch As Boolean = False 'Kein Datensatz gefunden

    ''' <summary>
    ''' Key of the row: Read builds its equality filter from it and both updates put it in the WHERE
    ''' clause, so Update can change every other column but never this one.
    ''' </summary>
    Public Property LFGrp As String = ""
    ''' <summary>
    ''' These properties mirror the columns of the same names; the reads fill them through Col_Str
    ''' and Col_bool and the writes send them back as parameters, while a read that finds no row
    ''' leaves them with the values they held before.
    ''' </summary>
    Public Property ClientID As String = ""
    Public Property ClientSecret As String = ""
    Public Property OMD_UrlToken As String = ""
    Public Property OMD_Url As String = ""
    Public Property IDS_Version As String = ""
    Public Property IDS_WKS_Support As Boolean = False
    Public Property IDS_WKE_Support As Boolean = False
    Public Property IDS_AS_Support As Boolean = False
    Public Property IDS_HLS_Support As Boolean = False
    Public Property IDS_URL As String = ""
    Public Property IDS_EigeneAnmeldung As Boolean = False
    Public Property OMD_Grant_type As String = ""
    Public Property OMD_scope As String = ""
    Public Property OMD_NoCustomerId As Boolean = False
    Public Property OMD_BildDownload2 As Boolean = False
    Public Property OMD_DokDownload2 As Boolean = False
    Public Property LfText As String = ""
    Public Property OMD_TokenUserAddKundenNr As Boolean = False


#Region "Connections"
    ''' <summary>
    ''' Only prepares the database group: the properties keep their initial values and NoMatch stays
    ''' False until a read runs, and an exception from DB_Check_Init is not caught here.
    ''' </summary>
    Public Sub New()

        DB_Check_Init(DBGrp)

    End Sub

    ''' <summary>
    ''' Loads the row whose LFGrp equals the given key, so right after construction NoMatch tells
    ''' whether that row exists; the key is stored before the read, so on no match LFGrp still holds
    ''' the requested value.
    ''' </summary>
    Public Sub New(_LFGrp As String)
        Const strFn As String = "Sub Tab_LF_OMDGrp.new "
        Try

            DB_Check_Init(DBGrp)


            LFGrp = _LFGrp

            ' Single quotes are doubled so the key can sit inside a quoted SQL literal, for
            ' example the key AB'C becomes the filter LFGrp = 'AB''C'.
            Dim Filter As String = "LFGrp = '" & Replace(LFGrp, "'", "''") & "'"
            ReadByFilter(Filter)

        Catch ex As Exception
            ' ReadByFilter catches its own errors, so this handler covers DB_Check_Init and the
            ' filter building; setting NoMatch keeps a half-built object from looking like a
            ' loaded row.
            NoMatch = True
            msgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Same lookup as the keyed constructor for an object that already exists, returning True when
    ''' a row was found; LFGrp is overwritten with the requested key even when nothing is found.
    ''' </summary>
    Public Function Read(_LFGrp As String) As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Read "

        Try

            LFGrp = _LFGrp
            Dim Filter As String = "LFGrp = '" & Replace(LFGrp, "'", "''") & "'"
            ReadByFilter(Filter)

        Catch ex As Exception
            msgError(ex)
        End Try

        ' The backend read sets NoMatch to True before touching the database, so any failure
        ' inside it makes this return False.
        Return Not NoMatch
    End Function


#End Region




#Region "Read"
    ''' <summary>
    ''' Runs a SELECT with the given WHERE text and optional ORDER BY text and loads the first row
    ''' returned; the backend functions' own return values are ignored here, and the outcome comes
    ''' back through NoMatch.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim strFn As String = "Function Tab_LF_OMDGrp.ReadByFilter " & sFilter

        Try
            ' IsMySQL is checked on every call, so the same object follows a backend switch made
            ' between calls.
            If dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try

        Return Not NoMatch
    End Function

    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim strFn As String = "Function Tab_LF_OMDGrp.ReadByFilterAccess " & sFilter

        Try
            ' Reset before anything else, so a missing connection or a failing query leaves
            ' NoMatch True and the call reports no match.
            NoMatch = True
            Dim conn As OleDbConnection = dbAdressen.getConnOleDB

            ' Exit Try jumps past the Using block, so no query runs and the function returns
            ' False.
            If IsNothing(conn) Then Exit Try

            ' The Using disposes this connection when the block ends, so dbAdressen must hand out
            ' one this method may own; it must also arrive closed, because Open on an already open
            ' OleDbConnection throws.
            Using conn

                Dim strSQL As String = "SELECT * FROM " & TableName
                ' Len of an empty or Nothing filter is 0, which converts to False, so no WHERE
                ' clause is added and the first row of the whole table is loaded.
                If Len(sFilter) Then

                    ' Lets callers write LIKE patterns with a star, for example LFGrp LIKE 'AB*'
                    ' is sent as LFGrp LIKE 'AB%'; every star in the text is replaced, including
                    ' one inside a quoted value.
                    sFilter = Replace(sFilter, "*", "%") 'Stern ' * ' durch ' % ' ersetzen
                    strSQL += " WHERE " & sFilter
                End If

                ' sOrderBy decides which row comes first and therefore which one is loaded when
                ' the filter matches several.
                If Len(sOrderBy) Then strSQL += " ORDER BY " & sOrderBy

                Using cmd As New OleDbCommand(strSQL, conn)

                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = cmd.ExecuteReader
                        ' The Exit While below stops after the first row, so at most one record is
                        ' copied even if several match.
                        While dr.Read

                            LFGrp = Col_Str(dr, "LFGrp")
                            ClientID = Col_Str(dr, "ClientID")
                            ClientSecret = Col_Str(dr, "ClientSecret")
                            OMD_UrlToken = Col_Str(dr, "OMD_UrlToken")
                            OMD_Url = Col_Str(dr, "OMD_Url")
                            IDS_Version = Col_Str(dr, "IDS_Version")
                            IDS_WKS_Support = Col_bool(dr, "IDS_WKS_Support")
                            IDS_WKE_Support = Col_bool(dr, "IDS_WKE_Support")
                            IDS_AS_Support = Col_bool(dr, "IDS_AS_Support")
                            IDS_HLS_Support = Col_bool(dr, "IDS_HLS_Support")
                            IDS_URL = Col_Str(dr, "IDS_URL")
                            IDS_EigeneAnmeldung = Col_bool(dr, "IDS_EigeneAnmeldung")
                            OMD_Grant_type = Col_Str(dr, "OMD_Grant_type")
                            OMD_scope = Col_Str(dr, "OMD_scope")
                            OMD_NoCustomerId = Col_bool(dr, "OMD_NoCustomerId")
                            OMD_BildDownload2 = Col_bool(dr, "OMD_BildDownload2")
                            OMD_DokDownload2 = Col_bool(dr, "OMD_DokDownload2")
                            LfText = Col_Str(dr, "LfText")
                            OMD_TokenUserAddKundenNr = Col_bool(dr, "OMD_TokenUserAddKundenNr")

                            ' Cleared only after every property is set, so an exception inside
                            ' Col_Str or Col_bool leaves NoMatch True even though some properties
                            ' may already hold values from the new row.
                            NoMatch = False
                            Exit While
                        End While
                        ' Closed here on success; on an exception the Using blocks still dispose
                        ' the command and the connection.
                        conn.Close()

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
    ''' Same steps as ReadByFilterAccess with MySqlConnection, MySqlCommand and MySqlDataReader; the
    ''' SQL is built the same way, so the caller's filter and order text must be valid MySQL when
    ''' that backend is active.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Read "

        Try
            NoMatch = True

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL

            If IsNothing(conn) Then Exit Try

            Using conn

                Dim strSQL As String = "SELECT * FROM " & TableName
                If Len(sFilter) Then

                    sFilter = Replace(sFilter, "*", "%") 'Stern ' * ' durch ' % ' ersetzen
                    strSQL += " WHERE " & sFilter
                End If

                If Len(sOrderBy) Then strSQL += " ORDER BY " & sOrderBy

                Using cmd As New MySqlCommand(strSQL, conn)

                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = cmd.ExecuteReader
                        While dr.Read

                            LFGrp = Col_Str(dr, "LFGrp")
                            ClientID = Col_Str(dr, "ClientID")
                            ClientSecret = Col_Str(dr, "ClientSecret")
                            OMD_UrlToken = Col_Str(dr, "OMD_UrlToken")
                            OMD_Url = Col_Str(dr, "OMD_Url")
                            IDS_Version = Col_Str(dr, "IDS_Version")
                            IDS_WKS_Support = Col_bool(dr, "IDS_WKS_Support")
                            IDS_WKE_Support = Col_bool(dr, "IDS_WKE_Support")
                            IDS_AS_Support = Col_bool(dr, "IDS_AS_Support")
                            IDS_HLS_Support = Col_bool(dr, "IDS_HLS_Support")
                            IDS_URL = Col_Str(dr, "IDS_URL")
                            IDS_EigeneAnmeldung = Col_bool(dr, "IDS_EigeneAnmeldung")
                            OMD_Grant_type = Col_Str(dr, "OMD_Grant_type")
                            OMD_scope = Col_Str(dr, "OMD_scope")
                            OMD_NoCustomerId = Col_bool(dr, "OMD_NoCustomerId")
                            OMD_BildDownload2 = Col_bool(dr, "OMD_BildDownload2")
                            OMD_DokDownload2 = Col_bool(dr, "OMD_DokDownload2")

                            LfText = Col_Str(dr, "LfText")
                            OMD_TokenUserAddKundenNr = Col_bool(dr, "OMD_TokenUserAddKundenNr")

                            ' As in the Access read, only the first row counts and NoMatch is
                            ' cleared after all properties are set.
                            NoMatch = False
                            Exit While
                        End While
                        conn.Close()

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
#End Region


#Region "Write"
    ''' <summary>
    ''' Adds a new row from the current property values and returns True only when the backend
    ''' insert ran without an exception; if the database rejects a duplicate LFGrp, the error goes
    ''' to msgError and False is returned.
    ''' </summary>
    Public Function Insert() As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Insert "
        Dim Retval As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                Retval = InsertMySQL()
            Else
                Retval = InsertAccess()
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Retval
    End Function

    Private Function InsertAccess() As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.InsertAccess "
        Dim Retval As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB

            If IsNothing(conn) Then
                Exit Try
            End If

            Using conn

                ' OleDb binds ? placeholders by position, not by the @ names, so the
                ' Parameters.Add calls below must stay in the same order as this column list.
                Dim sqlCmd As String = "INSERT INTO " & TableName & " ([LFGrp], [ClientID], [ClientSecret], [OMD_UrlToken], [OMD_Url], [IDS_Version], [IDS_WKS_Support], [IDS_WKE_Support], [IDS_AS_Support], [IDS_HLS_Support], [IDS_URL], [IDS_EigeneAnmeldung], [OMD_Grant_type], [OMD_scope], [OMD_NoCustomerId], [OMD_BildDownload2], [OMD_DokDownload2], [LfText], [OMD_TokenUserAddKundenNr]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                Using cmd As New OleDbCommand(sqlCmd, conn)
                    ' Only four text values pass through c_left, with limits 50, 10, 255 and 50;
                    ' the LongVarChar values are sent whole.
                    cmd.Parameters.Add("@LFGrp", OleDbType.VarChar).Value = c_left(LFGrp, 50)
                    cmd.Parameters.Add("@ClientID", OleDbType.LongVarChar).Value = ClientID
                    cmd.Parameters.Add("@ClientSecret", OleDbType.LongVarChar).Value = ClientSecret
                    cmd.Parameters.Add("@OMD_UrlToken", OleDbType.LongVarChar).Value = OMD_UrlToken
                    cmd.Parameters.Add("@OMD_Url", OleDbType.LongVarChar).Value = OMD_Url
                    cmd.Parameters.Add("@IDS_Version", OleDbType.VarChar).Value = c_left(IDS_Version, 10)
                    cmd.Parameters.Add("@IDS_WKS_Support", OleDbType.Boolean).Value = IDS_WKS_Support
                    cmd.Parameters.Add("@IDS_WKE_Support", OleDbType.Boolean).Value = IDS_WKE_Support
                    cmd.Parameters.Add("@IDS_AS_Support", OleDbType.Boolean).Value = IDS_AS_Support
                    cmd.Parameters.Add("@IDS_HLS_Support", OleDbType.Boolean).Value = IDS_HLS_Support
                    cmd.Parameters.Add("@IDS_URL", OleDbType.LongVarChar).Value = IDS_URL
                    cmd.Parameters.Add("@IDS_EigeneAnmeldung", OleDbType.Boolean).Value = IDS_EigeneAnmeldung
                    cmd.Parameters.Add("@OMD_Grant_type", OleDbType.VarChar).Value = c_left(OMD_Grant_type, 255)
                    cmd.Parameters.Add("@OMD_scope", OleDbType.LongVarChar).Value = OMD_scope
                    cmd.Parameters.Add("@OMD_NoCustomerId", OleDbType.Boolean).Value = OMD_NoCustomerId
                    cmd.Parameters.Add("@OMD_BildDownload2", OleDbType.Boolean).Value = OMD_BildDownload2
                    cmd.Parameters.Add("@OMD_DokDownload2", OleDbType.Boolean).Value = OMD_DokDownload2
                    cmd.Parameters.Add("@LfText", OleDbType.VarChar).Value = c_left(LfText, 50)
                    cmd.Parameters.Add("@OMD_TokenUserAddKundenNr", OleDbType.Boolean).Value = OMD_TokenUserAddKundenNr
                    Try
                        conn.Open()
                        ' ExecuteScalar here just runs a statement that returns no rows; Retval
                        ' becomes True when it finishes without an exception, whatever the row
                        ' count.
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception
                        ' ConnectionState converts to a Boolean: Closed is 0 and gives False,
                        ' while Open (1) or any other non-zero state gives True, so Close is
                        ' called only when the connection is not already closed.
                        If (conn.State) Then conn.Close()
                        msgError(ex)
                    End Try
                End Using
            End Using 'ClsDb.ConnDb

        Catch ex As Exception
            msgError(ex)
        End Try

        Return Retval

    End Function


    ''' <summary>
    ''' Named @ placeholders bind by name in MySqlCommand, so the AddWithValue calls need not follow
    ''' the column order; AddWithValue takes each parameter type from the .NET value, so the Boolean
    ''' properties go out as Boolean parameters.
    ''' </summary>
    Private Function InsertMySQL() As Boolean

        Const strFn As String = "Function Tab_LF_OMDGrp.InsertMySQL "
        Dim Retval As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL

            If IsNothing(conn) Then
                Exit Try
            End If

            Using conn
                Dim sqlCmd As String = "INSERT INTO " & TableName & " (`LFGrp`, `ClientID`, `ClientSecret`, `OMD_UrlToken`, `OMD_Url`, `IDS_Version`, `IDS_WKS_Support`, `IDS_WKE_Support`, `IDS_AS_Support`, `IDS_HLS_Support`, `IDS_URL`, `IDS_EigeneAnmeldung`, `OMD_Grant_type`, `OMD_scope`, `OMD_NoCustomerId`, `OMD_BildDownload2`, `OMD_DokDownload2`, `LfText`, `OMD_TokenUserAddKundenNr`) VALUES (@LFGrp, @ClientID, @ClientSecret, @OMD_UrlToken, @OMD_Url, @IDS_Version, @IDS_WKS_Support, @IDS_WKE_Support, @IDS_AS_Support, @IDS_HLS_Support, @IDS_URL, @IDS_EigeneAnmeldung, @OMD_Grant_type, @OMD_scope, @OMD_NoCustomerId, @OMD_BildDownload2, @OMD_DokDownload2, @LfText, @OMD_TokenUserAddKundenNr)"
                Using cmd As New MySqlCommand(sqlCmd, conn)

                    ' The same four c_left limits as InsertAccess keep both backends storing the
                    ' same values.
                    cmd.Parameters.AddWithValue("@LFGrp", c_left(LFGrp, 50))
                    cmd.Parameters.AddWithValue("@ClientID", ClientID)
                    cmd.Parameters.AddWithValue("@ClientSecret", ClientSecret)
                    cmd.Parameters.AddWithValue("@OMD_UrlToken", OMD_UrlToken)
                    cmd.Parameters.AddWithValue("@OMD_Url", OMD_Url)
                    cmd.Parameters.AddWithValue("@IDS_Version", c_left(IDS_Version, 10))
                    cmd.Parameters.AddWithValue("@IDS_WKS_Support", IDS_WKS_Support)
                    cmd.Parameters.AddWithValue("@IDS_WKE_Support", IDS_WKE_Support)
                    cmd.Parameters.AddWithValue("@IDS_AS_Support", IDS_AS_Support)
                    cmd.Parameters.AddWithValue("@IDS_HLS_Support", IDS_HLS_Support)
                    cmd.Parameters.AddWithValue("@IDS_URL", IDS_URL)
                    cmd.Parameters.AddWithValue("@IDS_EigeneAnmeldung", IDS_EigeneAnmeldung)
                    cmd.Parameters.AddWithValue("@OMD_Grant_type", c_left(OMD_Grant_type, 255))
                    cmd.Parameters.AddWithValue("@OMD_scope", OMD_scope)
                    cmd.Parameters.AddWithValue("@OMD_NoCustomerId", OMD_NoCustomerId)
                    cmd.Parameters.AddWithValue("@OMD_BildDownload2", OMD_BildDownload2)
                    cmd.Parameters.AddWithValue("@OMD_DokDownload2", OMD_DokDownload2)
                    cmd.Parameters.AddWithValue("@LfText", c_left(LfText, 50))
                    cmd.Parameters.AddWithValue("@OMD_TokenUserAddKundenNr", OMD_TokenUserAddKundenNr)
                    Try

                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception

                        If (conn.State) Then conn.Close()
                        msgError(ex)

                    End Try

                End Using

            End Using

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Retval
    End Function

    ''' <summary>
    ''' Overwrites the stored row whose LFGrp equals the current LFGrp with the other property
    ''' values; an UPDATE that matches no row also completes, so True does not show that the key
    ''' exists, which Read and NoMatch do.
    ''' </summary>
    Public Function Update() As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Update "
        Dim Retval As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                Retval = UpdateMySQL()
            Else
                Retval = UpdateAccess()
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Retval
    End Function

    Public Function UpdateAccess() As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Update "

        Dim Retval As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB

            If IsNothing(conn) Then Exit Try

            Using conn

                ' LFGrp is left out of SET and bound last because its ? is the final placeholder
                ' after the 18 SET values; moving its Add line earlier would shift every value
                ' into the wrong column.
                Dim sqlCmd As String = "UPDATE " & TableName & " SET " &
                " [ClientID] = ?, [ClientSecret] = ?, [OMD_UrlToken] = ?, [OMD_Url] = ?, [IDS_Version] = ?, [IDS_WKS_Support] = ?, [IDS_WKE_Support] = ?, [IDS_AS_Support] = ?, [IDS_HLS_Support] = ?, [IDS_URL] = ?, [IDS_EigeneAnmeldung] = ?, [OMD_Grant_type] = ?, [OMD_scope] = ?, [OMD_NoCustomerId] = ?, [OMD_BildDownload2] = ?, [OMD_DokDownload2] = ?, [LfText] = ?, [OMD_TokenUserAddKundenNr] = ?  " &
                " WHERE LFGrp = ?"
                Using cmd As New OleDbCommand(sqlCmd, conn)
                    cmd.Parameters.Add("@ClientID", OleDbType.LongVarChar).Value = ClientID
                    cmd.Parameters.Add("@ClientSecret", OleDbType.LongVarChar).Value = ClientSecret
                    cmd.Parameters.Add("@OMD_UrlToken", OleDbType.LongVarChar).Value = OMD_UrlToken
                    cmd.Parameters.Add("@OMD_Url", OleDbType.LongVarChar).Value = OMD_Url
                    cmd.Parameters.Add("@IDS_Version", OleDbType.VarChar).Value = c_left(IDS_Version, 10)
                    cmd.Parameters.Add("@IDS_WKS_Support", OleDbType.Boolean).Value = IDS_WKS_Support
                    cmd.Parameters.Add("@IDS_WKE_Support", OleDbType.Boolean).Value = IDS_WKE_Support
                    cmd.Parameters.Add("@IDS_AS_Support", OleDbType.Boolean).Value = IDS_AS_Support
                    cmd.Parameters.Add("@IDS_HLS_Support", OleDbType.Boolean).Value = IDS_HLS_Support
                    cmd.Parameters.Add("@IDS_URL", OleDbType.LongVarChar).Value = IDS_URL
                    cmd.Parameters.Add("@IDS_EigeneAnmeldung", OleDbType.Boolean).Value = IDS_EigeneAnmeldung
                    cmd.Parameters.Add("@OMD_Grant_type", OleDbType.VarChar).Value = c_left(OMD_Grant_type, 255)
                    cmd.Parameters.Add("@OMD_scope", OleDbType.LongVarChar).Value = OMD_scope
                    cmd.Parameters.Add("@OMD_NoCustomerId", OleDbType.Boolean).Value = OMD_NoCustomerId
                    cmd.Parameters.Add("@OMD_BildDownload2", OleDbType.Boolean).Value = OMD_BildDownload2
                    cmd.Parameters.Add("@OMD_DokDownload2", OleDbType.Boolean).Value = OMD_DokDownload2
                    cmd.Parameters.Add("@LfText", OleDbType.VarChar).Value = c_left(LfText, 50)
                    cmd.Parameters.Add("@OMD_TokenUserAddKundenNr", OleDbType.Boolean).Value = OMD_TokenUserAddKundenNr
                    ' Cut to 50 as in InsertAccess, so a key stored through that path is matched
                    ' by this WHERE clause.
                    cmd.Parameters.Add("@LFGrp", OleDbType.VarChar).Value = c_left(LFGrp, 50)

                    Try

                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception
                        If (conn.State) Then conn.Close()
                        msgError(ex)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            msgError(ex)
        End Try
        Return Retval
    End Function

    Private Function UpdateMySQL() As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.Update "

        Dim Retval As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL

            If IsNothing(conn) Then Exit Try

            Using conn

                Dim sqlCmd As String = "UPDATE " & TableName & " SET " &
                " `ClientID`=@ClientID, `ClientSecret`=@ClientSecret, `OMD_UrlToken`=@OMD_UrlToken, `OMD_Url`=@OMD_Url, `IDS_Version`=@IDS_Version, `IDS_WKS_Support`=@IDS_WKS_Support, `IDS_WKE_Support`=@IDS_WKE_Support, `IDS_AS_Support`=@IDS_AS_Support, `IDS_HLS_Support`=@IDS_HLS_Support, `IDS_URL`=@IDS_URL, `IDS_EigeneAnmeldung`=@IDS_EigeneAnmeldung, `OMD_Grant_type`=@OMD_Grant_type, `OMD_scope`=@OMD_scope, `OMD_NoCustomerId`=@OMD_NoCustomerId, `OMD_BildDownload2`=@OMD_BildDownload2, `OMD_DokDownload2`=@OMD_DokDownload2, `LfText`=@LfText, `OMD_TokenUserAddKundenNr`=@OMD_TokenUserAddKundenNr  " &
                " WHERE LFGrp = @LFGrp"
                Using cmd As New MySqlCommand(sqlCmd, conn)

                    cmd.Parameters.AddWithValue("@ClientID", ClientID)
                    cmd.Parameters.AddWithValue("@ClientSecret", ClientSecret)
                    cmd.Parameters.AddWithValue("@OMD_UrlToken", OMD_UrlToken)
                    cmd.Parameters.AddWithValue("@OMD_Url", OMD_Url)
                    cmd.Parameters.AddWithValue("@IDS_Version", c_left(IDS_Version, 10))
                    cmd.Parameters.AddWithValue("@IDS_WKS_Support", IDS_WKS_Support)
                    cmd.Parameters.AddWithValue("@IDS_WKE_Support", IDS_WKE_Support)
                    cmd.Parameters.AddWithValue("@IDS_AS_Support", IDS_AS_Support)
                    cmd.Parameters.AddWithValue("@IDS_HLS_Support", IDS_HLS_Support)
                    cmd.Parameters.AddWithValue("@IDS_URL", IDS_URL)
                    cmd.Parameters.AddWithValue("@IDS_EigeneAnmeldung", IDS_EigeneAnmeldung)
                    cmd.Parameters.AddWithValue("@OMD_Grant_type", c_left(OMD_Grant_type, 255))
                    cmd.Parameters.AddWithValue("@OMD_scope", OMD_scope)
                    cmd.Parameters.AddWithValue("@OMD_NoCustomerId", OMD_NoCustomerId)
                    cmd.Parameters.AddWithValue("@OMD_BildDownload2", OMD_BildDownload2)
                    cmd.Parameters.AddWithValue("@OMD_DokDownload2", OMD_DokDownload2)
                    cmd.Parameters.AddWithValue("@LfText", c_left(LfText, 50))
                    cmd.Parameters.AddWithValue("@OMD_TokenUserAddKundenNr", OMD_TokenUserAddKundenNr)
                    ' The key is cut with c_left, as in the insert.
                    cmd.Parameters.AddWithValue("@LFGrp", c_left(LFGrp, 50))

                    Try

                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception
                        If (conn.State) Then conn.Close()
                        msgError(ex)
                    End Try

                End Using

            End Using

        Catch ex As Exception
            msgError(ex)
        End Try

        Return Retval
    End Function

    ''' <summary>
    ''' Deletes every row matching sFilter on the active backend; True means the statement ran
    ''' without an exception, even when no row matched.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.DeleteByFilter "
        Dim Retval As Boolean = False

        Try
            ' The backend and connection here come from dbAdressen.
            If dbAdressen.IsMySQL Then
                Retval = DeleteByFilterMySQL(sFilter)
            Else
                Retval = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Retval

    End Function


    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.DeleteByFilterMySQL "

        Dim Retval As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB

            If IsNothing(conn) Then
                Exit Try
            End If

            Using conn

                ' sFilter follows where directly, so an empty filter leaves a bare where that the
                ' database rejects, and the catch then returns False instead of deleting the whole
                ' table; unlike the reads, stars are not turned into %.
                Dim sCmd As String = "Delete from " & TableName & " where " & sFilter
                Using cmd As New OleDbCommand(sCmd, conn)

                    Try

                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception

                        If (conn.State) Then conn.Close()
                        msgError(ex)

                    End Try


                End Using

            End Using 'ClsDb.ConnDb

        Catch ex As Exception
            msgError(ex)
        End Try

        Return Retval

    End Function

    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Const strFn As String = "Function Tab_LF_OMDGrp.DeleteByFilterAccess "

        Dim Retval As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL

            If IsNothing(conn) Then
                Exit Try
            End If

            Using conn

                ' Same statement as the Access delete, with the filter text used unchanged and the
                ' same empty-filter behaviour.
                Dim sCmd As String = "Delete  from " & TableName & " where " & sFilter
                Using cmd As New MySqlCommand(sCmd, conn)

                    Try

                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        Retval = True

                    Catch ex As Exception

                        If (conn.State) Then conn.Close()
                        msgError(ex)

                    End Try


                End Using

            End Using 'ClsDb.ConnDb

        Catch ex As Exception
            msgError(ex)
        End Try

        Return Retval

    End Function

#End Region


End Class
