Imports System.Text.RegularExpressions
Imports DynaPDF
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Xunit

''' <summary>The PDF jobs of Cmd10_PDF and the rules they rest on. The input PDFs are made here with
''' iText, and the outputs are read back with it.</summary>
Public Class PdfTests
    ''' <summary>
    ''' Each test gets its own instance. All files a test creates lie under d.
    ''' </summary>
    Private ReadOnly pdf As New IxneLia.Cmd10_PDF
    Private ReadOnly d As String = NewFolder()

    Public Sub New()
        ' The script deletes and then re-creates form 95001 with page 95011, plus a customer,
        ' objects, employee, project and order numbered 95001. Object 95002 has an empty address.
        ' OptA and OptB share Grp '1'.
        Sql("DELETE FROM Frm WHERE ID = 95001; DELETE FROM FrmPage WHERE FrmID = 95001; DELETE FROM FrmFld WHERE PageID = 95011;
DELETE FROM Kdn WHERE Nr = 95001; DELETE FROM KdnObj WHERE ObjID IN (95001, 95002); DELETE FROM Mitarb WHERE Nr = 95001;
DELETE FROM Projekt WHERE ProjektID = 95001; DELETE FROM Auftrag WHERE Nr = 95001;
INSERT INTO Frm (ID, FrmName, PageLeftMargin, PageTopMargin) VALUES (95001, 'PdfTest', 1, 2);
INSERT INTO FrmPage (ID, FrmID, Page) VALUES (95011, 95001, 1);
INSERT INTO FrmFld (PageID, FldName, ControlType, `Left`, Top, Width, Height, Controlsource, DefaultValue, FontName, FontSize, TextAlign, Multiline, RowSource, Grp) VALUES
 (95011, 'KdName', 109, 1, 3, 6, 0.8, 'Name1', '', 'Arial', 10, 1, 0, NULL, '0'),
 (95011, 'Adresse', 109, 1, 4, 8, 3, 'ObjKdnAdresse', '', 'Arial', 10, 1, 1, NULL, '0'),
 (95011, 'Fest', 109, 10, 3, 5, 0.8, 'Name2', 'fester Wert', 'Times New Roman', 10, 2, 0, NULL, '0'),
 (95011, 'Farbe', 111, 1, 8, 5, 0.8, '', 'gelb', 'Arial', 10, 1, 0, 'rot;;blau', '0'),
 (95011, 'Farbe2', 111, 7, 8, 5, 0.8, '', 'BLAU', 'Arial', 10, 1, 0, 'rot;blau', '0'),
 (95011, 'Erledigt', 106, 1, 10, 0.6, 0.6, '', 'True', '', 0, 0, 0, NULL, '0'),
 (95011, 'OptA', 105, 1, 12, 0.6, 0.6, '', '', '', 0, 0, 0, NULL, '1'),
 (95011, 'OptB', 105, 3, 12, 0.6, 0.6, '', '', '', 0, 0, 0, NULL, '1'),
 (95011, 'Unterschrift', 200, 1, 20, 6, 2, 'Kunde', '', '', 0, 0, 0, NULL, '0');
INSERT INTO Kdn (Nr, Matchcode, Name1, `Straße`, `S-PLZ`, `S-Ort`) VALUES (95001, 'EINS', 'Kunde Eins', 'Hauptstr. 1', '12345', 'Musterstadt');
INSERT INTO KdnObj (ObjID, KundenNr, ObjName1, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`) VALUES (95001, 95001, 'Baustelle Nord', 'Nordweg 5', '54321', 'Nordstadt'), (95002, 95001, '', '', '', '');
INSERT INTO Mitarb (Nr, Matchcode) VALUES (95001, 'MEIER');
INSERT INTO Projekt (ProjektID, Bez, KundenNr, Name1, `Straße`) VALUES (95001, 'Neubau Halle', 95001, 'Projektkunde', 'Am Bau 2');
INSERT INTO Auftrag (Nr, ProjektID, KundenNr, Name1, Name2, ObjID, ObjName1, `ObjStraße`, MitarbNr) VALUES (95001, 95001, 95001, 'Auftragskunde', 'GmbH', 95001, 'Baustelle Nord', 'Nordweg 5', 95001);")
    End Sub

    <Fact>
    Public Sub FrmAddFlds_adds_the_layout_fields_and_fills_them_from_the_order()
        ' Belegart "Auftrag" and number 95001 select the order whose values fill the fields.
        Dim r = pdf.FrmAddFlds(Neu("v.pdf", "Vorlage"), 95001, d & "z.pdf", "Auftrag", 95001, False)
        Assert.True(r.isOK, r.ErrorMsg)
        Dim af = New PdfReader(d & "z.pdf").AcroFields
        ' OptB gets no field of its own because it joins OptA's group. Unterschrift appears under
        ' a generated name.
        Assert.Equal({"Adresse", "Erledigt", "Farbe", "Farbe2", "Fest", "KdName", "OptA", "UK_0_57_624_170_57"}, af.Fields.Keys.OrderBy(Function(k) k))
        ' Left 1 + margin 1 cm, Top 3 + margin 2 cm from the upper edge, 6 x 0.8 cm.
        Assert.Equal({1, 56.7, 677.6, 226.8, 700.3}, af.GetFieldPositions("KdName").Select(Function(x) Math.Round(CDbl(x), 1)))
        Assert.Equal("Auftragskunde", af.GetField("KdName"))
        ' The address comes from the order's own ObjName1 and ObjStraße, joined by LF. Object
        ' 95001's postcode and town are not added.
        Assert.Equal("Baustelle Nord" & vbLf & "Nordweg 5", af.GetField("Adresse"))
        ' The DefaultValue wins over the order's Name2 "GmbH".
        Assert.Equal("fester Wert", af.GetField("Fest"))
        ' The checked box holds its own name as its on state.
        Assert.Equal("Erledigt", af.GetField("Erledigt"))
        ' Ordering by s = "Off" moves Off to the end and keeps OptA before OptB.
        Assert.Equal({"OptA", "OptB", "Off"}, af.GetAppearanceStates("OptA").OrderBy(Function(s) s = "Off"))
    End Sub

    <Fact>
    Public Sub FrmAddFlds_appends_a_combo_default_missing_from_its_list_and_keeps_placeholders_without_order()
        ' Without a Belegart or number there is no record, so the fields stay unfilled.
        Assert.True(pdf.FrmAddFlds(Neu("v.pdf", "Vorlage"), 95001, d & "z.pdf", "", 0, False).isOK)
        Dim af = New PdfReader(d & "z.pdf").AcroFields
        ' The empty entry in 'rot;;blau' becomes " ". The default gelb is not in the list, so it
        ' is appended and selected.
        Assert.Equal({"rot", " ", "blau", "gelb"}, af.GetListOptionExport("Farbe"))
        Assert.Equal("gelb", af.GetField("Farbe"))
        ' Option Compare Text: "BLAU" selects the entry blau instead of adding one.
        Assert.Equal({"rot", "blau"}, af.GetListOptionExport("Farbe2"))
        Assert.Equal("blau", af.GetField("Farbe2"))
        Assert.Equal("", af.GetField("KdName"))
        ' The field stays empty but keeps its Controlsource as the default value "<Name1>".
        ' Formular writes the same placeholder form for FrmFillFlds.
        Assert.Equal("<Name1>", af.GetFieldItem("KdName").GetMerged(0).GetAsString(PdfName.Dv).ToUnicodeString())
    End Sub

    <Fact>
    Public Sub FrmAddFlds_reports_a_missing_template()
        Dim r = pdf.FrmAddFlds(d & "fehlt.pdf", 95001, d & "z.pdf", "", 0, False)
        Assert.False(r.isOK)
        ' When the template is missing, the error message carries the method name and no output
        ' file is written.
        Assert.StartsWith("PDF_FrmAddFlds():" & vbNewLine, r.ErrorMsg)
        Assert.False(IO.File.Exists(d & "z.pdf"))
    End Sub

    <Fact>
    Public Sub FrmFillFlds_fills_empty_placeholder_fields_from_an_order()
        ' Name2 already has a value and keeps it. Projekt resolves to the project's Bez and
        ' Monteur to the employee's Matchcode. Unbekannt stays empty.
        Dim r = pdf.FrmFillFlds("Auftrag", 95001, Formular("Name1", "Name2=bleibt", "ObjKdnAdresse", "Projekt", "Monteur", "Unbekannt"), d & "z.pdf", False)
        Assert.True(r.isOK, r.ErrorMsg)
        Dim af = New PdfReader(d & "z.pdf").AcroFields
        Assert.Equal({"Auftragskunde", "bleibt", "Baustelle Nord" & vbLf & "Nordweg 5", "Neubau Halle", "MEIER", ""},
                     {"Name1", "Name2", "ObjKdnAdresse", "Projekt", "Monteur", "Unbekannt"}.Select(Function(n) af.GetField(n)))
    End Sub

    <Theory>
    <InlineData("KDN", 95001, "Kunde Eins", "Kunde Eins" & vbLf & "Hauptstr. 1" & vbLf & "12345 Musterstadt")>
    <InlineData("kdnobj", 95001, "Kunde Eins", "Baustelle Nord" & vbLf & "Nordweg 5" & vbLf & "54321 Nordstadt")>
    <InlineData("kdnobj", 95002, "Kunde Eins", "Kunde Eins" & vbLf & "Hauptstr. 1" & vbLf & "12345 Musterstadt")>
    <InlineData("projekt", 95001, "Projektkunde", "Projektkunde" & vbLf & "Am Bau 2")>
    Public Sub FrmFillFlds_reads_the_record_of_its_Belegart_and_takes_the_customer_address_without_object_address(sBelegart As String, iNr As Integer, sName1 As String, sAdresse As String)
        Assert.True(pdf.FrmFillFlds(sBelegart, iNr, Formular("Name1", "ObjKdnAdresse"), d & "z.pdf", False).isOK)
        Dim af = New PdfReader(d & "z.pdf").AcroFields
        Assert.Equal(sName1, af.GetField("Name1"))
        Assert.Equal(sAdresse, af.GetField("ObjKdnAdresse"))
    End Sub

    <Fact>
    Public Sub FrmFillFlds_writes_nothing_for_a_missing_record()
        Dim r = pdf.FrmFillFlds("Auftrag", 95999, Formular("Name1"), d & "z.pdf", False)
        Assert.False(r.isOK)
        ' A missing record returns a failure with an empty ErrorMsg, so callers must test isOK
        ' rather than ErrorMsg.
        Assert.Equal("", r.ErrorMsg)
        Assert.False(IO.File.Exists(d & "z.pdf"))
    End Sub

    <Fact>
    Public Sub AddAttach_embeds_the_invoice_and_getAttach_reads_it_back()
        IO.File.WriteAllText(d & "rechnung.xml", "<Rechnung Nr=""1""/>")
        ' With ZUGFeRD conformance the output carries PDF/A-3 metadata and an OutputIntents array.
        ' The pattern accepts both the attribute and the element form of the XMP.
        Assert.True(pdf.AddAttach(Neu("a.pdf", "A1"), d & "rechnung.xml", d & "z.pdf", TConformanceType.ctZUGFeRD_Basic, "Rechnung").isOK)
        Assert.Matches("pdfaid:part(=""|>)3", Text.Encoding.UTF8.GetString(New PdfReader(d & "z.pdf").Metadata))
        Assert.NotNull(New PdfReader(d & "z.pdf").Catalog.GetAsArray(PdfName.Outputintents))
        ' getAttach writes the attachment to the file par2 and returns its embedded name in par3.
        Dim r = pdf.getAttach(d & "z.pdf")
        Assert.True(r.isOK, r.ErrorMsg)
        Assert.Equal("rechnung.xml", r.par3)
        Assert.Equal(IO.File.ReadAllBytes(d & "rechnung.xml"), IO.File.ReadAllBytes(r.par2))
        ' A missing attachment source fails the call and leaves no output.
        Assert.False(pdf.AddAttach(d & "a.pdf", d & "fehlt.xml", d & "y.pdf", TConformanceType.ctZUGFeRD_Basic, "Rechnung").isOK)
        Assert.False(IO.File.Exists(d & "y.pdf"))
    End Sub

    <Fact>
    Public Sub getAttach_without_attachment_says_so()
        Dim r = pdf.getAttach(Neu("a.pdf", "A1"))
        Assert.False(r.isOK)
        Assert.Equal("Cmd10_PDF.getAttach(): Es konnte keine Datei aus der PDF-Datei extrahiert werden!", r.ErrorMsg)
    End Sub

    <Fact>
    Public Sub Convert2PDFA_embeds_the_fonts_adds_an_sRGB_output_intent_and_names_a_file_it_could_not_write()
        Assert.True(pdf.Convert2PDFA(Neu("a.pdf", "A1"), d & "z.pdf", TConformanceType.ctPDFA_2b).isOK)
        Dim rdr As New PdfReader(d & "z.pdf")
        Assert.Matches("pdfaid:part(=""|>)2", Text.Encoding.UTF8.GetString(rdr.Metadata))
        Dim fonts = rdr.GetPageN(1).GetAsDict(PdfName.Resources).GetAsDict(PdfName.Font)
        ' Every font on page 1 must embed a font file in its descriptor. A missing descriptor
        ' yields Nothing and fails the check.
        Assert.All(fonts.Keys, Sub(k) Assert.True({PdfName.Fontfile, PdfName.Fontfile2, PdfName.Fontfile3}.Any(Function(f) fonts.GetAsDict(k).GetAsDict(PdfName.Fontdescriptor)?.Get(f) IsNot Nothing)))
        Dim profil = PdfReader.GetStreamBytes(CType(PdfReader.GetPdfObject(rdr.Catalog.GetAsArray(PdfName.Outputintents).GetAsDict(0).Get(PdfName.Destoutputprofile)), PrStream))
        ' Bytes 16–19 of an ICC profile hold its colour space signature, so "RGB " shows that an
        ' RGB profile was embedded.
        Assert.Equal("RGB ", Text.Encoding.ASCII.GetString(profil, 16, 4))
        Assert.Equal("A1", Seitentext(d & "z.pdf", 1))
        ' A missing input is reported through the output file it could not create.
        Assert.StartsWith("Datei '" & d & "y.pdf' konnte nicht erstellt werden!", pdf.Convert2PDFA(d & "fehlt.pdf", d & "y.pdf", TConformanceType.ctPDFA_2b).ErrorMsg)
    End Sub

    <Fact>
    Public Sub Merge_joins_the_files_in_order_and_replaces_an_old_target()
        IO.File.WriteAllText(d & "z.pdf", "alt")
        ' The sources are given as one semicolon list, and their pages are appended in that order.
        Dim r = pdf.Merge(d & "z.pdf", Neu("a.pdf", "A1", "A2") & ";" & Neu("b.pdf", "B1") & ";" & Neu("c.pdf", "C1"), False)
        Assert.True(r.isOK, r.ErrorMsg)
        Assert.Equal({"A1", "A2", "B1", "C1"}, Enumerable.Range(1, New PdfReader(d & "z.pdf").NumberOfPages).Select(Function(p) Seitentext(d & "z.pdf", p)))
    End Sub

    <Fact>
    Public Sub FrmFlatten_leaves_no_fields_and_the_values_on_the_page()
        ' Name2 has its value but no appearance, as forms written for NeedAppearances have.
        Dim q As New PdfReader(Formular("Name1=Fritz", "Name2=Paul"))
        ' Removing /AP leaves the value without an appearance. The stamper then saves the form
        ' unchanged otherwise.
        q.AcroFields.GetFieldItem("Name2").GetWidget(0).Remove(PdfName.Ap)
        Using fs As New IO.FileStream(d & "q.pdf", IO.FileMode.Create)
            Call New PdfStamper(q, fs).Close()
        End Using
        Dim r = pdf.FrmFlatten(d & "q.pdf", d & "z.pdf")
        Assert.True(r.isOK, r.ErrorMsg)
        ' Flattening must remove every field yet draw both values, including the one without an
        ' appearance.
        Assert.Empty(New PdfReader(d & "z.pdf").AcroFields.Fields)
        Assert.Contains("Fritz", Seitentext(d & "z.pdf", 1))
        Assert.Contains("Paul", Seitentext(d & "z.pdf", 1))
    End Sub

    <Fact>
    Public Sub Optimize_scales_an_image_down_to_the_minimum_resolution()
        Assert.True(pdf.Optimize(Scan(), d & "z.pdf", 30, 30, 96).isOK)
        Dim xo = New PdfReader(d & "z.pdf").GetPageN(1).GetAsDict(PdfName.Resources).GetAsDict(PdfName.Xobject)
        Dim bild = CType(PdfReader.GetPdfObject(xo.Get(xo.Keys.Single())), PrStream)
        ' 1200 pixels across the A4 page's 595 points were 145 ppi.
        Assert.Equal(96.0, Math.Round(bild.GetAsNumber(PdfName.Width).IntValue * 72 / PageSize.A4.Width))
        Assert.Equal("S1", Seitentext(d & "z.pdf", 1))
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub AddHintergrundPDF_lays_each_page_over_its_background(bZwei As Boolean)
        ' The second background, when given, is used for pages after the first; otherwise every
        ' page gets H1.
        Dim r = pdf.AddHintergrundPDF(d & "z.pdf", Neu("v.pdf", "V1", "V2", "V3"), Neu("h1.pdf", "H1"), If(bZwei, Neu("h2.pdf", "H2"), ""), False)
        Assert.True(r.isOK, r.ErrorMsg)
        Assert.Equal(3, New PdfReader(d & "z.pdf").NumberOfPages)
        For p As Integer = 1 To 3
            Dim s = Seitentext(d & "z.pdf", p)
            Assert.Contains("V" & p, s)
            Assert.Equal(If(p > 1 And bZwei, "H2", "H1"), Regex.Match(s, "H\d").Value)
        Next
    End Sub

    <Fact>
    Public Sub PrintFile_prints_the_pages_into_the_printer_folder()
        ' The unique name gives a new, empty folder under PathTemp/Drucker, and printing there
        ' must leave exactly one two-page PDF.
        Dim sDrucker = "Pdf" & Guid.NewGuid().ToString("N")
        Dim sOrdner = IxneLia.cEinst.PathTemp & "Drucker/" & sDrucker
        IO.Directory.CreateDirectory(sOrdner)
        Assert.True(pdf.PrintFile(Neu("a.pdf", "A1", "A2"), sDrucker).isOK)
        Assert.Equal(2, New PdfReader(IO.Directory.GetFiles(sOrdner).Single()).NumberOfPages)
    End Sub

    <Fact>
    Public Sub PrintFile_names_a_printer_that_does_not_exist()
        ' Without a folder for the printer, the call fails with a message naming the printer.
        Assert.Equal("PDF_PrintFile():" & vbNewLine & "Es konnte nicht auf den Drucker Fehlt zugegriffen werden!", pdf.PrintFile(Neu("a.pdf", "A1"), "Fehlt").ErrorMsg)
    End Sub

    <Fact>
    Public Sub CreateFormFields_Test_writes_its_sample_page()
        Dim s = IxneLia.cEinst.PathTemp & "Felder_out.pdf"
        ' Deleting first proves that the sample file is newly written.
        IO.File.Delete(s)
        pdf.CreateFormFields_Test()
        Dim af = New PdfReader(s).AcroFields
        Assert.Equal({"Neuer Wert", "Banana", "R20", "Off"}, {"Name", "List", "Radio2", "Radio5"}.Select(Function(n) af.GetField(n)))
    End Sub

    ''' <summary>A new A4 PDF in the test folder with one page for each text.</summary>
    Private Function Neu(sName As String, ParamArray seiten() As String) As String
        ' FileMode.Create overwrites, so a test may reuse a name. iText ignores NewPage on an
        ' empty page, so the first text still lands on page 1.
        Using fs As New IO.FileStream(d & sName, IO.FileMode.Create)
            Dim doc As New Document(PageSize.A4)
            PdfWriter.GetInstance(doc, fs)
            doc.Open()
            For Each s In seiten
                doc.NewPage()
                doc.Add(New Paragraph(s))
            Next
            doc.Close()
        End Using
        Return d & sName
    End Function

    ''' <summary>A one-page A4 PDF showing "S1" over a 1200 x 1700 JPEG that fills the page.</summary>
    Private Function Scan() As String
        Dim jpg As New IO.MemoryStream
        Using bmp As New Drawing.Bitmap(1200, 1700)
            ' The blank 1200 x 1700 bitmap is saved as a JPEG.
            bmp.Save(jpg, Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        Using fs As New IO.FileStream(d & "scan.pdf", IO.FileMode.Create)
            Dim doc As New Document(PageSize.A4)
            Dim w = PdfWriter.GetInstance(doc, fs)
            doc.Open()
            Dim img = Image.GetInstance(jpg.ToArray())
            ' The image is stretched over the whole page, so its resolution is pixels * 72 / 595.
            img.ScaleAbsolute(PageSize.A4.Width, PageSize.A4.Height)
            img.SetAbsolutePosition(0, 0)
            ' DirectContentUnder draws the image beneath the paragraph's text.
            w.DirectContentUnder.AddImage(img)
            doc.Add(New Paragraph("S1"))
            doc.Close()
        End Using
        Return d & "scan.pdf"
    End Function

    ''' <summary>A one-page form with a text field for each "Name" or "Name=Value"; its default value
    ''' is the placeholder "&lt;Name&gt;".</summary>
    Private Function Formular(ParamArray felder() As String) As String
        Using fs As New IO.FileStream(d & "form.pdf", IO.FileMode.Create)
            Dim st As New PdfStamper(New PdfReader(Neu("leer.pdf", "Formular")), fs)
            For i As Integer = 0 To felder.Length - 1
                Dim t = felder(i).Split("="c)
                ' Each field is 20 pt high, placed 30 pt lower than the one before, starting at y
                ' 700.
                Dim tf As New TextField(st.Writer, New Rectangle(50, 700 - 30 * i, 300, 720 - 30 * i), t(0)) With {.Text = If(t.Length > 1, t(1), "")}
                Dim f = tf.GetTextField()
                ' The default value "<Name>" matches the placeholder that FrmAddFlds writes from a
                ' Controlsource.
                f.Put(PdfName.Dv, New PdfString("<" & t(0) & ">"))
                st.AddAnnotation(f, 1)
            Next
            st.Close()
        End Using
        Return d & "form.pdf"
    End Function

    ''' <summary>The strings page p shows, with those of the forms it draws (imported pages,
    ''' flattened fields).</summary>
    Private Shared Function Seitentext(sDatei As String, p As Integer) As String
        Dim r As New PdfReader(sDatei)
        Return Zeichen(r.GetPageContent(p), r.GetPageN(p).GetAsDict(PdfName.Resources))
    End Function

    Private Shared Function Zeichen(b As Byte(), res As PdfDictionary) As String
        ' Only literal strings shown with Tj are collected, in content-stream order.
        Dim s = String.Concat(Regex.Matches(Text.Encoding.Default.GetString(b), "\(([^)]*)\)\s*Tj").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Dim xo = If(res Is Nothing, Nothing, res.GetAsDict(PdfName.Xobject))
        If xo IsNot Nothing Then
            For Each k In xo.Keys
                Dim st = TryCast(PdfReader.GetPdfObject(xo.Get(k)), PrStream)
                ' Only Form XObjects are followed, recursively with their own resources; image
                ' XObjects are skipped.
                If st IsNot Nothing AndAlso PdfName.Form.Equals(st.Get(PdfName.Subtype)) Then s &= Zeichen(PdfReader.GetStreamBytes(st), st.GetAsDict(PdfName.Resources))
            Next
        End If
        Return s
    End Function
End Class
