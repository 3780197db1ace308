' Stand-in for the commercial DynaPDF library's class CPDF (not available here), with the members
' Cmd10_PDF calls. The work is done by iTextSharp.LGPLv2.Core. DynaPDF edits a document in memory;
' here the calls build a model (pages, templates, texts, fields, attachments) that Erzeugen writes
' in one pass: pages copied from the imported files (PdfCopyFields), then a PdfStamper draws
' templates and texts, sets and creates fields, flattens and sets the document info.
' Every failure is reported through the error callback, as DynaPDF does.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace DynaPDF

    Public Class CPDF

        Private Enum FeldTyp
            Text
            CheckBox
            Radio
            ComboBox
            ListBox
        End Enum

        ''' <summary>An imported page drawn under (AutoTemplate) or over (ImportPageEx) a page.</summary>
        Private Class Vorlage
            Public Quelle As Byte()
            Public SeiteNr As Integer
            Public X, Y, B, H As Double
            Public ObenUnten As Boolean
        End Class

        Private Class Schriftzug
            Public X, Y As Double
            Public ObenUnten As Boolean
            Public Zeichen As String
            Public Schrift As BaseFont
            Public Groesse As Single
        End Class

        ''' <summary>A page: a copy of page QuellSeite of Quelle, or a blank A4 page.</summary>
        Private Class Seite
            Public Quelle As Byte()
            Public QuellSeite, QuellSeiten As Integer
            Public Unter As New List(Of Vorlage)
            Public Ueber As New List(Of Vorlage)
            Public Texte As New List(Of Schriftzug)
        End Class

        Private Class Feld
            Public Name As String
            Public Typ As FeldTyp
            Public Neu As Boolean
            Public Wert As String = "", Vorgabe As String = "", ExpWert As String = "", MapName As String = ""
            Public Ausrichtung As Integer
            Public WertGeaendert, VorgabeGeaendert As Boolean
            ' only for fields created here
            Public Seite As Integer, X, Y, B, H As Double, ObenUnten As Boolean
            Public Eltern As Integer = -1
            Public MaxLen, Flags As Integer
            Public Randfarbe, Textfarbe As Integer, Hintergrund As Integer = -1, Randbreite As Single = 1
            Public Schrift As BaseFont, Groesse As Single, Zeichen As TCheckBoxChar
            Public Ein As Boolean, VorgabeEin As Boolean?
            Public Werte As New List(Of String()) ' {export, display}
            Public Auswahl As Integer = -1
        End Class

        Private Class Anhang
            Public Datei, Beschreibung As String
            Public Strom As PrStream
        End Class

        Private mFehler As TErrorProc
        Private mOffen As Boolean
        Private mPfad As String
        Private mAusgabe As FileStream
        Private mImport As Byte()
        Private mImportSeiten As Integer
        Private mSeiten As New List(Of Seite)
        Private mSeite As Integer
        Private mVorlagen As New List(Of Vorlage)
        Private mAutoVorlagen As New List(Of Vorlage)
        Private mFelder As New List(Of Feld)
        Private mAnhaenge As New List(Of Anhang)
        Private mPuffer As New List(Of IntPtr)
        Private mInfo As New Dictionary(Of String, String)
        Private mFlachForm, mFlachMarkup As Boolean
        ' current settings
        Private mObenUnten As Boolean
        Private mSchrift As BaseFont = Schriftart("Helvetica", 0)
        Private mGroesse As Single = 10
        Private mRandfarbe, mTextfarbe As Integer
        Private mZeichen As TCheckBoxChar

        Public Function SetOnErrorProc(ByVal ErrProc As TErrorProc) As Boolean
            mFehler = ErrProc
            Return True
        End Function

        ''' <summary>Runs f; an exception goes to the error callback, and then rv is returned.</summary>
        Private Function Tu(Of T)(ByVal f As Func(Of T), ByVal rv As T) As T
            Try
                Return f()
            Catch ex As Exception
                If mFehler IsNot Nothing Then
                    Dim p As IntPtr = Marshal.StringToHGlobalAnsi(ex.Message)
                    Try
                        ' The callback's return value is not read, so the call always ends with
                        ' rv; in DynaPDF the error callback's return value decides whether
                        ' processing goes on.
                        mFehler(IntPtr.Zero, -1, p, 0)
                    Finally
                        Marshal.FreeHGlobal(p)
                    End Try
                End If
                Return rv
            End Try
        End Function

        ' ---------------------------------------------------------------- document

        Public Function CreateNewPDF(ByVal OutPDF As String) As Boolean
            Zuruecksetzen()
            mPfad = OutPDF
            mOffen = True
            Return True
        End Function

        Public Function HaveOpenDoc() As Boolean
            Return mOffen
        End Function

        Public Function OpenOutputFile(ByVal OutPDF As String) As Boolean
            Return Tu(Function()
                          If Not mOffen Then Throw New Exception("Kein Dokument geöffnet.")
                          If mAusgabe IsNot Nothing Then mAusgabe.Dispose()
                          mAusgabe = New FileStream(OutPDF, FileMode.Create)
                          Return True
                      End Function, False)
        End Function

        ''' <summary>Writes the document to the file of OpenOutputFile, or else of CreateNewPDF, and closes it.</summary>
        Public Function CloseFile() As Boolean
            Return Tu(Function()
                          If Not mOffen Then Throw New Exception("Kein Dokument geöffnet.")
                          Dim bytes As Byte() = Erzeugen()
                          If mAusgabe IsNot Nothing Then
                              mAusgabe.Write(bytes, 0, bytes.Length)
                          ElseIf Not String.IsNullOrEmpty(mPfad) Then
                              File.WriteAllBytes(mPfad, bytes)
                          End If
                          Zuruecksetzen()
                          Return True
                      End Function, False)
        End Function

        Private Sub Zuruecksetzen()
            If mAusgabe IsNot Nothing Then mAusgabe.Dispose()
            For Each p As IntPtr In mPuffer
                Marshal.FreeHGlobal(p)
            Next
            mAusgabe = Nothing : mPfad = Nothing : mOffen = False : mImport = Nothing : mSeite = 0
            mFlachForm = False : mFlachMarkup = False : mObenUnten = False
            mPuffer.Clear() : mSeiten.Clear() : mVorlagen.Clear() : mAutoVorlagen.Clear()
            mFelder.Clear() : mAnhaenge.Clear() : mInfo.Clear()
        End Sub

        Public Function SetDocInfo(ByVal DInfo As TDocumentInfo, ByVal Value As String) As Boolean
            mInfo(DInfo.ToString().Substring(2)) = Value
            Return True
        End Function

        Public Function SetPageCoords(ByVal PageCoords As TPageCoord) As Boolean
            mObenUnten = (PageCoords = TPageCoord.pcTopDown)
            Return True
        End Function

        ' ---------------------------------------------------------------- import

        Public Function SetImportFlags(ByVal Flags As TImportFlags) As Boolean
            Return True ' everything is always imported
        End Function

        Public Function SetImportFlags2(ByVal Flags As TImportFlags2) As Boolean
            ' The flags are ignored here as well, so later imports always take everything; DynaPDF
            ' applies these further import options to the following imports.
            Return True
        End Function

        ''' <summary>Opens FileName as the import file (closing the previous one); 0, or -1 on error.</summary>
        Public Function OpenImportFile(ByVal FileName As String, ByVal PwdType As TPwdType, ByVal Password As String) As Integer
            Return Tu(Function()
                          mImport = Nothing
                          Dim bytes As Byte() = File.ReadAllBytes(FileName)
                          mImportSeiten = Leser(bytes, Password).NumberOfPages
                          mImport = bytes
                          Return 0
                      End Function, -1)
        End Function

        Private Shared Function Leser(ByVal bytes As Byte(), Optional ByVal sPasswort As String = Nothing) As PdfReader
            If String.IsNullOrEmpty(sPasswort) Then Return New PdfReader(bytes)
            Return New PdfReader(bytes, System.Text.Encoding.Default.GetBytes(sPasswort))
        End Function

        Public Function CloseImportFile() As Boolean
            mImport = Nothing
            Return True
        End Function

        Private Function Import() As Byte()
            If mImport Is Nothing Then Throw New Exception("Keine Importdatei geöffnet.")
            Return mImport
        End Function

        Public Function GetInPageCount() As Integer
            Return Tu(Function()
                          Import()
                          Return mImportSeiten
                      End Function, -1)
        End Function

        ''' <summary>Appends all pages of the import file with their fields and embedded files;
        ''' returns the page count of the document.</summary>
        Public Function ImportPDFFile(ByVal DestPage As Integer, ByVal ScaleX As Double, ByVal ScaleY As Double) As Integer
            ' DestPage, ScaleX and ScaleY are ignored: the imported pages are always appended
            ' after the last page at their own size, whereas DynaPDF inserts them at DestPage and
            ' scales them by ScaleX and ScaleY.
            Return Tu(Function()
                          Dim q As Byte() = Import()
                          Dim rdr As PdfReader = Leser(q)
                          For i As Integer = 1 To rdr.NumberOfPages
                              mSeiten.Add(New Seite With {.Quelle = q, .QuellSeite = i, .QuellSeiten = rdr.NumberOfPages})
                          Next
                          Dim af As AcroFields = rdr.AcroFields
                          For Each kv In af.Fields
                              Dim m As PdfDictionary = kv.Value.GetMerged(0)
                              Dim f As New Feld With {.Name = kv.Key, .Wert = Wert(m.Get(PdfName.V)), .Vorgabe = Wert(m.Get(PdfName.Dv)), .MapName = Wert(m.Get(PdfName.Tm))}
                              If m.GetAsNumber(PdfName.Q) IsNot Nothing Then f.Ausrichtung = m.GetAsNumber(PdfName.Q).IntValue
                              Dim iTyp As Integer = af.GetFieldType(kv.Key)
                              If iTyp = AcroFields.FIELD_TYPE_CHECKBOX OrElse iTyp = AcroFields.FIELD_TYPE_RADIOBUTTON Then
                                  f.ExpWert = If(af.GetAppearanceStates(kv.Key).FirstOrDefault(Function(s) s <> "Off"), "")
                              End If
                              mFelder.Add(f)
                          Next
                          Dim names As PdfDictionary = rdr.Catalog.GetAsDict(PdfName.Names)
                          Dim ef As PdfDictionary = If(names Is Nothing, Nothing, names.GetAsDict(PdfName.Embeddedfiles))
                          If ef IsNot Nothing Then
                              For Each kv In PdfNameTree.ReadTree(ef)
                                  Dim fs As PdfDictionary = TryCast(PdfReader.GetPdfObject(kv.Value), PdfDictionary)
                                  Dim efd As PdfDictionary = If(fs Is Nothing, Nothing, fs.GetAsDict(PdfName.EF))
                                  If efd Is Nothing Then Continue For
                                  Dim strom As PrStream = TryCast(PdfReader.GetPdfObject(If(efd.Get(PdfName.F), efd.Get(PdfName.Uf))), PrStream)
                                  Dim sDatei As String = Wert(fs.Get(PdfName.Uf))
                                  If sDatei = "" Then sDatei = Wert(fs.Get(PdfName.F))
                                  If sDatei = "" Then sDatei = kv.Key
                                  If strom IsNot Nothing Then mAnhaenge.Add(New Anhang With {.Datei = sDatei, .Beschreibung = Wert(fs.Get(PdfName.Desc)), .Strom = strom})
                              Next
                          End If
                          Return mSeiten.Count
                      End Function, -1)
        End Function

        ''' <summary>Text of a /V, /DV, /TM ... entry: strings and names, the first of an array; "" for Off.</summary>
        Private Shared Function Wert(ByVal o As PdfObject) As String
            o = PdfReader.GetPdfObject(o)
            If TypeOf o Is PdfArray AndAlso CType(o, PdfArray).Size > 0 Then o = PdfReader.GetPdfObject(CType(o, PdfArray).ArrayList(0))
            If TypeOf o Is PdfString Then Return CType(o, PdfString).ToUnicodeString()
            If TypeOf o Is PdfName Then
                Dim s As String = PdfName.DecodeName(o.ToString())
                Return If(s = "Off", "", s)
            End If
            Return ""
        End Function

        ''' <summary>Page PageNum of the import file as a template for AutoTemplate; returns its handle.</summary>
        Public Function ImportPage(ByVal PageNum As Integer) As Integer
            Return Tu(Function()
                          If PageNum < 1 OrElse PageNum > mImportSeiten Then Throw New Exception("Ungültige Seitennummer " & PageNum & ".")
                          mVorlagen.Add(New Vorlage With {.Quelle = Import(), .SeiteNr = PageNum})
                          Return mVorlagen.Count - 1
                      End Function, -1)
        End Function

        ''' <summary>The template is drawn first on every page appended afterwards (0 size: original size at the origin).</summary>
        Public Function AutoTemplate(ByVal Templ As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Boolean
            Return Tu(Function()
                          If Templ < 0 OrElse Templ >= mVorlagen.Count Then Throw New Exception("Ungültiges Template-Handle " & Templ & ".")
                          mAutoVorlagen.Add(New Vorlage With {.Quelle = mVorlagen(Templ).Quelle, .SeiteNr = mVorlagen(Templ).SeiteNr, .X = PosX, .Y = PosY, .B = Width, .H = Height, .ObenUnten = mObenUnten})
                          Return True
                      End Function, False)
        End Function

        ''' <summary>Imports page PageNum of the import file into the open page: a blank page becomes a
        ''' copy of it (content, annotations and fields), on any other page its content is drawn over.</summary>
        Public Function ImportPageEx(ByVal PageNum As Integer, ByVal ScaleX As Double, ByVal ScaleY As Double) As Integer
            Return Tu(Function()
                          Dim s As Seite = OffeneSeite()
                          Dim q As Byte() = Import()
                          If PageNum < 1 OrElse PageNum > mImportSeiten Then Throw New Exception("Ungültige Seitennummer " & PageNum & ".")
                          If s.Quelle Is Nothing AndAlso ScaleX = 1 AndAlso ScaleY = 1 Then
                              s.Quelle = q : s.QuellSeite = PageNum : s.QuellSeiten = mImportSeiten
                          Else
                              s.Ueber.Add(New Vorlage With {.Quelle = q, .SeiteNr = PageNum, .B = ScaleX, .H = ScaleY})
                          End If
                          Return mSeite
                      End Function, -1)
        End Function

        ' ---------------------------------------------------------------- pages and text

        ''' <summary>Appends a blank A4 page with the auto templates and opens it.</summary>
        Public Function Append() As Boolean
            Return Tu(Function()
                          If Not mOffen Then Throw New Exception("Kein Dokument geöffnet.")
                          Dim s As New Seite
                          s.Unter.AddRange(mAutoVorlagen)
                          mSeiten.Add(s)
                          mSeite = mSeiten.Count
                          Return True
                      End Function, False)
        End Function

        Public Function EditPage(ByVal PageNum As Integer) As Boolean
            Return Tu(Function()
                          If PageNum < 1 OrElse PageNum > mSeiten.Count Then Throw New Exception("Seite " & PageNum & " ist nicht vorhanden.")
                          mSeite = PageNum
                          Return True
                      End Function, False)
        End Function

        Public Function EndPage() As Boolean
            mSeite = 0
            Return True
        End Function

        Private Function OffeneSeite() As Seite
            If mSeite = 0 Then Throw New Exception("Keine Seite geöffnet.")
            Return mSeiten(mSeite - 1)
        End Function

        Public Function SetFont(ByVal Name As String, ByVal Style As TFStyle, ByVal Size As Double, ByVal Embed As Boolean, ByVal CP As TCodepage) As Integer
            ' Embed and CP are ignored: the font is a base-14 font that is never embedded and
            ' always uses CP1252, while DynaPDF embeds the font when Embed is True and encodes
            ' text with code page CP.
            mSchrift = Schriftart(Name, Style)
            mGroesse = CSng(Size)
            Return 0
        End Function

        Public Function ChangeFontSize(ByVal Size As Double) As Boolean
            mGroesse = CSng(Size)
            Return True
        End Function

        ''' <summary>Base-14 font for a font name: Courier*, Times*, otherwise Helvetica; bold and italic from Style.</summary>
        Private Shared Function Schriftart(ByVal sName As String, ByVal Style As Integer) As BaseFont
            Dim bFett As Boolean = (Style And 2) <> 0 OrElse ((Style >> 20) And &HFFF) >= 600
            Dim bKursiv As Boolean = (Style And TFStyle.fsItalic) <> 0
            Dim n As String = If(sName, "")
            If n.StartsWith("Courier", StringComparison.OrdinalIgnoreCase) Then
                n = "Courier" & If(bFett, "-Bold", "") & If(bKursiv, If(bFett, "Oblique", "-Oblique"), "")
            ElseIf n.StartsWith("Times", StringComparison.OrdinalIgnoreCase) Then
                n = If(bFett, If(bKursiv, "Times-BoldItalic", "Times-Bold"), If(bKursiv, "Times-Italic", "Times-Roman"))
            Else
                n = "Helvetica" & If(bFett, "-Bold", "") & If(bKursiv, If(bFett, "Oblique", "-Oblique"), "")
            End If
            Return BaseFont.CreateFont(n, BaseFont.CP1252, False)
        End Function

        Public Function WriteText(ByVal PosX As Double, ByVal PosY As Double, ByVal AText As String) As Boolean
            Return Tu(Function()
                          OffeneSeite().Texte.Add(New Schriftzug With {.X = PosX, .Y = PosY, .ObenUnten = mObenUnten, .Zeichen = AText, .Schrift = mSchrift, .Groesse = mGroesse})
                          Return True
                      End Function, False)
        End Function

        ' ---------------------------------------------------------------- creating fields

        Public Function SetFieldBorderColor(ByVal AColor As Integer) As Boolean
            mRandfarbe = AColor
            Return True
        End Function

        Public Function SetFieldTextColor(ByVal AColor As Integer) As Boolean
            mTextfarbe = AColor
            Return True
        End Function

        Public Function SetCheckBoxChar(ByVal CheckBoxChar As TCheckBoxChar) As Boolean
            mZeichen = CheckBoxChar
            Return True
        End Function

        ''' <summary>New field on the open page with the current settings; returns its handle.</summary>
        Private Function NeuesFeld(ByVal sName As String, ByVal Typ As FeldTyp, ByVal Parent As Integer, ByVal x As Double, ByVal y As Double, ByVal b As Double, ByVal h As Double) As Feld
            OffeneSeite()
            If Parent >= 0 Then FeldNr(Parent) Else If String.IsNullOrEmpty(sName) Then Throw New Exception("Feldname fehlt.")
            Dim f As New Feld With {.Name = If(sName, ""), .Typ = Typ, .Neu = True, .Seite = mSeite, .X = x, .Y = y, .B = b, .H = h,
                .ObenUnten = mObenUnten, .Eltern = Parent, .Randfarbe = mRandfarbe, .Textfarbe = mTextfarbe,
                .Schrift = mSchrift, .Groesse = mGroesse, .Zeichen = mZeichen}
            mFelder.Add(f)
            Return f
        End Function

        Private Function FeldNr(ByVal h As Integer) As Feld
            If h < 0 OrElse h >= mFelder.Count Then Throw New Exception("Ungültiges Feld-Handle " & h & ".")
            Return mFelder(h)
        End Function

        Public Function CreateTextField(ByVal Name As String, ByVal Parent As Integer, ByVal Multiline As Boolean, ByVal MaxLen As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Integer
            Return Tu(Function()
                          Dim f As Feld = NeuesFeld(Name, FeldTyp.Text, Parent, PosX, PosY, Width, Height)
                          f.MaxLen = MaxLen
                          If Multiline Then f.Flags = BaseField.MULTILINE
                          Return mFelder.Count - 1
                      End Function, -1)
        End Function

        Public Function CreateComboBox(ByVal Name As String, ByVal Sort As Boolean, ByVal Parent As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Integer
            Return Tu(Function()
                          NeuesFeld(Name, FeldTyp.ComboBox, Parent, PosX, PosY, Width, Height)
                          Return mFelder.Count - 1
                      End Function, -1)
        End Function

        Public Function CreateListBox(ByVal Name As String, ByVal Sort As Boolean, ByVal Parent As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Integer
            Return Tu(Function()
                          NeuesFeld(Name, FeldTyp.ListBox, Parent, PosX, PosY, Width, Height)
                          Return mFelder.Count - 1
                      End Function, -1)
        End Function

        ''' <summary>Check box; with Parent set to a radio button it becomes a further button of that group.</summary>
        Public Function CreateCheckBox(ByVal Name As String, ByVal ExpValue As String, ByVal Checked As Boolean, ByVal Parent As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Integer
            Return Tu(Function()
                          Dim f As Feld = NeuesFeld(Name, If(Parent >= 0, FeldTyp.Radio, FeldTyp.CheckBox), Parent, PosX, PosY, Width, Height)
                          f.ExpWert = If(String.IsNullOrEmpty(ExpValue), "Yes", ExpValue)
                          Schalten(f, Checked)
                          Return mFelder.Count - 1
                      End Function, -1)
        End Function

        ''' <summary>First button of a radio group; the returned handle is the Parent of further buttons.</summary>
        Public Function CreateRadioButton(ByVal Name As String, ByVal ExpValue As String, ByVal Checked As Boolean, ByVal Parent As Integer, ByVal PosX As Double, ByVal PosY As Double, ByVal Width As Double, ByVal Height As Double) As Integer
            Return Tu(Function()
                          Dim f As Feld = NeuesFeld(Name, FeldTyp.Radio, -1, PosX, PosY, Width, Height)
                          f.ExpWert = If(String.IsNullOrEmpty(ExpValue), "Yes", ExpValue)
                          Schalten(f, Checked)
                          Return mFelder.Count - 1
                      End Function, -1)
        End Function

        ''' <summary>Sets a check box or radio button; the group's value is that of its checked button.</summary>
        Private Sub Schalten(ByVal f As Feld, ByVal bEin As Boolean)
            Dim g As Feld = If(f.Eltern >= 0, mFelder(f.Eltern), f)
            If bEin Then
                Dim iG As Integer = mFelder.IndexOf(g)
                For Each k As Feld In mFelder.Where(Function(x) x Is g OrElse x.Eltern = iG)
                    k.Ein = False
                Next
            End If
            f.Ein = bEin
            If bEin Then g.Wert = f.ExpWert Else If g.Wert = f.ExpWert Then g.Wert = ""
        End Sub

        Public Function AddValToChoiceField(ByVal Field As Integer, ByVal ExpValue As String, ByVal Value As String, ByVal Selected As Boolean) As Boolean
            Return SetFieldExpValue(Field, Integer.MaxValue, Value, ExpValue, Selected)
        End Function

        ''' <summary>Choice field: sets entry ValIndex (appends beyond the end); check box: sets the export value.</summary>
        Public Function SetFieldExpValue(ByVal Field As Integer, ByVal ValIndex As Integer, ByVal Value As String, ByVal ExpValue As String, ByVal Selected As Boolean) As Boolean
            Return Tu(Function()
                          Dim f As Feld = FeldNr(Field)
                          If f.Typ = FeldTyp.ComboBox OrElse f.Typ = FeldTyp.ListBox Then
                              Dim e As String() = {If(ExpValue, Value), Value}
                              If ValIndex >= 0 AndAlso ValIndex < f.Werte.Count Then f.Werte(ValIndex) = e Else ValIndex = f.Werte.Count : f.Werte.Add(e)
                              If Selected Then f.Auswahl = ValIndex : f.Wert = e(0) : f.WertGeaendert = True
                          ElseIf f.Typ = FeldTyp.Text Then
                              Throw New Exception("Das Feld " & f.Name & " hat keine Exportwerte.")
                          Else
                              f.ExpWert = If(ExpValue, Value)
                              Schalten(f, Selected)
                          End If
                          Return True
                      End Function, False)
        End Function

        ' ---------------------------------------------------------------- field properties

        ''' <summary>Sets V (Nothing leaves it empty), DV and Q.</summary>
        Public Function SetTextFieldValue(ByVal Field As Integer, ByVal Value As String, ByVal DefValue As String, ByVal Align As TTextAlign) As Boolean
            Return Tu(Function()
                          Dim f As Feld = FeldNr(Field)
                          f.Wert = If(Value, "") : f.Vorgabe = If(DefValue, "") : f.Ausrichtung = Align
                          f.WertGeaendert = True : f.VorgabeGeaendert = True
                          Return True
                      End Function, False)
        End Function

        Public Function SetTextFieldValueEx(ByVal Field As Integer, ByVal Value As String) As Boolean
            Return Tu(Function()
                          Dim f As Feld = FeldNr(Field)
                          f.Wert = If(Value, "") : f.WertGeaendert = True
                          Return True
                      End Function, False)
        End Function

        Public Function SetFieldFont(ByVal Field As Integer, ByVal Name As String, ByVal Style As TFStyle, ByVal Size As Double, ByVal Embed As Boolean, ByVal CP As TCodepage) As Integer
            Return Tu(Function()
                          Dim f As Feld = FeldNr(Field)
                          ' As in SetFont, Embed and CP have no effect here; the field font is
                          ' never embedded and always uses CP1252.
                          f.Schrift = Schriftart(Name, Style) : f.Groesse = CSng(Size)
                          Return 0
                      End Function, -1)
        End Function

        Public Function SetFieldBorderWidth(ByVal Field As Integer, ByVal LineWidth As Double) As Boolean
            Return Tu(Function()
                          FeldNr(Field).Randbreite = CSng(LineWidth)
                          Return True
                      End Function, False)
        End Function

        Public Function SetFieldFlags(ByVal Field As Integer, ByVal Flags As TFieldFlags, ByVal DoReset As Boolean) As Boolean
            Return Tu(Function()
                          Dim f As Feld = FeldNr(Field)
                          f.Flags = If(DoReset, CInt(Flags), f.Flags Or CInt(Flags))
                          Return True
                      End Function, False)
        End Function

        Public Function SetFieldColor(ByVal Field As Integer, ByVal ColorType As TFieldColor, ByVal CS As TPDFColorSpace, ByVal Color As Integer) As Boolean
            Return Tu(Function()
                          ' CS is ignored and Color is always read as an RGB value (see Farbe),
                          ' while DynaPDF interprets Color in the colour space that CS names.
                          Dim f As Feld = FeldNr(Field)
                          Select Case ColorType
                              Case TFieldColor.fcBackColor : f.Hintergrund = Color
                              Case TFieldColor.fcBorderColor : f.Randfarbe = Color
                              Case Else : f.Textfarbe = Color
                          End Select
                          Return True
                      End Function, False)
        End Function

        Public Function SetCheckBoxDefState(ByVal Field As Integer, ByVal Checked As Boolean) As Boolean
            Return Tu(Function()
                          FeldNr(Field).VorgabeEin = Checked
                          Return True
                      End Function, False)
        End Function

        ' ---------------------------------------------------------------- reading fields

        Public Function GetFieldCount() As Integer
            Return mFelder.Count
        End Function

        Public Function GetFieldEx(ByVal Handle As Integer, ByRef Field As TPDFFieldEx) As Boolean
            Dim fld As New TPDFFieldEx
            Dim bOK As Boolean = Tu(Function()
                                        Dim f As Feld = FeldNr(Handle)
                                        fld = New TPDFFieldEx With {.Handle = Handle, .Value = f.Wert, .DefValue = f.Vorgabe, .ExpValue = f.ExpWert, .MapName = f.MapName, .TextAlign = f.Ausrichtung}
                                        Return True
                                    End Function, False)
            If bOK Then Field = fld
            Return bOK
        End Function

        Public Function FindField(ByVal Name As String) As Integer
            Return mFelder.FindIndex(Function(f) f.Name = Name)
        End Function

        ' ---------------------------------------------------------------- flatten

        Public Function FlattenAnnots(ByVal Flags As TAnnotFlattenFlags) As Integer
            If (Flags And TAnnotFlattenFlags.affMarkupAnnots) <> 0 Then mFlachMarkup = True
            Return 0
        End Function

        Public Function FlattenForm() As Boolean
            mFlachForm = True
            Return True
        End Function

        ' ---------------------------------------------------------------- embedded files

        Public Function GetEmbeddedFileCount() As Integer
            Return mAnhaenge.Count
        End Function

        Public Function GetEmbeddedFile(ByVal Handle As Integer, ByRef FileSpec As TPDFFileSpec, ByVal Decompress As Boolean) As Boolean
            Dim fs As New TPDFFileSpec
            Dim bOK As Boolean = Tu(Function()
                                        If Handle < 0 OrElse Handle >= mAnhaenge.Count Then Throw New Exception("Ungültiges Handle " & Handle & " einer eingebetteten Datei.")
                                        Dim a As Anhang = mAnhaenge(Handle)
                                        Dim bytes As Byte() = If(Decompress, PdfReader.GetStreamBytes(a.Strom), PdfReader.GetStreamBytesRaw(a.Strom))
                                        Dim p As IntPtr = Marshal.AllocHGlobal(Math.Max(1, bytes.Length))
                                        mPuffer.Add(p)
                                        Marshal.Copy(bytes, 0, p, bytes.Length)
                                        fs = New TPDFFileSpec With {.Buffer = p, .BufSize = bytes.Length, .FileName = a.Datei, .Desc = a.Beschreibung}
                                        Return True
                                    End Function, False)
            If bOK Then FileSpec = fs
            Return bOK
        End Function

        ' ---------------------------------------------------------------- printing

        Public Function ApplyAppEvent(ByVal AppEvent As TOCAppEvent, ByVal SaveResult As Boolean) As Boolean
            Return True ' optional content is left as it is
        End Function

        ''' <summary>Prints the document on the stand-in printer of DC (see WinAPI): its pages go as a
        ''' PDF into the printer's folder.</summary>
        Public Function PrintPDFFile(ByVal TmpDir As String, ByVal DocName As String, ByVal DC As IntPtr, ByVal Flags As TPDFPrintFlags, ByRef Margin As TRectL) As Boolean
            Return Tu(Function()
                          Dim sOrdner As String = WinAPI.DruckerOrdner(DC)
                          If sOrdner Is Nothing Then Throw New Exception("Ungültiger Gerätekontext.")
                          If Not mOffen Then Throw New Exception("Kein Dokument geöffnet.")
                          Dim sName As String = If(String.IsNullOrEmpty(DocName), "Druck", DocName) & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & ".pdf"
                          File.WriteAllBytes(Path.Combine(sOrdner, sName), Erzeugen())
                          Return True
                      End Function, False)
        End Function

        ' ---------------------------------------------------------------- writing

        ''' <summary>The document as PDF bytes.</summary>
        Private Function Erzeugen() As Byte()
            If mSeiten.Count = 0 Then Throw New Exception("Das Dokument hat keine Seiten.")
            Dim bKopie As Boolean = False
            Dim rdr As PdfReader = Leser(Seitenfolge(bKopie))
            Dim quellen As New Dictionary(Of Byte(), PdfReader)
            Using ms As New MemoryStream
                Dim st As New PdfStamper(rdr, ms)
                If mFlachMarkup Then MarkupFlach(st)
                For i As Integer = 1 To mSeiten.Count
                    Dim box As Rectangle = rdr.GetPageSize(i)
                    For Each v As Vorlage In mSeiten(i - 1).Unter
                        Zeichnen(st.GetUnderContent(i), st, quellen, v, box, True)
                    Next
                    For Each v As Vorlage In mSeiten(i - 1).Ueber
                        Zeichnen(st.GetOverContent(i), st, quellen, v, box, False)
                    Next
                    For Each t As Schriftzug In mSeiten(i - 1).Texte
                        Dim cb As PdfContentByte = st.GetOverContent(i)
                        Dim y As Single = CSng(If(t.ObenUnten, box.Top - t.Y - t.Schrift.GetFontDescriptor(BaseFont.ASCENT, t.Groesse), box.Bottom + t.Y))
                        cb.BeginText()
                        cb.SetFontAndSize(t.Schrift, t.Groesse)
                        cb.ShowTextAligned(Element.ALIGN_LEFT, t.Zeichen, CSng(box.Left + t.X), y, 0)
                        cb.EndText()
                    Next
                Next
                Dim af As AcroFields = st.AcroFields
                For Each f As Feld In mFelder.Where(Function(x) Not x.Neu)
                    Dim it As AcroFields.Item = af.GetFieldItem(f.Name)
                    If f.VorgabeGeaendert AndAlso it IsNot Nothing Then
                        it.WriteToAll(PdfName.Dv, New PdfString(f.Vorgabe, PdfObject.TEXT_UNICODE), AcroFields.Item.WRITE_VALUE Or AcroFields.Item.WRITE_MERGED)
                        it.WriteToAll(PdfName.Q, New PdfNumber(f.Ausrichtung), AcroFields.Item.WRITE_VALUE Or AcroFields.Item.WRITE_MERGED)
                    End If
                    If f.WertGeaendert Then af.SetField(f.Name, f.Wert)
                Next
                For i As Integer = 0 To mFelder.Count - 1
                    If mFelder(i).Neu AndAlso mFelder(i).Eltern < 0 Then st.AddAnnotation(NeuesPdfFeld(st, i), mFelder(i).Seite)
                Next
                If bKopie Then
                    For Each a As Anhang In mAnhaenge
                        st.AddFileAttachment(a.Beschreibung, PdfReader.GetStreamBytes(a.Strom), a.Datei, a.Datei)
                    Next
                End If
                If mFlachForm Then ' values without an appearance (NeedAppearances) get one, else flattening drops them
                    For Each n As String In af.Fields.Where(Function(kv) kv.Value.Widgets.Any(Function(w) w.Get(PdfName.Ap) Is Nothing)).Select(Function(kv) kv.Key).ToList()
                        af.RegenerateField(n)
                    Next
                End If
                st.FormFlattening = mFlachForm
                Dim info As New System.util.NullValueDictionary(Of String, String)
                For Each kv In mInfo
                    info(kv.Key) = kv.Value
                Next
                st.MoreInfo = info
                st.Close()
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>The pages in order as one PDF: the imported file itself when the document is all
        ''' of it, else a copy of the pages (bKopie = True; embedded files are then added again).</summary>
        Private Function Seitenfolge(ByRef bKopie As Boolean) As Byte()
            Dim q As Byte() = mSeiten(0).Quelle
            If q IsNot Nothing AndAlso mSeiten.Count = mSeiten(0).QuellSeiten Then
                Dim bGanz As Boolean = True
                For i As Integer = 0 To mSeiten.Count - 1
                    If mSeiten(i).Quelle IsNot q OrElse mSeiten(i).QuellSeite <> i + 1 Then bGanz = False
                Next
                If bGanz Then Return q
            End If
            bKopie = True
            Using ms As New MemoryStream
                Dim cf As New PdfCopyFields(ms)
                Dim i As Integer = 0
                While i < mSeiten.Count
                    Dim nrn As New List(Of Integer)
                    Dim j As Integer = i
                    Do While j < mSeiten.Count AndAlso mSeiten(j).Quelle Is mSeiten(i).Quelle
                        nrn.Add(If(mSeiten(j).Quelle Is Nothing, j - i + 1, mSeiten(j).QuellSeite))
                        j += 1
                    Loop
                    cf.AddDocument(Leser(If(mSeiten(i).Quelle, LeereSeiten(j - i))), nrn)
                    i = j
                End While
                cf.Close()
                Return ms.ToArray()
            End Using
        End Function

        Private Shared Function LeereSeiten(ByVal n As Integer) As Byte()
            Using ms As New MemoryStream
                Dim doc As New Document(PageSize.A4)
                Dim w As PdfWriter = PdfWriter.GetInstance(doc, ms)
                doc.Open()
                For i As Integer = 1 To n
                    w.PageEmpty = False
                    doc.NewPage()
                Next
                doc.Close()
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Draws an imported page: at (X,Y) scaled to B x H, or at its own size at the origin
        ''' (bPos False: B and H are scale factors).</summary>
        Private Shared Sub Zeichnen(ByVal cb As PdfContentByte, ByVal st As PdfStamper, ByVal quellen As Dictionary(Of Byte(), PdfReader), ByVal v As Vorlage, ByVal box As Rectangle, ByVal bPos As Boolean)
            If Not quellen.ContainsKey(v.Quelle) Then quellen(v.Quelle) = Leser(v.Quelle)
            Dim seite As PdfImportedPage = st.GetImportedPage(quellen(v.Quelle), v.SeiteNr)
            If Not bPos Then
                cb.AddTemplate(seite, CSng(v.B), 0, 0, CSng(v.H), box.Left, box.Bottom)
            ElseIf v.B <= 0 OrElse v.H <= 0 Then
                cb.AddTemplate(seite, box.Left, box.Bottom)
            Else
                Dim r As Rectangle = Rechteck(box, v.X, v.Y, v.B, v.H, v.ObenUnten)
                cb.AddTemplate(seite, r.Width / seite.Width, 0, 0, r.Height / seite.Height, r.Left, r.Bottom)
            End If
        End Sub

        Private Shared Function Rechteck(ByVal box As Rectangle, ByVal x As Double, ByVal y As Double, ByVal b As Double, ByVal h As Double, ByVal bObenUnten As Boolean) As Rectangle
            Dim lly As Double = If(bObenUnten, box.Top - y - h, box.Bottom + y)
            Return New Rectangle(CSng(box.Left + x), CSng(lly), CSng(box.Left + x + b), CSng(lly + h))
        End Function

        ''' <summary>DynaPDF colours have the layout of RGB(): red in the low byte. Negative (system) colours give black.</summary>
        Private Shared Function Farbe(ByVal c As Integer) As BaseColor
            If c < 0 Then Return BaseColor.Black
            Return New BaseColor(c And &HFF, (c >> 8) And &HFF, (c >> 16) And &HFF)
        End Function

        ''' <summary>The iText field for field i created here (a radio group with its further buttons).</summary>
        Private Function NeuesPdfFeld(ByVal st As PdfStamper, ByVal i As Integer) As PdfFormField
            Dim f As Feld = mFelder(i)
            Dim box As Rectangle = st.Reader.GetPageSize(f.Seite)
            Dim ff As PdfFormField
            Select Case f.Typ
                Case FeldTyp.CheckBox, FeldTyp.Radio
                    Dim rc As RadioCheckField = Knopf(st, f, f.Name)
                    If f.Typ = FeldTyp.CheckBox Then
                        ff = rc.CheckField
                    Else
                        ff = rc.GetRadioGroup(True, False)
                        For Each k As Feld In mFelder.Where(Function(x, j) j = i OrElse x.Eltern = i)
                            ff.AddKid(Knopf(st, k, Nothing).RadioField)
                        Next
                        ff.Put(PdfName.V, New PdfName(If(f.Wert = "", "Off", f.Wert)))
                    End If
                    If f.VorgabeEin.HasValue Then ff.Put(PdfName.Dv, New PdfName(If(f.VorgabeEin.Value, f.ExpWert, "Off")))
                Case Else
                    Dim tf As New TextField(st.Writer, Rechteck(box, f.X, f.Y, f.B, f.H, f.ObenUnten), f.Name)
                    Gestalten(tf, f)
                    tf.Alignment = f.Ausrichtung
                    tf.Options = f.Flags
                    If f.Typ = FeldTyp.Text Then
                        tf.Text = f.Wert
                        tf.MaxCharacterLength = f.MaxLen
                        ff = tf.GetTextField()
                    Else
                        tf.Choices = f.Werte.Select(Function(e) e(1)).ToArray()
                        tf.ChoiceExports = f.Werte.Select(Function(e) e(0)).ToArray()
                        tf.ChoiceSelection = f.Auswahl
                        ff = If(f.Typ = FeldTyp.ComboBox, tf.GetComboField(), tf.GetListField())
                    End If
                    If f.Vorgabe <> "" Then ff.Put(PdfName.Dv, New PdfString(f.Vorgabe, PdfObject.TEXT_UNICODE)) Else ff.Remove(PdfName.Dv)
            End Select
            Return ff
        End Function

        Private Function Knopf(ByVal st As PdfStamper, ByVal f As Feld, ByVal sName As String) As RadioCheckField
            Dim rc As New RadioCheckField(st.Writer, Rechteck(st.Reader.GetPageSize(f.Seite), f.X, f.Y, f.B, f.H, f.ObenUnten), sName, f.ExpWert)
            Gestalten(rc, f)
            rc.FontSize = 0 ' the check character fits the box
            rc.CheckType = If(f.Zeichen = TCheckBoxChar.ccCircle, RadioCheckField.TYPE_CIRCLE, RadioCheckField.TYPE_CHECK)
            rc.Checked = f.Ein
            Return rc
        End Function

        Private Shared Sub Gestalten(ByVal bf As BaseField, ByVal f As Feld)
            bf.Font = f.Schrift
            bf.FontSize = f.Groesse
            bf.TextColor = Farbe(f.Textfarbe)
            bf.BorderColor = Farbe(f.Randfarbe)
            bf.BorderWidth = f.Randbreite
            If f.Hintergrund >= 0 Then bf.BackgroundColor = Farbe(f.Hintergrund)
        End Sub

        ''' <summary>Draws the normal appearance of each markup annotation onto its page and removes
        ''' it with its popup.</summary>
        Private Shared Sub MarkupFlach(ByVal st As PdfStamper)
            Dim markup As String() = {"Text", "FreeText", "Line", "Square", "Circle", "Polygon", "PolyLine", "Highlight", "Underline", "Squiggly", "StrikeOut", "Stamp", "Caret", "Ink", "FileAttachment", "Sound", "Redact"}
            Dim istMarkup = Function(a As PdfDictionary) a IsNot Nothing AndAlso a.GetAsName(PdfName.Subtype) IsNot Nothing AndAlso markup.Contains(PdfName.DecodeName(a.GetAsName(PdfName.Subtype).ToString()))
            Dim n As Integer = 0
            For p As Integer = 1 To st.Reader.NumberOfPages
                Dim seite As PdfDictionary = st.Reader.GetPageN(p)
                Dim annots As PdfArray = TryCast(PdfReader.GetPdfObject(seite.Get(PdfName.Annots)), PdfArray)
                If annots Is Nothing Then Continue For
                Dim bleiben As New PdfArray
                Dim sInhalt As New System.Text.StringBuilder
                For Each o As PdfObject In annots.ArrayList
                    Dim a As PdfDictionary = TryCast(PdfReader.GetPdfObject(o), PdfDictionary)
                    If istMarkup(a) Then
                        Dim ap As PdfDictionary = a.GetAsDict(PdfName.Ap)
                        Dim nObj As PdfObject = If(ap Is Nothing, Nothing, ap.Get(PdfName.N))
                        Dim zustaende As PdfDictionary = TryCast(PdfReader.GetPdfObject(nObj), PdfDictionary)
                        If zustaende IsNot Nothing AndAlso Not TypeOf zustaende Is PdfStream Then
                            nObj = If(a.GetAsName(PdfName.As) Is Nothing, Nothing, zustaende.Get(a.GetAsName(PdfName.As)))
                        End If
                        Dim nRef As PdfIndirectReference = TryCast(nObj, PdfIndirectReference)
                        Dim strom As PdfStream = TryCast(PdfReader.GetPdfObject(nRef), PdfStream)
                        Dim flags As PdfNumber = a.GetAsNumber(PdfName.F)
                        If strom IsNot Nothing AndAlso (flags Is Nothing OrElse (flags.IntValue And 2) = 0) Then
                            n += 1
                            Dim sName As String = "FlAnnot" & n
                            Dim res As PdfDictionary = TryCast(PdfReader.GetPdfObject(seite.Get(PdfName.Resources)), PdfDictionary)
                            If res Is Nothing Then res = New PdfDictionary : seite.Put(PdfName.Resources, res)
                            Dim xo As PdfDictionary = TryCast(PdfReader.GetPdfObject(res.Get(PdfName.Xobject)), PdfDictionary)
                            If xo Is Nothing Then xo = New PdfDictionary : res.Put(PdfName.Xobject, xo)
                            xo.Put(New PdfName(sName), nRef)
                            strom.Put(PdfName.Subtype, PdfName.Form)
                            ' map the appearance's box (BBox through Matrix) onto the annotation's Rect
                            Dim r As Rectangle = PdfReader.GetNormalizedRectangle(a.GetAsArray(PdfName.Rect))
                            Dim bb As Rectangle = PdfReader.GetNormalizedRectangle(strom.GetAsArray(PdfName.Bbox))
                            Dim m As Single() = {1, 0, 0, 1, 0, 0}
                            Dim ma As PdfArray = strom.GetAsArray(PdfName.Matrix)
                            If ma IsNot Nothing AndAlso ma.Size = 6 Then m = ma.ArrayList.Select(Function(x) CType(PdfReader.GetPdfObject(x), PdfNumber).FloatValue).ToArray()
                            Dim xs As Single() = {bb.Left, bb.Right, bb.Left, bb.Right}, ys As Single() = {bb.Bottom, bb.Bottom, bb.Top, bb.Top}
                            Dim tx As Single() = Enumerable.Range(0, 4).Select(Function(k) m(0) * xs(k) + m(2) * ys(k) + m(4)).ToArray()
                            Dim ty As Single() = Enumerable.Range(0, 4).Select(Function(k) m(1) * xs(k) + m(3) * ys(k) + m(5)).ToArray()
                            Dim sx As Single = If(tx.Max() > tx.Min(), r.Width / (tx.Max() - tx.Min()), 1)
                            Dim sy As Single = If(ty.Max() > ty.Min(), r.Height / (ty.Max() - ty.Min()), 1)
                            sInhalt.AppendFormat(CultureInfo.InvariantCulture, "q {0} 0 0 {1} {2} {3} cm /{4} Do Q" & vbLf, sx, sy, r.Left - tx.Min() * sx, r.Bottom - ty.Min() * sy, sName)
                        End If
                    ElseIf a Is Nothing OrElse Not (PdfName.Popup.Equals(a.GetAsName(PdfName.Subtype)) AndAlso istMarkup(TryCast(PdfReader.GetPdfObject(a.Get(New PdfName("Parent"))), PdfDictionary))) Then
                        bleiben.Add(o)
                    End If
                Next
                If sInhalt.Length > 0 Then st.GetOverContent(p).SetLiteral(sInhalt.ToString())
                seite.Put(PdfName.Annots, bleiben)
            Next
        End Sub

    End Class

End Namespace
