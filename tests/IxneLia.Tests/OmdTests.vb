Imports IxneLia
Imports Xunit

''' <summary>Supplier article data (Cmd07_OMD) from the stand-in OMD service the test command starts
''' (catalogue examples/IxneLiaHost/services.json: customer 4711 gets 20 % off the list price).</summary>
Public Class OmdTests
    Const LF As Integer = 9070

    Public Sub New()
        ' Supplier 9070 points at the stand-in; 9071 has a wrong password. Both written as the
        ' program writes them: Tab_LF, the password encrypted with Cmd07's key.
        For Each n In {LF, LF + 1}
            ' xUnit builds a new instance of the class for each test, so this constructor runs
            ' before every test. Deleting first lets the same supplier numbers be inserted again
            ' each time.
            Sql("DELETE FROM LF WHERE Nr = @p0", n)
            ' The two suppliers differ only in their password. Token URL and product URL share
            ' ServicesUrl, so both requests go to the same service.
            Dim l As New Tab_LF With {.Nr = n, .Kennzeichen = "OMDT", .KundenNr = "4711", .OMD_Support = True,
                .OMD_UrlToken = ServicesUrl & "omd/token", .OMD_Url = ServicesUrl & "omd/v1.0/product", .OMD_Benutzer = "ixnelia",
                .OMD_Passwort = str_Verschluesseln(If(n = LF, "omd-secret", "falsch"), "<KRIPT_KEY>"), .OMD_scope = "openMasterData"}
            l.Insert()
        Next
        ' This clears the DNOptStdrdVK row that the price-mode theory inserts, so every other test
        ' runs without a price mode for LF.
        Sql("DELETE FROM lfdnoptionen WHERE LFNr = @p0", LF)
        Tab_Stdrdwerte.setWert("HTMLRichtext", "0")
        ' The VAT rate of 19 is what the price-mode theory relies on for VKInclMwSt = Round(VK2 *
        ' 1.19, 4).
        Tab_Stdrdwerte.setWert("MwSt2", "19")
        ' The LIKE 'OT-%' filter limits the cleanup to the tests' own articles in every table they
        ' write to.
        For Each t In {"Artikel", "ArtikelOMD", "ArtikelOMDPictures", "ArtikelOMDDocuments", "ArtikelOMDPackagingUnit", "ArtikelBilder"}
            Sql("DELETE FROM " & t & " WHERE IdentNr LIKE 'OT-%'")
        Next
        ' OMD_GetDocument files its documents with Objekt = IdentNr (checked in the GetPicture
        ' test), so the same prefix clears them.
        Sql("DELETE FROM DokumentDateien WHERE Objekt LIKE 'OT-%'")
    End Sub

    ''' <summary>
    ''' This returns the GUID of the article's row in the given table. OMD_GetPicture and
    ''' OMD_GetDocument take that GUID to pick the entry to download.
    ''' </summary>
    Private Function Guid(sTab As String, sIdentNr As String) As String
        Return CStr(Sql("SELECT GUID FROM " & sTab & " WHERE IdentNr = @p0", sIdentNr))
    End Function

    <Fact>
    Public Sub GetByArtikelNr_stores_the_data_copies_it_into_the_article_and_sets_the_picture()
        ' OT-1 has no ArtikelOMD record yet, so pricesNomatchAll stores the full data set here.
        ' Compare the test for an existing record, where the same scope stores only prices and
        ' descriptions.
        Dim r = Cmd07_OMD.OMD_GetByArtikelNr(LF, "OT-1", "SUBW255", "pricesNomatchAll", True, True)
        Assert.True(r.isOK, r.ErrorMsg)
        ' An empty par0 means there is no message. With an unknown article it becomes "Msg".
        Assert.Equal("", r.par0)
        Dim omd As New Tab_ArtikelOMD("OT-1")
        Assert.Equal("4012345678901", omd.gtin)
        ' Worked example: the list price is 12.50 and customer 4711 gets 20 % off, so 12.50 * 0.8
        ' = 10.00.
        Assert.Equal(10.0, omd.pri_netPrice)          ' 12.50 less the customer's 20 %
        Assert.Equal(2L, Sql("SELECT COUNT(*) FROM ArtikelOMDPackagingUnit WHERE IdentNr = 'OT-1'"))
        Assert.EndsWith("/datenblatt.pdf", CStr(Sql("SELECT url FROM ArtikelOMDDocuments WHERE IdentNr = 'OT-1'")))
        Dim a As New Tab_Artikel("OT-1")
        ' Traced: BruttoPreis 12.5 is the list price and NettoPreis 10 the customer price. Rabatt
        ' = (12.5 - 10) / 12.5 * 100 = 20, EK = 10, VK2 = 12.5, and Aufschlag = (12.5 - 10) / 10 *
        ' 100 = 25.
        Assert.Equal({12.5, 10, 20, 10, 12.5, 25}, {a.BruttoPreis, a.NettoPreis, a.Rabatt, a.EK, a.VK2, a.Aufschlag})
        ' The long text keeps the supplier's line break as CrLf. A newly imported article gets
        ' Matchcode "OMD-Import" and Grp "OMD".
        Assert.Equal({"SUBW255", "Stck", "Kugelhahn", "DN15 PN25", "Messing" & vbCrLf & "vernickelt", "4012345678901", "M-255", "OMD-Import", "OMD"},
                     {a.ArtikelNr, a.pME, a.Kurztext1, a.Kurztext2, a.Langtext, a.EAN, a.WerksNr, a.Matchcode, a.Grp})
        ' The picture was downloaded and imported below Datenpfad, and made the default picture.
        Dim iBild = CInt(Sql("SELECT BildID FROM ArtikelOMDPictures WHERE IdentNr = 'OT-1'"))
        Dim b As New Tab_Bilder(iBild)
        Assert.True(b.File_IsExist AndAlso b.FileTh_IsExist, b.FileFullName)
        Assert.Equal(iBild, a.BildID)
        ' The picture counts as the default twice over: through Artikel.BildID and through
        ' KzStandard in ArtikelBilder.
        Assert.True(CBool(Sql("SELECT KzStandard FROM ArtikelBilder WHERE IdentNr = 'OT-1' AND BildID = @p0", iBild)))
    End Sub

    <Fact>
    Public Sub Two_articles_at_once_and_an_unknown_one_is_marked_not_found()
        ' OT-3 already exists with KzKasse 1, which lets the test see that a not-found article
        ' overwrites Matchcode and clears KzKasse.
        Sql("INSERT INTO Artikel (IdentNr, KzKasse, Kurztext1) VALUES ('OT-3', 1, 'Alt')")
        ' IdentNr and ArtikelNr are semicolon lists paired by position: OT-2 takes CU15-100 and
        ' OT-3 takes XX-404. The scope names several parts separated by commas.
        Dim r = Cmd07_OMD.OMD_GetByArtikelNr(LF, "OT-2;OT-3", "CU15-100;XX-404", "basic,prices", False, False)
        Assert.True(r.isOK)
        Assert.Equal("Msg", r.par0)
        ' par1 names the missing ArtikelNr followed by the status code.
        Assert.StartsWith("Artikel: XX-404 404 ", r.par1)
        Dim a As New Tab_Artikel("OT-2")      ' 875.40 per 100 m
        ' Worked example: the price basis 100 becomes PE, and the list price 875.40 less 20 %
        ' gives 700.32. Per unit, EK = 700.32 / 100 = 7.0032 and VK2 = 875.40 / 100 = 8.754.
        Assert.Equal({100, 875.4, 700.32, 7.0032, 8.754}, {a.PE, a.BruttoPreis, a.NettoPreis, a.EK, a.VK2})
        Assert.Equal("m", a.pME)
        Dim x As New Tab_Artikel("OT-3")
        Assert.Equal("OMD not found", x.Matchcode)
        Assert.False(x.KzKasse)
        Assert.StartsWith("Artikel nicht gefunden", New Tab_ArtikelOMD("OT-3").bas_productShortDescr)
    End Sub

    <Fact>
    Public Sub Wrong_credentials_give_the_token_error_and_store_nothing()
        ' LF + 1 carries the wrong password. The token request fails, ErrorMsg names the GetToken
        ' step with its HTTP status, and no ArtikelOMD row is written.
        Dim r = Cmd07_OMD.OMD_GetByArtikelNr(LF + 1, "OT-9", "SUBW255", "basic", False, False)
        Assert.False(r.isOK)
        Assert.Equal("GetToken 401 Unauthorized", r.ErrorMsg)
        Assert.True(New Tab_ArtikelOMD("OT-9").NoMatch)
    End Sub

    <Fact>
    Public Sub GetPicture_and_GetDocument_download_and_import_the_stored_files()
        ' Here the stored picture and document entries are downloaded afterwards, one at a time
        ' through their GUID.
        Assert.True(Cmd07_OMD.OMD_GetByArtikelNr(LF, "OT-4", "SUBW255", "pictures,documents", False, False).isOK)
        Assert.True(Cmd07_OMD.OMD_GetPicture(LF, Guid("ArtikelOMDPictures", "OT-4")).isOK)
        Dim iBild = CInt(Sql("SELECT BildID FROM ArtikelOMDPictures WHERE IdentNr = 'OT-4'"))
        Assert.True(New Tab_Bilder(iBild).FileTh_IsExist)
        ' The import links the picture to the article exactly once.
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM ArtikelBilder WHERE IdentNr = 'OT-4' AND BildID = @p0", iBild))

        Assert.True(Cmd07_OMD.OMD_GetDocument(LF, Guid("ArtikelOMDDocuments", "OT-4")).isOK)
        Dim d As New Tab_DokumentDateien(CStr(Sql("SELECT DateiNr FROM ArtikelOMDDocuments WHERE IdentNr = 'OT-4'")))
        Assert.Equal({"Datenblatt", "OT-4", "Artikel"}, {d.DateiBez, d.Objekt, d.Belegart})
        Assert.StartsWith("%PDF", IO.File.ReadAllText(d.Pfad & d.DateiName))
    End Sub

    <Fact>
    Public Sub A_PDF_among_the_pictures_is_kept_beside_the_documents()
        Assert.True(Cmd07_OMD.OMD_GetByArtikelNr(LF, "OT-9", "CU15-100", "pictures,documents", False, False).isOK)
        ' Two PDF URLs in the picture data of CU15-100 must end up in ArtikelOMDDocuments.
        Assert.Equal(2L, Sql("SELECT COUNT(*) FROM ArtikelOMDDocuments WHERE IdentNr = 'OT-9' AND (url LIKE '%/montage.pdf' OR url LIKE '%/zeugnis.pdf')"))
    End Sub

    ''' <summary>DNOptStdrdVK for an existing article: 0 the markup stays, 1 the selling price stays
    ''' (rescaled to the packing unit 1), 2 the selling price follows the list price.</summary>
    <Theory>
    <InlineData(0, 1, 20, 15, 50)>
    <InlineData(1, 10, 200, 20, 100)>
    <InlineData(2, 1, 20, 12.5, 25)>
    Public Sub The_price_mode_decides_the_selling_price_of_an_existing_article(iMode As Integer, dVPE As Double, dVK2 As Double, dVK2Neu As Double, dAufschlag As Double)
        ' DNOptStdrdVK is read per supplier from lfdnoptionen; the constructor deletes this row
        ' again.
        Sql("INSERT INTO lfdnoptionen (LFNr, DNOptStdrdVK) VALUES (@p0, @p1)", LF, iMode)
        Sql("INSERT INTO ArtikelOMD (IdentNr, supplierPid, pri_listPrice, pri_listPrice_basis, pri_netPrice) VALUES ('OT-5', 'SUBW255', 12.5, 1, 10)")
        Sql("INSERT INTO Artikel (IdentNr, PE, VPE, EK, VK2, Aufschlag) VALUES ('OT-5', 1, @p0, 8, @p1, 50)", dVPE, dVK2)
        Call New Cmd07_OMD(LF).Copy_OMD2Artikel("OT-5")
        Dim a As New Tab_Artikel("OT-5")
        ' Traced with EK 10 from pri_netPrice. Mode 0 keeps the markup of 50 %: 10 * 1.5 = 15.
        ' Mode 1 keeps 200 per VPE 10, which gives 20, so markup = (20 - 10) / 10 = 100 %. Mode 2
        ' takes the list price 12.5, a markup of 25 %. Then 15 * 1.19 = 17.85.
        Assert.Equal({10, dVK2Neu, dAufschlag, Math.Round(dVK2Neu * 1.19, 4)}, {a.EK, a.VK2, a.Aufschlag, a.VKInclMwSt})
        Assert.Equal(Today, a.Stand)
    End Sub

    <Fact>
    Public Sub An_existing_record_gets_only_basic_prices_and_descriptions_for_pricesNomatchAll()
        ' The existing row makes this the "matched" case of pricesNomatchAll, so logistics,
        ' pictures, documents and packaging units stay empty.
        Sql("INSERT INTO ArtikelOMD (IdentNr, supplierPid) VALUES ('OT-7', 'SUBW255')")
        Assert.True(Cmd07_OMD.OMD_GetByArtikelNr(LF, "OT-7", "SUBW255", "pricesNomatchAll", False, False).isOK)
        Dim omd As New Tab_ArtikelOMD("OT-7")
        Assert.Equal(12.5, omd.pri_listPrice)
        Assert.Equal("Kugelhahn", omd.des_shorttext1)
        Assert.Equal("", omd.logistics & omd.pictures & omd.documents)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM ArtikelOMDPackagingUnit WHERE IdentNr = 'OT-7'"))
    End Sub

    <Fact>
    Public Sub Units_map_through_ff_ME_first_then_the_UN_codes_else_stay()
        ' REPLACE works whether or not the row exists, and Finally removes it even when an
        ' assertion fails.
        Sql("REPLACE INTO ff_ME (DN_ME, ME) VALUES ('DZN', 'Dtzd')")
        Try
            Dim o As New Cmd07_OMD(LF)
            ' ff_ME maps DZN to Dtzd. The lowercase code "mtk" still finds the unit m². An unknown
            ' code comes back unchanged.
            Assert.Equal({"Dtzd", "m²", "XYZ"}, {o.Get_ME("DZN"), o.Get_ME("mtk"), o.Get_ME("XYZ")})
        Finally
            Sql("DELETE FROM ff_ME WHERE DN_ME = 'DZN'")
        End Try
    End Sub

    <Fact>
    Public Sub Without_short_texts_the_short_description_is_split_at_40_characters()
        Sql("INSERT INTO ArtikelOMD (IdentNr, supplierPid, bas_productShortDescr) VALUES ('OT-8', 'X1', 'Kugelhahn mit Entleerung und Rückflussverhinderer DN15')")
        Call New Cmd07_OMD(LF).Copy_OMD2Artikel("OT-8")
        Dim a As New Tab_Artikel("OT-8")
        ' The text is 54 characters long. The split falls at the last space at or before 40:
        ' "…und" ends at 28, and the next word would reach 49. The rest goes to Kurztext2 without
        ' the space.
        Assert.Equal({"Kugelhahn mit Entleerung und", "Rückflussverhinderer DN15"}, {a.Kurztext1, a.Kurztext2})
    End Sub
End Class
