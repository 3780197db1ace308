Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

''' <summary>
''' Holds one record of the table named by TableName as plain properties. A read copies the columns
''' of one row into those properties, and a write sends the properties back as command parameters.
''' Every public operation checks dbAdressen.IsMySQL and then runs either an OleDb variant or a
''' MySQL variant. The two variants repeat the same column list, parameter widths and property
''' mapping, so any column that is added, renamed or resized must be changed in all of them. Being
''' MustInherit, the class is only used through subclasses.
''' </summary>
Public MustInherit Class Tab_LF_Base
    ''' <summary>
    ''' Both constructors pass this value to DB_Check_Init. Visual Basic runs this initializer
    ''' before the constructor body, so that call always sees "ADRESSEN". A subclass that assigns
    ''' another value in its own initializer does so only after the base constructor has returned,
    ''' which is too late for that call. The read, insert, update and delete paths take their
    ''' connections from dbAdressen and never consult this property.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN" ' Gruppe
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE statement below. Changing
    ''' it after construction redirects all later calls. New(_Nr) has already run its read against
    ''' the initial value before any caller code can change it.
    ''' </summary>
    Public Property TableName As String = "LF" ' Tabellenname
    ''' <summary>
    ''' Each read path sets this to True before querying and sets it back to False only after a full
    ''' row has been copied, so it always reflects the most recent read. Insert, Update and
    ''' DeleteByFilter leave it untouched.
    ''' </summary>
    Public Property NoMatch As Boolean = False   '  True beim Aufruf einer Read-Routine wenn Datensatz nicht vorhanden
    ''' <summary>
    ''' Serves as the record key. Read and New(_Nr) assign it before querying, so on a miss it still
    ''' holds the requested number. Update uses it only in the WHERE clause and never in SET, so it
    ''' cannot change a row's key. Insert writes it explicitly as the first column, so the caller
    ''' must set it before inserting.
    ''' </summary>
    Public Property Nr As Integer = 0
    Public Property Grp As String = ""
    Public Property Kennzeichen As String = ""
    ''' <summary>
    ''' Read with Col_dbl and written as OleDbType.Double or as a Double through AddWithValue. Keep
    ''' it Double, or all three conversion points must change together.
    ''' </summary>
    Public Property SupplierId As Double = 0.0
    Public Property SupplierText As String = ""
    ''' <summary>
    ''' Integer column, read with Col_int and bound as OleDbType.Integer on the Access side.
    ''' </summary>
    Public Property StdKostenart As Integer = 0
    ''' <summary>
    ''' Passed through c_left with width 30 in every insert and update path. KundenNr uses the same
    ''' width.
    ''' </summary>
    Public Property Matchcode As String = ""
    Public Property Ansprechpartner As String = ""
    ''' <summary>
    ''' Name1, Name2, Name3, Ansprechpartner, POrt, SOrt, Strasse, the Info fields, Anrede and
    ''' Postfach all go through c_left with width 40 in every write path.
    ''' </summary>
    Public Property Name1 As String = ""
    Public Property Name2 As String = ""
    Public Property Name3 As String = ""
    Public Property PPLZ As String = ""
    Public Property POrt As String = ""
    ''' <summary>
    ''' Mapped to the column Straße. The property name differs from the column name, so the mapping
    ''' lives only in the read and write statements.
    ''' </summary>
    Public Property Strasse As String = ""
    Public Property SPLZ As String = ""
    Public Property SOrt As String = ""
    ''' <summary>
    ''' Written as OleDbType.LongVarChar and without c_left, so no width is applied. The same holds
    ''' for www, IDS_HookUrl, IDS_BrowserPfad, OCI_PostUrl, OCI_HookUrl, OMD_UrlToken, OMD_Url,
    ''' OMD_Token and OMD_scope.
    ''' </summary>
    Public Property Bemerkungen As String = ""
    Public Property Info1 As String = ""
    Public Property Info2 As String = ""
    Public Property Info3 As String = ""
    ''' <summary>
    ''' Passed through c_left with width 8; Konto uses width 15.
    ''' </summary>
    Public Property BLZ As String = ""
    Public Property Konto As String = ""
    ''' <summary>
    ''' Skontosatz1 and Skontosatz2 are Doubles, while Skontotage1, Skontotage2 and ZahlZiel are
    ''' Integers. The Access write paths bind them as OleDbType.Double and OleDbType.Integer
    ''' respectively.
    ''' </summary>
    Public Property Skontosatz1 As Double = 0.0
    Public Property Skontosatz2 As Double = 0.0
    Public Property Skontotage1 As Integer = 0
    Public Property Skontotage2 As Integer = 0
    Public Property ZahlZiel As Integer = 0
    Public Property KundenNr As String = ""
    ''' <summary>
    ''' Boolean flags like this one are read with Col_bool and bound as OleDbType.Boolean on the
    ''' Access side. MySQL receives the .NET Boolean through AddWithValue.
    ''' </summary>
    Public Property KzNotUmsatz As Boolean = False
    Public Property Tel1 As String = ""
    Public Property Tel2 As String = ""
    Public Property Tel3 As String = ""
    Public Property Tel4 As String = ""
    Public Property Fax As String = ""
    Public Property www As String = ""
    Public Property Anrede As String = ""
    Public Property Postfach As String = ""
    Public Property SteuerNr As String = ""
    ''' <summary>
    ''' Unlike the other properties, the two date fields have no initializer, so a new instance
    ''' holds the Date default until a read fills them. Every write path binds them through
    ''' CmdPars_AddDate instead of Parameters.Add or AddWithValue.
    ''' </summary>
    Public Property DatFreistellungVon As Date
    Public Property DatFreistellungBis As Date
    Public Property SicherheitsNr As String = ""
    Public Property Briefanrede As String = ""
    ''' <summary>
    ''' Mapped to the column Fibu-Konto. Like P-PLZ, the hyphen requires quoting in SQL. It is
    ''' passed through c_left with width 10.
    ''' </summary>
    Public Property FibuKonto As String = ""
    ''' <summary>
    ''' Each string field in the UGLFTP_ group (server, user, password and the three paths) goes
    ''' through c_left with width 50 in every write path. The flags are plain Booleans.
    ''' </summary>
    Public Property UGLFTP_PerIxneLia As Boolean = False
    Public Property UGLFTP_Server As String = ""
    Public Property UGLFTP_SSL As Boolean = False
    Public Property UGLFTP_Benutzer As String = ""
    Public Property UGLFTP_Passwort As String = ""
    Public Property UGLFTP_PfadSenden As String = ""
    Public Property UGLFTP_PfadEmpfangen As String = ""
    Public Property UGLFTP_PfadDatanorm As String = ""
    ''' <summary>
    ''' URLDatanorm and URLUGL are written with c_left width 250. URLNAME, URLKENNWORT and
    ''' URLArtikelInfo use width 50.
    ''' </summary>
    Public Property URLDatanorm As String = ""
    Public Property URLUGL As String = ""
    Public Property URLNAME As String = ""
    Public Property URLKENNWORT As String = ""
    Public Property URLArtikelInfo As String = ""
    ''' <summary>
    ''' Integer column, written as OleDbType.Integer on the Access side.
    ''' </summary>
    Public Property DatanormParentLFNr As Integer = 0
    Public Property KzBankeinzug As Boolean = False
    ''' <summary>
    ''' The IDS_ flags in this group are read with Col_bool and written as Booleans. Among the IDS_
    ''' strings, IDS_URL is limited with c_left width 255 and IDS_Version with width 10, while
    ''' IDS_HookUrl and IDS_BrowserPfad are written as long text without a width.
    ''' </summary>
    Public Property IDS_ADL_Support As Boolean = False
    Public Property IDS_WKS_Support As Boolean = False
    Public Property IDS_WKE_Support As Boolean = False
    Public Property IDS_HLS_Support As Boolean = False
    Public Property IDS_AS_Support As Boolean = False
    Public Property IDS_URL As String = ""
    Public Property IDS_HookUrl As String = ""
    Public Property IDS_BrowserExtern As Boolean = False
    Public Property IDS_BrowserPfad As String = ""
    Public Property IDS_AuftragNrStattBestellNr As Boolean = False
    Public Property IDS_EigeneAnmeldung As Boolean = False
    Public Property IDS_Version As String = ""
    ''' <summary>
    ''' OCI_CompanyID and OCI_OrganizationID go through c_left with width 20. The two OCI URLs are
    ''' written as long text without a width.
    ''' </summary>
    Public Property OCI_Support As Boolean = False
    Public Property OCI_CompanyID As String = ""
    Public Property OCI_OrganizationID As String = ""
    Public Property OCI_PostUrl As String = ""
    Public Property OCI_HookUrl As String = ""
    ''' <summary>
    ''' Written with c_left widths 34 for IBAN and 11 for BIC.
    ''' </summary>
    Public Property IBAN As String = ""
    Public Property BIC As String = ""
    Public Property UGLImpAnsi As Boolean = False
    ''' <summary>
    ''' Written with c_left width 100. UGLVer, below, uses width 10.
    ''' </summary>
    Public Property ZUGFeRDFTP_Pfad As String = ""
    Public Property UGLLangtextAusStamm As Boolean = False 
    Public Property UGLJumboAls1Pos As Boolean = False
    Public Property UGLVer As String = ""
    Public Property ErloesGrp As Integer = 0
    ''' <summary>
    ''' In the OMD_ group, OMD_LFGrp uses c_left width 50, the client ID and secret use width 100,
    ''' and password, user and grant type use width 255. Url, UrlToken, Token and scope are written
    ''' as long text without a width.
    ''' </summary>
    Public Property OMD_Support As Boolean = False
    Public Property OMD_UrlToken As String = ""
    Public Property OMD_Url As String = ""
    Public Property OMD_LFGrp As String = ""
    Public Property OMD_Client_ID As String = ""
    Public Property OMD_Client_Secret As String = ""
    Public Property OMD_Passwort As String = ""
    Public Property OMD_Benutzer As String = ""
    Public Property OMD_Token As String = ""
    Public Property OMD_Grant_type As String = ""
    Public Property OMD_scope As String = ""

    ''' <summary>
    ''' Parameterless construction only runs DB_Check_Init. No row is read, so every property keeps
    ''' its initializer value and NoMatch stays False until a read is made.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Constructs and immediately loads the row whose Nr equals _Nr. Callers must check NoMatch
    ''' afterwards, because a constructor cannot return the read result.
    ''' </summary>
    Public Sub New(_Nr As Integer)

        Dim msFn = "Sub Tab_LF.new "

        Try

            ' DB_Check_Init runs before the read here, exactly as in the parameterless
            ' constructor, and with DBGrp already holding its initializer value.
            Call DB_Check_Init(DBGrp)

            ' Nr is set before the query, so even when no row exists the instance carries the
            ' requested number.
            Nr = _Nr

            ' The filter is built from an Integer, so it can contain only digits and a leading
            ' minus. For example, _Nr = 42 produces "Nr = 42".
            Dim sFilter As String = "Nr = " & Nr

            ' The Boolean result is discarded. ReadByFilter leaves the outcome in NoMatch, which
            ' is what callers of this constructor see.
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            ' ReadByFilter catches its own exceptions, so this handler sees failures that escape
            ' it or DB_Check_Init. Such a failure marks the instance as not found, and
            ' construction still completes.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Reloads this existing instance from the row with the given Nr and returns True when that row
    ''' was found. On a miss, properties from a previously loaded record stay in place, except Nr,
    ''' which now holds _Nr.
    ''' </summary>
    Public Function Read(_Nr As Integer) As Boolean
        Dim msFn = "Function Tab_LF.Read "
        Try

            ' Set before the read, for the same reason as in the constructor: after a miss, Nr
            ' holds the number that was asked for.
            Nr = _Nr

            Dim sFilter As String = "Nr = " & Nr
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' The result comes from NoMatch, which the selected read path has just reset, rather than
        ' from the value ReadByFilter returned.
        Return Not NoMatch

    End Function

    ''' <summary>
    ''' sFilter is a raw SQL condition placed after WHERE, and sOrderBy is a raw column list placed
    ''' after ORDER BY. Only the first returned row is loaded. With an empty filter that is the
    ''' first row of the whole table. When several rows match, the order decides which one is
    ''' loaded: ReadByFilter("Matchcode LIKE 'AB*'", "Nr") loads the matching row with the lowest
    ''' Nr.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim msFn = "Function Tab_LF.ReadByFilter " & sFilter

        Try

            ' Both private variants assign the same properties in the same way, so the chosen
            ' backend does not change what a caller sees.
            If dbAdressen.IsMySQL Then ReadByFilterMySQL(sFilter, sOrderBy) Else ReadByFilterAccess(sFilter, sOrderBy)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' If the dispatch itself throws before either variant has started, NoMatch keeps its
        ' previous value and the result reflects the earlier read.
        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Access variant of ReadByFilter. It builds the SELECT by concatenation, opens the connection
    ''' from dbAdressen.getConnOleDB, and copies the first row into the properties.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim msFn = "Function Tab_LF.ReadByFilterAccess " & sFilter

        Try
            ' Set before anything can fail. A null connection, a query error and an empty result
            ' all then report a miss without any further assignment.
            NoMatch = True

            Using cnACCESS = dbAdressen.getConnOleDB
                ' Exit Function here returns the implicit Boolean result, False, and NoMatch is
                ' already True.
                If IsNothing(cnACCESS) Then Exit Function
                Dim sSql As String = "SELECT * FROM " & TableName
                ' Len returns 0 for an empty filter, which Visual Basic treats as False, so no
                ' WHERE clause is added. Any non-zero length counts as True.
                If Len(sFilter) Then
                    ' Every asterisk becomes a percent sign, including any inside quoted literals.
                    ' A filter "Name1 LIKE 'Ma*'" therefore reaches the database as "Name1 LIKE
                    ' 'Ma%'". The reads apply this on both backends, but DeleteByFilter does not.
                    sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
                    sSql &= " WHERE " & sFilter
                End If
                ' Appended unchanged after ORDER BY. The asterisk replacement above applies only
                ' to the filter.
                If Len(sOrderBy) Then sSql &= " ORDER BY " & sOrderBy
                Using myCMD = New OleDbCommand(sSql, cnACCESS)
                    Try
                        ' Opening and executing sit in their own Try, so a bad filter or a missing
                        ' column is reported through msgError and the method falls through with
                        ' NoMatch still True.
                        cnACCESS.Open()
                        Dim dr As OleDbDataReader = myCMD.ExecuteReader()
                        '
                        ' Die einzige Zeile die (hoffentlich) gefunden wurde
                        '
                        While dr.Read()
                            ' Nr is also overwritten from the row. After a read by any other
                            ' filter, Nr identifies the loaded row, and a later Update writes back
                            ' to that row.
                            Nr = Col_int(dr, "Nr")
                            Grp = Col_Str(dr, "Grp", 0)
                            Kennzeichen = Col_Str(dr, "Kennzeichen", 0)
                            SupplierId = Col_dbl(dr, "SupplierId")
                            SupplierText = Col_Str(dr, "SupplierText", 0)
                            StdKostenart = Col_int(dr, "StdKostenart")
                            Matchcode = Col_Str(dr, "Matchcode", 0)
                            Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                            Name1 = Col_Str(dr, "Name1", 0)
                            Name2 = Col_Str(dr, "Name2", 0)
                            Name3 = Col_Str(dr, "Name3", 0)
                            ' The column names here are the database names (P-PLZ, Straße,
                            ' Fibu-Konto), which differ from the property names. They must match
                            ' the names used in the INSERT and UPDATE statements.
                            PPLZ = Col_Str(dr, "P-PLZ", 0)
                            POrt = Col_Str(dr, "P-Ort", 0)
                            Strasse = Col_Str(dr, "Straße", 0)
                            SPLZ = Col_Str(dr, "S-PLZ", 0)
                            SOrt = Col_Str(dr, "S-Ort", 0)
                            Bemerkungen = Col_Str(dr, "Bemerkungen", 0)
                            Info1 = Col_Str(dr, "Info1", 0)
                            Info2 = Col_Str(dr, "Info2", 0)
                            Info3 = Col_Str(dr, "Info3", 0)
                            BLZ = Col_Str(dr, "BLZ", 0)
                            Konto = Col_Str(dr, "Konto", 0)
                            Skontosatz1 = Col_dbl(dr, "Skontosatz1")
                            Skontosatz2 = Col_dbl(dr, "Skontosatz2")
                            Skontotage1 = Col_int(dr, "Skontotage1")
                            Skontotage2 = Col_int(dr, "Skontotage2")
                            ZahlZiel = Col_int(dr, "ZahlZiel")
                            KundenNr = Col_Str(dr, "KundenNr", 0)
                            KzNotUmsatz = Col_bool(dr, "KzNotUmsatz")
                            Tel1 = Col_Str(dr, "Tel1", 0)
                            Tel2 = Col_Str(dr, "Tel2", 0)
                            Tel3 = Col_Str(dr, "Tel3", 0)
                            Tel4 = Col_Str(dr, "Tel4", 0)
                            Fax = Col_Str(dr, "Fax", 0)
                            www = Col_Str(dr, "www", 0)
                            Anrede = Col_Str(dr, "Anrede", 0)
                            Postfach = Col_Str(dr, "Postfach", 0)
                            SteuerNr = Col_Str(dr, "SteuerNr", 0)
                            ' Dates come through Col_date, the only date conversion on the read
                            ' side. Their write counterpart is CmdPars_AddDate.
                            DatFreistellungVon = Col_date(dr, "DatFreistellungVon")
                            DatFreistellungBis = Col_date(dr, "DatFreistellungBis")
                            SicherheitsNr = Col_Str(dr, "SicherheitsNr", 0)
                            Briefanrede = Col_Str(dr, "Briefanrede", 0)
                            FibuKonto = Col_Str(dr, "Fibu-Konto", 0)
                            UGLFTP_PerIxneLia = Col_bool(dr, "UGLFTP_PerIxneLia")
                            UGLFTP_Server = Col_Str(dr, "UGLFTP_Server", 0)
                            UGLFTP_SSL = Col_bool(dr, "UGLFTP_SSL")
                            UGLFTP_Benutzer = Col_Str(dr, "UGLFTP_Benutzer", 0)
                            UGLFTP_Passwort = Col_Str(dr, "UGLFTP_Passwort", 0)
                            UGLFTP_PfadSenden = Col_Str(dr, "UGLFTP_PfadSenden", 0)
                            UGLFTP_PfadEmpfangen = Col_Str(dr, "UGLFTP_PfadEmpfangen", 0)
                            UGLFTP_PfadDatanorm = Col_Str(dr, "UGLFTP_PfadDatanorm", 0)
                            URLDatanorm = Col_Str(dr, "URLDatanorm", 0)
                            URLUGL = Col_Str(dr, "URLUGL", 0)
                            URLNAME = Col_Str(dr, "URLNAME", 0)
                            URLKENNWORT = Col_Str(dr, "URLKENNWORT", 0)
                            URLArtikelInfo = Col_Str(dr, "URLArtikelInfo", 0)
                            DatanormParentLFNr = Col_int(dr, "DatanormParentLFNr")
                            KzBankeinzug = Col_bool(dr, "KzBankeinzug")
                            IDS_ADL_Support = Col_bool(dr, "IDS_ADL_Support")
                            IDS_WKS_Support = Col_bool(dr, "IDS_WKS_Support")
                            IDS_WKE_Support = Col_bool(dr, "IDS_WKE_Support")
                            IDS_HLS_Support = Col_bool(dr, "IDS_HLS_Support")
                            IDS_AS_Support = Col_bool(dr, "IDS_AS_Support")
                            IDS_URL = Col_Str(dr, "IDS_URL", 0)
                            IDS_HookUrl = Col_Str(dr, "IDS_HookUrl", 0)
                            IDS_BrowserExtern = Col_bool(dr, "IDS_BrowserExtern")
                            IDS_BrowserPfad = Col_Str(dr, "IDS_BrowserPfad", 0)
                            IDS_AuftragNrStattBestellNr = Col_bool(dr, "IDS_AuftragNrStattBestellNr")
                            IDS_EigeneAnmeldung = Col_bool(dr, "IDS_EigeneAnmeldung")
                            IDS_Version = Col_Str(dr, "IDS_Version", 0)
                            OCI_Support = Col_bool(dr, "OCI_Support")
                            OCI_CompanyID = Col_Str(dr, "OCI_CompanyID", 0)
                            OCI_OrganizationID = Col_Str(dr, "OCI_OrganizationID", 0)
                            OCI_PostUrl = Col_Str(dr, "OCI_PostUrl", 0)
                            OCI_HookUrl = Col_Str(dr, "OCI_HookUrl", 0)
                            IBAN = Col_Str(dr, "IBAN", 0)
                            BIC = Col_Str(dr, "BIC", 0)
                            UGLImpAnsi = Col_bool(dr, "UGLImpAnsi")
                            ZUGFeRDFTP_Pfad = Col_Str(dr, "ZUGFeRDFTP_Pfad", 0)
                            UGLLangtextAusStamm = Col_bool(dr, "UGLLangtextAusStamm")
                            UGLJumboAls1Pos = Col_bool(dr, "UGLJumboAls1Pos")
                            UGLVer = Col_Str(dr, "UGLVer", 0)
                            ErloesGrp = Col_int(dr, "ErloesGrp")
                            OMD_Support = Col_bool(dr, "OMD_Support")
                            OMD_UrlToken = Col_Str(dr, "OMD_UrlToken", 0)
                            OMD_Url = Col_Str(dr, "OMD_Url", 0)
                            OMD_LFGrp = Col_Str(dr, "OMD_LFGrp", 0)
                            OMD_Client_ID = Col_Str(dr, "OMD_Client_ID", 0)
                            OMD_Client_Secret = Col_Str(dr, "OMD_Client_Secret", 0)
                            OMD_Passwort = Col_Str(dr, "OMD_Passwort", 0)
                            OMD_Benutzer = Col_Str(dr, "OMD_Benutzer", 0)
                            OMD_Token = Col_Str(dr, "OMD_Token", 0)
                            OMD_Grant_type = Col_Str(dr, "OMD_Grant_type", 0)
                            OMD_scope = Col_Str(dr, "OMD_scope", 0)

                            ' Cleared only after every column has been copied. If a Col_ helper
                            ' throws part way, the earlier properties are already overwritten,
                            ' NoMatch stays True, and control jumps to the inner Catch.
                            NoMatch = False

                            ' Leaves after the first row, so any further matches are ignored.
                            Exit While
                        End While
                        ' The explicit Close runs only on the success path. When an exception
                        ' occurs, the enclosing Using disposes the connection instead.
                        cnACCESS.Close()

                    Catch ex As Exception
                        ' Catches failures from Open, ExecuteReader and the column copies. The
                        ' result then comes from NoMatch, which is still True.
                        msgError(ex, "")
                    End Try

                End Using

            End Using 'cnACCESS wird entsorgt

        Catch ex As Exception
            ' Catches failures outside the inner Try, such as obtaining the connection or building
            ' the command.
            msgError(ex, "")
        End Try

        ' Returns True exactly when a row was copied completely.
        Return Not NoMatch

    End Function
    ''' <summary>
    ''' MySQL variant of ReadByFilter. It uses the same SQL construction, the same
    ''' asterisk-to-percent rule and the same column-to-property mapping as the Access variant. Only
    ''' the connection and reader types differ, so both copies of the assignment list must be edited
    ''' together.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim msFn = "Function Tab_LF.Read "

        Try
            ' Set first for the same reason as in the Access variant: every early exit then
            ' reports a miss.
            NoMatch = True

            Using cnMySQL = dbAdressen.getConnMySQL
                ' A null connection ends the method with False, and NoMatch is already True.
                If IsNothing(cnMySQL) Then Exit Function
                Dim sSql As String = "SELECT * FROM " & TableName
                If Len(sFilter) Then
                    ' Same rule as the Access path: "Matchcode LIKE 'AB*'" is sent as "Matchcode
                    ' LIKE 'AB%'".
                    sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
                    sSql &= " WHERE " & sFilter
                End If
                If Len(sOrderBy) Then sSql &= " ORDER BY " & sOrderBy
                Using myCMD = New MySqlCommand(sSql, cnMySQL)
                    Try
                        cnMySQL.Open()
                        ' The reader is positioned before the first row, and Read advances to it.
                        ' An empty result skips the loop entirely and leaves NoMatch True.
                        Dim dr As MySqlDataReader = myCMD.ExecuteReader()
                        '
                        ' Die einzige Zeile die (hoffentlich) gefunden wurde
                        '
                        While dr.Read()
                            ' As on the Access side, Nr is taken from the row itself. A read by
                            ' any other filter leaves Nr pointing at the row that was loaded.
                            Nr = Col_int(dr, "Nr")
                            Grp = Col_Str(dr, "Grp", 0)
                            Kennzeichen = Col_Str(dr, "Kennzeichen", 0)
                            SupplierId = Col_dbl(dr, "SupplierId")
                            SupplierText = Col_Str(dr, "SupplierText", 0)
                            StdKostenart = Col_int(dr, "StdKostenart")
                            Matchcode = Col_Str(dr, "Matchcode", 0)
                            Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                            Name1 = Col_Str(dr, "Name1", 0)
                            Name2 = Col_Str(dr, "Name2", 0)
                            Name3 = Col_Str(dr, "Name3", 0)
                            PPLZ = Col_Str(dr, "P-PLZ", 0)
                            POrt = Col_Str(dr, "P-Ort", 0)
                            Strasse = Col_Str(dr, "Straße", 0)
                            SPLZ = Col_Str(dr, "S-PLZ", 0)
                            SOrt = Col_Str(dr, "S-Ort", 0)
                            Bemerkungen = Col_Str(dr, "Bemerkungen", 0)
                            Info1 = Col_Str(dr, "Info1", 0)
                            Info2 = Col_Str(dr, "Info2", 0)
                            Info3 = Col_Str(dr, "Info3", 0)
                            BLZ = Col_Str(dr, "BLZ", 0)
                            Konto = Col_Str(dr, "Konto", 0)
                            Skontosatz1 = Col_dbl(dr, "Skontosatz1")
                            Skontosatz2 = Col_dbl(dr, "Skontosatz2")
                            Skontotage1 = Col_int(dr, "Skontotage1")
                            Skontotage2 = Col_int(dr, "Skontotage2")
                            ZahlZiel = Col_int(dr, "ZahlZiel")
                            KundenNr = Col_Str(dr, "KundenNr", 0)
                            KzNotUmsatz = Col_bool(dr, "KzNotUmsatz")
                            Tel1 = Col_Str(dr, "Tel1", 0)
                            Tel2 = Col_Str(dr, "Tel2", 0)
                            Tel3 = Col_Str(dr, "Tel3", 0)
                            Tel4 = Col_Str(dr, "Tel4", 0)
                            Fax = Col_Str(dr, "Fax", 0)
                            www = Col_Str(dr, "www", 0)
                            Anrede = Col_Str(dr, "Anrede", 0)
                            Postfach = Col_Str(dr, "Postfach", 0)
                            SteuerNr = Col_Str(dr, "SteuerNr", 0)
                            DatFreistellungVon = Col_date(dr, "DatFreistellungVon")
                            DatFreistellungBis = Col_date(dr, "DatFreistellungBis")
                            SicherheitsNr = Col_Str(dr, "SicherheitsNr", 0)
                            Briefanrede = Col_Str(dr, "Briefanrede", 0)
                            FibuKonto = Col_Str(dr, "Fibu-Konto", 0)
                            UGLFTP_PerIxneLia = Col_bool(dr, "UGLFTP_PerIxneLia")
                            UGLFTP_Server = Col_Str(dr, "UGLFTP_Server", 0)
                            UGLFTP_SSL = Col_bool(dr, "UGLFTP_SSL")
                            UGLFTP_Benutzer = Col_Str(dr, "UGLFTP_Benutzer", 0)
                            UGLFTP_Passwort = Col_Str(dr, "UGLFTP_Passwort", 0)
                            UGLFTP_PfadSenden = Col_Str(dr, "UGLFTP_PfadSenden", 0)
                            UGLFTP_PfadEmpfangen = Col_Str(dr, "UGLFTP_PfadEmpfangen", 0)
                            UGLFTP_PfadDatanorm = Col_Str(dr, "UGLFTP_PfadDatanorm", 0)
                            URLDatanorm = Col_Str(dr, "URLDatanorm", 0)
                            URLUGL = Col_Str(dr, "URLUGL", 0)
                            URLNAME = Col_Str(dr, "URLNAME", 0)
                            URLKENNWORT = Col_Str(dr, "URLKENNWORT", 0)
                            URLArtikelInfo = Col_Str(dr, "URLArtikelInfo", 0)
                            DatanormParentLFNr = Col_int(dr, "DatanormParentLFNr")
                            KzBankeinzug = Col_bool(dr, "KzBankeinzug")
                            IDS_ADL_Support = Col_bool(dr, "IDS_ADL_Support")
                            IDS_WKS_Support = Col_bool(dr, "IDS_WKS_Support")
                            IDS_WKE_Support = Col_bool(dr, "IDS_WKE_Support")
                            IDS_HLS_Support = Col_bool(dr, "IDS_HLS_Support")
                            IDS_AS_Support = Col_bool(dr, "IDS_AS_Support")
                            IDS_URL = Col_Str(dr, "IDS_URL", 0)
                            IDS_HookUrl = Col_Str(dr, "IDS_HookUrl", 0)
                            IDS_BrowserExtern = Col_bool(dr, "IDS_BrowserExtern")
                            IDS_BrowserPfad = Col_Str(dr, "IDS_BrowserPfad", 0)
                            IDS_AuftragNrStattBestellNr = Col_bool(dr, "IDS_AuftragNrStattBestellNr")
                            IDS_EigeneAnmeldung = Col_bool(dr, "IDS_EigeneAnmeldung")
                            IDS_Version = Col_Str(dr, "IDS_Version", 0)
                            OCI_Support = Col_bool(dr, "OCI_Support")
                            OCI_CompanyID = Col_Str(dr, "OCI_CompanyID", 0)
                            OCI_OrganizationID = Col_Str(dr, "OCI_OrganizationID", 0)
                            OCI_PostUrl = Col_Str(dr, "OCI_PostUrl", 0)
                            OCI_HookUrl = Col_Str(dr, "OCI_HookUrl", 0)
                            IBAN = Col_Str(dr, "IBAN", 0)
                            BIC = Col_Str(dr, "BIC", 0)
                            UGLImpAnsi = Col_bool(dr, "UGLImpAnsi")
                            ZUGFeRDFTP_Pfad = Col_Str(dr, "ZUGFeRDFTP_Pfad", 0)
                            UGLLangtextAusStamm = Col_bool(dr, "UGLLangtextAusStamm")
                            UGLJumboAls1Pos = Col_bool(dr, "UGLJumboAls1Pos")
                            UGLVer = Col_Str(dr, "UGLVer", 0)
                            ErloesGrp = Col_int(dr, "ErloesGrp")
                            OMD_Support = Col_bool(dr, "OMD_Support")
                            OMD_UrlToken = Col_Str(dr, "OMD_UrlToken", 0)
                            OMD_Url = Col_Str(dr, "OMD_Url", 0)
                            OMD_LFGrp = Col_Str(dr, "OMD_LFGrp", 0)
                            OMD_Client_ID = Col_Str(dr, "OMD_Client_ID", 0)
                            OMD_Client_Secret = Col_Str(dr, "OMD_Client_Secret", 0)
                            OMD_Passwort = Col_Str(dr, "OMD_Passwort", 0)
                            OMD_Benutzer = Col_Str(dr, "OMD_Benutzer", 0)
                            OMD_Token = Col_Str(dr, "OMD_Token", 0)
                            OMD_Grant_type = Col_Str(dr, "OMD_Grant_type", 0)
                            OMD_scope = Col_Str(dr, "OMD_scope", 0)

                            ' Marks success only after the last column has been assigned.
                            NoMatch = False

                            ' The first row wins, so order matters when the filter matches several
                            ' rows.
                            Exit While
                        End While
                        cnMySQL.Close()

                    Catch ex As Exception
                        msgError(ex, "")
                    End Try

                End Using

            End Using 'cnMySQL wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Returns True exactly when a complete row was copied.
        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Writes the current property values as a new row by dispatching to the backend variant. True
    ''' means the INSERT ran without an exception. A failure is reported through msgError and
    ''' returns False, and this method never changes NoMatch.
    ''' </summary>
    Public Function Insert() As Boolean

        Dim msFn As String = "Function Tab_LF.Insert "
        Dim rc As Boolean = False

        Try

            ' The chosen variant's result becomes the return value. If the dispatch itself throws,
            ' rc stays False.
            If dbAdressen.IsMySQL Then rc = InsertMySQL() Else rc = InsertAccess()

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc

    End Function
    ''' <summary>
    ''' Access variant of Insert, using positional ? placeholders.
    ''' </summary>
    Private Function InsertAccess() As Boolean

        Dim msFn As String = "Function Tab_LF.InsertAccess "
        Dim rc As Boolean = False

        Try

            Using cnACCESS = dbAdressen.getConnOleDB
                ' Exit Function returns the implicit result, False, without attempting the insert.
                If IsNothing(cnACCESS) Then Exit Function

                ' The bracketed names allow column names containing hyphens and ß. The number of ?
                ' placeholders must equal the number of parameters added below, and their order
                ' must match this column list exactly.
                Dim sSql As String = "INSERT INTO " & TableName &
            " ([Nr], [Grp], [Kennzeichen], [SupplierId], [SupplierText], [StdKostenart], [Matchcode], [Ansprechpartner], [Name1], [Name2], [Name3], [P-PLZ], " &
            "[P-Ort], [Straße], [S-PLZ], [S-Ort], [Bemerkungen], [Info1], [Info2], [Info3], [BLZ], [Konto], [Skontosatz1], [Skontosatz2], [Skontotage1], " &
            "[Skontotage2], [ZahlZiel], [KundenNr], [KzNotUmsatz], [Tel1], [Tel2], [Tel3], [Tel4], [Fax], [www], [Anrede], [Postfach], [SteuerNr], [DatFreistellungVon], [DatFreistellungBis], [SicherheitsNr], [Briefanrede], [Fibu-Konto], [UGLFTP_PerIxneLia], [UGLFTP_Server], [UGLFTP_SSL], [UGLFTP_Benutzer], [UGLFTP_Passwort], [UGLFTP_PfadSenden], [UGLFTP_PfadEmpfangen], [UGLFTP_PfadDatanorm], [URLDatanorm], " &
            "[URLUGL], [URLNAME], [URLKENNWORT], [URLArtikelInfo], [DatanormParentLFNr], [KzBankeinzug], [IDS_ADL_Support], [IDS_WKS_Support], [IDS_WKE_Support], [IDS_HLS_Support], [IDS_AS_Support], [IDS_URL], [IDS_HookUrl], [IDS_BrowserExtern], [IDS_BrowserPfad], [IDS_AuftragNrStattBestellNr], " &
            "[IDS_EigeneAnmeldung], [IDS_Version], [OCI_Support], [OCI_CompanyID], [OCI_OrganizationID], [OCI_PostUrl], [OCI_HookUrl], [IBAN], [BIC], [UGLImpAnsi], [ZUGFeRDFTP_Pfad], [UGLLangtextAusStamm], [UGLJumboAls1Pos], [UGLVer], [ErloesGrp], [OMD_Support], [OMD_UrlToken], [OMD_Url], [OMD_LFGrp], [OMD_Client_ID], [OMD_Client_Secret], " &
            "[OMD_Passwort], [OMD_Benutzer], [OMD_Token], [OMD_Grant_type], [OMD_scope]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                ' The command is created on the connection before it is opened. The connection is
                ' opened only inside the Try after all parameters are bound.
                Using myCMD = New OleDbCommand(sSql, cnACCESS)

                    ' OleDb binds ? placeholders by position, so the @names given here are only
                    ' labels. These Add calls must follow the column list of the statement one for
                    ' one, or values land in the wrong columns.
                    myCMD.Parameters.Add("@Nr", OleDb.OleDbType.Integer).Value = Nr
                    ' The second argument of c_left is the width for each column. The same widths
                    ' appear in UpdateAccess, InsertMySQL and UpdateMySQL and must be kept
                    ' identical there.
                    myCMD.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = c_left(Grp, 50)
                    myCMD.Parameters.Add("@Kennzeichen", OleDb.OleDbType.VarChar).Value = c_left(Kennzeichen, 4)
                    myCMD.Parameters.Add("@SupplierId", OleDb.OleDbType.Double).Value = SupplierId
                    myCMD.Parameters.Add("@SupplierText", OleDb.OleDbType.VarChar).Value = c_left(SupplierText, 250)
                    myCMD.Parameters.Add("@StdKostenart", OleDb.OleDbType.Integer).Value = StdKostenart
                    myCMD.Parameters.Add("@Matchcode", OleDb.OleDbType.VarChar).Value = c_left(Matchcode, 30)
                    myCMD.Parameters.Add("@Ansprechpartner", OleDb.OleDbType.VarChar).Value = c_left(Ansprechpartner, 40)
                    myCMD.Parameters.Add("@Name1", OleDb.OleDbType.VarChar).Value = c_left(Name1, 40)
                    myCMD.Parameters.Add("@Name2", OleDb.OleDbType.VarChar).Value = c_left(Name2, 40)
                    myCMD.Parameters.Add("@Name3", OleDb.OleDbType.VarChar).Value = c_left(Name3, 40)
                    myCMD.Parameters.Add("@PPLZ", OleDb.OleDbType.VarChar).Value = c_left(PPLZ, 10)
                    myCMD.Parameters.Add("@POrt", OleDb.OleDbType.VarChar).Value = c_left(POrt, 40)
                    myCMD.Parameters.Add("@Strasse", OleDb.OleDbType.VarChar).Value = c_left(Strasse, 40)
                    myCMD.Parameters.Add("@SPLZ", OleDb.OleDbType.VarChar).Value = c_left(SPLZ, 10)
                    myCMD.Parameters.Add("@SOrt", OleDb.OleDbType.VarChar).Value = c_left(SOrt, 40)
                    ' LongVarChar parameters like this one are bound without c_left, so the full
                    ' text is passed.
                    myCMD.Parameters.Add("@Bemerkungen", OleDb.OleDbType.LongVarChar).Value = Bemerkungen
                    myCMD.Parameters.Add("@Info1", OleDb.OleDbType.VarChar).Value = c_left(Info1, 40)
                    myCMD.Parameters.Add("@Info2", OleDb.OleDbType.VarChar).Value = c_left(Info2, 40)
                    myCMD.Parameters.Add("@Info3", OleDb.OleDbType.VarChar).Value = c_left(Info3, 40)
                    myCMD.Parameters.Add("@BLZ", OleDb.OleDbType.VarChar).Value = c_left(BLZ, 8)
                    myCMD.Parameters.Add("@Konto", OleDb.OleDbType.VarChar).Value = c_left(Konto, 15)
                    myCMD.Parameters.Add("@Skontosatz1", OleDb.OleDbType.Double).Value = Skontosatz1
                    myCMD.Parameters.Add("@Skontosatz2", OleDb.OleDbType.Double).Value = Skontosatz2
                    myCMD.Parameters.Add("@Skontotage1", OleDb.OleDbType.Integer).Value = Skontotage1
                    myCMD.Parameters.Add("@Skontotage2", OleDb.OleDbType.Integer).Value = Skontotage2
                    myCMD.Parameters.Add("@ZahlZiel", OleDb.OleDbType.Integer).Value = ZahlZiel
                    myCMD.Parameters.Add("@KundenNr", OleDb.OleDbType.VarChar).Value = c_left(KundenNr, 30)
                    myCMD.Parameters.Add("@KzNotUmsatz", OleDb.OleDbType.Boolean).Value = KzNotUmsatz
                    myCMD.Parameters.Add("@Tel1", OleDb.OleDbType.VarChar).Value = c_left(Tel1, 50)
                    myCMD.Parameters.Add("@Tel2", OleDb.OleDbType.VarChar).Value = c_left(Tel2, 50)
                    myCMD.Parameters.Add("@Tel3", OleDb.OleDbType.VarChar).Value = c_left(Tel3, 50)
                    myCMD.Parameters.Add("@Tel4", OleDb.OleDbType.VarChar).Value = c_left(Tel4, 50)
                    myCMD.Parameters.Add("@Fax", OleDb.OleDbType.VarChar).Value = c_left(Fax, 50)
                    myCMD.Parameters.Add("@www", OleDb.OleDbType.LongVarChar).Value = www
                    myCMD.Parameters.Add("@Anrede", OleDb.OleDbType.VarChar).Value = c_left(Anrede, 40)
                    myCMD.Parameters.Add("@Postfach", OleDb.OleDbType.VarChar).Value = c_left(Postfach, 40)
                    myCMD.Parameters.Add("@SteuerNr", OleDb.OleDbType.VarChar).Value = c_left(SteuerNr, 20)
                    ' The two date parameters sit between SteuerNr and SicherheitsNr here, as in
                    ' the column list. Since binding is positional, CmdPars_AddDate must append
                    ' exactly one parameter per call.
                    CmdPars_AddDate(myCMD, "DatFreistellungVon", DatFreistellungVon)
                    CmdPars_AddDate(myCMD, "DatFreistellungBis", DatFreistellungBis)
                    myCMD.Parameters.Add("@SicherheitsNr", OleDb.OleDbType.VarChar).Value = c_left(SicherheitsNr, 20)
                    myCMD.Parameters.Add("@Briefanrede", OleDb.OleDbType.VarChar).Value = c_left(Briefanrede, 80)
                    myCMD.Parameters.Add("@FibuKonto", OleDb.OleDbType.VarChar).Value = c_left(FibuKonto, 10)
                    myCMD.Parameters.Add("@UGLFTP_PerIxneLia", OleDb.OleDbType.Boolean).Value = UGLFTP_PerIxneLia
                    myCMD.Parameters.Add("@UGLFTP_Server", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Server, 50)
                    myCMD.Parameters.Add("@UGLFTP_SSL", OleDb.OleDbType.Boolean).Value = UGLFTP_SSL
                    myCMD.Parameters.Add("@UGLFTP_Benutzer", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Benutzer, 50)
                    myCMD.Parameters.Add("@UGLFTP_Passwort", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Passwort, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadSenden", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadSenden, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadEmpfangen", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadEmpfangen, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadDatanorm", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadDatanorm, 50)
                    myCMD.Parameters.Add("@URLDatanorm", OleDb.OleDbType.VarChar).Value = c_left(URLDatanorm, 250)
                    myCMD.Parameters.Add("@URLUGL", OleDb.OleDbType.VarChar).Value = c_left(URLUGL, 250)
                    myCMD.Parameters.Add("@URLNAME", OleDb.OleDbType.VarChar).Value = c_left(URLNAME, 50)
                    myCMD.Parameters.Add("@URLKENNWORT", OleDb.OleDbType.VarChar).Value = c_left(URLKENNWORT, 50)
                    myCMD.Parameters.Add("@URLArtikelInfo", OleDb.OleDbType.VarChar).Value = c_left(URLArtikelInfo, 50)
                    myCMD.Parameters.Add("@DatanormParentLFNr", OleDb.OleDbType.Integer).Value = DatanormParentLFNr
                    myCMD.Parameters.Add("@KzBankeinzug", OleDb.OleDbType.Boolean).Value = KzBankeinzug
                    myCMD.Parameters.Add("@IDS_ADL_Support", OleDb.OleDbType.Boolean).Value = IDS_ADL_Support
                    myCMD.Parameters.Add("@IDS_WKS_Support", OleDb.OleDbType.Boolean).Value = IDS_WKS_Support
                    myCMD.Parameters.Add("@IDS_WKE_Support", OleDb.OleDbType.Boolean).Value = IDS_WKE_Support
                    myCMD.Parameters.Add("@IDS_HLS_Support", OleDb.OleDbType.Boolean).Value = IDS_HLS_Support
                    myCMD.Parameters.Add("@IDS_AS_Support", OleDb.OleDbType.Boolean).Value = IDS_AS_Support
                    myCMD.Parameters.Add("@IDS_URL", OleDb.OleDbType.VarChar).Value = c_left(IDS_URL, 255)
                    myCMD.Parameters.Add("@IDS_HookUrl", OleDb.OleDbType.LongVarChar).Value = IDS_HookUrl
                    myCMD.Parameters.Add("@IDS_BrowserExtern", OleDb.OleDbType.Boolean).Value = IDS_BrowserExtern
                    myCMD.Parameters.Add("@IDS_BrowserPfad", OleDb.OleDbType.LongVarChar).Value = IDS_BrowserPfad
                    myCMD.Parameters.Add("@IDS_AuftragNrStattBestellNr", OleDb.OleDbType.Boolean).Value = IDS_AuftragNrStattBestellNr
                    myCMD.Parameters.Add("@IDS_EigeneAnmeldung", OleDb.OleDbType.Boolean).Value = IDS_EigeneAnmeldung
                    myCMD.Parameters.Add("@IDS_Version", OleDb.OleDbType.VarChar).Value = c_left(IDS_Version, 10)
                    myCMD.Parameters.Add("@OCI_Support", OleDb.OleDbType.Boolean).Value = OCI_Support
                    myCMD.Parameters.Add("@OCI_CompanyID", OleDb.OleDbType.VarChar).Value = c_left(OCI_CompanyID, 20)
                    myCMD.Parameters.Add("@OCI_OrganizationID", OleDb.OleDbType.VarChar).Value = c_left(OCI_OrganizationID, 20)
                    myCMD.Parameters.Add("@OCI_PostUrl", OleDb.OleDbType.LongVarChar).Value = OCI_PostUrl
                    myCMD.Parameters.Add("@OCI_HookUrl", OleDb.OleDbType.LongVarChar).Value = OCI_HookUrl
                    myCMD.Parameters.Add("@IBAN", OleDb.OleDbType.VarChar).Value = c_left(IBAN, 34)
                    myCMD.Parameters.Add("@BIC", OleDb.OleDbType.VarChar).Value = c_left(BIC, 11)
                    myCMD.Parameters.Add("@UGLImpAnsi", OleDb.OleDbType.Boolean).Value = UGLImpAnsi
                    myCMD.Parameters.Add("@ZUGFeRDFTP_Pfad", OleDb.OleDbType.VarChar).Value = c_left(ZUGFeRDFTP_Pfad, 100)
                    myCMD.Parameters.Add("@UGLLangtextAusStamm", OleDb.OleDbType.Boolean).Value = UGLLangtextAusStamm
                    myCMD.Parameters.Add("@UGLJumboAls1Pos", OleDb.OleDbType.Boolean).Value = UGLJumboAls1Pos
                    myCMD.Parameters.Add("@UGLVer", OleDb.OleDbType.VarChar).Value = c_left(UGLVer, 10)
                    myCMD.Parameters.Add("@ErloesGrp", OleDb.OleDbType.Integer).Value = ErloesGrp
                    myCMD.Parameters.Add("@OMD_Support", OleDb.OleDbType.Boolean).Value = OMD_Support
                    myCMD.Parameters.Add("@OMD_UrlToken", OleDb.OleDbType.LongVarChar).Value = OMD_UrlToken
                    myCMD.Parameters.Add("@OMD_Url", OleDb.OleDbType.LongVarChar).Value = OMD_Url
                    myCMD.Parameters.Add("@OMD_LFGrp", OleDb.OleDbType.VarChar).Value = c_left(OMD_LFGrp, 50)
                    myCMD.Parameters.Add("@OMD_Client_ID", OleDb.OleDbType.VarChar).Value = c_left(OMD_Client_ID, 100)
                    myCMD.Parameters.Add("@OMD_Client_Secret", OleDb.OleDbType.VarChar).Value = c_left(OMD_Client_Secret, 100)
                    myCMD.Parameters.Add("@OMD_Passwort", OleDb.OleDbType.VarChar).Value = c_left(OMD_Passwort, 255)
                    myCMD.Parameters.Add("@OMD_Benutzer", OleDb.OleDbType.VarChar).Value = c_left(OMD_Benutzer, 255)
                    myCMD.Parameters.Add("@OMD_Token", OleDb.OleDbType.LongVarChar).Value = OMD_Token
                    myCMD.Parameters.Add("@OMD_Grant_type", OleDb.OleDbType.VarChar).Value = c_left(OMD_Grant_type, 255)
                    myCMD.Parameters.Add("@OMD_scope", OleDb.OleDbType.LongVarChar).Value = OMD_scope
                    Try
                        cnACCESS.Open()
                        ' ExecuteScalar runs the INSERT and its result is ignored. Success is
                        ' judged only by the absence of an exception, for example a duplicate Nr
                        ' rejected by the database.
                        myCMD.ExecuteScalar()
                        cnACCESS.Close()
                        ' Reached only when Open and the execution both completed.
                        rc = True
                    Catch ex As Exception
                        ' Closes only a connection that actually got opened. If Open itself
                        ' failed, the state is still Closed and no second Close is attempted.
                        If Not cnACCESS.State = ConnectionState.Closed Then cnACCESS.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnACCESS wird entsorgt

        Catch ex As Exception
            ' Catches failures in getting the connection or building the parameters; rc stays
            ' False.
            msgError(ex, "")
        End Try

        Return rc

    End Function

    ''' <summary>
    ''' MySQL variant of Insert, using named @ parameters instead of positional ones.
    ''' </summary>
    Private Function InsertMySQL() As Boolean

        Dim msFn As String = "Function Tab_LF.InsertMySQL "
        Dim rc As Boolean = False

        Try

            Using cnMySQL = dbAdressen.getConnMySQL
                ' As on the Access side, a null connection returns False without inserting.
                If IsNothing(cnMySQL) Then Exit Function
                '
                ' Zuerst Insert ausprobieren
                '
                Dim sSql As String = "INSERT INTO " & TableName & " " &
            "(`Nr`, `Grp`, `Kennzeichen`, `SupplierId`, `SupplierText`, `StdKostenart`, `Matchcode`, `Ansprechpartner`, `Name1`, `Name2`, `Name3`, `P-PLZ`, " &
            "`P-Ort`, `Straße`, `S-PLZ`, `S-Ort`, `Bemerkungen`, `Info1`, `Info2`, `Info3`, `BLZ`, `Konto`, `Skontosatz1`, `Skontosatz2`, `Skontotage1`, " &
            "`Skontotage2`, `ZahlZiel`, `KundenNr`, `KzNotUmsatz`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Fax`, `www`, `Anrede`, `Postfach`, `SteuerNr`, `DatFreistellungVon`, `DatFreistellungBis`, `SicherheitsNr`, `Briefanrede`, `Fibu-Konto`, `UGLFTP_PerIxneLia`, `UGLFTP_Server`, `UGLFTP_SSL`, `UGLFTP_Benutzer`, `UGLFTP_Passwort`, `UGLFTP_PfadSenden`, `UGLFTP_PfadEmpfangen`, `UGLFTP_PfadDatanorm`, `URLDatanorm`, " &
            "`URLUGL`, `URLNAME`, `URLKENNWORT`, `URLArtikelInfo`, `DatanormParentLFNr`, `KzBankeinzug`, `IDS_ADL_Support`, `IDS_WKS_Support`, `IDS_WKE_Support`, `IDS_HLS_Support`, `IDS_AS_Support`, `IDS_URL`, `IDS_HookUrl`, `IDS_BrowserExtern`, `IDS_BrowserPfad`, `IDS_AuftragNrStattBestellNr`, " &
            "`IDS_EigeneAnmeldung`, `IDS_Version`, `OCI_Support`, `OCI_CompanyID`, `OCI_OrganizationID`, `OCI_PostUrl`, `OCI_HookUrl`, `IBAN`, `BIC`, `UGLImpAnsi`, `ZUGFeRDFTP_Pfad`, `UGLLangtextAusStamm`, `UGLJumboAls1Pos`, `UGLVer`, `ErloesGrp`, `OMD_Support`, `OMD_UrlToken`, `OMD_Url`, `OMD_LFGrp`, `OMD_Client_ID`, `OMD_Client_Secret`, " &
            "`OMD_Passwort`, `OMD_Benutzer`, `OMD_Token`, `OMD_Grant_type`, `OMD_scope`) VALUES (@Nr, @Grp, @Kennzeichen, @SupplierId, @SupplierText, @StdKostenart, @Matchcode, @Ansprechpartner, @Name1, @Name2, @Name3, @PPLZ, " &
            "@POrt, @Strasse, @SPLZ, @SOrt, @Bemerkungen, @Info1, @Info2, @Info3, @BLZ, @Konto, @Skontosatz1, @Skontosatz2, @Skontotage1, " &
            "@Skontotage2, @ZahlZiel, @KundenNr, @KzNotUmsatz, @Tel1, @Tel2, @Tel3, @Tel4, @Fax, @www, @Anrede, @Postfach, @SteuerNr, @DatFreistellungVon, @DatFreistellungBis, @SicherheitsNr, @Briefanrede, @FibuKonto, @UGLFTP_PerIxneLia, @UGLFTP_Server, @UGLFTP_SSL, @UGLFTP_Benutzer, @UGLFTP_Passwort, @UGLFTP_PfadSenden, @UGLFTP_PfadEmpfangen, @UGLFTP_PfadDatanorm, @URLDatanorm, " &
            "@URLUGL, @URLNAME, @URLKENNWORT, @URLArtikelInfo, @DatanormParentLFNr, @KzBankeinzug, @IDS_ADL_Support, @IDS_WKS_Support, @IDS_WKE_Support, @IDS_HLS_Support, @IDS_AS_Support, @IDS_URL, @IDS_HookUrl, @IDS_BrowserExtern, @IDS_BrowserPfad, @IDS_AuftragNrStattBestellNr, " &
            "@IDS_EigeneAnmeldung, @IDS_Version, @OCI_Support, @OCI_CompanyID, @OCI_OrganizationID, @OCI_PostUrl, @OCI_HookUrl, @IBAN, @BIC, @UGLImpAnsi, @ZUGFeRDFTP_Pfad, @UGLLangtextAusStamm, @UGLJumboAls1Pos, @UGLVer, @ErloesGrp, @OMD_Support, @OMD_UrlToken, @OMD_Url, @OMD_LFGrp, @OMD_Client_ID, @OMD_Client_Secret, " &
            "@OMD_Passwort, @OMD_Benutzer, @OMD_Token, @OMD_Grant_type, @OMD_scope)"
                Using myCMD = New MySqlCommand(sSql, cnMySQL)

                    ' AddWithValue takes its type from the .NET value, so Integer, Double, Boolean
                    ' and String properties arrive with those types without explicit
                    ' OleDbType-style declarations.
                    myCMD.Parameters.AddWithValue("@Nr", Nr)
                    ' The c_left widths here mirror InsertAccess exactly (50 for Grp, 4 for
                    ' Kennzeichen, and so on). A width change must be repeated in all four write
                    ' paths.
                    myCMD.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                    myCMD.Parameters.AddWithValue("@Kennzeichen", c_left(Kennzeichen, 4))
                    myCMD.Parameters.AddWithValue("@SupplierId", SupplierId)
                    myCMD.Parameters.AddWithValue("@SupplierText", c_left(SupplierText, 250))
                    myCMD.Parameters.AddWithValue("@StdKostenart", StdKostenart)
                    myCMD.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                    myCMD.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 40))
                    myCMD.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                    myCMD.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
                    myCMD.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
                    myCMD.Parameters.AddWithValue("@PPLZ", c_left(PPLZ, 10))
                    myCMD.Parameters.AddWithValue("@POrt", c_left(POrt, 40))
                    myCMD.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                    myCMD.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                    myCMD.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                    myCMD.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                    myCMD.Parameters.AddWithValue("@Info1", c_left(Info1, 40))
                    myCMD.Parameters.AddWithValue("@Info2", c_left(Info2, 40))
                    myCMD.Parameters.AddWithValue("@Info3", c_left(Info3, 40))
                    myCMD.Parameters.AddWithValue("@BLZ", c_left(BLZ, 8))
                    myCMD.Parameters.AddWithValue("@Konto", c_left(Konto, 15))
                    myCMD.Parameters.AddWithValue("@Skontosatz1", Skontosatz1)
                    myCMD.Parameters.AddWithValue("@Skontosatz2", Skontosatz2)
                    myCMD.Parameters.AddWithValue("@Skontotage1", Skontotage1)
                    myCMD.Parameters.AddWithValue("@Skontotage2", Skontotage2)
                    myCMD.Parameters.AddWithValue("@ZahlZiel", ZahlZiel)
                    myCMD.Parameters.AddWithValue("@KundenNr", c_left(KundenNr, 30))
                    myCMD.Parameters.AddWithValue("@KzNotUmsatz", KzNotUmsatz)
                    myCMD.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                    myCMD.Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                    myCMD.Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                    myCMD.Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                    myCMD.Parameters.AddWithValue("@Fax", c_left(Fax, 50))
                    myCMD.Parameters.AddWithValue("@www", www)
                    myCMD.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
                    myCMD.Parameters.AddWithValue("@Postfach", c_left(Postfach, 40))
                    myCMD.Parameters.AddWithValue("@SteuerNr", c_left(SteuerNr, 20))
                    ' The same helper as in the OleDb path. The name it is given must line up with
                    ' the @DatFreistellungVon and @DatFreistellungBis placeholders in the
                    ' statement above.
                    CmdPars_AddDate(myCMD, "DatFreistellungVon", DatFreistellungVon)
                    CmdPars_AddDate(myCMD, "DatFreistellungBis", DatFreistellungBis)
                    myCMD.Parameters.AddWithValue("@SicherheitsNr", c_left(SicherheitsNr, 20))
                    myCMD.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
                    myCMD.Parameters.AddWithValue("@FibuKonto", c_left(FibuKonto, 10))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PerIxneLia", UGLFTP_PerIxneLia)
                    myCMD.Parameters.AddWithValue("@UGLFTP_Server", c_left(UGLFTP_Server, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_SSL", UGLFTP_SSL)
                    myCMD.Parameters.AddWithValue("@UGLFTP_Benutzer", c_left(UGLFTP_Benutzer, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_Passwort", c_left(UGLFTP_Passwort, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadSenden", c_left(UGLFTP_PfadSenden, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadEmpfangen", c_left(UGLFTP_PfadEmpfangen, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadDatanorm", c_left(UGLFTP_PfadDatanorm, 50))
                    myCMD.Parameters.AddWithValue("@URLDatanorm", c_left(URLDatanorm, 250))
                    myCMD.Parameters.AddWithValue("@URLUGL", c_left(URLUGL, 250))
                    myCMD.Parameters.AddWithValue("@URLNAME", c_left(URLNAME, 50))
                    myCMD.Parameters.AddWithValue("@URLKENNWORT", c_left(URLKENNWORT, 50))
                    myCMD.Parameters.AddWithValue("@URLArtikelInfo", c_left(URLArtikelInfo, 50))
                    myCMD.Parameters.AddWithValue("@DatanormParentLFNr", DatanormParentLFNr)
                    myCMD.Parameters.AddWithValue("@KzBankeinzug", KzBankeinzug)
                    myCMD.Parameters.AddWithValue("@IDS_ADL_Support", IDS_ADL_Support)
                    myCMD.Parameters.AddWithValue("@IDS_WKS_Support", IDS_WKS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_WKE_Support", IDS_WKE_Support)
                    myCMD.Parameters.AddWithValue("@IDS_HLS_Support", IDS_HLS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_AS_Support", IDS_AS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_URL", c_left(IDS_URL, 255))
                    myCMD.Parameters.AddWithValue("@IDS_HookUrl", IDS_HookUrl)
                    myCMD.Parameters.AddWithValue("@IDS_BrowserExtern", IDS_BrowserExtern)
                    myCMD.Parameters.AddWithValue("@IDS_BrowserPfad", IDS_BrowserPfad)
                    myCMD.Parameters.AddWithValue("@IDS_AuftragNrStattBestellNr", IDS_AuftragNrStattBestellNr)
                    myCMD.Parameters.AddWithValue("@IDS_EigeneAnmeldung", IDS_EigeneAnmeldung)
                    myCMD.Parameters.AddWithValue("@IDS_Version", c_left(IDS_Version, 10))
                    myCMD.Parameters.AddWithValue("@OCI_Support", OCI_Support)
                    myCMD.Parameters.AddWithValue("@OCI_CompanyID", c_left(OCI_CompanyID, 20))
                    myCMD.Parameters.AddWithValue("@OCI_OrganizationID", c_left(OCI_OrganizationID, 20))
                    myCMD.Parameters.AddWithValue("@OCI_PostUrl", OCI_PostUrl)
                    myCMD.Parameters.AddWithValue("@OCI_HookUrl", OCI_HookUrl)
                    myCMD.Parameters.AddWithValue("@IBAN", c_left(IBAN, 34))
                    myCMD.Parameters.AddWithValue("@BIC", c_left(BIC, 11))
                    myCMD.Parameters.AddWithValue("@UGLImpAnsi", UGLImpAnsi)
                    myCMD.Parameters.AddWithValue("@ZUGFeRDFTP_Pfad", c_left(ZUGFeRDFTP_Pfad, 100))
                    myCMD.Parameters.AddWithValue("@UGLLangtextAusStamm", UGLLangtextAusStamm)
                    myCMD.Parameters.AddWithValue("@UGLJumboAls1Pos", UGLJumboAls1Pos)
                    myCMD.Parameters.AddWithValue("@UGLVer", c_left(UGLVer, 10))
                    myCMD.Parameters.AddWithValue("@ErloesGrp", ErloesGrp)
                    myCMD.Parameters.AddWithValue("@OMD_Support", OMD_Support)
                    myCMD.Parameters.AddWithValue("@OMD_UrlToken", OMD_UrlToken)
                    myCMD.Parameters.AddWithValue("@OMD_Url", OMD_Url)
                    myCMD.Parameters.AddWithValue("@OMD_LFGrp", c_left(OMD_LFGrp, 50))
                    myCMD.Parameters.AddWithValue("@OMD_Client_ID", c_left(OMD_Client_ID, 100))
                    myCMD.Parameters.AddWithValue("@OMD_Client_Secret", c_left(OMD_Client_Secret, 100))
                    myCMD.Parameters.AddWithValue("@OMD_Passwort", c_left(OMD_Passwort, 255))
                    myCMD.Parameters.AddWithValue("@OMD_Benutzer", c_left(OMD_Benutzer, 255))
                    myCMD.Parameters.AddWithValue("@OMD_Token", OMD_Token)
                    myCMD.Parameters.AddWithValue("@OMD_Grant_type", c_left(OMD_Grant_type, 255))
                    myCMD.Parameters.AddWithValue("@OMD_scope", OMD_scope)

                    Try
                        cnMySQL.Open()
                        ' The INSERT's result is ignored, and any exception, for example a
                        ' rejected key, goes to the Catch below.
                        myCMD.ExecuteScalar()
                        cnMySQL.Close()
                        ' True only when opening and executing both succeeded.
                        rc = True
                    Catch ex As Exception
                        ' Closes only an opened connection before the failure is reported through
                        ' msgError.
                        If Not cnMySQL.State = ConnectionState.Closed Then cnMySQL.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnMySQL wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Returns False after any failure, and also when no connection was available.
        Return rc

    End Function

    ''' <summary>
    ''' Writes the current properties back to the row whose key equals Nr by dispatching to the
    ''' backend variant. True means the UPDATE ran without error, not that a row with this Nr
    ''' existed: if none matches, nothing changes and the result is still True.
    ''' </summary>
    Public Function Update() As Boolean

        Dim msFn As String = "Function Tab_LF.Update "
        Dim rc As Boolean = False

        Try

            ' If the dispatch throws before either variant runs, rc stays False.
            If dbAdressen.IsMySQL Then rc = UpdateMySQL() Else rc = UpdateAccess()

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc

    End Function

    ''' <summary>
    ''' Access variant of Update, with positional ? placeholders and the key concatenated into the
    ''' WHERE clause.
    ''' </summary>
    Public Function UpdateAccess() As Boolean

        Dim msFn As String = "Function Tab_LF.Update "
        Dim rc As Boolean = False

        Try

            Using cnACCESS = dbAdressen.getConnOleDB
                ' A null connection returns False without updating anything.
                If IsNothing(cnACCESS) Then Exit Function
                ' Nr is not in the SET list, so the key is never rewritten. It is appended as an
                ' Integer, so Nr = 42 ends the statement with "WHERE Nr = 42". The ? placeholders
                ' are filled by position from the parameters below.
                Dim sSql As String = "UPDATE " & TableName &
                " SET  [Grp] = ?, [Kennzeichen] = ?, [SupplierId] = ?, [SupplierText] = ?, [StdKostenart] = ?, [Matchcode] = ?, [Ansprechpartner] = ?, [Name1] = ?, [Name2] = ?, [Name3] = ?, [P-PLZ] = ?, " &
                "[P-Ort] = ?, [Straße] = ?, [S-PLZ] = ?, [S-Ort] = ?, [Bemerkungen] = ?, [Info1] = ?, [Info2] = ?, [Info3] = ?, [BLZ] = ?, [Konto] = ?, [Skontosatz1] = ?, [Skontosatz2] = ?, [Skontotage1] = ?, " &
                "[Skontotage2] = ?, [ZahlZiel] = ?, [KundenNr] = ?, [KzNotUmsatz] = ?, [Tel1] = ?, [Tel2] = ?, [Tel3] = ?, [Tel4] = ?, [Fax] = ?, [www] = ?, [Anrede] = ?, [Postfach] = ?, [SteuerNr] = ?, [DatFreistellungVon] = ?, [DatFreistellungBis] = ?, [SicherheitsNr] = ?, [Briefanrede] = ?, [Fibu-Konto] = ?, " &
                "[UGLFTP_PerIxneLia] = ?, [UGLFTP_Server] = ?, [UGLFTP_SSL] = ?, [UGLFTP_Benutzer] = ?, [UGLFTP_Passwort] = ?, [UGLFTP_PfadSenden] = ?, [UGLFTP_PfadEmpfangen] = ?, [UGLFTP_PfadDatanorm] = ?, [URLDatanorm] = ?, " &
                "[URLUGL] = ?, [URLNAME] = ?, [URLKENNWORT] = ?, [URLArtikelInfo] = ?, [DatanormParentLFNr] = ?, [KzBankeinzug] = ?, [IDS_ADL_Support] = ?, [IDS_WKS_Support] = ?, [IDS_WKE_Support] = ?, [IDS_HLS_Support] = ?, [IDS_AS_Support] = ?, [IDS_URL] = ?, [IDS_HookUrl] = ?, [IDS_BrowserExtern] = ?, [IDS_BrowserPfad] = ?, [IDS_AuftragNrStattBestellNr] = ?, " &
                "[IDS_EigeneAnmeldung] = ?, [IDS_Version] = ?, [OCI_Support] = ?, [OCI_CompanyID] = ?, [OCI_OrganizationID] = ?, [OCI_PostUrl] = ?, [OCI_HookUrl] = ?, [IBAN] = ?, [BIC] = ?, [UGLImpAnsi] = ?, [ZUGFeRDFTP_Pfad] = ?, [UGLLangtextAusStamm] = ?, [UGLJumboAls1Pos] = ?, [UGLVer] = ?, [ErloesGrp] = ?, [OMD_Support] = ?, [OMD_UrlToken] = ?, [OMD_Url] = ?, [OMD_LFGrp] = ?, " &
                "[OMD_Client_ID] = ?, [OMD_Client_Secret] = ?, [OMD_Passwort] = ?, [OMD_Benutzer] = ?, [OMD_Token] = ?, [OMD_Grant_type] = ?, [OMD_scope] = ? " &
                " WHERE Nr = " & Nr
                Using myCMD = New OleDbCommand(sSql, cnACCESS)

                    ' The parameter list starts with Grp rather than Nr, because Nr is not a SET
                    ' column. The order must follow the SET list one for one, since OleDb ignores
                    ' the @names.
                    myCMD.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = c_left(Grp, 50)
                    myCMD.Parameters.Add("@Kennzeichen", OleDb.OleDbType.VarChar).Value = c_left(Kennzeichen, 4)
                    myCMD.Parameters.Add("@SupplierId", OleDb.OleDbType.Double).Value = SupplierId
                    myCMD.Parameters.Add("@SupplierText", OleDb.OleDbType.VarChar).Value = c_left(SupplierText, 250)
                    myCMD.Parameters.Add("@StdKostenart", OleDb.OleDbType.Integer).Value = StdKostenart
                    myCMD.Parameters.Add("@Matchcode", OleDb.OleDbType.VarChar).Value = c_left(Matchcode, 30)
                    myCMD.Parameters.Add("@Ansprechpartner", OleDb.OleDbType.VarChar).Value = c_left(Ansprechpartner, 40)
                    myCMD.Parameters.Add("@Name1", OleDb.OleDbType.VarChar).Value = c_left(Name1, 40)
                    myCMD.Parameters.Add("@Name2", OleDb.OleDbType.VarChar).Value = c_left(Name2, 40)
                    myCMD.Parameters.Add("@Name3", OleDb.OleDbType.VarChar).Value = c_left(Name3, 40)
                    myCMD.Parameters.Add("@PPLZ", OleDb.OleDbType.VarChar).Value = c_left(PPLZ, 10)
                    myCMD.Parameters.Add("@POrt", OleDb.OleDbType.VarChar).Value = c_left(POrt, 40)
                    myCMD.Parameters.Add("@Strasse", OleDb.OleDbType.VarChar).Value = c_left(Strasse, 40)
                    myCMD.Parameters.Add("@SPLZ", OleDb.OleDbType.VarChar).Value = c_left(SPLZ, 10)
                    myCMD.Parameters.Add("@SOrt", OleDb.OleDbType.VarChar).Value = c_left(SOrt, 40)
                    ' Long text, bound without a width, as in InsertAccess.
                    myCMD.Parameters.Add("@Bemerkungen", OleDb.OleDbType.LongVarChar).Value = Bemerkungen
                    myCMD.Parameters.Add("@Info1", OleDb.OleDbType.VarChar).Value = c_left(Info1, 40)
                    myCMD.Parameters.Add("@Info2", OleDb.OleDbType.VarChar).Value = c_left(Info2, 40)
                    myCMD.Parameters.Add("@Info3", OleDb.OleDbType.VarChar).Value = c_left(Info3, 40)
                    myCMD.Parameters.Add("@BLZ", OleDb.OleDbType.VarChar).Value = c_left(BLZ, 8)
                    myCMD.Parameters.Add("@Konto", OleDb.OleDbType.VarChar).Value = c_left(Konto, 15)
                    myCMD.Parameters.Add("@Skontosatz1", OleDb.OleDbType.Double).Value = Skontosatz1
                    myCMD.Parameters.Add("@Skontosatz2", OleDb.OleDbType.Double).Value = Skontosatz2
                    myCMD.Parameters.Add("@Skontotage1", OleDb.OleDbType.Integer).Value = Skontotage1
                    myCMD.Parameters.Add("@Skontotage2", OleDb.OleDbType.Integer).Value = Skontotage2
                    myCMD.Parameters.Add("@ZahlZiel", OleDb.OleDbType.Integer).Value = ZahlZiel
                    myCMD.Parameters.Add("@KundenNr", OleDb.OleDbType.VarChar).Value = c_left(KundenNr, 30)
                    myCMD.Parameters.Add("@KzNotUmsatz", OleDb.OleDbType.Boolean).Value = KzNotUmsatz
                    myCMD.Parameters.Add("@Tel1", OleDb.OleDbType.VarChar).Value = c_left(Tel1, 50)
                    myCMD.Parameters.Add("@Tel2", OleDb.OleDbType.VarChar).Value = c_left(Tel2, 50)
                    myCMD.Parameters.Add("@Tel3", OleDb.OleDbType.VarChar).Value = c_left(Tel3, 50)
                    myCMD.Parameters.Add("@Tel4", OleDb.OleDbType.VarChar).Value = c_left(Tel4, 50)
                    myCMD.Parameters.Add("@Fax", OleDb.OleDbType.VarChar).Value = c_left(Fax, 50)
                    myCMD.Parameters.Add("@www", OleDb.OleDbType.LongVarChar).Value = www
                    myCMD.Parameters.Add("@Anrede", OleDb.OleDbType.VarChar).Value = c_left(Anrede, 40)
                    myCMD.Parameters.Add("@Postfach", OleDb.OleDbType.VarChar).Value = c_left(Postfach, 40)
                    myCMD.Parameters.Add("@SteuerNr", OleDb.OleDbType.VarChar).Value = c_left(SteuerNr, 20)
                    ' As in InsertAccess, each call must add exactly one parameter in this
                    ' position for the positional binding to stay aligned.
                    CmdPars_AddDate(myCMD, "DatFreistellungVon", DatFreistellungVon)
                    CmdPars_AddDate(myCMD, "DatFreistellungBis", DatFreistellungBis)
                    myCMD.Parameters.Add("@SicherheitsNr", OleDb.OleDbType.VarChar).Value = c_left(SicherheitsNr, 20)
                    myCMD.Parameters.Add("@Briefanrede", OleDb.OleDbType.VarChar).Value = c_left(Briefanrede, 80)
                    myCMD.Parameters.Add("@FibuKonto", OleDb.OleDbType.VarChar).Value = c_left(FibuKonto, 10)
                    myCMD.Parameters.Add("@UGLFTP_PerIxneLia", OleDb.OleDbType.Boolean).Value = UGLFTP_PerIxneLia
                    myCMD.Parameters.Add("@UGLFTP_Server", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Server, 50)
                    myCMD.Parameters.Add("@UGLFTP_SSL", OleDb.OleDbType.Boolean).Value = UGLFTP_SSL
                    myCMD.Parameters.Add("@UGLFTP_Benutzer", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Benutzer, 50)
                    myCMD.Parameters.Add("@UGLFTP_Passwort", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_Passwort, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadSenden", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadSenden, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadEmpfangen", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadEmpfangen, 50)
                    myCMD.Parameters.Add("@UGLFTP_PfadDatanorm", OleDb.OleDbType.VarChar).Value = c_left(UGLFTP_PfadDatanorm, 50)
                    myCMD.Parameters.Add("@URLDatanorm", OleDb.OleDbType.VarChar).Value = c_left(URLDatanorm, 250)
                    myCMD.Parameters.Add("@URLUGL", OleDb.OleDbType.VarChar).Value = c_left(URLUGL, 250)
                    myCMD.Parameters.Add("@URLNAME", OleDb.OleDbType.VarChar).Value = c_left(URLNAME, 50)
                    myCMD.Parameters.Add("@URLKENNWORT", OleDb.OleDbType.VarChar).Value = c_left(URLKENNWORT, 50)
                    myCMD.Parameters.Add("@URLArtikelInfo", OleDb.OleDbType.VarChar).Value = c_left(URLArtikelInfo, 50)
                    myCMD.Parameters.Add("@DatanormParentLFNr", OleDb.OleDbType.Integer).Value = DatanormParentLFNr
                    myCMD.Parameters.Add("@KzBankeinzug", OleDb.OleDbType.Boolean).Value = KzBankeinzug
                    myCMD.Parameters.Add("@IDS_ADL_Support", OleDb.OleDbType.Boolean).Value = IDS_ADL_Support
                    myCMD.Parameters.Add("@IDS_WKS_Support", OleDb.OleDbType.Boolean).Value = IDS_WKS_Support
                    myCMD.Parameters.Add("@IDS_WKE_Support", OleDb.OleDbType.Boolean).Value = IDS_WKE_Support
                    myCMD.Parameters.Add("@IDS_HLS_Support", OleDb.OleDbType.Boolean).Value = IDS_HLS_Support
                    myCMD.Parameters.Add("@IDS_AS_Support", OleDb.OleDbType.Boolean).Value = IDS_AS_Support
                    myCMD.Parameters.Add("@IDS_URL", OleDb.OleDbType.VarChar).Value = c_left(IDS_URL, 255)
                    myCMD.Parameters.Add("@IDS_HookUrl", OleDb.OleDbType.LongVarChar).Value = IDS_HookUrl
                    myCMD.Parameters.Add("@IDS_BrowserExtern", OleDb.OleDbType.Boolean).Value = IDS_BrowserExtern
                    myCMD.Parameters.Add("@IDS_BrowserPfad", OleDb.OleDbType.LongVarChar).Value = IDS_BrowserPfad
                    myCMD.Parameters.Add("@IDS_AuftragNrStattBestellNr", OleDb.OleDbType.Boolean).Value = IDS_AuftragNrStattBestellNr
                    myCMD.Parameters.Add("@IDS_EigeneAnmeldung", OleDb.OleDbType.Boolean).Value = IDS_EigeneAnmeldung
                    myCMD.Parameters.Add("@IDS_Version", OleDb.OleDbType.VarChar).Value = c_left(IDS_Version, 10)
                    myCMD.Parameters.Add("@OCI_Support", OleDb.OleDbType.Boolean).Value = OCI_Support
                    myCMD.Parameters.Add("@OCI_CompanyID", OleDb.OleDbType.VarChar).Value = c_left(OCI_CompanyID, 20)
                    myCMD.Parameters.Add("@OCI_OrganizationID", OleDb.OleDbType.VarChar).Value = c_left(OCI_OrganizationID, 20)
                    myCMD.Parameters.Add("@OCI_PostUrl", OleDb.OleDbType.LongVarChar).Value = OCI_PostUrl
                    myCMD.Parameters.Add("@OCI_HookUrl", OleDb.OleDbType.LongVarChar).Value = OCI_HookUrl
                    myCMD.Parameters.Add("@IBAN", OleDb.OleDbType.VarChar).Value = c_left(IBAN, 34)
                    myCMD.Parameters.Add("@BIC", OleDb.OleDbType.VarChar).Value = c_left(BIC, 11)
                    myCMD.Parameters.Add("@UGLImpAnsi", OleDb.OleDbType.Boolean).Value = UGLImpAnsi
                    myCMD.Parameters.Add("@ZUGFeRDFTP_Pfad", OleDb.OleDbType.VarChar).Value = c_left(ZUGFeRDFTP_Pfad, 100)
                    myCMD.Parameters.Add("@UGLLangtextAusStamm", OleDb.OleDbType.Boolean).Value = UGLLangtextAusStamm
                    myCMD.Parameters.Add("@UGLJumboAls1Pos", OleDb.OleDbType.Boolean).Value = UGLJumboAls1Pos
                    myCMD.Parameters.Add("@UGLVer", OleDb.OleDbType.VarChar).Value = c_left(UGLVer, 10)
                    myCMD.Parameters.Add("@ErloesGrp", OleDb.OleDbType.Integer).Value = ErloesGrp
                    myCMD.Parameters.Add("@OMD_Support", OleDb.OleDbType.Boolean).Value = OMD_Support
                    myCMD.Parameters.Add("@OMD_UrlToken", OleDb.OleDbType.LongVarChar).Value = OMD_UrlToken
                    myCMD.Parameters.Add("@OMD_Url", OleDb.OleDbType.LongVarChar).Value = OMD_Url
                    myCMD.Parameters.Add("@OMD_LFGrp", OleDb.OleDbType.VarChar).Value = c_left(OMD_LFGrp, 50)

                    myCMD.Parameters.Add("@OMD_Client_ID", OleDb.OleDbType.VarChar).Value = c_left(OMD_Client_ID, 100)
                    myCMD.Parameters.Add("@OMD_Client_Secret", OleDb.OleDbType.VarChar).Value = c_left(OMD_Client_Secret, 100)
                    myCMD.Parameters.Add("@OMD_Passwort", OleDb.OleDbType.VarChar).Value = c_left(OMD_Passwort, 255)
                    myCMD.Parameters.Add("@OMD_Benutzer", OleDb.OleDbType.VarChar).Value = c_left(OMD_Benutzer, 255)
                    myCMD.Parameters.Add("@OMD_Token", OleDb.OleDbType.LongVarChar).Value = OMD_Token
                    myCMD.Parameters.Add("@OMD_Grant_type", OleDb.OleDbType.VarChar).Value = c_left(OMD_Grant_type, 255)
                    myCMD.Parameters.Add("@OMD_scope", OleDb.OleDbType.LongVarChar).Value = OMD_scope

                    Try
                        cnACCESS.Open()
                        ' An UPDATE that matches no row still completes without an exception, so
                        ' rc becomes True in that case too.
                        myCMD.ExecuteScalar()
                        cnACCESS.Close()
                        rc = True
                    Catch ex As Exception
                        ' Closes the connection only if Open got that far, then reports the error.
                        If Not cnACCESS.State = ConnectionState.Closed Then cnACCESS.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnACCESS wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' False only after an exception or a missing connection.
        Return rc

    End Function

    ''' <summary>
    ''' MySQL variant of Update. The SET list uses named parameters, and Nr is concatenated into the
    ''' WHERE clause as in the Access path.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean

        Dim msFn As String = "Function Tab_LF.Update "
        Dim rc As Boolean = False

        Try

            Using cnMySQL = dbAdressen.getConnMySQL
                ' Returns False when no connection is available.
                If IsNothing(cnMySQL) Then Exit Function
                ' Each `column`=@name pair ties a database column to its parameter, for example
                ' `Straße`=@Strasse. Nr appears only in the WHERE clause, so the key is never
                ' changed.
                Dim sSql As String = "UPDATE " & TableName &
                " SET  `Grp`=@Grp, `Kennzeichen`=@Kennzeichen, `SupplierId`=@SupplierId, `SupplierText`=@SupplierText, `StdKostenart`=@StdKostenart, `Matchcode`=@Matchcode, `Ansprechpartner`=@Ansprechpartner, `Name1`=@Name1, `Name2`=@Name2, `Name3`=@Name3, `P-PLZ`=@PPLZ, " &
                "`P-Ort`=@POrt, `Straße`=@Strasse, `S-PLZ`=@SPLZ, `S-Ort`=@SOrt, `Bemerkungen`=@Bemerkungen, `Info1`=@Info1, `Info2`=@Info2, `Info3`=@Info3, `BLZ`=@BLZ, `Konto`=@Konto, `Skontosatz1`=@Skontosatz1, `Skontosatz2`=@Skontosatz2, `Skontotage1`=@Skontotage1, " &
                "`Skontotage2`=@Skontotage2, `ZahlZiel`=@ZahlZiel, `KundenNr`=@KundenNr, `KzNotUmsatz`=@KzNotUmsatz, `Tel1`=@Tel1, `Tel2`=@Tel2, `Tel3`=@Tel3, `Tel4`=@Tel4, `Fax`=@Fax, `www`=@www, `Anrede`=@Anrede, `Postfach`=@Postfach, `SteuerNr`=@SteuerNr, `DatFreistellungVon`=@DatFreistellungVon, `DatFreistellungBis`=@DatFreistellungBis, `SicherheitsNr`=@SicherheitsNr, `Briefanrede`=@Briefanrede, `Fibu-Konto`=@FibuKonto, " &
                "`UGLFTP_PerIxneLia`=@UGLFTP_PerIxneLia, `UGLFTP_Server`=@UGLFTP_Server, `UGLFTP_SSL`=@UGLFTP_SSL, `UGLFTP_Benutzer`=@UGLFTP_Benutzer, `UGLFTP_Passwort`=@UGLFTP_Passwort, `UGLFTP_PfadSenden`=@UGLFTP_PfadSenden, `UGLFTP_PfadEmpfangen`=@UGLFTP_PfadEmpfangen, `UGLFTP_PfadDatanorm`=@UGLFTP_PfadDatanorm, `URLDatanorm`=@URLDatanorm, " &
                "`URLUGL`=@URLUGL, `URLNAME`=@URLNAME, `URLKENNWORT`=@URLKENNWORT, `URLArtikelInfo`=@URLArtikelInfo, `DatanormParentLFNr`=@DatanormParentLFNr, `KzBankeinzug`=@KzBankeinzug, `IDS_ADL_Support`=@IDS_ADL_Support, `IDS_WKS_Support`=@IDS_WKS_Support, `IDS_WKE_Support`=@IDS_WKE_Support, `IDS_HLS_Support`=@IDS_HLS_Support, `IDS_AS_Support`=@IDS_AS_Support, `IDS_URL`=@IDS_URL, `IDS_HookUrl`=@IDS_HookUrl, `IDS_BrowserExtern`=@IDS_BrowserExtern, `IDS_BrowserPfad`=@IDS_BrowserPfad, `IDS_AuftragNrStattBestellNr`=@IDS_AuftragNrStattBestellNr, " &
                "`IDS_EigeneAnmeldung`=@IDS_EigeneAnmeldung, `IDS_Version`=@IDS_Version, `OCI_Support`=@OCI_Support, `OCI_CompanyID`=@OCI_CompanyID, `OCI_OrganizationID`=@OCI_OrganizationID, `OCI_PostUrl`=@OCI_PostUrl, `OCI_HookUrl`=@OCI_HookUrl, `IBAN`=@IBAN, `BIC`=@BIC, `UGLImpAnsi`=@UGLImpAnsi, `ZUGFeRDFTP_Pfad`=@ZUGFeRDFTP_Pfad, `UGLLangtextAusStamm`=@UGLLangtextAusStamm, `UGLJumboAls1Pos`=@UGLJumboAls1Pos, `UGLVer`=@UGLVer, `ErloesGrp`=@ErloesGrp, `OMD_Support`=@OMD_Support, `OMD_UrlToken`=@OMD_UrlToken, `OMD_Url`=@OMD_Url, `OMD_LFGrp`=@OMD_LFGrp, " &
                "`OMD_Client_ID`=@OMD_Client_ID, `OMD_Client_Secret`=@OMD_Client_Secret, `OMD_Passwort`=@OMD_Passwort, `OMD_Benutzer`=@OMD_Benutzer, `OMD_Token`=@OMD_Token, `OMD_Grant_type`=@OMD_Grant_type, `OMD_scope`=@OMD_scope " &
                " WHERE Nr = " & Nr
                Using myCMD = New MySqlCommand(sSql, cnMySQL)

                    ' The parameters are matched by name here, so their order does not matter.
                    ' They are still kept in the same order as the Access path to make the two
                    ' lists easy to compare.
                    myCMD.Parameters.AddWithValue("@Grp", c_left(Grp, 50))
                    myCMD.Parameters.AddWithValue("@Kennzeichen", c_left(Kennzeichen, 4))
                    myCMD.Parameters.AddWithValue("@SupplierId", SupplierId)
                    myCMD.Parameters.AddWithValue("@SupplierText", c_left(SupplierText, 250))
                    myCMD.Parameters.AddWithValue("@StdKostenart", StdKostenart)
                    myCMD.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
                    myCMD.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 40))
                    myCMD.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
                    myCMD.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
                    myCMD.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
                    myCMD.Parameters.AddWithValue("@PPLZ", c_left(PPLZ, 10))
                    myCMD.Parameters.AddWithValue("@POrt", c_left(POrt, 40))
                    myCMD.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
                    myCMD.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
                    myCMD.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
                    myCMD.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                    myCMD.Parameters.AddWithValue("@Info1", c_left(Info1, 40))
                    myCMD.Parameters.AddWithValue("@Info2", c_left(Info2, 40))
                    myCMD.Parameters.AddWithValue("@Info3", c_left(Info3, 40))
                    myCMD.Parameters.AddWithValue("@BLZ", c_left(BLZ, 8))
                    myCMD.Parameters.AddWithValue("@Konto", c_left(Konto, 15))
                    myCMD.Parameters.AddWithValue("@Skontosatz1", Skontosatz1)
                    myCMD.Parameters.AddWithValue("@Skontosatz2", Skontosatz2)
                    myCMD.Parameters.AddWithValue("@Skontotage1", Skontotage1)
                    myCMD.Parameters.AddWithValue("@Skontotage2", Skontotage2)
                    myCMD.Parameters.AddWithValue("@ZahlZiel", ZahlZiel)
                    myCMD.Parameters.AddWithValue("@KundenNr", c_left(KundenNr, 30))
                    myCMD.Parameters.AddWithValue("@KzNotUmsatz", KzNotUmsatz)
                    myCMD.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
                    myCMD.Parameters.AddWithValue("@Tel2", c_left(Tel2, 50))
                    myCMD.Parameters.AddWithValue("@Tel3", c_left(Tel3, 50))
                    myCMD.Parameters.AddWithValue("@Tel4", c_left(Tel4, 50))
                    myCMD.Parameters.AddWithValue("@Fax", c_left(Fax, 50))
                    myCMD.Parameters.AddWithValue("@www", www)
                    myCMD.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
                    myCMD.Parameters.AddWithValue("@Postfach", c_left(Postfach, 40))
                    myCMD.Parameters.AddWithValue("@SteuerNr", c_left(SteuerNr, 20))
                    ' The date parameters go through the shared helper, and their names must match
                    ' @DatFreistellungVon and @DatFreistellungBis in the SET list.
                    CmdPars_AddDate(myCMD, "DatFreistellungVon", DatFreistellungVon)
                    CmdPars_AddDate(myCMD, "DatFreistellungBis", DatFreistellungBis)
                    myCMD.Parameters.AddWithValue("@SicherheitsNr", c_left(SicherheitsNr, 20))
                    myCMD.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
                    myCMD.Parameters.AddWithValue("@FibuKonto", c_left(FibuKonto, 10))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PerIxneLia", UGLFTP_PerIxneLia)
                    myCMD.Parameters.AddWithValue("@UGLFTP_Server", c_left(UGLFTP_Server, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_SSL", UGLFTP_SSL)
                    myCMD.Parameters.AddWithValue("@UGLFTP_Benutzer", c_left(UGLFTP_Benutzer, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_Passwort", c_left(UGLFTP_Passwort, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadSenden", c_left(UGLFTP_PfadSenden, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadEmpfangen", c_left(UGLFTP_PfadEmpfangen, 50))
                    myCMD.Parameters.AddWithValue("@UGLFTP_PfadDatanorm", c_left(UGLFTP_PfadDatanorm, 50))
                    myCMD.Parameters.AddWithValue("@URLDatanorm", c_left(URLDatanorm, 250))
                    myCMD.Parameters.AddWithValue("@URLUGL", c_left(URLUGL, 250))
                    myCMD.Parameters.AddWithValue("@URLNAME", c_left(URLNAME, 50))
                    myCMD.Parameters.AddWithValue("@URLKENNWORT", c_left(URLKENNWORT, 50))
                    myCMD.Parameters.AddWithValue("@URLArtikelInfo", c_left(URLArtikelInfo, 50))
                    myCMD.Parameters.AddWithValue("@DatanormParentLFNr", DatanormParentLFNr)
                    myCMD.Parameters.AddWithValue("@KzBankeinzug", KzBankeinzug)
                    myCMD.Parameters.AddWithValue("@IDS_ADL_Support", IDS_ADL_Support)
                    myCMD.Parameters.AddWithValue("@IDS_WKS_Support", IDS_WKS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_WKE_Support", IDS_WKE_Support)
                    myCMD.Parameters.AddWithValue("@IDS_HLS_Support", IDS_HLS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_AS_Support", IDS_AS_Support)
                    myCMD.Parameters.AddWithValue("@IDS_URL", c_left(IDS_URL, 255))
                    myCMD.Parameters.AddWithValue("@IDS_HookUrl", IDS_HookUrl)
                    myCMD.Parameters.AddWithValue("@IDS_BrowserExtern", IDS_BrowserExtern)
                    myCMD.Parameters.AddWithValue("@IDS_BrowserPfad", IDS_BrowserPfad)
                    myCMD.Parameters.AddWithValue("@IDS_AuftragNrStattBestellNr", IDS_AuftragNrStattBestellNr)
                    myCMD.Parameters.AddWithValue("@IDS_EigeneAnmeldung", IDS_EigeneAnmeldung)
                    myCMD.Parameters.AddWithValue("@IDS_Version", c_left(IDS_Version, 10))
                    myCMD.Parameters.AddWithValue("@OCI_Support", OCI_Support)
                    myCMD.Parameters.AddWithValue("@OCI_CompanyID", c_left(OCI_CompanyID, 20))
                    myCMD.Parameters.AddWithValue("@OCI_OrganizationID", c_left(OCI_OrganizationID, 20))
                    myCMD.Parameters.AddWithValue("@OCI_PostUrl", OCI_PostUrl)
                    myCMD.Parameters.AddWithValue("@OCI_HookUrl", OCI_HookUrl)
                    myCMD.Parameters.AddWithValue("@IBAN", c_left(IBAN, 34))
                    myCMD.Parameters.AddWithValue("@BIC", c_left(BIC, 11))
                    myCMD.Parameters.AddWithValue("@UGLImpAnsi", UGLImpAnsi)
                    myCMD.Parameters.AddWithValue("@ZUGFeRDFTP_Pfad", c_left(ZUGFeRDFTP_Pfad, 100))
                    myCMD.Parameters.AddWithValue("@UGLLangtextAusStamm", UGLLangtextAusStamm)
                    myCMD.Parameters.AddWithValue("@UGLJumboAls1Pos", UGLJumboAls1Pos)
                    myCMD.Parameters.AddWithValue("@UGLVer", c_left(UGLVer, 10))
                    myCMD.Parameters.AddWithValue("@ErloesGrp", ErloesGrp)
                    myCMD.Parameters.AddWithValue("@OMD_Support", OMD_Support)
                    myCMD.Parameters.AddWithValue("@OMD_UrlToken", OMD_UrlToken)
                    myCMD.Parameters.AddWithValue("@OMD_Url", OMD_Url)
                    myCMD.Parameters.AddWithValue("@OMD_LFGrp", c_left(OMD_LFGrp, 50))

                    myCMD.Parameters.AddWithValue("@OMD_Client_ID", c_left(OMD_Client_ID, 100))
                    myCMD.Parameters.AddWithValue("@OMD_Client_Secret", c_left(OMD_Client_Secret, 100))
                    myCMD.Parameters.AddWithValue("@OMD_Passwort", c_left(OMD_Passwort, 255))
                    myCMD.Parameters.AddWithValue("@OMD_Benutzer", c_left(OMD_Benutzer, 255))
                    myCMD.Parameters.AddWithValue("@OMD_Token", OMD_Token)
                    myCMD.Parameters.AddWithValue("@OMD_Grant_type", c_left(OMD_Grant_type, 255))
                    myCMD.Parameters.AddWithValue("@OMD_scope", OMD_scope)

                    Try
                        cnMySQL.Open()
                        ' The number of affected rows is not examined, so a missing Nr still ends
                        ' in success.
                        myCMD.ExecuteScalar()
                        cnMySQL.Close()
                        rc = True
                    Catch ex As Exception
                        ' Closes only an opened connection before the failure is reported.
                        If Not cnMySQL.State = ConnectionState.Closed Then cnMySQL.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnMySQL wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' False only after an exception or a missing connection.
        Return rc

    End Function

    ''' <summary>
    ''' Deletes every row matching sFilter, a raw condition appended after WHERE. Unlike the reads,
    ''' it performs no asterisk-to-percent replacement, so LIKE patterns must already use %. For
    ''' example, DeleteByFilter("Nr = 42") removes that single row. True means the statement ran,
    ''' even if no row matched.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean

        Dim msFn = "Function Tab_LF.DeleteByFilter "
        Dim rc As Boolean = False

        Try

            ' Both variants build the same statement text apart from spacing.
            If dbAdressen.IsMySQL Then rc = DeleteByFilterMySQL(sFilter) Else rc = DeleteByFilterAccess(sFilter)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc

    End Function

    ''' <summary>
    ''' Access variant of DeleteByFilter. The condition is inserted unchanged into the DELETE
    ''' statement.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean

        Dim msFn = "Function Tab_LF.DeleteByFilterMySQL "
        Dim rc As Boolean = False

        Try

            Using cnACCESS = dbAdressen.getConnOleDB
                ' A null connection returns False without deleting anything.
                If IsNothing(cnACCESS) Then Exit Function
                ' The filter is not checked here and goes directly after "where", so a broad
                ' condition deletes every row it matches.
                Dim sSql As String = "Delete from " & TableName & " where " & sFilter
                Using cmd = New OleDb.OleDbCommand(sSql, cnACCESS)
                    Try
                        cnACCESS.Open()
                        ' The number of deleted rows is not read, so rc becomes True whether zero
                        ' or many rows were removed.
                        cmd.ExecuteScalar()
                        cnACCESS.Close()
                        rc = True
                    Catch ex As Exception
                        ' Closes only an opened connection, then reports the error; rc stays
                        ' False.
                        If Not cnACCESS.State = ConnectionState.Closed Then cnACCESS.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnACCESS wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc

    End Function
    ''' <summary>
    ''' MySQL variant of DeleteByFilter, with the same statement shape and the same success rule as
    ''' the Access variant.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean

        Dim msFn = "Function Tab_LF.DeleteByFilterAccess "
        Dim rc As Boolean = False

        Try

            Using cnMySQL = dbAdressen.getConnMySQL
                ' Returns False when no connection is available.
                If IsNothing(cnMySQL) Then Exit Function
                Dim sSql As String = "Delete  from " & TableName & " where " & sFilter
                Using cmd = New MySqlCommand(sSql, cnMySQL)
                    Try
                        cnMySQL.Open()
                        ' Success is judged only by the absence of an exception, not by the number
                        ' of rows affected.
                        cmd.ExecuteScalar()
                        cnMySQL.Close()
                        rc = True
                    Catch ex As Exception
                        If Not cnMySQL.State = ConnectionState.Closed Then cnMySQL.Close()
                        ' Closes the connection if it was opened, reports the error, and leaves rc
                        ' False.
                        msgError(ex, "")
                    End Try
                End Using
            End Using 'cnMySQL wird entsorgt

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc

    End Function
End Class
