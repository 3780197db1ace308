' Holds one row of the Mitarb table in properties and reads, inserts, updates and deletes it over
' either an OleDb or a MySQL connection. Each public operation checks dbAdressen.IsMySQL and
' forwards to an Access or MySQL twin. Each twin builds the SQL, takes a connection from
' dbAdressen, opens it, runs the statement and closes it again. Reads run ReadByFilter, then the
' matching twin, then ReadData, which copies the first returned row into the properties and sets
' NoMatch. Insert and Update send the current property values back as parameters. Every method
' catches exceptions and hands them to msgError, and the result then reports failure as False or
' as NoMatch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' The class is MustInherit, so only derived classes are created. Each instance carries the field
''' values of one record between a read and a later Insert or Update.
''' </summary>
Public MustInherit Class Tab_Mitarb_Base
    ''' <summary>
    ''' Both constructors pass this value to DB_Check_Init before any query runs. Read and the write
    ''' methods do not call it again.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' This name goes unquoted into every statement here: the select and delete strings built by
    ''' helpers, and the inline INSERT and UPDATE text.
    ''' </summary>
    Public Property TableName As String = "Mitarb"

    ''' <summary>
    ''' Each read twin sets this to True before querying, and only ReadData sets it back to False
    ''' when it gets a row. Read, ReadByFilter and ReadData all return its negation. Insert, Update
    ''' and DeleteByFilter leave it unchanged.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ' -------------------------------------------------------------------------
    Public Property Nr As Integer = 0
    Public Property Grp As String = ""
    Public Property Matchcode As String = ""
    Public Property Name1 As String = ""
    Public Property Strasse As String = ""
    Public Property SPLZ As String = ""
    Public Property SOrt As String = ""
    Public Property Tel1 As String = ""
    Public Property Tel2 As String = ""
    Public Property Tel3 As String = ""
    Public Property Tel4 As String = ""
    ''' <summary>
    ''' Date properties without an initializer start at Date.MinValue (1 January 0001) until a read
    ''' or the caller sets them. They are handed to CmdPars_AddDate in that state.
    ''' </summary>
    Public Property Austrittsdatum As Date
    Public Property Eintrittsdatum As Date
    ''' <summary>
    ''' The GoogleCal* properties travel with the address fields in every read and write statement.
    ''' Nothing in this class interprets their contents.
    ''' </summary>
    Public Property GoogleCalEmail As String = ""
    Public Property GoogleCalPasswd As String = ""
    Public Property GoogleCalReToken As String = ""
    Public Property GoogleCalToken As String = ""
    Public Property GoogleCalTokenEndTime As Date
    Public Property GoogleCalLastSyncTime As Date
    Public Property GoogleCalVersion As Integer = 0
    Public Property GoogleCalNextSyncToken As String = ""

    ''' <summary>
    ''' Only DB_Check_Init runs here, so every property keeps its default and NoMatch is False. A
    ''' new object therefore reports a match until a read runs.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Loads a record at construction; for example, New(42) builds the filter "Nr = 42". A
    ''' constructor returns nothing, so the outcome can only be seen through NoMatch.
    ''' </summary>
    Public Sub New(ByVal _Nr As Integer)
        Dim T As String = "Sub Tab_Mitarb.new "
        Try
            DB_Check_Init(DBGrp)
            Nr = _Nr
            Dim sFilter As String = "Nr = " & Nr
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            ' ReadByFilter catches its own exceptions, so this catch only sees failures from
            ' DB_Check_Init or the assignments. It marks the object as not found so callers
            ' checking NoMatch do not trust the defaults.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Does not call DB_Check_Init and relies on construction having done so. Nr is assigned before
    ''' the query, so on no match Nr holds the requested number while the other properties keep
    ''' whatever they held before.
    ''' </summary>
    Public Function Read(ByVal _Nr As Integer) As Boolean

        Dim T As String = "Function Tab_Mitarb.Read "
        Try
            Nr = _Nr
            Dim sFilter As String = "Nr = " & Nr
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Uses NoMatch rather than ReadByFilter's return value; both reflect the same state.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' sFilter is raw SQL condition text handed to SQL_getSelectStr, as in "Nr = 42", and sOrderBy
    ''' goes along unchanged. Only the first row of the result is loaded, so when a filter matches
    ''' several rows, sOrderBy decides which one ends up in the properties.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_Mitarb.ReadByFilter " & sFilter
        Try
            ' The backend is checked on every call, so the same object follows whichever database
            ' dbAdressen reports at that moment.
            If dbAdressen.IsMySQL Then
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
    ''' Runs the select over OleDb and lets ReadData fill the properties from the first row.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim T As String = "Function Tab_Mitarb.ReadByFilterAccess " & sFilter
        Try
            ' Set before the connection is fetched, so a missing connection or any later exception
            ' leaves the record marked as not found.
            NoMatch = True
            Dim cOleDBConnection As OleDbConnection = dbAdressen.getConnOleDB()
            ' When getConnOleDB returns Nothing, no query runs and the method returns False.
            If Not IsNothing(cOleDBConnection) Then
                ' The Using block disposes whatever connection dbAdressen handed out, so this
                ' method takes ownership of it for the duration of one call.
                Using cOleDBConnection
                    Dim sql As String
                    sql = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmd As New OleDbCommand(sql, cOleDBConnection)
                        Try
                            ' Opening inside the inner Try means a connection failure is reported
                            ' by msgError and NoMatch stays True.
                            cOleDBConnection.Open()
                            Dim dr As OleDbDataReader = cmd.ExecuteReader
                            ' ReadData advances the reader once; further rows are left unread.
                            ReadData(dr)
                            cOleDBConnection.Close()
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
    ''' Same flow as the OleDb twin, using MySqlConnection and MySqlCommand with the identical
    ''' select string.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim T As String = "Function Tab_Mitarb.Read "
        Try
            NoMatch = True
            Dim cMySQLConnection As MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(cMySQLConnection) Then
                Using cMySQLConnection
                    Dim sql As String
                    sql = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmd As New MySqlCommand(sql, cMySQLConnection)
                        Try
                            cMySQLConnection.Open()
                            Dim dr As MySqlDataReader = cmd.ExecuteReader
                            ReadData(dr)
                            cMySQLConnection.Close()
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
    ''' Advances the reader once and maps columns to properties through the Col_* helpers. Three
    ''' names differ from their property: Straße feeds Strasse, S-PLZ feeds SPLZ and S-Ort feeds
    ''' SOrt. If a column lookup throws partway through, the earlier properties are already
    ''' overwritten and NoMatch keeps its prior value, which is True when called from the read
    ''' twins.
    ''' </summary>
    Public Function ReadData(ByVal dr As OleDbDataReader) As Boolean
        Dim T As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' With no row, the properties are not reset and keep their previous values; only
            ' NoMatch changes.
            If dr.Read Then
                Nr = Col_int(dr, "Nr")
                Grp = Col_Str(dr, "Grp", 0)
                Matchcode = Col_Str(dr, "Matchcode", 0)
                Name1 = Col_Str(dr, "Name1", 0)
                Strasse = Col_Str(dr, "Straße", 0)
                SPLZ = Col_Str(dr, "S-PLZ", 0)
                SOrt = Col_Str(dr, "S-Ort", 0)
                Tel1 = Col_Str(dr, "Tel1", 0)
                Tel2 = Col_Str(dr, "Tel2", 0)
                Tel3 = Col_Str(dr, "Tel3", 0)
                Tel4 = Col_Str(dr, "Tel4", 0)
                Austrittsdatum = Col_date(dr, "Austrittsdatum")
                Eintrittsdatum = Col_date(dr, "Eintrittsdatum")

                GoogleCalEmail = Col_Str(dr, "GoogleCalEmail", 0)
                GoogleCalPasswd = Col_Str(dr, "GoogleCalPasswd", 0)
                GoogleCalReToken = Col_Str(dr, "GoogleCalReToken", 0)
                GoogleCalToken = Col_Str(dr, "GoogleCalToken", 0)
                GoogleCalTokenEndTime = Col_date(dr, "GoogleCalTokenEndTime")
                GoogleCalLastSyncTime = Col_date(dr, "GoogleCalLastSyncTime")
                GoogleCalVersion = Col_int(dr, "GoogleCalVersion")
                GoogleCalNextSyncToken = Col_Str(dr, "GoogleCalNextSyncToken", 0)
                ' Cleared only after every column has been copied, so False means the whole row
                ' was loaded.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MySQL overload with the same column mapping. When a column is added or renamed, both
    ''' overloads and all four write statements need the same change.
    ''' </summary>
    Public Function ReadData(ByVal dr As MySqlDataReader) As Boolean
        Dim T As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then
                Nr = Col_int(dr, "Nr")
                Grp = Col_Str(dr, "Grp", 0)
                Matchcode = Col_Str(dr, "Matchcode", 0)
                Name1 = Col_Str(dr, "Name1", 0)
                Strasse = Col_Str(dr, "Straße", 0)
                SPLZ = Col_Str(dr, "S-PLZ", 0)
                SOrt = Col_Str(dr, "S-Ort", 0)
                Tel1 = Col_Str(dr, "Tel1", 0)
                Tel2 = Col_Str(dr, "Tel2", 0)
                Tel3 = Col_Str(dr, "Tel3", 0)
                Tel4 = Col_Str(dr, "Tel4", 0)
                Austrittsdatum = Col_date(dr, "Austrittsdatum")
                Eintrittsdatum = Col_date(dr, "Eintrittsdatum")

                GoogleCalEmail = Col_Str(dr, "GoogleCalEmail", 0)
                GoogleCalPasswd = Col_Str(dr, "GoogleCalPasswd", 0)
                GoogleCalReToken = Col_Str(dr, "GoogleCalReToken", 0)
                GoogleCalToken = Col_Str(dr, "GoogleCalToken", 0)
                GoogleCalTokenEndTime = Col_date(dr, "GoogleCalTokenEndTime")
                GoogleCalLastSyncTime = Col_date(dr, "GoogleCalLastSyncTime")
                GoogleCalVersion = Col_int(dr, "GoogleCalVersion")
                GoogleCalNextSyncToken = Col_Str(dr, "GoogleCalNextSyncToken", 0)
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Returns True only when the INSERT ran without an exception. Whether a row with this Nr
    ''' already exists is not checked here.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim T As String = "Function Tab_Mitarb.Insert "
        Dim rc As Boolean = False
        Try
            If dbAdressen.IsMySQL Then

                rc = InsertMySQL()
            Else
                rc = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return rc
    End Function

    ''' <summary>
    ''' Writes all 21 columns, Nr included, using 21 positional ? placeholders.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim T As String = "Function Tab_Mitarb.InsertAccess "
        Dim rc As Boolean = False
        Try
            Dim cOleDBConnection As OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(cOleDBConnection) Then
                Using cOleDBConnection
                    Dim sSQL As String
                    sSQL = "INSERT INTO " & TableName
                    ' Square brackets are needed because several column names contain a hyphen or
                    ' ß.
                    sSQL &= " ([Nr], [Grp], [Matchcode], [Name1], [Straße], [S-PLZ], [S-Ort], [Tel1], [Tel2], [Tel3], [Tel4], [Austrittsdatum], [Eintrittsdatum], [GoogleCalEmail], [GoogleCalPasswd], [GoogleCalReToken], [GoogleCalToken], [GoogleCalTokenEndTime], [GoogleCalLastSyncTime], [GoogleCalVersion], [GoogleCalNextSyncToken])"
                    sSQL &= " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                    Using cOleDBCommand As New OleDbCommand(sSQL, cOleDBConnection)
                        ' OleDb binds ? placeholders by position and ignores the "@…" names, so
                        ' the order of the Add calls must match the column list exactly. For
                        ' example, the 12th ? is [Austrittsdatum], filled by the first
                        ' CmdPars_AddDate call after eleven explicit parameters. That helper must
                        ' add exactly one parameter per call to keep the slots aligned.
                        With cOleDBCommand
                            .Parameters.Add("@Nr", OleDbType.Integer).Value = Nr
                            ' Each string passes through c_left with a per-column number, and the
                            ' same numbers appear in all four write methods. A change to one of
                            ' them has to be repeated in each.
                            .Parameters.Add("@Grp", OleDbType.VarChar).Value = c_left(Grp, 50)
                            .Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Matchcode, 30)
                            .Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Name1, 40)
                            .Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Strasse, 40)
                            .Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(SPLZ, 10)
                            .Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(SOrt, 40)
                            .Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Tel1, 50)
                            .Parameters.Add("@Tel2", OleDbType.VarChar).Value = c_left(Tel2, 50)
                            .Parameters.Add("@Tel3", OleDbType.VarChar).Value = c_left(Tel3, 50)
                            .Parameters.Add("@Tel4", OleDbType.VarChar).Value = c_left(Tel4, 50)
                            CmdPars_AddDate(cOleDBCommand, "Austrittsdatum", Austrittsdatum)
                            CmdPars_AddDate(cOleDBCommand, "Eintrittsdatum", Eintrittsdatum)
                            .Parameters.Add("@GoogleCalEmail", OleDbType.VarChar).Value = c_left(GoogleCalEmail, 100)
                            .Parameters.Add("@GoogleCalPasswd", OleDbType.VarChar).Value = c_left(GoogleCalPasswd, 50)
                            .Parameters.Add("@GoogleCalReToken", OleDbType.VarChar).Value = c_left(GoogleCalReToken, 250)
                            .Parameters.Add("@GoogleCalToken", OleDbType.VarChar).Value = c_left(GoogleCalToken, 250)
                            CmdPars_AddDate(cOleDBCommand, "GoogleCalTokenEndTime", GoogleCalTokenEndTime)
                            CmdPars_AddDate(cOleDBCommand, "GoogleCalLastSyncTime", GoogleCalLastSyncTime)
                            .Parameters.Add("@GoogleCalVersion", OleDbType.Integer).Value = GoogleCalVersion
                            ' This token is sent as LongVarChar without going through c_left,
                            ' unlike the other strings.
                            .Parameters.Add("@GoogleCalNextSyncToken", OleDbType.LongVarChar).Value = GoogleCalNextSyncToken

                            Try
                                cOleDBConnection.Open()
                                ' ExecuteScalar runs the INSERT and its result is discarded. rc
                                ' becomes True only if no exception occurred.
                                .ExecuteScalar()
                                cOleDBConnection.Close()
                                rc = True
                            Catch ex As Exception
                                ' A state other than 0 (ConnectionState.Closed) means Open got far
                                ' enough to need closing before the error is reported.
                                If cOleDBConnection.State <> 0 Then cOleDBConnection.Close()
                                msgError(ex, "")
                            End Try
                        End With
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function

    ''' <summary>
    ''' MySQL twin of InsertAccess, using backtick-quoted columns and named placeholders.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim T As String = "Function Tab_Mitarb.InsertMySQL "
        Dim rc As Boolean = False
        Try
            Dim cMySQLConnection As MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(cMySQLConnection) Then
                Using cMySQLConnection
                    Dim sSQL As String
                    sSQL = "INSERT INTO " & TableName
                    sSQL &= " (`Nr`, `Grp`, `Matchcode`, `Name1`, `Straße`, `S-PLZ`, `S-Ort`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Austrittsdatum`, `Eintrittsdatum`, `GoogleCalEmail`, `GoogleCalPasswd`, `GoogleCalReToken`, `GoogleCalToken`, `GoogleCalTokenEndTime`, `GoogleCalLastSyncTime`, `GoogleCalVersion`, `GoogleCalNextSyncToken`)"
                    ' Placeholders are bound by name here, so order does not matter but each
                    ' parameter name must equal its placeholder exactly. Note that the placeholder
                    ' for `Straße` is @Strasse.
                    sSQL &= " VALUES (@Nr, @Grp, @Matchcode, @Name1, @Strasse, @SPLZ, @SOrt, @Tel1, @Tel2, @Tel3, @Tel4, @Austrittsdatum, @Eintrittsdatum, @GoogleCalEmail, @GoogleCalPasswd, @GoogleCalReToken, @GoogleCalToken, @GoogleCalTokenEndTime, @GoogleCalLastSyncTime, @GoogleCalVersion, @GoogleCalNextSyncToken)"

                    Using cMySqlCommand As New MySqlCommand(sSQL, cMySQLConnection)
                        With cMySqlCommand
                            .Parameters.AddWithValue("@Nr", Nr)
                            .Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                            .Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                            .Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                            .Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                            .Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                            .Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                            .Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                            .Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                            .Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                            .Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                            ' CmdPars_AddDate receives the name without "@", while the placeholder
                            ' is @Austrittsdatum. The parameter it adds has to end up matching
                            ' that placeholder for binding to succeed.
                            CmdPars_AddDate(cMySqlCommand, "Austrittsdatum", Austrittsdatum)
                            CmdPars_AddDate(cMySqlCommand, "Eintrittsdatum", Eintrittsdatum)
                            .Parameters.AddWithValue("@GoogleCalEmail", c_left(GoogleCalEmail, 100))
                            .Parameters.AddWithValue("@GoogleCalPasswd", c_left(GoogleCalPasswd, 50))
                            .Parameters.AddWithValue("@GoogleCalReToken", c_left(GoogleCalReToken, 250))
                            .Parameters.AddWithValue("@GoogleCalToken", c_left(GoogleCalToken, 250))
                            CmdPars_AddDate(cMySqlCommand, "GoogleCalTokenEndTime", GoogleCalTokenEndTime)
                            CmdPars_AddDate(cMySqlCommand, "GoogleCalLastSyncTime", GoogleCalLastSyncTime)
                            ' AddWithValue infers the database type from the .NET value, so Nr and
                            ' GoogleCalVersion go as integers and the rest as strings.
                            .Parameters.AddWithValue("@GoogleCalVersion", GoogleCalVersion)
                            .Parameters.AddWithValue("@GoogleCalNextSyncToken", GoogleCalNextSyncToken)

                            Try
                                cMySQLConnection.Open()
                                .ExecuteScalar()
                                cMySQLConnection.Close()
                                rc = True
                            Catch ex As Exception
                                If cMySQLConnection.State <> 0 Then cMySQLConnection.Close()
                                msgError(ex, "")
                            End Try
                        End With
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Overwrites every column except Nr in the row whose Nr equals the property. Returns True only
    ''' when the statement ran without an exception.
    ''' </summary>
    Public Function Update() As Boolean
        Dim T As String = "Function Tab_Mitarb.Update "
        Dim rc As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                rc = UpdateMySQL()
            Else
                rc = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return rc
    End Function
    ''' <summary>
    ''' Unlike the other twins this one is Public, so a caller can reach the OleDb path directly
    ''' without the IsMySQL check.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim T As String = "Function Tab_Mitarb.Update "
        Dim rc As Boolean = False
        Try
            Dim cOleDBConnection As OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(cOleDBConnection) Then
                Using cOleDBConnection
                    Dim sSQL As String
                    sSQL = "UPDATE " & TableName

                    sSQL &= " SET "
                    ' Uses 20 placeholders. Nr is not bound but appended as integer text, so Nr =
                    ' 42 yields " WHERE Nr = 42". rc later turns True once the statement runs,
                    ' whether or not a row had that Nr.
                    sSQL &= " [Grp] = ?, [Matchcode] = ?, [Name1] = ?, [Straße] = ?, [S-PLZ] = ?, [S-Ort] = ?, [Tel1] = ?, [Tel2] = ?, [Tel3] = ?, [Tel4] = ?, [Austrittsdatum] = ?, [Eintrittsdatum] = ?, [GoogleCalEmail] = ?, [GoogleCalPasswd] = ?, [GoogleCalReToken] = ?, [GoogleCalToken] = ?, [GoogleCalTokenEndTime] = ?, [GoogleCalLastSyncTime] = ?, [GoogleCalVersion] = ?, [GoogleCalNextSyncToken] = ? " &
                            " WHERE Nr = " & Nr

                    Using cOleDBCommand As New OleDbCommand(sSQL, cOleDBConnection)
                        With cOleDBCommand
                            ' The positional order must follow the SET list, which starts at
                            ' [Grp]. The insert list starts at Nr, so parameters copied between
                            ' them must drop @Nr to keep the slots aligned.
                            .Parameters.Add("@Grp", OleDbType.VarChar).Value = c_left(Grp, 50)
                            .Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Matchcode, 30)
                            .Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Name1, 40)
                            .Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Strasse, 40)
                            .Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(SPLZ, 10)
                            .Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(SOrt, 40)
                            .Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Tel1, 50)
                            .Parameters.Add("@Tel2", OleDbType.VarChar).Value = c_left(Tel2, 50)
                            .Parameters.Add("@Tel3", OleDbType.VarChar).Value = c_left(Tel3, 50)
                            .Parameters.Add("@Tel4", OleDbType.VarChar).Value = c_left(Tel4, 50)
                            CmdPars_AddDate(cOleDBCommand, "Austrittsdatum", Austrittsdatum)
                            CmdPars_AddDate(cOleDBCommand, "Eintrittsdatum", Eintrittsdatum)
                            .Parameters.Add("@GoogleCalEmail", OleDbType.VarChar).Value = c_left(GoogleCalEmail, 100)
                            .Parameters.Add("@GoogleCalPasswd", OleDbType.VarChar).Value = c_left(GoogleCalPasswd, 50)
                            .Parameters.Add("@GoogleCalReToken", OleDbType.VarChar).Value = c_left(GoogleCalReToken, 250)
                            .Parameters.Add("@GoogleCalToken", OleDbType.VarChar).Value = c_left(GoogleCalToken, 250)
                            CmdPars_AddDate(cOleDBCommand, "GoogleCalTokenEndTime", GoogleCalTokenEndTime)
                            CmdPars_AddDate(cOleDBCommand, "GoogleCalLastSyncTime", GoogleCalLastSyncTime)
                            .Parameters.Add("@GoogleCalVersion", OleDbType.Integer).Value = GoogleCalVersion
                            .Parameters.Add("@GoogleCalNextSyncToken", OleDbType.LongVarChar).Value = GoogleCalNextSyncToken

                            Try
                                cOleDBConnection.Open()
                                .ExecuteScalar()
                                cOleDBConnection.Close()
                                rc = True
                            Catch ex As Exception
                                If cOleDBConnection.State <> 0 Then cOleDBConnection.Close()
                                msgError(ex, "")
                            End Try
                        End With
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    ''' <summary>
    ''' MySQL twin of UpdateAccess; binding is by placeholder name, with Nr again placed directly in
    ''' the WHERE text.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim T As String = "Function Tab_Mitarb.Update "
        Dim rc As Boolean = False
        Try
            Dim cMySQLConnection As MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(cMySQLConnection) Then
                Using cMySQLConnection
                    Dim sSQL As String
                    sSQL = "UPDATE " & TableName

                    sSQL &= " SET "
                    sSQL &= " `Grp`=@Grp, `Matchcode`=@Matchcode, `Name1`=@Name1, `Straße`=@Strasse, `S-PLZ`=@SPLZ, `S-Ort`=@SOrt, `Tel1`=@Tel1, `Tel2`=@Tel2, `Tel3`=@Tel3, `Tel4`=@Tel4, `Austrittsdatum`=@Austrittsdatum, `Eintrittsdatum`=@Eintrittsdatum, `GoogleCalEmail`=@GoogleCalEmail, `GoogleCalPasswd`=@GoogleCalPasswd, `GoogleCalReToken`=@GoogleCalReToken, `GoogleCalToken`=@GoogleCalToken, `GoogleCalTokenEndTime`=@GoogleCalTokenEndTime, `GoogleCalLastSyncTime`=@GoogleCalLastSyncTime, `GoogleCalVersion`=@GoogleCalVersion, `GoogleCalNextSyncToken`=@GoogleCalNextSyncToken " &
                            " WHERE Nr = " & Nr

                    Using cMySqlCommand As New MySqlCommand(sSQL, cMySQLConnection)
                        With cMySqlCommand
                            .Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                            .Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                            .Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                            .Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                            .Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                            .Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                            .Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                            .Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                            .Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                            .Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                            CmdPars_AddDate(cMySqlCommand, "Austrittsdatum", Austrittsdatum)
                            CmdPars_AddDate(cMySqlCommand, "Eintrittsdatum", Eintrittsdatum)
                            .Parameters.AddWithValue("@GoogleCalEmail", c_left(GoogleCalEmail, 100))
                            .Parameters.AddWithValue("@GoogleCalPasswd", c_left(GoogleCalPasswd, 50))
                            .Parameters.AddWithValue("@GoogleCalReToken", c_left(GoogleCalReToken, 250))
                            .Parameters.AddWithValue("@GoogleCalToken", c_left(GoogleCalToken, 250))
                            CmdPars_AddDate(cMySqlCommand, "GoogleCalTokenEndTime", GoogleCalTokenEndTime)
                            CmdPars_AddDate(cMySqlCommand, "GoogleCalLastSyncTime", GoogleCalLastSyncTime)
                            .Parameters.AddWithValue("@GoogleCalVersion", GoogleCalVersion)
                            .Parameters.AddWithValue("@GoogleCalNextSyncToken", GoogleCalNextSyncToken)

                            Try
                                cMySQLConnection.Open()
                                .ExecuteScalar()
                                cMySQLConnection.Close()
                                rc = True
                            Catch ex As Exception
                                If cMySQLConnection.State <> 0 Then cMySQLConnection.Close()
                                msgError(ex, "")
                            End Try
                        End With
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function


    ''' <summary>
    ''' sFilter is raw condition text passed to SQL_GetDelStr, as in DeleteByFilter("Nr = 42"). The
    ''' result is True when the statement ran, regardless of how many rows it removed.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim T As String = "Function Tab_Mitarb.DeleteByFilter "
        Dim rc As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                rc = DeleteByFilterMySQL(sFilter)
            Else
                rc = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (rc)
    End Function

    ''' <summary>
    ''' Runs the delete over OleDb; ownership and closing of the connection follow the same pattern
    ''' as the read and write twins.
    ''' </summary>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim T As String = "Function Tab_Mitarb.DeleteByFilterMySQL "
        Dim rc As Boolean = False
        Try
            Dim cOleDBConnection As OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(cOleDBConnection) Then
                Using cOleDBConnection
                    Dim strsql As String
                    strsql = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As New OleDbCommand(strsql, cOleDBConnection)
                        Try
                            cOleDBConnection.Open()
                            ' ExecuteScalar executes the DELETE and its return value is ignored.
                            cmd.ExecuteScalar()
                            cOleDBConnection.Close()
                            rc = True

                        Catch ex As Exception
                            If cOleDBConnection.State <> 0 Then cOleDBConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return (rc)
    End Function

    ''' <summary>
    ''' MySQL twin of DeleteByFilterAccess with the same statement text from SQL_GetDelStr.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean

        Dim T As String = "Function Tab_Mitarb.DeleteByFilterAccess "
        Dim rc As Boolean = False
        Try
            Dim cMySQLConnection As MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(cMySQLConnection) Then
                Using cMySQLConnection
                    Dim strsql As String
                    strsql = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As New MySqlCommand(strsql, cMySQLConnection)
                        Try
                            cMySQLConnection.Open()
                            cmd.ExecuteScalar()
                            cMySQLConnection.Close()
                            rc = True

                        Catch ex As Exception
                            If cMySQLConnection.State <> 0 Then cMySQLConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return (rc)
    End Function

End Class
