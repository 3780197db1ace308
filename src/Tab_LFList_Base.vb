Imports MySql.Data.MySqlClient

''' <summary>
''' Rows of LF, read from MySQL or Access as dbAdressen.IsMySQL says. Fill clears Items and sets
''' OK; Fill_MySQL_U and Fill_Access_U append to Items and leave OK as it was.
''' </summary>
Public MustInherit Class Tab_LFList_Base
    ''' <summary>
    ''' Only the constructor uses DBGrp, to initialise the group. Fill and both loaders always query
    ''' through dbAdressen, so changing DBGrp does not change where rows come from.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Stays False until a Fill succeeds. Because the constructor swallows errors, callers must
    ''' check OK after New rather than rely on an exception.
    ''' </summary>
    Public Property OK As Boolean = False
    ''' <summary>
    ''' AddRows appends to this list; Fill is the only member here that empties it.
    ''' </summary>
    Public Property Items As New List(Of Tab_LF)

    ''' <summary>
    ''' Runs the group initialisation and then Fill in that order, so the first query can find
    ''' dbAdressen set up. Any exception is reported through msgError and not rethrown.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Try
            DB_Check_Init(DBGrp)
            ' The Boolean result is dropped here; it is kept in OK instead.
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
            ' Resetting OK and Items before building the query means a failed Fill leaves an empty
            ' list and OK False, never the rows of an earlier call.
            OK = False
            Items.Clear()
            Dim SQL As String
            ' The same flag is read again when the loader is chosen, so the quoting of the column
            ' list always matches the connection type used.
            If dbAdressen.IsMySQL Then
                ' This column list must stay identical to the Access list below, apart from
                ' quoting, and to the names AddRows reads. Names such as P-PLZ, Straße and
                ' Fibu-Konto only work quoted.
                SQL = "SELECT `Nr`, `Grp`, `Kennzeichen`, `SupplierId`, `SupplierText`, `StdKostenart`, `Matchcode`, `Ansprechpartner`, `Name1`, `Name2`, `Name3`, `P-PLZ`, `P-Ort`, `Straße`, `S-PLZ`, `S-Ort`, `Bemerkungen`, `Info1`, `Info2`, `Info3`, `BLZ`, `Konto`, `Skontosatz1`, `Skontosatz2`, `Skontotage1`, `Skontotage2`, `ZahlZiel`, `KundenNr`, `KzNotUmsatz`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Fax`, `www`, `Anrede`, `Postfach`, `SteuerNr`, `DatFreistellungVon`, `DatFreistellungBis`, `SicherheitsNr`, `Briefanrede`, `Fibu-Konto`, `UGLFTP_PerIxneLia`, `UGLFTP_Server`, `UGLFTP_SSL`, `UGLFTP_Benutzer`, `UGLFTP_Passwort`, `UGLFTP_PfadSenden`, `UGLFTP_PfadEmpfangen`, `UGLFTP_PfadDatanorm`, `URLDatanorm`, `URLUGL`, `URLNAME`, `URLKENNWORT`, `URLArtikelInfo`, `DatanormParentLFNr`, `KzBankeinzug`, `IDS_ADL_Support`, `IDS_WKS_Support`, `IDS_WKE_Support`, `IDS_HLS_Support`, `IDS_AS_Support`, `IDS_URL`, `IDS_HookUrl`, `IDS_BrowserExtern`, `IDS_BrowserPfad`, `IDS_AuftragNrStattBestellNr`, `IDS_EigeneAnmeldung`, `IDS_Version`, `OCI_Support`, `OCI_CompanyID`, `OCI_OrganizationID`, `OCI_PostUrl`, `OCI_HookUrl`, `IBAN`, `BIC`, `UGLImpAnsi`, `ZUGFeRDFTP_Pfad`, `UGLLangtextAusStamm`, `UGLJumboAls1Pos`, `UGLVer`, `ErloesGrp`, `OMD_Support`, `OMD_UrlToken`, `OMD_Url`, `OMD_LFGrp`, `OMD_Client_ID`, `OMD_Client_Secret`, `OMD_Passwort`, `OMD_Benutzer`, `OMD_Token`, `OMD_Grant_type`, `OMD_scope` FROM LF "
            Else
                SQL = "SELECT [Nr], [Grp], [Kennzeichen], [SupplierId], [SupplierText], [StdKostenart], [Matchcode], [Ansprechpartner], [Name1], [Name2], [Name3], [P-PLZ], [P-Ort], [Straße], [S-PLZ], [S-Ort], [Bemerkungen], [Info1], [Info2], [Info3], [BLZ], [Konto], [Skontosatz1], [Skontosatz2], [Skontotage1], [Skontotage2], [ZahlZiel], [KundenNr], [KzNotUmsatz], [Tel1], [Tel2], [Tel3], [Tel4], [Fax], [www], [Anrede], [Postfach], [SteuerNr], [DatFreistellungVon], [DatFreistellungBis], [SicherheitsNr], [Briefanrede], [Fibu-Konto], [UGLFTP_PerIxneLia], [UGLFTP_Server], [UGLFTP_SSL], [UGLFTP_Benutzer], [UGLFTP_Passwort], [UGLFTP_PfadSenden], [UGLFTP_PfadEmpfangen], [UGLFTP_PfadDatanorm], [URLDatanorm], [URLUGL], [URLNAME], [URLKENNWORT], [URLArtikelInfo], [DatanormParentLFNr], [KzBankeinzug], [IDS_ADL_Support], [IDS_WKS_Support], [IDS_WKE_Support], [IDS_HLS_Support], [IDS_AS_Support], [IDS_URL], [IDS_HookUrl], [IDS_BrowserExtern], [IDS_BrowserPfad], [IDS_AuftragNrStattBestellNr], [IDS_EigeneAnmeldung], [IDS_Version], [OCI_Support], [OCI_CompanyID], [OCI_OrganizationID], [OCI_PostUrl], [OCI_HookUrl], [IBAN], [BIC], [UGLImpAnsi], [ZUGFeRDFTP_Pfad], [UGLLangtextAusStamm], [UGLJumboAls1Pos], [UGLVer], [ErloesGrp], [OMD_Support], [OMD_UrlToken], [OMD_Url], [OMD_LFGrp], [OMD_Client_ID], [OMD_Client_Secret], [OMD_Passwort], [OMD_Benutzer], [OMD_Token], [OMD_Grant_type], [OMD_scope] FROM LF "
            End If
            ' Both conditions treat a non-zero length as True. For example, sFilter "`Grp` = 'A'"
            ' with sOrderBy "`Nr`" gives "... FROM LF  WHERE `Grp` = 'A' ORDER BY `Nr`"; the
            ' doubled space is harmless.
            If c_len(sFilter) Then SQL &= " WHERE " & sFilter
            If Len(sOrderBy) Then SQL &= " ORDER BY " & sOrderBy
            ' The loader appends to the list that was just cleared, so after this line Items holds
            ' exactly this query's rows.
            OK = If(dbAdressen.IsMySQL, Fill_MySQL_U(SQL), Fill_Access_U(SQL))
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
            ' A new DataTable on each call, so rows from an earlier query are never mapped twice.
            Dim dt As New DataTable
            ' When no MySQL connection is available, the query is skipped and the method returns
            ' False.
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()
            ' AndAlso keeps DT_FromSQL_MySQL from being called with Nothing. AddRows runs only
            ' after the table was filled, and its True becomes this method's result.
            If Not IsNothing(conn) AndAlso DT_FromSQL_MySQL(conn, dt, SQL, "LF", "LF") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        ' Reached when there is no connection, when the query helper returns False, or after an
        ' exception. Rows that AddRows appended before failing stay in Items.
        Return False
    End Function

    ''' <summary>
    ''' Access counterpart with the same contract, using the OleDb connection. The SQL passed in
    ''' must use bracket quoting.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            ' Same short-circuit as the MySQL path: no connection or a failed query means no rows
            ' are added.
            If Not IsNothing(conn) AndAlso DT_FromSQL_Access(conn, dt, SQL, "LF", "LF") Then Return AddRows(dt)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Copies each DataRow into a new Tab_LF, converting every column with the c_ helpers. A column
    ''' missing from dt makes the DataRow indexer throw, which the calling loader catches.
    ''' </summary>
    Private Function AddRows(dt As DataTable) As Boolean
        For Each dr As DataRow In dt.Rows
            Dim it As New Tab_LF
            ' Nr is read as Integer, while SupplierId below is read as Double.
            it.Nr = c_int(dr("Nr"))
            it.Grp = c_str(dr("Grp"))
            it.Kennzeichen = c_str(dr("Kennzeichen"))
            it.SupplierId = c_dbl(dr("SupplierId"))
            it.SupplierText = c_str(dr("SupplierText"))
            it.StdKostenart = c_int(dr("StdKostenart"))
            it.Matchcode = c_str(dr("Matchcode"))
            it.Ansprechpartner = c_str(dr("Ansprechpartner"))
            it.Name1 = c_str(dr("Name1"))
            it.Name2 = c_str(dr("Name2"))
            it.Name3 = c_str(dr("Name3"))
            ' Columns whose names contain hyphens or ß are mapped to properties without those
            ' characters: PPLZ, POrt, Strasse, SPLZ, SOrt and later FibuKonto.
            it.PPLZ = c_str(dr("P-PLZ"))
            it.POrt = c_str(dr("P-Ort"))
            it.Strasse = c_str(dr("Straße"))
            it.SPLZ = c_str(dr("S-PLZ"))
            it.SOrt = c_str(dr("S-Ort"))
            it.Bemerkungen = c_str(dr("Bemerkungen"))
            it.Info1 = c_str(dr("Info1"))
            it.Info2 = c_str(dr("Info2"))
            it.Info3 = c_str(dr("Info3"))
            it.BLZ = c_str(dr("BLZ"))
            it.Konto = c_str(dr("Konto"))
            ' The Skontosatz values are read as Double and the Skontotage values as Integer.
            it.Skontosatz1 = c_dbl(dr("Skontosatz1"))
            it.Skontosatz2 = c_dbl(dr("Skontosatz2"))
            it.Skontotage1 = c_int(dr("Skontotage1"))
            it.Skontotage2 = c_int(dr("Skontotage2"))
            it.ZahlZiel = c_int(dr("ZahlZiel"))
            it.KundenNr = c_str(dr("KundenNr"))
            ' Flag columns go through c_bool, so the source type can differ between MySQL and
            ' Access.
            it.KzNotUmsatz = c_bool(dr("KzNotUmsatz"))
            it.Tel1 = c_str(dr("Tel1"))
            it.Tel2 = c_str(dr("Tel2"))
            it.Tel3 = c_str(dr("Tel3"))
            it.Tel4 = c_str(dr("Tel4"))
            it.Fax = c_str(dr("Fax"))
            it.www = c_str(dr("www"))
            it.Anrede = c_str(dr("Anrede"))
            it.Postfach = c_str(dr("Postfach"))
            it.SteuerNr = c_str(dr("SteuerNr"))
            ' Both exemption dates are converted with c_Date, the same as every other date column
            ' in this mapping.
            it.DatFreistellungVon = c_Date(dr("DatFreistellungVon"))
            it.DatFreistellungBis = c_Date(dr("DatFreistellungBis"))
            it.SicherheitsNr = c_str(dr("SicherheitsNr"))
            it.Briefanrede = c_str(dr("Briefanrede"))
            it.FibuKonto = c_str(dr("Fibu-Konto"))
            it.UGLFTP_PerIxneLia = c_bool(dr("UGLFTP_PerIxneLia"))
            it.UGLFTP_Server = c_str(dr("UGLFTP_Server"))
            it.UGLFTP_SSL = c_bool(dr("UGLFTP_SSL"))
            it.UGLFTP_Benutzer = c_str(dr("UGLFTP_Benutzer"))
            it.UGLFTP_Passwort = c_str(dr("UGLFTP_Passwort"))
            it.UGLFTP_PfadSenden = c_str(dr("UGLFTP_PfadSenden"))
            it.UGLFTP_PfadEmpfangen = c_str(dr("UGLFTP_PfadEmpfangen"))
            it.UGLFTP_PfadDatanorm = c_str(dr("UGLFTP_PfadDatanorm"))
            it.URLDatanorm = c_str(dr("URLDatanorm"))
            it.URLUGL = c_str(dr("URLUGL"))
            it.URLNAME = c_str(dr("URLNAME"))
            it.URLKENNWORT = c_str(dr("URLKENNWORT"))
            it.URLArtikelInfo = c_str(dr("URLArtikelInfo"))
            ' DatanormParentLFNr is read as an Integer, like Nr.
            it.DatanormParentLFNr = c_int(dr("DatanormParentLFNr"))
            it.KzBankeinzug = c_bool(dr("KzBankeinzug"))
            it.IDS_ADL_Support = c_bool(dr("IDS_ADL_Support"))
            it.IDS_WKS_Support = c_bool(dr("IDS_WKS_Support"))
            it.IDS_WKE_Support = c_bool(dr("IDS_WKE_Support"))
            it.IDS_HLS_Support = c_bool(dr("IDS_HLS_Support"))
            it.IDS_AS_Support = c_bool(dr("IDS_AS_Support"))
            it.IDS_URL = c_str(dr("IDS_URL"))
            it.IDS_HookUrl = c_str(dr("IDS_HookUrl"))
            it.IDS_BrowserExtern = c_bool(dr("IDS_BrowserExtern"))
            it.IDS_BrowserPfad = c_str(dr("IDS_BrowserPfad"))
            it.IDS_AuftragNrStattBestellNr = c_bool(dr("IDS_AuftragNrStattBestellNr"))
            it.IDS_EigeneAnmeldung = c_bool(dr("IDS_EigeneAnmeldung"))
            it.IDS_Version = c_str(dr("IDS_Version"))
            it.OCI_Support = c_bool(dr("OCI_Support"))
            it.OCI_CompanyID = c_str(dr("OCI_CompanyID"))
            it.OCI_OrganizationID = c_str(dr("OCI_OrganizationID"))
            it.OCI_PostUrl = c_str(dr("OCI_PostUrl"))
            it.OCI_HookUrl = c_str(dr("OCI_HookUrl"))
            it.IBAN = c_str(dr("IBAN"))
            it.BIC = c_str(dr("BIC"))
            it.UGLImpAnsi = c_bool(dr("UGLImpAnsi"))
            it.ZUGFeRDFTP_Pfad = c_str(dr("ZUGFeRDFTP_Pfad"))
            it.UGLLangtextAusStamm = c_bool(dr("UGLLangtextAusStamm"))
            it.UGLJumboAls1Pos = c_bool(dr("UGLJumboAls1Pos"))
            it.UGLVer = c_str(dr("UGLVer"))
            ' ErloesGrp is also read as Integer, unlike the string-typed Grp.
            it.ErloesGrp = c_int(dr("ErloesGrp"))
            it.OMD_Support = c_bool(dr("OMD_Support"))
            it.OMD_UrlToken = c_str(dr("OMD_UrlToken"))
            it.OMD_Url = c_str(dr("OMD_Url"))
            it.OMD_LFGrp = c_str(dr("OMD_LFGrp"))
            it.OMD_Client_ID = c_str(dr("OMD_Client_ID"))
            it.OMD_Client_Secret = c_str(dr("OMD_Client_Secret"))
            it.OMD_Passwort = c_str(dr("OMD_Passwort"))
            it.OMD_Benutzer = c_str(dr("OMD_Benutzer"))
            it.OMD_Token = c_str(dr("OMD_Token"))
            it.OMD_Grant_type = c_str(dr("OMD_Grant_type"))
            it.OMD_scope = c_str(dr("OMD_scope"))
            ' Items keep the order of dt.Rows, which follows the ORDER BY of the query.
            Items.Add(it)
        Next
        ' Returns True whenever the loop finishes, including for an empty table.
        Return True
    End Function
End Class
