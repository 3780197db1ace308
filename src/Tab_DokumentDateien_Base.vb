' Maps one row of the DokumentDateien table onto public properties, and reads, inserts, updates
' and deletes such rows in either an Access database through OleDb or a MySQL database. The
' backend is chosen on every call from dbBriefe.IsMySQL. Each public operation (ReadByFilter,
' Insert, Update, DeleteByFilter) only dispatches to a private Access or MySQL twin, and the two
' twins build the same statement with their backend's quoting and parameter style. Reads copy the
' first returned row into the properties and record the outcome in the shared NoMatch flag, while
' Insert and Update send the current property values back, so a typical cycle is construct or
' Read, change properties, then Update. Errors are caught at every level, passed to msgError and
' turned into a False result instead of being thrown.
Option Compare Text
''' <summary>
''' Declared MustInherit, so it is used only through a derived class. All members work on the one
''' instance's properties, so an object holds one row at a time, and two reads on the same object
''' overwrite each other's values.
''' </summary>
Public MustInherit Class Tab_DokumentDateien_Base

    ''' <summary>
    ''' Group name handed to DB_Check_Init by both constructors before any database access; the
    ''' database calls themselves all go through dbBriefe.
    ''' </summary>
    Public Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' Inserted verbatim after FROM, INTO, UPDATE and Delete from in all eight statements, without
    ''' any quoting, so changing it points every query of this class at another table.
    ''' </summary>
    Public Property TableName As String = "DokumentDateien"
    ''' <summary>
    ''' Outcome of the last read. Each backend read sets it True before querying and False only once
    ''' a row has been copied, and the key constructor sets it True on an exception. Read and
    ''' ReadByFilter return its negation. It starts False, so an object that has never read reports
    ''' a match.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ' Tabelle: DokumentDateien

    Public Property DateiNr As String = ""
    Public Property DateiBez As String = ""
    Public Property DokumentNr As String = ""
    Public Property Grp As String = ""
    Public Property Suchwort1 As String = ""
    Public Property Suchwort2 As String = ""
    Public Property Suchwort3 As String = ""
    Public Property Beschreibung As String = ""
    Public Property DateiName As String = ""
    Public Property DateiEndung As String = ""
    ''' <summary>
    ''' Has no initializer, so until a read or an assignment it holds the default Date value, which
    ''' Insert and Update pass unchanged to CmdPars_AddDate; NUGesendet and M_lastModified behave
    ''' the same way.
    ''' </summary>
    Public Property DatumZeit As Date
    Public Property DateiKByte As Double = 0
    Public Property ProjektID As Integer = 0
    Public Property Belegart As String = ""
    Public Property BelegNr As Integer = 0
    Public Property Adressart As String = ""
    Public Property AdressNr As Integer = 0
    Public Property ObjID As Integer = 0
    Public Property Objekt As String = ""
    Public Property AnlID As Integer = 0
    Public Property AnlType As String = ""
    Public Property MitarbNr As Integer = 0
    Public Property NUGesendet As Date
    Public Property M_AttachmentID As Integer = 0
    Public Property M_Deleted As Boolean = False
    Public Property M_ReadOnly As Boolean = False
    Public Property M_lastModified As Date
    Public Property InvoiceID As Integer = 0
    Public Property JobID As Integer = 0
    Public Property wsDaigUNR As String = ""
    Public Property wsDaigProject As String = ""
    Public Property Formular_GUID As String = ""
    Public Property wsPromosObjNr As String = ""
    ''' <summary>
    ''' Stored and returned like any other column, as is M_ReadOnly. Nothing in this class refuses
    ''' Update or DeleteByFilter when either flag is True.
    ''' </summary>
    Public Property KzReadOnly As Boolean = False
    ''' <summary>
    ''' Only prepares the BRIEFE group. The properties keep their initial defaults and NoMatch stays
    ''' False until a read runs.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the row whose DateiNr equals the given key. The key is stored first, so it remains in
    ''' DateiNr even when nothing is found, because the backend reads leave the properties untouched
    ''' on no match. Example: the key O'Neil becomes the filter DateiNr = 'O''Neil'.
    ''' </summary>
    Public Sub New(ByVal _DateiNr As String)
        Dim msg As String = "Sub Tab_DokumentDateien.new "
        Try
            DB_Check_Init(DBGrp)
            DateiNr = _DateiNr
            Dim sFilter As String = "DateiNr = '" & EscapeSqlValue(DateiNr) & "'"
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            ' Forcing NoMatch here matters because an exception thrown before any backend read
            ' ran, for instance from DB_Check_Init, would otherwise leave the initial False and
            ' the object would look found.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' Same lookup as the key constructor but without calling DB_Check_Init, so it relies on a
    ''' constructor having prepared the group. Returns True only when a row was copied. If an
    ''' exception occurs before the backend read runs, the result reflects whatever the previous
    ''' read left in NoMatch.
    ''' </summary>
    Public Function Read(ByVal _DateiNr As String) As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Read "
        Try
            DateiNr = _DateiNr
            Dim sFilter As String = "DateiNr = '" & EscapeSqlValue(DateiNr) & "'"
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Makes a value fit inside single quotes in a filter. Every ' is doubled for both backends,
    ''' and on MySQL every backslash is doubled first, because MySQL string literals treat backslash
    ''' as an escape character by default. Example on MySQL: C:\Briefe\A'1 becomes C:\\Briefe\\A''1;
    ''' on Access only the quote is doubled, giving C:\Briefe\A''1.
    ''' </summary>
    Private Shared Function EscapeSqlValue(ByVal sValue As String) As String
        Dim sResult As String = sValue
        If dbBriefe.IsMySQL Then
            sResult = Replace(sResult, "\", "\\")
        End If
        Return Replace(sResult, "'", "''")
    End Function
    ''' <summary>
    ''' Public entry point for any read. sFilter is a raw SQL condition without the WHERE keyword,
    ''' and sOrderBy is a raw ORDER BY list; both go into the statement as given, so callers must
    ''' quote and escape values themselves, as the key lookups do with EscapeSqlValue. Returns True
    ''' when a row was found.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.ReadByFilter " & sFilter
        Try

            ' IsMySQL is evaluated on each call, so the backend in effect at the moment of the
            ' read is the one used, not the one active when the object was created.
            If dbBriefe.IsMySQL Then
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
    ''' Builds SELECT * FROM DokumentDateien, adds WHERE filter and ORDER BY list when they are
    ''' non-empty, and copies the first returned row into the properties. With an empty filter the
    ''' whole table is queried and its first row taken, so sOrderBy decides which row wins. Example:
    ''' the filter DateiName LIKE 'Rech*' with the order DatumZeit DESC gives SELECT * FROM
    ''' DokumentDateien WHERE DateiName LIKE 'Rech%' ORDER BY DatumZeit DESC.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.ReadByFilterAccess " & sFilter
        Try
            ' Set before anything can fail, so a missing connection, an open error, a query error
            ' or an empty result all leave the object reporting no match.
            NoMatch = True
            Using cnn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
                ' When getConnOleDB returns Nothing, no query runs, NoMatch stays True and the
                ' properties keep their old values.
                If Not IsNothing(cnn) Then
                    Dim sSQL As String = "SELECT * FROM " & TableName
                    ' Len returns the length, which VB converts to Boolean, so any non-empty
                    ' filter counts as True and an empty one is skipped.
                    If Len(sFilter) Then
                        ' Every asterisk becomes %, the SQL LIKE wildcard, so callers can write
                        ' patterns with *. The replacement applies anywhere in the text, including
                        ' inside quoted values.
                        sFilter = Replace(sFilter, "*", "%")
                        sSQL += " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL += " ORDER BY " & sOrderBy
                    End If
                    Using cmd As New OleDb.OleDbCommand(sSQL, cnn)
                        Try
                            cnn.Open()
                            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
                            ' Only the first row is used: its columns are copied and the loop is
                            ' left at once, so further matches are ignored. When no row comes
                            ' back, none of the properties is touched; they keep the values of the
                            ' previous read or their defaults.
                            While dr.Read()
                                ' Each Col_ call takes the reader and a column name. These names
                                ' must match the table and mirror the column lists of the insert
                                ' and update statements, and the MySQL read copies the same
                                ' columns in the same way.
                                DateiNr = Col_Str(dr, "DateiNr", 0)
                                DateiBez = Col_Str(dr, "DateiBez", 0)
                                DokumentNr = Col_Str(dr, "DokumentNr", 0)
                                Grp = Col_Str(dr, "Grp", 0)
                                Suchwort1 = Col_Str(dr, "Suchwort1", 0)
                                Suchwort2 = Col_Str(dr, "Suchwort2", 0)
                                Suchwort3 = Col_Str(dr, "Suchwort3", 0)
                                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                                DateiName = Col_Str(dr, "DateiName", 0)
                                DateiEndung = Col_Str(dr, "DateiEndung", 0)
                                DatumZeit = Col_date(dr, "DatumZeit")
                                DateiKByte = Col_dbl(dr, "DateiKByte")
                                ProjektID = Col_int(dr, "ProjektID")
                                Belegart = Col_Str(dr, "Belegart", 0)
                                BelegNr = Col_int(dr, "BelegNr")
                                Adressart = Col_Str(dr, "Adressart", 0)
                                AdressNr = Col_int(dr, "AdressNr")
                                ObjID = Col_int(dr, "ObjID")
                                Objekt = Col_Str(dr, "Objekt", 0)
                                AnlID = Col_int(dr, "AnlID")
                                AnlType = Col_Str(dr, "AnlType", 0)
                                MitarbNr = Col_int(dr, "MitarbNr")
                                NUGesendet = Col_date(dr, "NUGesendet")
                                M_AttachmentID = Col_int(dr, "M_AttachmentID")
                                M_Deleted = Col_bool(dr, "M_Deleted")
                                M_ReadOnly = Col_bool(dr, "M_ReadOnly")
                                M_lastModified = Col_date(dr, "M_lastModified")
                                InvoiceID = Col_int(dr, "InvoiceID")
                                JobID = Col_int(dr, "JobID")
                                wsDaigUNR = Col_Str(dr, "wsDaigUNR", 0)
                                wsDaigProject = Col_Str(dr, "wsDaigProject", 0)
                                Formular_GUID = Col_Str(dr, "Formular_GUID", 0)
                                wsPromosObjNr = Col_Str(dr, "wsPromosObjNr", 0)
                                KzReadOnly = Col_bool(dr, "KzReadOnly")
                                ' Cleared only after all columns were copied, so an exception
                                ' while copying leaves NoMatch True even though some properties
                                ' already hold the new row's values.
                                NoMatch = False
                                Exit While
                            End While
                            ' Reached only on success; after an exception, the Using block around
                            ' the connection disposes of it instead.
                            cnn.Close()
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
    ''' MySQL twin of ReadByFilterAccess: same statement shape, same first-row-only copy and same
    ''' NoMatch handling, using MySqlConnection, MySqlCommand and MySqlDataReader. When a column is
    ''' added, both copy blocks must be changed together.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Read "
        Try
            NoMatch = True
            Using cnn As MySql.Data.MySqlClient.MySqlConnection = dbBriefe.getConnMySQL()
                If Not IsNothing(cnn) Then
                    Dim sSQL As String = "SELECT * FROM " & TableName
                    If Len(sFilter) Then
                        ' The same * to % rewrite happens here, so a pattern written with
                        ' asterisks gives the same statement on both backends.
                        sFilter = Replace(sFilter, "*", "%")
                        sSQL += " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL += " ORDER BY " & sOrderBy
                    End If
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, cnn)
                        Try
                            cnn.Open()
                            Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                            While dr.Read()
                                DateiNr = Col_Str(dr, "DateiNr", 0)
                                DateiBez = Col_Str(dr, "DateiBez", 0)
                                DokumentNr = Col_Str(dr, "DokumentNr", 0)
                                Grp = Col_Str(dr, "Grp", 0)
                                Suchwort1 = Col_Str(dr, "Suchwort1", 0)
                                Suchwort2 = Col_Str(dr, "Suchwort2", 0)
                                Suchwort3 = Col_Str(dr, "Suchwort3", 0)
                                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                                DateiName = Col_Str(dr, "DateiName", 0)
                                DateiEndung = Col_Str(dr, "DateiEndung", 0)
                                DatumZeit = Col_date(dr, "DatumZeit")
                                DateiKByte = Col_dbl(dr, "DateiKByte")
                                ProjektID = Col_int(dr, "ProjektID")
                                Belegart = Col_Str(dr, "Belegart", 0)
                                BelegNr = Col_int(dr, "BelegNr")
                                Adressart = Col_Str(dr, "Adressart", 0)
                                AdressNr = Col_int(dr, "AdressNr")
                                ObjID = Col_int(dr, "ObjID")
                                Objekt = Col_Str(dr, "Objekt", 0)
                                AnlID = Col_int(dr, "AnlID")
                                AnlType = Col_Str(dr, "AnlType", 0)
                                MitarbNr = Col_int(dr, "MitarbNr")
                                NUGesendet = Col_date(dr, "NUGesendet")
                                M_AttachmentID = Col_int(dr, "M_AttachmentID")
                                M_Deleted = Col_bool(dr, "M_Deleted")
                                M_ReadOnly = Col_bool(dr, "M_ReadOnly")
                                M_lastModified = Col_date(dr, "M_lastModified")
                                InvoiceID = Col_int(dr, "InvoiceID")
                                JobID = Col_int(dr, "JobID")
                                wsDaigUNR = Col_Str(dr, "wsDaigUNR", 0)
                                wsDaigProject = Col_Str(dr, "wsDaigProject", 0)
                                Formular_GUID = Col_Str(dr, "Formular_GUID", 0)
                                wsPromosObjNr = Col_Str(dr, "wsPromosObjNr", 0)
                                KzReadOnly = Col_bool(dr, "KzReadOnly")
                                NoMatch = False
                                Exit While
                            End While
                            cnn.Close()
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
    ''' Writes the current property values as a new row. Returns True only when the statement ran
    ''' without an exception; failures are reported through msgError and give False. DateiNr is not
    ''' checked beforehand, so whether a duplicate key is accepted is left to the database.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Insert "
        Dim res As Boolean = False
        Try
            If dbBriefe.IsMySQL Then
                res = InsertMySQL()
            Else
                res = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function


    ''' <summary>
    ''' Access insert. OleDb binds ? placeholders by position and ignores parameter names, so the
    ''' Parameters.Add calls must follow the column list exactly. Adding or moving a column means
    ''' changing the list and the parameter sequence in the same place.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.InsertAccess "
        Dim res As Boolean = False
        Try
            Using cnn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
                If Not IsNothing(cnn) Then
                    ' Square brackets are Access identifier quoting. The VALUES list has one
                    ' placeholder per column, in the same order as the column list.
                    Dim insSQL As String = "INSERT INTO " & TableName & " ([DateiNr], [DateiBez], [DokumentNr], [Grp], [Suchwort1], [Suchwort2], [Suchwort3], [Beschreibung], [DateiName], [DateiEndung], [DatumZeit], [DateiKByte], [ProjektID], [Belegart], [BelegNr], [Adressart], [AdressNr], [ObjID], [Objekt], [AnlID], [AnlType], [MitarbNr], [NUGesendet], [M_AttachmentID], [M_Deleted], [M_ReadOnly], [M_lastModified], [InvoiceID], [JobID], [wsDaigUNR], [wsDaigProject], [Formular_GUID], [wsPromosObjNr], [KzReadOnly]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using cmd As New OleDb.OleDbCommand(insSQL, cnn)
                        ' Each text value goes through c_left with its own count: 50 for most
                        ' fields, 255 for DateiName, and 10, 15, 20 or 22 for the short code
                        ' fields. Beschreibung, sent as LongVarChar, is passed without a count.
                        cmd.Parameters.Add("@DateiNr", OleDb.OleDbType.VarChar).Value = c_left(DateiNr, 50)
                        cmd.Parameters.Add("@DateiBez", OleDb.OleDbType.VarChar).Value = c_left(DateiBez, 50)
                        cmd.Parameters.Add("@DokumentNr", OleDb.OleDbType.VarChar).Value = c_left(DokumentNr, 50)
                        cmd.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = c_left(Grp, 50)
                        cmd.Parameters.Add("@Suchwort1", OleDb.OleDbType.VarChar).Value = c_left(Suchwort1, 50)
                        cmd.Parameters.Add("@Suchwort2", OleDb.OleDbType.VarChar).Value = c_left(Suchwort2, 50)
                        cmd.Parameters.Add("@Suchwort3", OleDb.OleDbType.VarChar).Value = c_left(Suchwort3, 50)
                        cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        cmd.Parameters.Add("@DateiName", OleDb.OleDbType.VarChar).Value = c_left(DateiName, 255)
                        cmd.Parameters.Add("@DateiEndung", OleDb.OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                        ' CmdPars_AddDate adds the date parameter to cmd itself. Because binding
                        ' is positional, it must be called at exactly this point in the sequence,
                        ' between DateiEndung and DateiKByte, and likewise for the other two
                        ' dates.
                        CmdPars_AddDate(cmd, "DatumZeit", DatumZeit)
                        cmd.Parameters.Add("@DateiKByte", OleDb.OleDbType.Double).Value = DateiKByte
                        cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                        cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                        cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                        cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                        cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                        cmd.Parameters.Add("@ObjID", OleDb.OleDbType.Integer).Value = ObjID
                        cmd.Parameters.Add("@Objekt", OleDb.OleDbType.VarChar).Value = c_left(Objekt, 50)
                        cmd.Parameters.Add("@AnlID", OleDb.OleDbType.Integer).Value = AnlID
                        cmd.Parameters.Add("@AnlType", OleDb.OleDbType.VarChar).Value = c_left(AnlType, 50)
                        cmd.Parameters.Add("@MitarbNr", OleDb.OleDbType.Integer).Value = MitarbNr
                        CmdPars_AddDate(cmd, "NUGesendet", NUGesendet)
                        cmd.Parameters.Add("@M_AttachmentID", OleDb.OleDbType.Integer).Value = M_AttachmentID
                        cmd.Parameters.Add("@M_Deleted", OleDb.OleDbType.Boolean).Value = M_Deleted
                        cmd.Parameters.Add("@M_ReadOnly", OleDb.OleDbType.Boolean).Value = M_ReadOnly
                        CmdPars_AddDate(cmd, "M_lastModified", M_lastModified)
                        cmd.Parameters.Add("@InvoiceID", OleDb.OleDbType.Integer).Value = InvoiceID
                        cmd.Parameters.Add("@JobID", OleDb.OleDbType.Integer).Value = JobID
                        cmd.Parameters.Add("@wsDaigUNR", OleDb.OleDbType.VarChar).Value = c_left(wsDaigUNR, 10)
                        cmd.Parameters.Add("@wsDaigProject", OleDb.OleDbType.VarChar).Value = c_left(wsDaigProject, 20)
                        cmd.Parameters.Add("@Formular_GUID", OleDb.OleDbType.VarChar).Value = c_left(Formular_GUID, 50)
                        cmd.Parameters.Add("@wsPromosObjNr", OleDb.OleDbType.VarChar).Value = c_left(wsPromosObjNr, 22)
                        cmd.Parameters.Add("@KzReadOnly", OleDb.OleDbType.Boolean).Value = KzReadOnly

                        Try
                            cnn.Open()
                            ' ExecuteScalar simply runs the INSERT here; its return value is not
                            ' used.
                            cmd.ExecuteScalar()
                            cnn.Close()
                            ' res becomes True only after both execution and close have completed
                            ' without an exception.
                            res = True
                        Catch ex As Exception
                            ' State 0 is ConnectionState.Closed, so the connection is closed here
                            ' only when Open succeeded and a later step failed.
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function
    ''' <summary>
    ''' MySQL insert with named @ parameters, which the provider binds by name, so their order is
    ''' less critical than on Access. AddWithValue lets the provider infer each type from the .NET
    ''' value, for example Double for DateiKByte and Boolean for the flags. Columns are quoted with
    ''' backticks, and the c_left counts match InsertAccess.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.InsertMySQL "
        Dim res As Boolean = False
        Try
            Using cnn As MySql.Data.MySqlClient.MySqlConnection = dbBriefe.getConnMySQL()
                If Not IsNothing(cnn) Then
                    Dim insSQL As String = "INSERT INTO " & TableName & " (`DateiNr`, `DateiBez`, `DokumentNr`, `Grp`, `Suchwort1`, `Suchwort2`, `Suchwort3`, `Beschreibung`, `DateiName`, `DateiEndung`, `DatumZeit`, `DateiKByte`, `ProjektID`, `Belegart`, `BelegNr`, `Adressart`, `AdressNr`, `ObjID`, `Objekt`, `AnlID`, `AnlType`, `MitarbNr`, `NUGesendet`, `M_AttachmentID`, `M_Deleted`, `M_ReadOnly`, `M_lastModified`, `InvoiceID`, `JobID`, `wsDaigUNR`, `wsDaigProject`, `Formular_GUID`, `wsPromosObjNr`, `KzReadOnly`) VALUES (@DateiNr, @DateiBez, @DokumentNr, @Grp, @Suchwort1, @Suchwort2, @Suchwort3, @Beschreibung, @DateiName, @DateiEndung, @DatumZeit, @DateiKByte, @ProjektID, @Belegart, @BelegNr, @Adressart, @AdressNr, @ObjID, @Objekt, @AnlID, @AnlType, @MitarbNr, @NUGesendet, @M_AttachmentID, @M_Deleted, @M_ReadOnly, @M_lastModified, @InvoiceID, @JobID, @wsDaigUNR, @wsDaigProject, @Formular_GUID, @wsPromosObjNr, @KzReadOnly)"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(insSQL, cnn)
                        cmd.Parameters.AddWithValue("@DateiNr", c_left(DateiNr, 50))
                        cmd.Parameters.AddWithValue("@DateiBez", c_left(DateiBez, 50))
                        cmd.Parameters.AddWithValue("@DokumentNr", c_left(DokumentNr, 50))
                        cmd.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                        cmd.Parameters.AddWithValue("@Suchwort1", c_left(Suchwort1, 50))
                        cmd.Parameters.AddWithValue("@Suchwort2", c_left(Suchwort2, 50))
                        cmd.Parameters.AddWithValue("@Suchwort3", c_left(Suchwort3, 50))
                        cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        cmd.Parameters.AddWithValue("@DateiName", c_left(DateiName, 255))
                        cmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                        CmdPars_AddDate(cmd, "DatumZeit", DatumZeit)
                        cmd.Parameters.AddWithValue("@DateiKByte", DateiKByte)
                        cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                        cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                        cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                        cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                        cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                        cmd.Parameters.AddWithValue("@ObjID", ObjID)
                        cmd.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
                        cmd.Parameters.AddWithValue("@AnlID", AnlID)
                        cmd.Parameters.AddWithValue("@AnlType", c_left(AnlType, 50))
                        cmd.Parameters.AddWithValue("@MitarbNr", MitarbNr)
                        CmdPars_AddDate(cmd, "NUGesendet", NUGesendet)
                        cmd.Parameters.AddWithValue("@M_AttachmentID", M_AttachmentID)
                        cmd.Parameters.AddWithValue("@M_Deleted", M_Deleted)
                        cmd.Parameters.AddWithValue("@M_ReadOnly", M_ReadOnly)
                        CmdPars_AddDate(cmd, "M_lastModified", M_lastModified)
                        cmd.Parameters.AddWithValue("@InvoiceID", InvoiceID)
                        cmd.Parameters.AddWithValue("@JobID", JobID)
                        cmd.Parameters.AddWithValue("@wsDaigUNR", c_left(wsDaigUNR, 10))
                        cmd.Parameters.AddWithValue("@wsDaigProject", c_left(wsDaigProject, 20))
                        cmd.Parameters.AddWithValue("@Formular_GUID", c_left(Formular_GUID, 50))
                        cmd.Parameters.AddWithValue("@wsPromosObjNr", c_left(wsPromosObjNr, 22))
                        cmd.Parameters.AddWithValue("@KzReadOnly", KzReadOnly)

                        Try
                            cnn.Open()
                            cmd.ExecuteScalar()
                            cnn.Close()
                            res = True
                        Catch ex As Exception
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Writes every property except DateiNr back to the row whose DateiNr equals the current
    ''' DateiNr, so the key itself is never changed. Returns True when the statement ran without an
    ''' exception, even if no row matched.
    ''' </summary>
    Public Function Update() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Update "
        Dim res As Boolean = False
        Try
            If dbBriefe.IsMySQL Then
                res = UpdateMySQL()
            Else
                res = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Access update. DateiNr appears last in the statement, in the WHERE clause, so its parameter
    ''' is added last. The SET parameters follow the SET list order for the same positional-binding
    ''' reason as in InsertAccess.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Update "
        Dim res As Boolean = False
        Try
            Using cnn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
                If Not IsNothing(cnn) Then
                    Dim insSQL As String = "UPDATE " & TableName & " SET  [DateiBez] = ?, [DokumentNr] = ?, [Grp] = ?, [Suchwort1] = ?, [Suchwort2] = ?, [Suchwort3] = ?, [Beschreibung] = ?, [DateiName] = ?, [DateiEndung] = ?, [DatumZeit] = ?, [DateiKByte] = ?, [ProjektID] = ?, [Belegart] = ?, [BelegNr] = ?, [Adressart] = ?, [AdressNr] = ?, [ObjID] = ?, [Objekt] = ?, [AnlID] = ?, [AnlType] = ?, [MitarbNr] = ?, [NUGesendet] = ?, [M_AttachmentID] = ?, [M_Deleted] = ?, [M_ReadOnly] = ?, [M_lastModified] = ?, [InvoiceID] = ?, [JobID] = ?, [wsDaigUNR] = ?, [wsDaigProject] = ?, [Formular_GUID] = ?, [wsPromosObjNr] = ?, [KzReadOnly] = ?  WHERE DateiNr = ?"
                    Using cmd As New OleDb.OleDbCommand(insSQL, cnn)
                        cmd.Parameters.Add("@DateiBez", OleDb.OleDbType.VarChar).Value = c_left(DateiBez, 50)
                        cmd.Parameters.Add("@DokumentNr", OleDb.OleDbType.VarChar).Value = c_left(DokumentNr, 50)
                        cmd.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = c_left(Grp, 50)
                        cmd.Parameters.Add("@Suchwort1", OleDb.OleDbType.VarChar).Value = c_left(Suchwort1, 50)
                        cmd.Parameters.Add("@Suchwort2", OleDb.OleDbType.VarChar).Value = c_left(Suchwort2, 50)
                        cmd.Parameters.Add("@Suchwort3", OleDb.OleDbType.VarChar).Value = c_left(Suchwort3, 50)
                        cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                        cmd.Parameters.Add("@DateiName", OleDb.OleDbType.VarChar).Value = c_left(DateiName, 255)
                        cmd.Parameters.Add("@DateiEndung", OleDb.OleDbType.VarChar).Value = c_left(DateiEndung, 10)
                        CmdPars_AddDate(cmd, "DatumZeit", DatumZeit)
                        cmd.Parameters.Add("@DateiKByte", OleDb.OleDbType.Double).Value = DateiKByte
                        cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                        cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                        cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                        cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                        cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                        cmd.Parameters.Add("@ObjID", OleDb.OleDbType.Integer).Value = ObjID
                        cmd.Parameters.Add("@Objekt", OleDb.OleDbType.VarChar).Value = c_left(Objekt, 50)
                        cmd.Parameters.Add("@AnlID", OleDb.OleDbType.Integer).Value = AnlID
                        cmd.Parameters.Add("@AnlType", OleDb.OleDbType.VarChar).Value = c_left(AnlType, 50)
                        cmd.Parameters.Add("@MitarbNr", OleDb.OleDbType.Integer).Value = MitarbNr
                        CmdPars_AddDate(cmd, "NUGesendet", NUGesendet)
                        cmd.Parameters.Add("@M_AttachmentID", OleDb.OleDbType.Integer).Value = M_AttachmentID
                        cmd.Parameters.Add("@M_Deleted", OleDb.OleDbType.Boolean).Value = M_Deleted
                        cmd.Parameters.Add("@M_ReadOnly", OleDb.OleDbType.Boolean).Value = M_ReadOnly
                        CmdPars_AddDate(cmd, "M_lastModified", M_lastModified)
                        cmd.Parameters.Add("@InvoiceID", OleDb.OleDbType.Integer).Value = InvoiceID
                        cmd.Parameters.Add("@JobID", OleDb.OleDbType.Integer).Value = JobID
                        cmd.Parameters.Add("@wsDaigUNR", OleDb.OleDbType.VarChar).Value = c_left(wsDaigUNR, 10)
                        cmd.Parameters.Add("@wsDaigProject", OleDb.OleDbType.VarChar).Value = c_left(wsDaigProject, 20)
                        cmd.Parameters.Add("@Formular_GUID", OleDb.OleDbType.VarChar).Value = c_left(Formular_GUID, 50)
                        cmd.Parameters.Add("@wsPromosObjNr", OleDb.OleDbType.VarChar).Value = c_left(wsPromosObjNr, 22)
                        cmd.Parameters.Add("@KzReadOnly", OleDb.OleDbType.Boolean).Value = KzReadOnly
                        ' If maps a Nothing key to an empty string, so the WHERE clause then
                        ' compares against an empty DateiNr.
                        cmd.Parameters.Add("@DateiNr", OleDb.OleDbType.VarChar).Value = If(DateiNr, "")
                        Try
                            cnn.Open()
                            ' The affected-row count is not read, which is why a key with no
                            ' matching row still yields True.
                            cmd.ExecuteScalar()
                            cnn.Close()
                            res = True
                        Catch ex As Exception
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function
    Private Function UpdateMySQL() As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.Update "
        Dim res As Boolean = False
        Try

            Using cnn As MySql.Data.MySqlClient.MySqlConnection = dbBriefe.getConnMySQL()
                If Not IsNothing(cnn) Then
                    Dim insSQL As String = "UPDATE " & TableName & " SET  `DateiBez`=@DateiBez, `DokumentNr`=@DokumentNr, `Grp`=@Grp, `Suchwort1`=@Suchwort1, `Suchwort2`=@Suchwort2, `Suchwort3`=@Suchwort3, `Beschreibung`=@Beschreibung, `DateiName`=@DateiName, `DateiEndung`=@DateiEndung, `DatumZeit`=@DatumZeit, `DateiKByte`=@DateiKByte, `ProjektID`=@ProjektID, `Belegart`=@Belegart, `BelegNr`=@BelegNr, `Adressart`=@Adressart, `AdressNr`=@AdressNr, `ObjID`=@ObjID, `Objekt`=@Objekt, `AnlID`=@AnlID, `AnlType`=@AnlType, `MitarbNr`=@MitarbNr, `NUGesendet`=@NUGesendet, `M_AttachmentID`=@M_AttachmentID, `M_Deleted`=@M_Deleted, `M_ReadOnly`=@M_ReadOnly, `M_lastModified`=@M_lastModified, `InvoiceID`=@InvoiceID, `JobID`=@JobID, `wsDaigUNR`=@wsDaigUNR, `wsDaigProject`=@wsDaigProject, `Formular_GUID`=@Formular_GUID, `wsPromosObjNr`=@wsPromosObjNr, `KzReadOnly`=@KzReadOnly  WHERE DateiNr = @DateiNr"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(insSQL, cnn)
                        cmd.Parameters.AddWithValue("@DateiBez", c_left(DateiBez, 50))
                        cmd.Parameters.AddWithValue("@DokumentNr", c_left(DokumentNr, 50))
                        cmd.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                        cmd.Parameters.AddWithValue("@Suchwort1", c_left(Suchwort1, 50))
                        cmd.Parameters.AddWithValue("@Suchwort2", c_left(Suchwort2, 50))
                        cmd.Parameters.AddWithValue("@Suchwort3", c_left(Suchwort3, 50))
                        cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        cmd.Parameters.AddWithValue("@DateiName", c_left(DateiName, 255))
                        cmd.Parameters.AddWithValue("@DateiEndung", c_left(DateiEndung, 10))
                        CmdPars_AddDate(cmd, "DatumZeit", DatumZeit)
                        cmd.Parameters.AddWithValue("@DateiKByte", DateiKByte)
                        cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                        cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                        cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                        cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                        cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                        cmd.Parameters.AddWithValue("@ObjID", ObjID)
                        cmd.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
                        cmd.Parameters.AddWithValue("@AnlID", AnlID)
                        cmd.Parameters.AddWithValue("@AnlType", c_left(AnlType, 50))
                        cmd.Parameters.AddWithValue("@MitarbNr", MitarbNr)
                        CmdPars_AddDate(cmd, "NUGesendet", NUGesendet)
                        cmd.Parameters.AddWithValue("@M_AttachmentID", M_AttachmentID)
                        cmd.Parameters.AddWithValue("@M_Deleted", M_Deleted)
                        cmd.Parameters.AddWithValue("@M_ReadOnly", M_ReadOnly)
                        CmdPars_AddDate(cmd, "M_lastModified", M_lastModified)
                        cmd.Parameters.AddWithValue("@InvoiceID", InvoiceID)
                        cmd.Parameters.AddWithValue("@JobID", JobID)
                        cmd.Parameters.AddWithValue("@wsDaigUNR", c_left(wsDaigUNR, 10))
                        cmd.Parameters.AddWithValue("@wsDaigProject", c_left(wsDaigProject, 20))
                        cmd.Parameters.AddWithValue("@Formular_GUID", c_left(Formular_GUID, 50))
                        cmd.Parameters.AddWithValue("@wsPromosObjNr", c_left(wsPromosObjNr, 22))
                        cmd.Parameters.AddWithValue("@KzReadOnly", KzReadOnly)
                        cmd.Parameters.AddWithValue("@DateiNr", If(DateiNr, ""))
                        Try
                            cnn.Open()
                            cmd.ExecuteScalar()
                            cnn.Close()
                            res = True
                        Catch ex As Exception
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Deletes every row matching sFilter and returns True when the statement ran without an
    ''' exception, regardless of how many rows were removed. The filter is appended as raw SQL after
    ''' WHERE with no * to % rewrite, unlike ReadByFilter, so a pattern must already use the
    ''' backend's own wildcard.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.DeleteByFilter "
        Dim res As Boolean = False
        Try
            If dbBriefe.IsMySQL Then
                res = DeleteByFilterMySQL(sFilter)
            Else
                res = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function


    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.DeleteByFilterMySQL "
        Dim res As Boolean = False
        Try
            Using cnn As OleDb.OleDbConnection = dbBriefe.getConnOleDB()
                If Not IsNothing(cnn) Then
                    ' An empty filter produces a statement that ends in where, which the database
                    ' rejects. The exception is caught and res stays False, so an empty filter
                    ' never removes the whole table.
                    Dim insSQL As String = "Delete from " & TableName & " where " & sFilter
                    Using cmd As New OleDb.OleDbCommand(insSQL, cnn)
                        Try
                            cnn.Open()
                            cmd.ExecuteScalar()
                            cnn.Close()
                            res = True
                        Catch ex As Exception
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function

    ''' <summary>
    ''' MySQL twin of DeleteByFilterAccess: the same raw filter concatenation, the same empty-filter
    ''' outcome and the same close-on-failure handling, using MySqlConnection and MySqlCommand.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim msg As String = "Function Tab_DokumentDateien.DeleteByFilterAccess "
        Dim res As Boolean = False
        Try
            Using cnn As MySql.Data.MySqlClient.MySqlConnection = dbBriefe.getConnMySQL()
                If Not IsNothing(cnn) Then
                    Dim insSQL As String = "Delete  from " & TableName & " where " & sFilter
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(insSQL, cnn)
                        Try
                            cnn.Open()
                            cmd.ExecuteScalar()
                            cnn.Close()
                            res = True
                        Catch ex As Exception
                            If cnn.State <> 0 Then cnn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return res
    End Function

End Class
