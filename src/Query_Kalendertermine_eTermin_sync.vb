' Loads one calendar appointment together with its eTermin sync record, and writes either part
' back. It works against an Access database through OleDb or a MySQL database, whichever
' dbAdressen reports through IsMySQL. Reads build a single SELECT that left-joins the sync table
' onto the calendar table, copy the first returned row into the properties, and set NoMatch when
' there is none. InsertKal, UpdateKal, InsertSync, UpdateSync and DeleteByFilterKal each route to
' a private twin for the backend, and each twin binds the same properties as parameters. Because
' both tables' columns live in one object, a read followed by SaveSync or UpdateKal writes back
' what was loaded plus any changes made in between.
Option Compare Text

Imports sev.mySQL.modMySQL

''' <summary>
''' One instance carries the columns of both tables. The calendar block (ID through LastUpdatedUser)
''' and the sync block (KalID through eTerminExternalID) are written by separate statements. A
''' changed sync property reaches the database only through InsertSync, UpdateSync or SaveSync, and
''' a changed calendar property only through InsertKal or UpdateKal.
''' </summary>
Public Class Query_Kalendertermine_eTermin_sync
#Disable Warning IDE1006 ' Benennungsstile: Primäre Bezeichner müssen mit einem Großbuchstaben beginnen

    ''' <summary>
    ''' Group name handed to DB_Check_Init. Only the constructors make that call, so reads and
    ''' writes on an instance run after it has happened once at construction.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Used by InsertKal, UpdateKal and DeleteByFilterKal. The SELECT built in SQL_getSelectStr
    ''' names kalendertermine and etermin_sync directly, so changing this or TableNameSync alters
    ''' writes and deletes but not reads.
    ''' </summary>
    Public Property TableNameKal As String = "KalenderTermine"
    ''' <summary>
    ''' Target of InsertSync and UpdateSync. Its KalID column is the link the read join matches
    ''' against the calendar table's ID.
    ''' </summary>
    Public Property TableNameSync As String = "eTermin_Sync"

    ''' <summary>
    ''' Set True at the start of every backend read and cleared only when ReadData gets a row. It
    ''' therefore stays True after a null connection, a failed open, a query error or an empty
    ''' result. Read and ReadByFilter return its negation, and the constructors also set it True on
    ''' any exception.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Link from the sync row to the calendar row's ID. UpdateSync selects the row to change by
    ''' this value, and SaveSync copies ID into it before inserting a missing sync row.
    ''' </summary>
    Public Property KalID As Integer = 0
    Public Property eTerminID As String = ""         'Unico StartTime unix oder Duplicate Time + CalId oder Platzhalter 
    Public Property eTerminCalID As Integer = 0     'Level 0 Elternkalender der eTermin_ID wegen wiederholter Termine identisch ist
    Public Property eTerminSyncTime As Date         'Zeitpunkt der Synchronisation
    Public Property eTerminSyncMaster As String = ""  'Master: "OL"-Outlook "GO"-Google "ET"-eTermin " "-leer
    Public Property eTerminExternalID As String = "" 'GOOGLE-ID, RECURRING-ID,...

    ''' <summary>
    ''' Key of the calendar row. It is set by a read or by the generated value after InsertKal, and
    ''' used as the WHERE value of UpdateKal and as the key SaveSync passes to Tab_eTermin_Sync. A
    ''' value of 0 makes SaveSync insert a sync row without that check.
    ''' </summary>
    Public Property ID As Integer = 0
    Public Property ParentID As Integer = 0

    Public Property GUID As String = ""
    Public Property MitarbeiterNr As Integer = 0
    ''' <summary>
    ''' Dates and times of day are kept in separate properties. VonDatum and BisDatum are read with
    ''' Col_date and bound with CmdPars_AddDate, while VonZeit and BisZeit are read with col_Time
    ''' and bound with CmdPars_AddTime, so the two halves of a start or end moment are set
    ''' separately.
    ''' </summary>
    Public Property VonDatum As Date
    Public Property VonZeit As Date
    Public Property BisDatum As Date
    Public Property BisZeit As Date
    Public Property Suchbegriff As String = ""
    Public Property Beschreibung As String = ""
    Public Property MeldeDatumZeit As Date
    Public Property ProjektID As Integer = 0
    Public Property Belegart As String = ""
    Public Property BelegNr As Integer = 0
    Public Property KzErledigt As Boolean = False
    Public Property KzAufgabe As Boolean = False
    Public Property MeldeDatum As Date
    ''' <summary>
    ''' Unlike VonZeit and BisZeit, MeldeZeit is read with Col_date and bound with CmdPars_AddDate,
    ''' the same helpers as MeldeDatum.
    ''' </summary>
    Public Property MeldeZeit As Date
    Public Property AdressNr As Integer = 0
    Public Property Adressart As String = ""
    Public Property MitarbeiterNrErsteller As Integer = 0
    Public Property Balkenfarbe As Integer = 0
    Public Property OLEntryID As String = ""
    Public Property LastUpdated As Date
    Public Property GoogleUID As String = ""
    Public Property GoogleSyncTime As Date
    Public Property GoogleSyncMaster As String = ""
    Public Property GoogleEditUrl As String = ""
    Public Property IsRecurring As Boolean = False
    Public Property TransferStatus As Integer = 0
    Public Property KzOutlookNotSync As Boolean = False
    Public Property ParentRecurringGUID As String = ""
    Public Property LastUpdatedUser As String = ""
    ''' <summary>
    ''' Runs only DB_Check_Init. Every property keeps its default, NoMatch included (False), so this
    ''' form is the starting point for building a new row for InsertKal and InsertSync or for
    ''' calling Read later.
    ''' </summary>
    Public Sub New()

        Call DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the appointment whose joined sync row carries the given eTermin ID. The value is
    ''' embedded as a quoted SQL literal, hence the escaping below.
    ''' </summary>
    Public Sub New(_eTerminID As String)

        Const cFnct As String = "Sub Tab_KalenderTermine.new "

        Try
            Call DB_Check_Init(DBGrp)

            eTerminID = _eTerminID
            ' Doubling single quotes keeps the value inside the literal: ab'c becomes ab''c and
            ' the filter reads eTerminID = 'ab''c'.
            Dim sValue As String = Replace(eTerminID, "'", "''")
            ' MySQL string literals treat a backslash as an escape character by default, so it is
            ' doubled there too: a\b is sent as a\\b. The Access path passes backslashes
            ' unchanged. Quote doubling runs first, and the backslash step does not touch the
            ' doubled quotes.
            If dbAdressen.IsMySQL Then sValue = Replace(sValue, "\", "\\")
            Dim sFilter As String = "eTerminID = '" & sValue & "'"

            ' On no match ReadData assigns nothing, so eTerminID still holds the requested value
            ' and everything else its default. Callers check NoMatch rather than the properties.
            Call ReadByFilter(sFilter)
        Catch ex As Exception
            ' Marks the object as not loaded before reporting through msgError, so a failure
            ' anywhere in initialisation or reading looks the same to callers as an empty result.
            NoMatch = True
            Call msgError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Loads by the calendar row's ID. The integer is concatenated into the filter, so no quoting
    ''' is needed.
    ''' </summary>
    Public Sub New(_ID As Integer)

        Const cFnct As String = "Sub Tab_KalenderTermine.new "

        Try
            Call DB_Check_Init(DBGrp)

            ' ID is assigned before the read and keeps this value when no row is found. After
            ' New(42) with no match, ID is 42 and NoMatch is True, and a later SaveSync would pass
            ' 42 to Tab_eTermin_Sync.
            ID = _ID
            Dim sFilter As String = "ID = " & ID
            Call ReadByFilter(sFilter)
        Catch ex As Exception
            NoMatch = True
            Call msgError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Re-reads an existing instance by ID without calling DB_Check_Init again. Like the
    ''' constructor, it overwrites ID before reading, so a miss leaves ID at the requested value
    ''' while all other properties keep whatever an earlier load put there.
    ''' </summary>
    Public Function Read(_ID As Integer) As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.Read "

        Try
            ID = _ID
            Dim sFilter As String = "ID = " & ID
            ' The Boolean returned here is discarded. Return Not NoMatch below gives the same
            ' answer, since ReadByFilter also returns Not NoMatch.
            ReadByFilter(sFilter)

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' sFilter and sOrderBy are raw SQL fragments placed after WHERE and ORDER BY. String values
    ''' inside them must already be quoted and escaped by the caller, as the eTerminID constructor
    ''' does. Only the first matching row is loaded, so sOrderBy decides which one is kept when
    ''' several match.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cFnct As String = "Function Tab_KalenderTermine.ReadByFilter "
        cFnct = cFnct & sFilter

        Try
            ' The backend is chosen per call from dbAdressen.IsMySQL. The Access and MySQL readers
            ' differ only in their connection, command and reader types, and share
            ' SQL_getSelectStr and ReadData.
            If dbAdressen.IsMySQL Then
                Call ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                Call ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Opens a fresh OleDb connection from dbAdressen.getConnOleDB for this single query and closes
    ''' it after the first row is copied.
    ''' </summary>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cFnct As String = "Function Tab_KalenderTermine.ReadByFilterAccess "
        cFnct = cFnct & sFilter

        Try
            ' Set before anything can fail, so every early exit below (no connection, open or
            ' query error) returns False.
            NoMatch = True
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                ' When getConnOleDB returns Nothing the read is skipped without a message, and
                ' NoMatch stays True.
                If Not IsNothing(conn) Then
                    Using cmd As New OleDb.OleDbCommand(SQL_getSelectStr(sFilter, sOrderBy), conn)
                        ' Errors from opening or executing land in this inner catch. The outer
                        ' catch sees only failures from getting the connection or building the
                        ' command.
                        Try
                            conn.Open()

                            Dim dr As OleDb.OleDbDataReader
                            dr = cmd.ExecuteReader
                            ' ReadData consumes just the first row of the result; further rows are
                            ' not read.
                            Call ReadData(dr)
                            conn.Close()
                        Catch ex As Exception
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' MySQL counterpart of ReadByFilterAccess, with the same steps and the same NoMatch handling.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Const cFnct As String = "Function Tab_KalenderTermine.Read "

        Try
            NoMatch = True
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(SQL_getSelectStr(sFilter, sOrderBy), conn)
                        Try
                            conn.Open()

                            Dim dr As MySql.Data.MySqlClient.MySqlDataReader
                            dr = cmd.ExecuteReader
                            Call ReadData(dr)
                            ' Closed once the row has been copied; every value now lives in the
                            ' properties, so the reader is not used afterwards.
                            conn.Close()
                        Catch ex As Exception
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Copies one row from an OleDb reader into every property, calendar and sync columns alike.
    ''' Each call advances the reader by one row, so a caller holding a multi-row reader can step
    ''' through it by calling this repeatedly and checking the return value.
    ''' </summary>
    Public Function ReadData(dr As OleDb.OleDbDataReader) As Boolean

        Const cFnct As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' When Read returns False nothing is assigned, so values from an earlier load survive
            ' alongside NoMatch = True.
            If dr.Read Then
                ID = Col_int(dr, "ID")
                ParentID = Col_int(dr, "ParentID")
                GUID = Col_Str(dr, "GUID")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                VonDatum = Col_date(dr, "VonDatum")
                ' Times of day go through col_Time rather than Col_date, matching CmdPars_AddTime
                ' on the write side.
                VonZeit = col_Time(dr, "VonZeit")
                BisDatum = Col_date(dr, "BisDatum")
                BisZeit = col_Time(dr, "BisZeit")
                Suchbegriff = Col_Str(dr, "Suchbegriff")
                Beschreibung = Col_Str(dr, "Beschreibung")
                MeldeDatumZeit = Col_date(dr, "MeldeDatumZeit")
                ProjektID = Col_int(dr, "ProjektID")
                Belegart = Col_Str(dr, "Belegart")
                BelegNr = Col_int(dr, "BelegNr")
                KzErledigt = Col_bool(dr, "KzErledigt")
                KzAufgabe = Col_bool(dr, "KzAufgabe")
                MeldeDatum = Col_date(dr, "MeldeDatum")
                MeldeZeit = Col_date(dr, "MeldeZeit")
                AdressNr = Col_int(dr, "AdressNr")
                Adressart = Col_Str(dr, "Adressart")
                MitarbeiterNrErsteller = Col_int(dr, "MitarbeiterNrErsteller")
                Balkenfarbe = Col_int(dr, "Balkenfarbe")
                OLEntryID = Col_Str(dr, "OLEntryID")
                LastUpdated = Col_date(dr, "LastUpdated")
                GoogleUID = Col_Str(dr, "GoogleUID")
                GoogleSyncTime = Col_date(dr, "GoogleSyncTime")
                GoogleSyncMaster = Col_Str(dr, "GoogleSyncMaster")
                GoogleEditUrl = Col_Str(dr, "GoogleEditUrl")
                IsRecurring = Col_bool(dr, "IsRecurring")
                TransferStatus = Col_int(dr, "TransferStatus")
                KzOutlookNotSync = Col_bool(dr, "KzOutlookNotSync")
                ParentRecurringGUID = Col_Str(dr, "ParentRecurringGUID")
                LastUpdatedUser = Col_Str(dr, "LastUpdatedUser")

                ' These columns come from the left-joined sync table. For a calendar row without a
                ' sync row the join supplies nulls here, and what the properties then hold depends
                ' on Col_int, Col_Str and Col_date.
                KalID = Col_int(dr, "KalID")
                eTerminID = Col_Str(dr, "eTerminID")
                eTerminCalID = Col_int(dr, "eTerminCalID")
                eTerminSyncTime = Col_date(dr, "eTerminSyncTime")
                eTerminSyncMaster = Col_Str(dr, "eTerminSyncMaster")
                eTerminExternalID = Col_Str(dr, "eTerminExternalID")

                ' Cleared only after every column was copied. An exception part-way leaves the
                ' earlier properties changed but NoMatch as it was, and is reported through
                ' msgError.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function
    ''' <summary>
    ''' MySQL twin of the OleDb overload with the identical column list. A column added to one must
    ''' be added to the other, and to the matching INSERT and UPDATE statements, or the two backends
    ''' load different data.
    ''' </summary>
    Public Function ReadData(dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean

        Const cFnct As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If dr.Read Then
                ID = Col_int(dr, "ID")
                ParentID = Col_int(dr, "ParentID")
                GUID = Col_Str(dr, "GUID")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                VonDatum = Col_date(dr, "VonDatum")
                VonZeit = col_Time(dr, "VonZeit")
                BisDatum = Col_date(dr, "BisDatum")
                BisZeit = col_Time(dr, "BisZeit")
                Suchbegriff = Col_Str(dr, "Suchbegriff")
                Beschreibung = Col_Str(dr, "Beschreibung")
                MeldeDatumZeit = Col_date(dr, "MeldeDatumZeit")
                ProjektID = Col_int(dr, "ProjektID")
                Belegart = Col_Str(dr, "Belegart")
                BelegNr = Col_int(dr, "BelegNr")
                KzErledigt = Col_bool(dr, "KzErledigt")
                KzAufgabe = Col_bool(dr, "KzAufgabe")
                MeldeDatum = Col_date(dr, "MeldeDatum")
                MeldeZeit = Col_date(dr, "MeldeZeit")
                AdressNr = Col_int(dr, "AdressNr")
                Adressart = Col_Str(dr, "Adressart")
                MitarbeiterNrErsteller = Col_int(dr, "MitarbeiterNrErsteller")
                Balkenfarbe = Col_int(dr, "Balkenfarbe")
                OLEntryID = Col_Str(dr, "OLEntryID")
                LastUpdated = Col_date(dr, "LastUpdated")
                GoogleUID = Col_Str(dr, "GoogleUID")
                GoogleSyncTime = Col_date(dr, "GoogleSyncTime")
                GoogleSyncMaster = Col_Str(dr, "GoogleSyncMaster")
                GoogleEditUrl = Col_Str(dr, "GoogleEditUrl")
                IsRecurring = Col_bool(dr, "IsRecurring")
                TransferStatus = Col_int(dr, "TransferStatus")
                KzOutlookNotSync = Col_bool(dr, "KzOutlookNotSync")
                ParentRecurringGUID = Col_Str(dr, "ParentRecurringGUID")
                LastUpdatedUser = Col_Str(dr, "LastUpdatedUser")
                ' Each column is fetched by name, so the order of these assignments has no effect
                ' on the result.
                KalID = Col_int(dr, "KalID")
                eTerminID = Col_Str(dr, "eTerminID")
                eTerminCalID = Col_int(dr, "eTerminCalID")
                eTerminSyncTime = Col_date(dr, "eTerminSyncTime")
                eTerminSyncMaster = Col_Str(dr, "eTerminSyncMaster")
                eTerminExternalID = Col_Str(dr, "eTerminExternalID")

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Inserts the calendar part only and, on success, stores the generated key in ID. The sync
    ''' part needs a separate InsertSync or SaveSync afterwards. Returns False when the connection
    ''' is missing or any step throws.
    ''' </summary>
    Public Function InsertKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.Insert "
        Dim bReturn As Boolean = False

        Try
            ' Each write method opens its own connection, so InsertKal followed by InsertSync are
            ' two independent statements with no shared transaction; a failure in the second
            ' leaves the calendar row in place.
            If dbAdressen.IsMySQL Then
                bReturn = InsertMySQLKal()
            Else
                bReturn = InsertAccessKal()
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    Private Function InsertAccessKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.InsertAccess "
        Dim bReturn As Boolean = False

        Try
            ' A fresh connection is taken per insert. When getConnOleDB returns Nothing the method
            ' returns False without any message.
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                If Not IsNothing(conn) Then
                    Dim sSQL As String

                    ' ID is absent from the column list and read back afterwards. OleDb ignores
                    ' parameter names and fills the ? placeholders by position, so the parameter
                    ' calls below must follow this column list exactly; a new column needs a ?
                    ' here and a parameter at the same place.
                    sSQL = "INSERT INTO " & TableNameKal & " ([ParentID], [MitarbeiterNr], [VonDatum], [VonZeit], [BisDatum], [BisZeit], [Suchbegriff], [Beschreibung], [MeldeDatumZeit], [ProjektID], [Belegart], [BelegNr], [KzErledigt], [KzAufgabe], [MeldeDatum], [MeldeZeit], [AdressNr], [Adressart], [MitarbeiterNrErsteller], [Balkenfarbe], [OLEntryID], [LastUpdated], [GoogleUID], [GoogleSyncTime], [GoogleSyncMaster], [GoogleEditUrl], [IsRecurring], [TransferStatus], [KzOutlookNotSync], [ParentRecurringGUID], [LastUpdatedUser]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                        cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                        ' The date and time helpers receive cmd and are called in sequence with
                        ' the other parameter calls. On the Access side their position must
                        ' therefore still match the column order.
                        CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                        CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                        CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                        CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                        ' Text goes through c_left with a limit per column: 50 here and for
                        ' LastUpdatedUser, 15 for Belegart, 10 for Adressart, 250 for OLEntryID
                        ' and GoogleUID, 6 for GoogleSyncMaster and 36 for ParentRecurringGUID.
                        ' Beschreibung and GoogleEditUrl are bound as LongVarChar without a limit.
                        ' The same limits appear in both update statements and in the MySQL
                        ' insert.
                        cmd.Parameters.Add("@Suchbegriff", OleDb.OleDbType.VarChar).Value = c_left(Suchbegriff, 50)
                        cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                        cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                        cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                        cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                        cmd.Parameters.Add("@KzErledigt", OleDb.OleDbType.Boolean).Value = KzErledigt
                        cmd.Parameters.Add("@KzAufgabe", OleDb.OleDbType.Boolean).Value = KzAufgabe
                        CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                        CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                        cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                        cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                        cmd.Parameters.Add("@MitarbeiterNrErsteller", OleDb.OleDbType.Integer).Value = MitarbeiterNrErsteller
                        cmd.Parameters.Add("@Balkenfarbe", OleDb.OleDbType.Integer).Value = Balkenfarbe
                        cmd.Parameters.Add("@OLEntryID", OleDb.OleDbType.VarChar).Value = c_left(OLEntryID, 250)
                        ' LastUpdated and LastUpdatedUser are written as the properties hold them.
                        ' Nothing here stamps the current time or user, so callers set them before
                        ' InsertKal or UpdateKal.
                        CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                        cmd.Parameters.Add("@GoogleUID", OleDb.OleDbType.VarChar).Value = c_left(GoogleUID, 250)
                        CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                        cmd.Parameters.Add("@GoogleSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(GoogleSyncMaster, 6)
                        cmd.Parameters.Add("@GoogleEditUrl", OleDb.OleDbType.LongVarChar).Value = GoogleEditUrl
                        cmd.Parameters.Add("@IsRecurring", OleDb.OleDbType.Boolean).Value = IsRecurring
                        cmd.Parameters.Add("@TransferStatus", OleDb.OleDbType.Integer).Value = TransferStatus
                        cmd.Parameters.Add("@KzOutlookNotSync", OleDb.OleDbType.Boolean).Value = KzOutlookNotSync
                        cmd.Parameters.Add("@ParentRecurringGUID", OleDb.OleDbType.VarChar).Value = c_left(ParentRecurringGUID, 36)
                        cmd.Parameters.Add("@LastUpdatedUser", OleDb.OleDbType.VarChar).Value = c_left(LastUpdatedUser, 50)

                        Try
                            conn.Open()
                            ' ExecuteScalar runs the INSERT; its return value is not used.
                            cmd.ExecuteScalar()

                            ' The new key is fetched through OleDb_GetAutoID on the connection
                            ' that ran the INSERT, before it is closed. Moving Close above this
                            ' line would hand the helper a closed connection.
                            ID = OleDb_GetAutoID(conn)

                            conn.Close()
                            ' Set only after the key has been read, so a failure in
                            ' OleDb_GetAutoID also yields False even though the INSERT has already
                            ' run.
                            bReturn = True
                        Catch ex As Exception
                            ' The connection is closed here too before the error is reported,
                            ' covering the case where Open succeeded and the command failed.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Runs the INSERT and the key query as one batch on one connection, so the generated ID comes
    ''' back from ExecuteScalar.
    ''' </summary>
    Private Function InsertMySQLKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.InsertMySQL "
        Dim bReturn As Boolean = False

        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then

                    Dim sSQL As String = "INSERT INTO " & TableNameKal & " (`ParentID`, `MitarbeiterNr`, `VonDatum`, `VonZeit`, `BisDatum`, `BisZeit`, `Suchbegriff`, `Beschreibung`, `MeldeDatumZeit`, `ProjektID`, `Belegart`, `BelegNr`, `KzErledigt`, `KzAufgabe`, `MeldeDatum`, `MeldeZeit`, `AdressNr`, `Adressart`, `MitarbeiterNrErsteller`, `Balkenfarbe`, `OLEntryID`, `LastUpdated`, `GoogleUID`, `GoogleSyncTime`, `GoogleSyncMaster`, `GoogleEditUrl`, `IsRecurring`, `TransferStatus`, `KzOutlookNotSync`, `ParentRecurringGUID`, `LastUpdatedUser`) VALUES (@ParentID, @MitarbeiterNr, @VonDatum, @VonZeit, @BisDatum, @BisZeit, @Suchbegriff, @Beschreibung, @MeldeDatumZeit, @ProjektID, @Belegart, @BelegNr, @KzErledigt, @KzAufgabe, @MeldeDatum, @MeldeZeit, @AdressNr, @Adressart, @MitarbeiterNrErsteller, @Balkenfarbe, @OLEntryID, @LastUpdated, @GoogleUID, @GoogleSyncTime, @GoogleSyncMaster, @GoogleEditUrl, @IsRecurring, @TransferStatus, @KzOutlookNotSync, @ParentRecurringGUID, @LastUpdatedUser)"
                    ' In MySQL, LAST_INSERT_ID is scoped to the connection, so appending it to the
                    ' same command returns this row's auto-increment key as the batch's scalar
                    ' result, even if other clients insert at the same time.
                    sSQL = sSQL & ";" & "SELECT LAST_INSERT_ID();"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)

                        ' MySQL parameters are matched by name, so their names must match the @
                        ' placeholders in sSQL. Values not passed through the date helpers take
                        ' their database type from what AddWithValue infers from the .NET type.
                        cmd.Parameters.AddWithValue("@ParentID", ParentID)
                        cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                        CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                        CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                        CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                        CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                        cmd.Parameters.AddWithValue("@Suchbegriff", c_left(Suchbegriff, 50))
                        cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                        cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                        cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                        cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                        cmd.Parameters.AddWithValue("@KzErledigt", KzErledigt)
                        cmd.Parameters.AddWithValue("@KzAufgabe", KzAufgabe)
                        CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                        CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                        cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                        cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                        cmd.Parameters.AddWithValue("@MitarbeiterNrErsteller", MitarbeiterNrErsteller)
                        cmd.Parameters.AddWithValue("@Balkenfarbe", Balkenfarbe)
                        cmd.Parameters.AddWithValue("@OLEntryID", c_left(OLEntryID, 250))
                        CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                        cmd.Parameters.AddWithValue("@GoogleUID", c_left(GoogleUID, 250))
                        CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                        cmd.Parameters.AddWithValue("@GoogleSyncMaster", c_left(GoogleSyncMaster, 6))
                        cmd.Parameters.AddWithValue("@GoogleEditUrl", GoogleEditUrl)
                        cmd.Parameters.AddWithValue("@IsRecurring", IsRecurring)
                        cmd.Parameters.AddWithValue("@TransferStatus", TransferStatus)
                        cmd.Parameters.AddWithValue("@KzOutlookNotSync", KzOutlookNotSync)
                        cmd.Parameters.AddWithValue("@ParentRecurringGUID", c_left(ParentRecurringGUID, 36))
                        cmd.Parameters.AddWithValue("@LastUpdatedUser", c_left(LastUpdatedUser, 50))

                        Try
                            conn.Open()
                            ' The scalar from SELECT LAST_INSERT_ID() passes through c_int before
                            ' landing in ID.
                            ID = c_int(cmd.ExecuteScalar())

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Writes the sync part for the current calendar row, choosing between InsertSync and
    ''' UpdateSync. With ID 0 it inserts at once with whatever KalID holds. Otherwise it builds
    ''' Tab_eTermin_Sync(ID), inserts when that reports NoMatch and updates otherwise. Example:
    ''' after New(42) on a row whose Tab_eTermin_Sync(42) reports NoMatch, KalID becomes 42 and a
    ''' sync row with KalID 42 is inserted.
    ''' </summary>
    Public Function SaveSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.SaveSync "

        Dim bReturn As Boolean = False

        Try
            ' With no calendar key, no check is made and the row is written with the current
            ' KalID, which is 0 unless the caller set it.
            If ID = 0 Then
                bReturn = InsertSync()
            Else
                Dim c As New Tab_eTermin_Sync(ID)
                If c.NoMatch Then
                    ' KalID is set only on this branch, linking the new sync row to the loaded
                    ' calendar row.
                    KalID = ID
                    bReturn = InsertSync()
                Else
                    ' UpdateSync targets WHERE KalID = KalID, not ID, so on this path KalID must
                    ' already hold the link value. After a read that found a sync row it does,
                    ' because the join makes it equal to the calendar ID.
                    bReturn = UpdateSync()
                End If
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Inserts the six sync columns. Unlike InsertKal it reads back no generated key, so ID and
    ''' KalID stay as they are.
    ''' </summary>
    Public Function InsertSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.Insert "
        Dim bReturn As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                bReturn = InsertMySQLSync()
            Else
                bReturn = InsertAccessSync()
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    Private Function InsertAccessSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.InsertAccess "
        Dim bReturn As Boolean = False

        Try
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                If Not IsNothing(conn) Then
                    Dim sSQL As String
                    ' Positional ? placeholders again: the six parameter calls below must keep
                    ' this column order.
                    sSQL = "INSERT INTO " & TableNameSync & " ([KalID], [eTerminID], [eTerminCalID], [eTerminSyncTime], [eTerminSyncMaster], [eTerminExternalID]) VALUES (?, ?, ?, ?, ?, ?)"

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        cmd.Parameters.Add("@KalID", OleDb.OleDbType.Integer).Value = KalID
                        ' eTerminID and eTerminExternalID are limited through c_left to 50,
                        ' eTerminSyncMaster to 10.
                        cmd.Parameters.Add("@eTerminID", OleDb.OleDbType.VarChar).Value = c_left(eTerminID, 50)
                        cmd.Parameters.Add("@eTerminCalID", OleDb.OleDbType.Integer).Value = eTerminCalID
                        ' eTerminSyncTime is written as held. Callers set it before InsertSync,
                        ' UpdateSync or SaveSync if the sync moment is to be recorded.
                        CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
                        cmd.Parameters.Add("@eTerminSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(eTerminSyncMaster, 10)
                        cmd.Parameters.Add("@eTerminExternalID", OleDb.OleDbType.VarChar).Value = c_left(eTerminExternalID, 50)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' MySQL twin of InsertAccessSync, with named parameters and the same limits.
    ''' </summary>
    Private Function InsertMySQLSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.InsertMySQL "
        Dim bReturn As Boolean = False

        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then
                    Dim sSQL As String
                    sSQL = "INSERT INTO " & TableNameSync & " (`KalID`, `eTerminID`, `eTerminCalID`, `eTerminSyncTime`, `eTerminSyncMaster`, `eTerminExternalID`) VALUES (@KalID, @eTerminID, @eTerminCalID, @eTerminSyncTime, @eTerminSyncMaster, @eTerminExternalID)"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)

                        cmd.Parameters.AddWithValue("@KalID", KalID)
                        cmd.Parameters.AddWithValue("@eTerminID", c_left(eTerminID, 50))
                        cmd.Parameters.AddWithValue("@eTerminCalID", eTerminCalID)
                        CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
                        cmd.Parameters.AddWithValue("@eTerminSyncMaster", c_left(eTerminSyncMaster, 10))
                        cmd.Parameters.AddWithValue("@eTerminExternalID", c_left(eTerminExternalID, 50))

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Writes every calendar column except ID back to the row whose ID equals the ID property, so
    ''' ID must come from a read or from InsertKal. True means the statement ran without an
    ''' exception; an ID that matches no row also gives True, with nothing changed.
    ''' </summary>
    Public Function UpdateKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.Update "
        Dim bReturn As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                bReturn = UpdateMySQLKal()
            Else
                bReturn = UpdateAccessKal()
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    Private Function UpdateAccessKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.Update "
        Dim bReturn As Boolean = False

        Try
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                If Not IsNothing(conn) Then
                    Dim sSQL As String

                    ' ID is concatenated as a number into the WHERE clause rather than bound, so
                    ' the 31 placeholders map one-to-one onto the 31 parameters added below.
                    sSQL = "UPDATE " & TableNameKal & " SET  [ParentID] = ?, [MitarbeiterNr] = ?, [VonDatum] = ?, [VonZeit] = ?, [BisDatum] = ?, [BisZeit] = ?, [Suchbegriff] = ?, [Beschreibung] = ?, [MeldeDatumZeit] = ?, [ProjektID] = ?, [Belegart] = ?, [BelegNr] = ?, [KzErledigt] = ?, [KzAufgabe] = ?, [MeldeDatum] = ?, [MeldeZeit] = ?, [AdressNr] = ?, [Adressart] = ?, [MitarbeiterNrErsteller] = ?, [Balkenfarbe] = ?, [OLEntryID] = ?, [LastUpdated] = ?, [GoogleUID] = ?, [GoogleSyncTime] = ?, [GoogleSyncMaster] = ?, [GoogleEditUrl] = ?, [IsRecurring] = ?, [TransferStatus] = ?, [KzOutlookNotSync] = ?, [ParentRecurringGUID] = ?, [LastUpdatedUser] = ?  WHERE ID = " & ID

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                        cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                        CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                        CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                        CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                        CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                        cmd.Parameters.Add("@Suchbegriff", OleDb.OleDbType.VarChar).Value = c_left(Suchbegriff, 50)
                        cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                        cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                        cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                        cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                        cmd.Parameters.Add("@KzErledigt", OleDb.OleDbType.Boolean).Value = KzErledigt
                        cmd.Parameters.Add("@KzAufgabe", OleDb.OleDbType.Boolean).Value = KzAufgabe
                        CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                        CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                        cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                        cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                        cmd.Parameters.Add("@MitarbeiterNrErsteller", OleDb.OleDbType.Integer).Value = MitarbeiterNrErsteller
                        cmd.Parameters.Add("@Balkenfarbe", OleDb.OleDbType.Integer).Value = Balkenfarbe
                        cmd.Parameters.Add("@OLEntryID", OleDb.OleDbType.VarChar).Value = c_left(OLEntryID, 250)
                        CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                        cmd.Parameters.Add("@GoogleUID", OleDb.OleDbType.VarChar).Value = c_left(GoogleUID, 250)
                        CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                        cmd.Parameters.Add("@GoogleSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(GoogleSyncMaster, 6)
                        cmd.Parameters.Add("@GoogleEditUrl", OleDb.OleDbType.LongVarChar).Value = GoogleEditUrl
                        cmd.Parameters.Add("@IsRecurring", OleDb.OleDbType.Boolean).Value = IsRecurring
                        cmd.Parameters.Add("@TransferStatus", OleDb.OleDbType.Integer).Value = TransferStatus
                        cmd.Parameters.Add("@KzOutlookNotSync", OleDb.OleDbType.Boolean).Value = KzOutlookNotSync
                        cmd.Parameters.Add("@ParentRecurringGUID", OleDb.OleDbType.VarChar).Value = c_left(ParentRecurringGUID, 36)
                        cmd.Parameters.Add("@LastUpdatedUser", OleDb.OleDbType.VarChar).Value = c_left(LastUpdatedUser, 50)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' MySQL update with named parameters. The SET list and the bindings mirror UpdateAccessKal.
    ''' </summary>
    Private Function UpdateMySQLKal() As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.Update "
        Dim bReturn As Boolean = False

        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then

                    Dim sSQL As String = "UPDATE " & TableNameKal & " SET  `ParentID`=@ParentID, `MitarbeiterNr`=@MitarbeiterNr, `VonDatum`=@VonDatum, `VonZeit`=@VonZeit, `BisDatum`=@BisDatum, `BisZeit`=@BisZeit, `Suchbegriff`=@Suchbegriff, `Beschreibung`=@Beschreibung, `MeldeDatumZeit`=@MeldeDatumZeit, `ProjektID`=@ProjektID, `Belegart`=@Belegart, `BelegNr`=@BelegNr, `KzErledigt`=@KzErledigt, `KzAufgabe`=@KzAufgabe, `MeldeDatum`=@MeldeDatum, `MeldeZeit`=@MeldeZeit, `AdressNr`=@AdressNr, `Adressart`=@Adressart, `MitarbeiterNrErsteller`=@MitarbeiterNrErsteller, `Balkenfarbe`=@Balkenfarbe, `OLEntryID`=@OLEntryID, `LastUpdated`=@LastUpdated, `GoogleUID`=@GoogleUID, `GoogleSyncTime`=@GoogleSyncTime, `GoogleSyncMaster`=@GoogleSyncMaster, `GoogleEditUrl`=@GoogleEditUrl, `IsRecurring`=@IsRecurring, `TransferStatus`=@TransferStatus, `KzOutlookNotSync`=@KzOutlookNotSync, `ParentRecurringGUID`=@ParentRecurringGUID, `LastUpdatedUser`=@LastUpdatedUser  WHERE ID = " & ID

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)

                        cmd.Parameters.AddWithValue("@ParentID", ParentID)
                        cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                        CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                        CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                        CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                        CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                        cmd.Parameters.AddWithValue("@Suchbegriff", c_left(Suchbegriff, 50))
                        cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                        cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                        cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                        cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                        cmd.Parameters.AddWithValue("@KzErledigt", KzErledigt)
                        cmd.Parameters.AddWithValue("@KzAufgabe", KzAufgabe)
                        CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                        CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                        cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                        cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                        cmd.Parameters.AddWithValue("@MitarbeiterNrErsteller", MitarbeiterNrErsteller)
                        cmd.Parameters.AddWithValue("@Balkenfarbe", Balkenfarbe)
                        cmd.Parameters.AddWithValue("@OLEntryID", c_left(OLEntryID, 250))
                        CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                        cmd.Parameters.AddWithValue("@GoogleUID", c_left(GoogleUID, 250))
                        CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                        cmd.Parameters.AddWithValue("@GoogleSyncMaster", c_left(GoogleSyncMaster, 6))
                        cmd.Parameters.AddWithValue("@GoogleEditUrl", GoogleEditUrl)
                        cmd.Parameters.AddWithValue("@IsRecurring", IsRecurring)
                        cmd.Parameters.AddWithValue("@TransferStatus", TransferStatus)
                        cmd.Parameters.AddWithValue("@KzOutlookNotSync", KzOutlookNotSync)
                        cmd.Parameters.AddWithValue("@ParentRecurringGUID", c_left(ParentRecurringGUID, 36))
                        cmd.Parameters.AddWithValue("@LastUpdatedUser", c_left(LastUpdatedUser, 50))

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Writes the sync columns to the sync row linked by KalID. KalID itself is not in the SET
    ''' list, so an update never moves a sync row to another calendar row.
    ''' </summary>
    Public Function UpdateSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.Update "
        Dim bReturn As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                bReturn = UpdateMySQLSync()
            Else
                bReturn = UpdateAccessSync()
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    Private Function UpdateAccessSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.Update "
        Dim bReturn As Boolean = False

        Try
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                If Not IsNothing(conn) Then
                    Dim sSQL As String

                    ' Only sync rows with this KalID are changed; with KalID 0 the statement
                    ' targets rows whose KalID is 0.
                    sSQL = "UPDATE " & TableNameSync & " SET  [eTerminID] = ?, [eTerminCalID] = ?, [eTerminSyncTime] = ?, [eTerminSyncMaster] = ?, [eTerminExternalID] = ?  WHERE KalID = " & KalID

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        ' eTerminID is part of the SET list, so an update can replace the eTermin
                        ' ID of an existing link.
                        cmd.Parameters.Add("@eTerminID", OleDb.OleDbType.VarChar).Value = c_left(eTerminID, 50)
                        cmd.Parameters.Add("@eTerminCalID", OleDb.OleDbType.Integer).Value = eTerminCalID
                        CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
                        cmd.Parameters.Add("@eTerminSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(eTerminSyncMaster, 10)
                        cmd.Parameters.Add("@eTerminExternalID", OleDb.OleDbType.VarChar).Value = c_left(eTerminExternalID, 50)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' MySQL twin of UpdateAccessSync, with named parameters and the same limits.
    ''' </summary>
    Private Function UpdateMySQLSync() As Boolean

        Const cFnct As String = "Function Tab_eTermin_Sync.Update "
        Dim bReturn As Boolean = False

        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then

                    Dim sSQL As String = "UPDATE " & TableNameSync & " SET  `eTerminID`=@eTerminID, `eTerminCalID`=@eTerminCalID, `eTerminSyncTime`=@eTerminSyncTime, `eTerminSyncMaster`=@eTerminSyncMaster, `eTerminExternalID`=@eTerminExternalID WHERE KalID = " & KalID

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)

                        cmd.Parameters.AddWithValue("@eTerminID", c_left(eTerminID, 50))
                        cmd.Parameters.AddWithValue("@eTerminCalID", eTerminCalID)
                        CmdPars_AddDate(cmd, "eTerminSyncTime", eTerminSyncTime)
                        cmd.Parameters.AddWithValue("@eTerminSyncMaster", c_left(eTerminSyncMaster, 10))
                        cmd.Parameters.AddWithValue("@eTerminExternalID", c_left(eTerminExternalID, 50))

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Like every other method, this path takes the backend check and the connection from
    ''' dbAdressen. Only rows in TableNameKal are deleted; sync rows are not touched
    ''' here.
    ''' </summary>
    Public Function DeleteByFilterKal(sFilter As String) As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.DeleteByFilter "

        Dim bReturn As Boolean = False

        Try
            If dbAdressen.IsMySQL Then
                bReturn = DeleteByFilterMySQLKal(sFilter)
            Else
                bReturn = DeleteByFilterAccessKal(sFilter)
            End If
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Deletes calendar rows by passing TableNameKal and sFilter to SQL_GetDelStr. This method
    ''' hands the filter on unchanged, so quoting and escaping are the caller's task, as in
    ''' ReadByFilter.
    ''' </summary>
    Private Function DeleteByFilterAccessKal(sFilter As String) As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.DeleteByFilterMySQL "
        Dim bReturn As Boolean = False

        Try
            Using conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
                If Not IsNothing(conn) Then
                    Dim sSQL As String
                    sSQL = SQL_GetDelStr(TableNameKal, sFilter)

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            ' True means only that no exception occurred. The number of deleted
                            ' rows is not checked, so a filter that matches nothing still returns
                            ' True.
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' MySQL twin of DeleteByFilterAccessKal, with the same filter handling.
    ''' </summary>
    Private Function DeleteByFilterMySQLKal(sFilter As String) As Boolean

        Const cFnct As String = "Function Tab_KalenderTermine.DeleteByFilterAccess "

        Dim bReturn As Boolean = False

        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
                If Not IsNothing(conn) Then

                    Dim sSQL As String = SQL_GetDelStr(TableNameKal, sFilter)

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()

                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            Call msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex)
        End Try

        Return bReturn
    End Function
    ''' <summary>
    ''' Builds the SELECT for all reads: the calendar table left-joined to the sync table on ID =
    ''' KalID, so calendar rows without sync data are still returned. Every call from this class
    ''' leaves sFelder, iLimit and iOffset at their defaults.
    ''' </summary>
    Private Function SQL_getSelectStr(sFilter As String, sOrderBy As String, Optional sFelder As String = "", Optional iLimit As Integer = 0, Optional iOffset As Integer = 0) As String

        Dim sSQL As String = ""

        Try
            ' With sFelder given, only those columns are selected. ReadData requests each column
            ' by name, so a reduced list still has to supply every column it asks for.
            If Len(sFelder) <> 0 Then
                sSQL = "SELECT " & sFelder & " FROM kalendertermine  Left Join etermin_sync ON kalendertermine.ID = etermin_sync.KalID"
            Else
                sSQL = "SELECT kalendertermine.*, etermin_sync.* FROM kalendertermine  Left Join etermin_sync ON kalendertermine.ID = etermin_sync.KalID"
            End If

            ' An empty filter adds no WHERE clause, so ReadByFilter("") loads the first row of the
            ' whole join.
            If Len(sFilter) <> 0 Then
                ' Every asterisk in the filter becomes a percent sign, so a * wildcard written by
                ' the caller reaches both backends as the SQL % wildcard: Suchbegriff LIKE 'Mei*'
                ' is sent as Suchbegriff LIKE 'Mei%'. An asterisk inside a quoted value is
                ' replaced as well.
                sFilter = Replace(sFilter, "*", "%")
                sSQL = sSQL & " WHERE " & sFilter
            End If

            ' ORDER BY follows WHERE. Without an order, the row ReadData loads is whichever the
            ' database returns first.
            If Len(sOrderBy) <> 0 Then sSQL = sSQL & " ORDER BY " & sOrderBy
            ' LIMIT with an optional OFFSET uses MySQL syntax: iLimit 10 and iOffset 20 give "
            ' Limit 10 Offset 20". An offset without a positive limit is dropped.
            If iLimit > 0 Then
                sSQL = sSQL & " Limit " & iLimit
                If iOffset > 0 Then sSQL = sSQL & " Offset " & iOffset
            End If

        Catch ex As Exception

        End Try

        ' If an exception occurs while building, the string built up to that point is returned.
        Return sSQL
    End Function
#Enable Warning IDE1006 ' Benennungsstile: Primäre Bezeichner müssen mit einem Großbuchstaben beginnen
End Class
