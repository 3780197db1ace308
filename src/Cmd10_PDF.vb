' Creates, fills, merges, flattens, optimizes, prints and unpacks PDF files, mostly through
' DynaPDF's CPDF class, and reports each outcome in an ixneLiaResult. FrmAddFlds copies a template
' PDF and hands each stored control, page by page, to a builder chosen by ControlType; text boxes
' get '<Controlsource>' as their default value. The FrmFillFlds routines, or FrmAddFlds_FillFlds
' inside FrmAddFlds, later scan all fields for such '<...>' values. A resolver for order,
' customer/object or project data then writes the matching text. Library errors reach PDFError,
' which throws into the calling method's Catch block, and Option Compare Text makes placeholder
' and type matching case-insensitive.
Option Compare Text
Imports System.Runtime.InteropServices
Imports DynaPDF


''' <summary>
''' Has no instance fields, so calls share no state. Document work happens on a CPDF that a method
''' either creates through newPDF or receives from its caller.
''' </summary>
Public Class Cmd10_PDF
    '----------------------------------------------------------------
    ' 16.05.2005 Optimierungsfunktion
    '----------------------------------------------------------------
    ' 08.08.2007 Funktionen integriert:
    '            PDF_AddHintergrund()
    '            PDF_Merge()
    '            PDF_FrmFlatten()
    '----------------------------------------------------------------

    Private Const acTextbox = 109
    ''' <summary>
    ''' These ControlType codes are the Select Case labels in FrmAddFlds; the other control codes
    ''' handled there are written as bare numbers in the Case lines.
    ''' </summary>
    Private Const acComboBox = 111
    Private Const acOptionButton = 105
    Private Const acCheckBox = 106


    Public Sub New()
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies every page of sFilePDFIn into a new document for sFilePDFOut. When form iFrmID is
    ''' found, it walks that form's page records in Page order and adds their stored controls to the
    ''' matching PDF page. It then optionally fills placeholders from an order record, writes the
    ''' file and optionally opens it. isOK is set once the output file opens; exceptions end up in
    ''' ErrorMsg.
    ''' </summary>
    Public Function FrmAddFlds(ByVal sFilePDFIn As String, ByVal iFrmID As Integer, ByVal sFilePDFOut As String, ByVal sBelegart As String, ByVal iBelegNr As Integer, ByVal bOpen As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oFrm As New Tab_Frm(iFrmID)
            Dim PageCount As Integer = 0

            ' PDFError is handed to newPDF as the error callback. Because it throws, a library
            ' error in any call below jumps straight to this method's Catch block.
            Dim pdf As CPDF = newPDF(AddressOf PDFError)
            Call pdf.CreateNewPDF(sFilePDFOut)
            ' The input is imported as pages, so EditPage in the loop below reopens pages that
            ' already exist instead of appending new ones.
            Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
            Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
            Call pdf.OpenImportFile(sFilePDFIn, TPwdType.ptOpen, "")
            ' Imports the input starting at output page 1, which makes page n of the template page
            ' n of the result.
            Dim iPage As Integer = pdf.ImportPDFFile(1, 1.0, 1.0)
            ' Top-down coordinates put the origin at the upper left, matching the Top and Left
            ' offsets that every field builder adds to the form margins.
            Call pdf.SetPageCoords(TPageCoord.pcTopDown)
            ' When the form record is not found, no controls are added, but the imported pages are
            ' still written out and placeholder filling still runs.
            If oFrm.NoMatch = False Then
                'Alle Seiten in Tab_PageList ermitteln
                Dim oPageList As New Tab_FrmPageList("FrmID = " & iFrmID, "Page")
                ' PageCount counts page records, not their Page numbers: the first record in Page
                ' order edits PDF page 1, the second page 2, and so on. Page values 1 and 3
                ' therefore still land on PDF pages 1 and 2.
                For Each oPage As Tab_FrmPage In oPageList.Items
                    PageCount += 1
                    Call pdf.EditPage(PageCount)
                    Dim mySort As String = "[Top], [Left]"
                    ' Brackets quote the Top and Left columns unless dbBriefe reports MySQL, which
                    ' needs backticks. Sorting by Top, then Left, delivers the fields top to
                    ' bottom and left to right within a row.
                    If dbBriefe.IsMySQL = True Then mySort = "`Top`, `Left`"
                    Dim oFldList As New Tab_FrmFldList("PageID = " & oPage.ID, mySort)
                    ' The option-button grouping state is reset for every page. iLasGrp holds the
                    ' Grp of the last option button seen, and iLasRadioButtion holds the radio
                    ' parent handle that later buttons of that group attach to.
                    Dim iLasGrp As Integer = 0
                    Dim iLasRadioButtion As Integer = 0


                    For Each oFld As Tab_FrmFld In oFldList.Items
                        ' Each recognised control type goes to one builder. Codes 107, 108 and 110
                        ' are matched but add nothing, and any other code falls through the Select
                        ' without effect.
                        Select Case oFld.ControlType

                            Case 200
                                ' Type 200 goes to FrmAddFlds_Unterschrift, which names its field
                                ' from role and geometry rather than from the stored field name.
                                Call FrmAddFlds_Unterschrift(pdf, oFrm, oPage, oFld)

                            Case acTextbox
                                Call FrmAddFlds_TextBox(pdf, oFrm, oPage, oFld)

                            Case acComboBox
                                Call FrmAddFlds_ComboBox(pdf, oFrm, oPage, oFld)

                            Case acCheckBox
                                Call FrmAddFlds_CheckBox(pdf, oFrm, oPage, oFld)

                            Case acOptionButton
                                ' A change of Grp starts a new radio parent, so grouping depends
                                ' on consecutive order under the Top/Left sort. With Grp values 1,
                                ' 1, 2, 1 in that order, the fourth button opens a new parent
                                ' instead of joining the first two. Because iLasGrp starts at 0, a
                                ' first button with Grp 0 goes down the Else branch with parent
                                ' handle 0.
                                If oFld.Grp <> iLasGrp Then
                                    iLasGrp = oFld.Grp
                                    iLasRadioButtion = FrmAddFlds_Option(pdf, oFrm, oPage, oFld, iLasGrp, True, iLasRadioButtion)
                                Else
                                    iLasRadioButtion = FrmAddFlds_Option(pdf, oFrm, oPage, oFld, iLasGrp, False, iLasRadioButtion)
                                End If

                            Case 107
                                'Objekte des Betriebsmittels werden bei der Erstellung des Betriebsmittels angelegt

                            Case 108
                                'keine Interaktion mehr vorgesehen

                            Case 110


                        End Select
                    Next
                    oFldList = New Tab_FrmFldList("PageID = " & oPage.ID & " and Controltype = " & acOptionButton, "Controltype, Grp")

                    ' Pairs with EditPage above and closes this page before the next page record
                    ' opens another one.
                    Call pdf.EndPage()
                Next
            End If

            ' Placeholders are filled only when c_len reports a non-empty Belegart and the number
            ' is not zero. The fill works on the document still open in memory, so the values are
            ' set before anything is written.
            If c_len(sBelegart) > 0 And iBelegNr <> 0 Then
                Call FrmAddFlds_FillFlds(sBelegart, iBelegNr, pdf)
            End If


            If pdf.HaveOpenDoc Then
                ' isOK is set as soon as OpenOutputFile succeeds. CloseFile's result then only
                ' decides whether the file is launched.
                If pdf.OpenOutputFile(sFilePDFOut) Then
                    RetVal.isOK = True

                    If pdf.CloseFile Then
                        If bOpen Then
                            ' Starting a Process on the PDF path opens it with whatever program
                            ' the shell associates with that file type.
                            Dim prc As New Process
                            prc.StartInfo.FileName = sFilePDFOut
                            prc.Start()
                        End If
                    End If
                End If


            End If

        Catch ex As Exception
            ' The message is logged and a read from the console follows; only then is the text,
            ' prefixed with the method name, stored in ErrorMsg. The same handling is repeated in
            ' most methods of this class.
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_FrmAddFlds():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Funktion Füllt die Werte von Formularfeldern in einer PDF-Datei
    ''' </summary>
    ''' <param name="sBelegart">str Belegart oder "kdn"</param>
    ''' <param name="iBelegNr">int vorhandene Nr des Beleges oder der KDNNR</param>
    ''' <param name="sFilePDFIn">str Vorlagedatei mit Formularfeldern</param>
    ''' <param name="sFilePDFOut">str Pfad der Zieldatei</param>
    ''' <param name="bOpen">boon Datei nach dem Export Öffnen (True) oder nicht (False)</param>
    ''' <returns></returns>
    Public Function FrmFillFlds(ByVal sBelegart As String, ByVal iBelegNr As Integer, ByVal sFilePDFIn As String, ByVal sFilePDFOut As String, ByVal bOpen As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            ' Routes by sBelegart, case-insensitively because of Option Compare Text, so 'KDN'
            ' also takes the customer path. Any other value, including an empty string, is treated
            ' as an order type and passed on unchanged.
            Select Case sBelegart
                Case "kdn"
                    ' For 'kdn' the number is a customer number and the object ID is 0. For
                    ' 'kdnobj' it is an object ID and the customer number is 0, which makes
                    ' FrmFillFlds_FromKdnAndObj find the customer through the object.
                    RetVal = FrmFillFlds_FromKdnAndObj(iBelegNr, 0, sFilePDFIn, sFilePDFOut, bOpen)
                Case "kdnobj"
                    RetVal = FrmFillFlds_FromKdnAndObj(0, iBelegNr, sFilePDFIn, sFilePDFOut, bOpen)
                Case "Projekt"
                    RetVal = FrmFillFlds_FromProjekt(iBelegNr, sFilePDFIn, sFilePDFOut, bOpen)
                Case Else
                    RetVal = FrmFillFlds_FromAuftrag(sBelegart, iBelegNr, sFilePDFIn, sFilePDFOut, bOpen)
            End Select

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "FrmFillFlds():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function



    ''' <summary>
    ''' Reads the order of type sBelegart with number iBelegNr and copies sFilePDFIn into a new
    ''' file. It fills every field whose default or export value is a placeholder, then writes the
    ''' file and optionally opens it. If no order is found, nothing is written and the result stays
    ''' not OK with an empty ErrorMsg.
    ''' </summary>
    Public Function FrmFillFlds_FromAuftrag(sBelegart As String, iBelegNr As Integer, sFilePDFIn As String, sFilePDFOut As String, bOpen As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oAuftrag As New Tab_Auftrag(sBelegart)
            ' The customer, object and project holders start out empty. They are passed to the
            ' resolver for every field, so one set serves all fields of the document.
            Dim oKdn As New Tab_Kdn
            Dim oObj As New Tab_KdnObj
            Dim oProjekt As New Tab_Projekt
            Dim PageCount As Integer = 0
            oAuftrag.Read(sBelegart, iBelegNr)
            If Not oAuftrag.NoMatch Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)
                Call pdf.CreateNewPDF(sFilePDFOut)
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
                Call pdf.OpenImportFile(sFilePDFIn, TPwdType.ptOpen, "")
                Dim iPage As Integer = pdf.ImportPDFFile(1, 1.0, 1.0)
                Call pdf.SetPageCoords(TPageCoord.pcTopDown)
                ' Fields are indexed from 0 to GetFieldCount - 1. With no fields the loop body
                ' never runs, and the copy is written without changes.
                Dim fcount As Integer = pdf.GetFieldCount()
                For i As Integer = 0 To fcount - 1
                    Dim fld As TPDFFieldEx
                    With fld
                        If pdf.GetFieldEx(i, fld) Then
                            ' Like '<*>' accepts any text that starts with '<' and ends with '>',
                            ' so '<Name1>' is resolved while 'Name1' is left alone. The default
                            ' value is tried first, then the export value.
                            If .DefValue Like "<*>" Then FrmFillFlds_UFld_FromAuftrag(oAuftrag, oKdn, oObj, oProjekt, pdf, fld, .DefValue)
                            If .ExpValue Like "<*>" Then FrmFillFlds_UFld_FromAuftrag(oAuftrag, oKdn, oObj, oProjekt, pdf, fld, .ExpValue)
                        End If
                    End With
                Next

                If pdf.HaveOpenDoc Then
                    If pdf.OpenOutputFile(sFilePDFOut) Then
                        If pdf.CloseFile() Then
                            ' Unlike FrmAddFlds, isOK here waits for CloseFile to succeed, so a
                            ' failed write leaves the result not OK.
                            RetVal.isOK = True
                            If bOpen Then
                                Dim prc As New Process
                                prc.StartInfo.FileName = sFilePDFOut
                                prc.Start()
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "FrmFillFlds():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Loads the customer, either directly or through an object, then copies sFilePDFIn and fills
    ''' its placeholders from customer and object data alone. Writing and opening work as in
    ''' FrmFillFlds_FromAuftrag.
    ''' </summary>
    Public Function FrmFillFlds_FromKdnAndObj(iKdnNr As Integer, iObjID As Integer, sFilePDFIn As String, sFilePDFOut As String, bOpen As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oKdn As New Tab_Kdn
            Dim oObj As New Tab_KdnObj

            ' With no customer number, the object is read first and its KundenNr supplies the
            ' customer, so a 'kdnobj' call fills both customer and object placeholders. On the
            ' 'kdn' path oObj is never read, so object placeholders get whatever a newly
            ' constructed Tab_KdnObj holds.
            If iKdnNr = 0 Then
                oObj.Read(iObjID)
                iKdnNr = oObj.KundenNr
            End If
            oKdn.Read(iKdnNr)

            Dim PageCount As Integer = 0

            ' Only the customer lookup controls whether a file is produced; an object that cannot
            ' be found does not stop the output on its own.
            If Not oKdn.NoMatch Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)
                Call pdf.CreateNewPDF(sFilePDFOut)
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
                Call pdf.OpenImportFile(sFilePDFIn, TPwdType.ptOpen, "")
                Dim iPage As Integer = pdf.ImportPDFFile(1, 1.0, 1.0)
                Call pdf.SetPageCoords(TPageCoord.pcTopDown)
                Dim fcount As Integer = pdf.GetFieldCount()
                For i As Integer = 0 To fcount - 1
                    Dim fld As TPDFFieldEx
                    With fld
                        If pdf.GetFieldEx(i, fld) Then
                            If .DefValue Like "<*>" Then FrmFillFlds_UFld_FromKdnAndObj(oKdn, oObj, pdf, fld, .DefValue)
                            If .ExpValue Like "<*>" Then FrmFillFlds_UFld_FromKdnAndObj(oKdn, oObj, pdf, fld, .ExpValue)
                        End If
                    End With
                Next

                If pdf.HaveOpenDoc Then
                    If pdf.OpenOutputFile(sFilePDFOut) Then
                        If pdf.CloseFile() Then
                            RetVal.isOK = True
                            If bOpen Then
                                Dim prc As New Process
                                prc.StartInfo.FileName = sFilePDFOut
                                prc.Start()
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "FrmFillFlds():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Loads the project through the Tab_Projekt constructor and fills the placeholders of a copy
    ''' of sFilePDFIn from it. Writing and opening follow the same steps as the other fill routines.
    ''' </summary>
    Public Function FrmFillFlds_FromProjekt(iProjektID As Integer, sFilePDFIn As String, sFilePDFOut As String, bOpen As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oKdn As New Tab_Kdn
            Dim oObj As New Tab_KdnObj
            ' The customer and object holders are passed on unread. The project resolver hands
            ' them to Open_IfNothing, with the project's KundenNr or ObjID, for the telephone,
            ' note, e-mail and remarks placeholders.
            Dim oProjekt As New Tab_Projekt(iProjektID)

            Dim PageCount As Integer = 0

            If Not oProjekt.NoMatch Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)
                Call pdf.CreateNewPDF(sFilePDFOut)
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
                Call pdf.OpenImportFile(sFilePDFIn, TPwdType.ptOpen, "")
                Dim iPage As Integer = pdf.ImportPDFFile(1, 1.0, 1.0)
                Call pdf.SetPageCoords(TPageCoord.pcTopDown)
                Dim fcount As Integer = pdf.GetFieldCount()
                For i As Integer = 0 To fcount - 1
                    Dim fld As TPDFFieldEx
                    With fld
                        If pdf.GetFieldEx(i, fld) Then
                            If .DefValue Like "<*>" Then FrmFillFlds_UFld_FromProjekt(oKdn, oObj, oProjekt, pdf, fld, .DefValue)
                            If .ExpValue Like "<*>" Then FrmFillFlds_UFld_FromProjekt(oKdn, oObj, oProjekt, pdf, fld, .ExpValue)
                        End If
                    End With
                Next

                If pdf.HaveOpenDoc Then
                    If pdf.OpenOutputFile(sFilePDFOut) Then
                        If pdf.CloseFile() Then
                            RetVal.isOK = True
                            If bOpen Then
                                Dim prc As New Process
                                prc.StartInfo.FileName = sFilePDFOut
                                prc.Start()
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "FrmFillFlds():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Fills placeholders in a document that the caller still has open, so it neither imports nor
    ''' saves. Unlike the standalone fill routines, its second source is MapName, not ExpValue.
    ''' </summary>
    Private Function FrmAddFlds_FillFlds(sBelegart As String, iBelegNr As Integer, pdf As CPDF) As ixneLiaResult
        Dim RetVal As New ixneLiaResult

        Try
            Dim oAuftrag As New Tab_Auftrag(sBelegart)
            Dim oKdn As New Tab_Kdn
            Dim oObj As New Tab_KdnObj
            Dim oProjekt As New Tab_Projekt
            oAuftrag.Read(sBelegart, iBelegNr)
            If Not oAuftrag.NoMatch Then
                Dim fcount As Integer = pdf.GetFieldCount()
                For i As Integer = 0 To fcount - 1
                    Dim fld As TPDFFieldEx
                    With fld
                        If pdf.GetFieldEx(i, fld) Then
                            If .DefValue Like "<*>" Then FrmFillFlds_UFld_FromAuftrag(oAuftrag, oKdn, oObj, oProjekt, pdf, fld, .DefValue)
                            ' Text boxes made by FrmAddFlds_TextBox carry their '<Controlsource>'
                            ' placeholder as default value, which the DefValue test above picks
                            ' up. MapName is checked as a further source.
                            If .MapName Like "<*>" Then FrmFillFlds_UFld_FromAuftrag(oAuftrag, oKdn, oObj, oProjekt, pdf, fld, .MapName)
                        End If
                    End With
                Next
            End If

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_FrmAddFlds_U():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Maps one placeholder to a value from the order record, or from the customer and object
    ''' records for data the order does not carry, and writes it with SetTextFieldValueEx. Returns
    ''' False only when an exception was caught.
    ''' </summary>
    Private Function FrmFillFlds_UFld_FromAuftrag(auftrag As Tab_Auftrag, kdn As Tab_Kdn, kdnObj As Tab_KdnObj, projekt As Tab_Projekt, PDF As CPDF, fld As TPDFFieldEx, sDefaultOrExp As String) As Boolean
        Dim RetVal As Boolean = False
        Try
            With fld
                ' A field whose Value already holds text is left as it is; only empty fields are
                ' resolved.
                If c_len(fld.Value) = 0 Then
                    ' Under Option Compare Text these Case labels match regardless of case, so
                    ' '<name1>' resolves like '<Name1>'. A placeholder without a Case leaves Value
                    ' empty.
                    Select Case sDefaultOrExp
                        Case "<Anrede>" : .Value = auftrag.Anrede
                        Case "<Ansprechpartner>" : .Value = auftrag.Ansprechpartner
                        Case "<AuftragErteiltdurch>" : .Value = auftrag.AuftragErteiltdurch
                        Case "<Belegart>" : .Value = auftrag.TableName
                        Case "<Datum>" : .Value = auftrag.Datum
                        Case "<Kategorie>" : .Value = auftrag.Kategorie
                        ' CR LF pairs in the address become single LF characters, so 'Street' CR
                        ' LF 'City' goes into the field as 'Street' LF 'City'.
                        Case "<Kundenadresse>" : .Value = Replace(auftrag.KundenAdresse, vbNewLine, vbLf)
                        Case "<KundenNr>" : .Value = auftrag.KundenNr
                        Case "<Matchcode>" : .Value = auftrag.Matchcode
                        Case "<MitarbNr>" : .Value = auftrag.MitarbNr
                        Case "<MontageStelle>" : .Value = auftrag.MontageStelle
                        Case "<Nachtext>" : .Value = auftrag.Nachtext
                        Case "<Name1>" : .Value = auftrag.Name1
                        Case "<Name2>" : .Value = auftrag.Name2
                        Case "<Name3>" : .Value = auftrag.Name3
                        Case "<Notiz>" : .Value = auftrag.Notiz
                        Case "<Nr>" : .Value = auftrag.Nr
                        Case "<ObjAnsprechpartner>" : .Value = auftrag.ObjAnsprechpartner
                        Case "<Objekt>" : .Value = auftrag.Objekt
                        Case "<Objektadresse>" : .Value = Replace(auftrag.ObjektAdresse, vbNewLine, vbLf)
                        Case "<ObjMatchcode>" : .Value = auftrag.ObjMatchcode
                        Case "<ObjName1>" : .Value = auftrag.ObjName1
                        Case "<ObjName2>" : .Value = auftrag.ObjName2
                        Case "<ObjName3>" : .Value = auftrag.ObjName3
                        Case "<ObjSOrt>" : .Value = auftrag.ObjSOrt
                        Case "<ObjSPLZ>" : .Value = auftrag.ObjSPLZ
                        Case "<ObjStrasse>" : .Value = auftrag.ObjStrasse
                        Case "<ObjTel1>" : .Value = auftrag.ObjTel1
                        Case "<ObjKdnAdresse>"
                            ' Len of the object address serves as a Boolean. A non-empty object
                            ' address picks the object's value, and an empty one falls back to the
                            ' customer value. The same test decides every <ObjKdn...> case below:
                            ' ObjektAdresse '' gives Len 0, so <ObjKdnName1> takes Name1.
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjektAdresse, vbNewLine, vbLf)
                            Else
                                .Value = Replace(auftrag.KundenAdresse, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnMatchcode>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjMatchcode, vbNewLine, vbLf)
                            Else
                                .Value = Replace(auftrag.Matchcode, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnName1>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjName1, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.Name1
                            End If
                        Case "<ObjKdnName2>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjName2, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.Name2
                            End If
                        Case "<ObjKdnName3>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjName3, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.Name3
                            End If
                        Case "<ObjKdnSOrt>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjSOrt, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.SOrt
                            End If
                        Case "<ObjKdnSPLZ>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjSPLZ, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.SPLZ
                            End If
                        Case "<ObjKdnStrasse>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjStrasse, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.Strasse
                            End If
                        Case "<ObjKdnTel1>"
                            If Len(auftrag.ObjektAdresse) Then
                                .Value = Replace(auftrag.ObjTel1, vbNewLine, vbLf)
                            Else
                                .Value = auftrag.Tel1
                            End If
                        Case "<Sachbearbeiter>" : .Value = auftrag.Sachbearbeiter
                        Case "<SOrt>" : .Value = auftrag.SOrt
                        Case "<SPLZ>" : .Value = auftrag.SPLZ
                        Case "<Strasse>" : .Value = auftrag.Strasse
                        Case "<Status>" : .Value = auftrag.StatusAbarbeitung
                        Case "<StatusU>" : .Value = auftrag.StatusAbarbeitungU
                        Case "<StatusDatumZeit>" : .Value = auftrag.StatusDatumZeit
                        ' <Suchbegriff> returns the same Matchcode as <Matchcode>.
                        Case "<Suchbegriff>" : .Value = auftrag.Matchcode
                        Case "<Tel1>" : .Value = auftrag.Tel1
                        Case "<TerminDatum>" : .Value = auftrag.PlanDatum
                        Case "<TerminZeit>" : .Value = auftrag.PlanZeit
                        Case "<Vortext>" : .Value = auftrag.Vortext
                        Case "<Vortext2>" : .Value = auftrag.Vortext2

                        ' These two placeholders look up related records by ID or number through
                        ' shared helpers instead of reading a field of the order itself.
                        Case "<Projekt>" : .Value = Tab_Projekt.GetBez(auftrag.ProjektID)      'Projekt(Bez)
                        Case "<Monteur>" : .Value = Tab_Mitarb.GetMatchcode(auftrag.MitarbNr)  'Mitarbeiter de zugewiesen ist bzw. zugewiesen werden soll

                        '--------------------------------------------------------------------------------
                        ' 19.06.2024 Bei Lieferschein Telefonnummer des Kunden und des Obkjektes ausgeben
                        '--------------------------------------------------------------------------------
                        Case "<Tel2>"
                            ' Customer data the order does not hold comes from kdn, which the
                            ' caller creates once per document and passes to every field.
                            ' Open_IfNothing receives it, together with the order's KundenNr,
                            ' before the value is read.
                            Tab_Kdn.Open_IfNothing(kdn, auftrag.KundenNr)
                            .Value = kdn.Tel2
                        Case "<Tel3>"
                            Tab_Kdn.Open_IfNothing(kdn, auftrag.KundenNr)
                            .Value = kdn.Tel3
                        Case "<KdnHinweis>"
                            Tab_Kdn.Open_IfNothing(kdn, auftrag.KundenNr)
                            .Value = kdn.Hinweis

                        Case "<EMail>"
                            Tab_Kdn.Open_IfNothing(kdn, auftrag.KundenNr)
                            ' <EMail> takes the customer's Tel4, and <ObjEMail> below takes the
                            ' object's ObjTel4.
                            .Value = kdn.Tel4

                        Case "<ObjEMail>"
                            ' Object values come from kdnObj after Open_IfNothing has been given
                            ' it together with the order's ObjID.
                            Tab_KdnObj.Open_IfNothing(kdnObj, auftrag.ObjID)
                            .Value = kdnObj.ObjTel4
                        Case "<ObjHinweis>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, auftrag.ObjID)
                            .Value = kdnObj.ObjHinweis
                        Case "<ObjTel2>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, auftrag.ObjID)
                            .Value = kdnObj.ObjTel2
                        Case "<ObjTel3>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, auftrag.ObjID)
                            .Value = kdnObj.ObjTel3
                        Case "<ObjBemerkungen>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, auftrag.ObjID)
                            .Value = kdnObj.ObjBemerkungen

                        '--------------------------------------
                        Case "<Heute>" : .Value = Format_Date(Date.Today)

                    End Select
                    ' Only a non-empty result is written, addressed by the field handle, so an
                    ' unmatched placeholder or an empty source value leaves the field unchanged.
                    If c_len(fld.Value) Then Call PDF.SetTextFieldValueEx(fld.Handle, .Value)
                End If
            End With
            RetVal = True
        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Follows the order resolver's scheme but reads the project, and &lt;Projekt&gt; takes the
    ''' project's own Bez. It has no cases for Belegart, Kategorie, Nr, MitarbNr, Monteur, texts,
    ''' notes, StatusU, status time or appointment fields, so those placeholders stay empty on
    ''' project forms.
    ''' </summary>
    Private Function FrmFillFlds_UFld_FromProjekt(kdn As Tab_Kdn, kdnObj As Tab_KdnObj, projekt As Tab_Projekt, PDF As CPDF, fld As TPDFFieldEx, sDefaultOrExp As String) As Boolean
        Dim RetVal As Boolean = False
        Try
            With fld
                If c_len(fld.Value) = 0 Then
                    Select Case sDefaultOrExp
                        Case "<Anrede>" : .Value = projekt.Anrede
                        Case "<Ansprechpartner>" : .Value = projekt.Ansprechpartner
                        Case "<Datum>" : .Value = projekt.Datum
                        Case "<Kundenadresse>" : .Value = Replace(projekt.KundenAdresse, vbNewLine, vbLf)
                        Case "<KundenNr>" : .Value = projekt.KundenNr
                        Case "<Matchcode>" : .Value = projekt.Matchcode
                        Case "<MontageStelle>" : .Value = projekt.MontageStelle
                        Case "<Name1>" : .Value = projekt.Name1
                        Case "<Name2>" : .Value = projekt.Name2
                        Case "<Name3>" : .Value = projekt.Name3
                        Case "<ObjAnsprechpartner>" : .Value = projekt.ObjAnsprechpartner
                        Case "<Objekt>" : .Value = projekt.Objekt
                        Case "<Objektadresse>" : .Value = Replace(projekt.ObjektAdresse, vbNewLine, vbLf)
                        Case "<ObjMatchcode>" : .Value = projekt.ObjMatchcode
                        Case "<ObjName1>" : .Value = projekt.ObjName1
                        Case "<ObjName2>" : .Value = projekt.ObjName2
                        Case "<ObjName3>" : .Value = projekt.ObjName3
                        Case "<ObjSOrt>" : .Value = projekt.ObjSOrt
                        Case "<ObjSPLZ>" : .Value = projekt.ObjSPLZ
                        Case "<ObjStrasse>" : .Value = projekt.ObjStrasse
                        Case "<ObjTel1>" : .Value = projekt.ObjTel1
                        Case "<ObjKdnAdresse>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjektAdresse, vbNewLine, vbLf)
                            Else
                                .Value = Replace(projekt.KundenAdresse, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnMatchcode>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjMatchcode, vbNewLine, vbLf)
                            Else
                                .Value = Replace(projekt.Matchcode, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnName1>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjName1, vbNewLine, vbLf)
                            Else
                                .Value = projekt.Name1
                            End If
                        Case "<ObjKdnName2>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjName2, vbNewLine, vbLf)
                            Else
                                .Value = projekt.Name2
                            End If
                        Case "<ObjKdnName3>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjName3, vbNewLine, vbLf)
                            Else
                                .Value = projekt.Name3
                            End If
                        Case "<ObjKdnSOrt>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjSOrt, vbNewLine, vbLf)
                            Else
                                .Value = projekt.SOrt
                            End If
                        Case "<ObjKdnSPLZ>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjSPLZ, vbNewLine, vbLf)
                            Else
                                .Value = projekt.SPLZ
                            End If
                        Case "<ObjKdnStrasse>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjStrasse, vbNewLine, vbLf)
                            Else
                                .Value = projekt.Strasse
                            End If
                        Case "<ObjKdnTel1>"
                            If Len(projekt.ObjektAdresse) Then
                                .Value = Replace(projekt.ObjTel1, vbNewLine, vbLf)
                            Else
                                .Value = projekt.Tel1
                            End If
                        Case "<Sachbearbeiter>" : .Value = projekt.Sachbearbeiter
                        Case "<SOrt>" : .Value = projekt.SOrt
                        Case "<SPLZ>" : .Value = projekt.SPLZ
                        Case "<Strasse>" : .Value = projekt.Strasse
                        ' <Status> reads the project's Status, where the order resolver reads
                        ' StatusAbarbeitung.
                        Case "<Status>" : .Value = projekt.Status
                        Case "<Suchbegriff>" : .Value = projekt.Matchcode
                        Case "<Tel1>" : .Value = projekt.Tel1

                        Case "<Projekt>" : .Value = projekt.Bez

                        Case "<Tel2>"
                            ' kdn and kdnObj arrive unread from FrmFillFlds_FromProjekt. The
                            ' project's KundenNr and ObjID are what Open_IfNothing receives here.
                            Tab_Kdn.Open_IfNothing(kdn, projekt.KundenNr)
                            .Value = kdn.Tel2
                        Case "<Tel3>"
                            Tab_Kdn.Open_IfNothing(kdn, projekt.KundenNr)
                            .Value = kdn.Tel3
                        Case "<KdnHinweis>"
                            Tab_Kdn.Open_IfNothing(kdn, projekt.KundenNr)
                            .Value = kdn.Hinweis


                        Case "<EMail>"
                            Tab_Kdn.Open_IfNothing(kdn, projekt.KundenNr)
                            .Value = kdn.Tel4

                        Case "<ObjEMail>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, projekt.ObjID)
                            .Value = kdnObj.ObjTel4
                        Case "<ObjHinweis>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, projekt.ObjID)
                            .Value = kdnObj.ObjHinweis
                        Case "<ObjTel2>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, projekt.ObjID)
                            .Value = kdnObj.ObjTel2
                        Case "<ObjTel3>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, projekt.ObjID)
                            .Value = kdnObj.ObjTel3
                        Case "<ObjBemerkungen>"
                            Tab_KdnObj.Open_IfNothing(kdnObj, projekt.ObjID)
                            .Value = kdnObj.ObjBemerkungen

                        Case "<Heute>" : .Value = Format_Date(Date.Today)

                    End Select
                    If c_len(fld.Value) Then Call PDF.SetTextFieldValueEx(fld.Handle, .Value)
                End If
            End With
            RetVal = True
        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Resolves placeholders only from the customer and object records the caller has already read,
    ''' with no further lookups. It has no date, status, order or project cases.
    ''' </summary>
    Private Function FrmFillFlds_UFld_FromKdnAndObj(kdn As Tab_Kdn, kdnObj As Tab_KdnObj, PDF As CPDF, fld As TPDFFieldEx, sDefaultOrExp As String) As Boolean
        Dim RetVal As Boolean = False
        Try
            With fld
                If c_len(fld.Value) = 0 Then
                    Select Case sDefaultOrExp
                        Case "<Anrede>" : .Value = kdn.Anrede
                        Case "<Ansprechpartner>" : .Value = kdn.Ansprechpartner
                        Case "<Kundenadresse>" : .Value = Replace(kdn.KundenAdresse, vbNewLine, vbLf)
                        ' <KundenNr> reads kdn.Nr here. <Sachbearbeiter> further down is filled
                        ' from the customer's Ansprechpartner.
                        Case "<KundenNr>" : .Value = kdn.Nr
                        Case "<Matchcode>" : .Value = kdn.Matchcode
                        Case "<Name1>" : .Value = kdn.Name1
                        Case "<Name2>" : .Value = kdn.Name2
                        Case "<Name3>" : .Value = kdn.Name3
                        Case "<ObjAnsprechpartner>" : .Value = kdnObj.ObjAnsprechpartner
                        Case "<Objekt>" : .Value = kdnObj.Objekt
                        Case "<Objektadresse>" : .Value = Replace(kdnObj.ObjektAdresse, vbNewLine, vbLf)
                        Case "<ObjMatchcode>" : .Value = kdnObj.ObjMatchcode
                        Case "<ObjName1>" : .Value = kdnObj.ObjName1
                        Case "<ObjName2>" : .Value = kdnObj.ObjName2
                        Case "<ObjName3>" : .Value = kdnObj.ObjName3
                        Case "<ObjSOrt>" : .Value = kdnObj.ObjSOrt
                        Case "<ObjSPLZ>" : .Value = kdnObj.ObjSPLZ
                        Case "<ObjStrasse>" : .Value = kdnObj.ObjStrasse
                        Case "<ObjTel1>" : .Value = kdnObj.ObjTel1
                        Case "<ObjKdnAdresse>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjektAdresse, vbNewLine, vbLf)
                            Else
                                .Value = Replace(kdn.KundenAdresse, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnMatchcode>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjMatchcode, vbNewLine, vbLf)
                            Else
                                .Value = Replace(kdn.Matchcode, vbNewLine, vbLf)
                            End If
                        Case "<ObjKdnName1>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjName1, vbNewLine, vbLf)
                            Else
                                .Value = kdn.Name1
                            End If
                        Case "<ObjKdnName2>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjName2, vbNewLine, vbLf)
                            Else
                                .Value = kdn.Name2
                            End If
                        Case "<ObjKdnName3>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjName3, vbNewLine, vbLf)
                            Else
                                .Value = kdn.Name3
                            End If
                        Case "<ObjKdnSOrt>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjSOrt, vbNewLine, vbLf)
                            Else
                                .Value = kdn.SOrt
                            End If
                        Case "<ObjKdnSPLZ>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjSPLZ, vbNewLine, vbLf)
                            Else
                                .Value = kdn.SPLZ
                            End If
                        Case "<ObjKdnStrasse>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjStrasse, vbNewLine, vbLf)
                            Else
                                .Value = kdn.Strasse
                            End If
                        Case "<ObjKdnTel1>"
                            If Len(kdnObj.ObjektAdresse) Then
                                .Value = Replace(kdnObj.ObjTel1, vbNewLine, vbLf)
                            Else
                                .Value = kdn.Tel1
                            End If
                        Case "<Sachbearbeiter>" : .Value = kdn.Ansprechpartner
                        Case "<SOrt>" : .Value = kdn.SOrt
                        Case "<SPLZ>" : .Value = kdn.SPLZ
                        Case "<Strasse>" : .Value = kdn.Strasse
                        Case "<Suchbegriff>" : .Value = kdn.Matchcode
                        Case "<Tel1>" : .Value = kdn.Tel1
                        ' Unlike the order and project resolvers, Tel2, Tel3, Hinweis and Tel4 are
                        ' read straight from kdn without Open_IfNothing.
                        Case "<Tel2>" : .Value = kdn.Tel2
                        Case "<Tel3>" : .Value = kdn.Tel3
                        Case "<KdnHinweis>" : .Value = kdn.Hinweis
                        Case "<EMail>" : .Value = kdn.Tel4

                        Case "<ObjEMail>" : .Value = kdnObj.ObjTel4
                        Case "<ObjHinweis>" : .Value = kdnObj.ObjHinweis
                        Case "<ObjTel2>" : .Value = kdnObj.ObjTel2
                        Case "<ObjTel3>" : .Value = kdnObj.ObjTel3
                        Case "<ObjBemerkungen>" : .Value = kdnObj.ObjBemerkungen

                        Case "<Heute>" : .Value = Format_Date(Date.Today)

                    End Select
                    If c_len(fld.Value) Then Call PDF.SetTextFieldValueEx(fld.Handle, .Value)
                End If
            End With
            RetVal = True
        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Adds one text field at the stored position, with white border and text, whose name encodes
    ''' its role, page and geometry. The stored FldName, font and default value play no part. The
    ''' returned result carries an ErrorMsg only after an exception.
    ''' </summary>
    Public Function FrmAddFlds_Unterschrift(pdf As CPDF, frm As Tab_Frm, page As Tab_FrmPage, fld As Tab_FrmFld) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim iFldID As Integer = 0
            Dim FontStyle As TFStyle = 0
            Dim FontLeft As Double = 0
            Dim FontTop As Double = 0
            Dim FontName As String = ""
            Dim sFieldName As String = ""
            ' White is packed with RGB from its components and used as border and text colour.
            ' Both settings stay active for fields created afterwards, so every builder sets its
            ' own colours before it creates a field.
            Dim FontColor As Integer = RGB(Color.White.R, Color.White.G, Color.White.B)

            With fld

                ' The position is the field offset plus the form margin, each passed through
                ' cm2Pt. Every builder uses this same sum, so changing a form margin moves all of
                ' its controls.
                FontLeft = cm2Pt(fld.Left) + cm2Pt(frm.PageLeftMargin)
                FontTop = cm2Pt(fld.Top) + cm2Pt(frm.PageTopMargin)

                Call pdf.SetFieldBorderColor(FontColor)
                Call pdf.SetFieldTextColor(FontColor)
                ' The field name carries page.Page minus 1, so page record 1 contributes 0.
                Dim iPage As Integer = page.Page - 1
                ' Controlsource 'Monteur' gives the prefix UM_, 'Kunde' gives UK_, and anything
                ' else gives Unterschrift_. Under Option Compare Text, 'kunde' also gives UK_.
                If .Controlsource = "Monteur" Then
                    sFieldName = "UM_"
                ElseIf .Controlsource = "Kunde" Then
                    sFieldName = "UK_"
                Else
                    sFieldName = "Unterschrift_"
                End If
                ' Controlsource 'Kunde' on page record 2 gives 'UK_1_', followed by runden(...,0)
                ' of left, top, width and height joined by underscores. Two such fields with the
                ' same spot, size and role on one page therefore get the same name.
                sFieldName &= iPage & "_" & runden(FontLeft, 0) & "_" & runden(FontTop, 0) & "_" & runden(cm2Pt(fld.Width), 0) & "_" & runden(cm2Pt(fld.Height), 0)
                ' Created as multi-line, with 1 as the length argument where text boxes pass 0.
                ' The font that follows is Arial at size 1 in code page 1252.
                iFldID = pdf.CreateTextField(sFieldName, -1, True, 1, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
                Call pdf.SetFieldFont(iFldID, "Arial", FontStyle, 1, 0, TCodepage.cp1252)

            End With

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "FrmAddFlds_Unterschrift():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Adds a text field named after FldName at its stored geometry, using the stored colours,
    ''' font, alignment and border width. DefaultValue becomes the field's value, and a non-empty
    ''' Controlsource becomes the default value '&lt;Controlsource&gt;' that the fill routines
    ''' recognise as a placeholder.
    ''' </summary>
    Public Function FrmAddFlds_TextBox(pdf As CPDF, frm As Tab_Frm, page As Tab_FrmPage, fld As Tab_FrmFld) As ixneLiaResult
        Dim RetVal As New ixneLiaResult

        Try
            Dim iFldID As Integer = 0
            Dim FontStyle As TFStyle = 0
            Dim FontLeft As Double = 0
            Dim FontTop As Double = 0
            Dim sFormatstring As String = ""
            Dim iJutify As TTextAlign
            With fld
                ' Controlsource 'Name1' gives '<Name1>', which the resolvers map to the record's
                ' Name1. Without a Controlsource the format string stays empty, and the field is
                ' never filled automatically.
                If Len(.Controlsource) Then sFormatstring = "<" & .Controlsource & ">"
                ' TextAlign 1, 2 and 3 become 0, 1 and 2. Any other value, including 0, leaves
                ' iJutify at its default 0.
                Select Case fld.TextAlign
                    Case 1 : iJutify = 0
                    Case 2 : iJutify = 1
                    Case 3 : iJutify = 2
                End Select
                ' Italic and bold are OR-ed into one style, so a field with both flags gets
                ' fsItalic Or fsBold, and one with neither keeps style 0.
                If .FontItalic Then FontStyle = FontStyle Or TFStyle.fsItalic
                If .FontBold Then FontStyle = FontStyle Or TFStyle.fsBold

                FontLeft = cm2Pt(fld.Left) + cm2Pt(frm.PageLeftMargin)
                FontTop = cm2Pt(fld.Top) + cm2Pt(frm.PageTopMargin)

                Call pdf.SetFieldBorderColor(.BorderColor)
                Call pdf.SetFieldTextColor(.ForeColor)

                iFldID = pdf.CreateTextField(.FldName, -1, .Multiline, 0, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
                Call pdf.SetTextFieldValue(iFldID, .DefaultValue, sFormatstring, iJutify)

                Call pdf.SetFieldFont(iFldID, .FontName, FontStyle, .FontSize, 0, TCodepage.cp1252)

                Call pdf.SetFieldBorderWidth(iFldID, .BorderWidth)

            End With

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_FrmAddFlds_TextBox():" & vbNewLine & ex.Message
        End Try

        Return RetVal
    End Function


    ''' <summary>
    ''' Builds a combo box whose entries come from RowSource split at ';', each used as both export
    ''' and display text, and selects the entry equal to DefaultValue. A default that is not in the
    ''' list is appended as an extra selected entry.
    ''' </summary>
    Private Function FrmAddFlds_ComboBox(pdf As CPDF, frm As Tab_Frm, page As Tab_FrmPage, fld As Tab_FrmFld) As ixneLiaResult
        Dim RetVal As New ixneLiaResult

        Try
            Dim iFldID As Integer = 0
            Dim FontStyle As TFStyle = 0
            Dim FontLeft As Double = 0
            Dim FontTop As Double = 0
            Dim iJutify As TTextAlign
            Dim sDefault As String = fld.DefaultValue


            With fld
                Select Case fld.TextAlign
                    Case 1 : iJutify = 0
                    Case 2 : iJutify = 1
                    Case 3 : iJutify = 2
                End Select
                If .FontItalic Then FontStyle = FontStyle Or TFStyle.fsItalic
                If .FontBold Then FontStyle = FontStyle Or TFStyle.fsBold

                FontLeft = cm2Pt(fld.Left) + cm2Pt(frm.PageLeftMargin)
                FontTop = cm2Pt(fld.Top) + cm2Pt(frm.PageTopMargin)

                Call pdf.SetFieldBorderColor(.BorderColor)
                Call pdf.SetFieldTextColor(.ForeColor)

                'Values / liste
                iFldID = pdf.CreateComboBox(.FldName, True, -1, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
                Dim werte() As String = Split(.RowSource, ";")
                Dim bIsDefault As Boolean
                For Each wert As String In werte
                    ' Empty entries become a single space, so RowSource 'A;;B' yields 'A', ' ' and
                    ' 'B', and an empty RowSource gives a single ' ' entry. After this replacement
                    ' no entry equals an empty default.
                    If wert = "" Then wert = " "
                    ' The comparison follows Option Compare Text, so default 'apple' selects entry
                    ' 'Apple'. Every entry equal to the default is added as selected.
                    If wert = sDefault Then
                        Call pdf.AddValToChoiceField(iFldID, wert, wert, True)
                        bIsDefault = True
                    Else
                        Call pdf.AddValToChoiceField(iFldID, wert, wert, False)
                    End If
                Next

                ' RowSource 'A;B' with default 'C' adds 'A' and 'B', then 'C' as selected. Default
                ' 'B' selects the existing entry and adds nothing more.
                If Len(sDefault) Then
                    If Not bIsDefault Then
                        Call pdf.AddValToChoiceField(iFldID, sDefault, sDefault, True)
                    End If

                End If
                Call pdf.SetFieldFont(iFldID, .FontName, FontStyle, .FontSize, 0, TCodepage.cp1252)
                Call pdf.SetFieldBorderWidth(iFldID, .BorderWidth)
            End With

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_FrmAddFlds_ComboBox():" & vbNewLine & ex.Message
        End Try

        Return RetVal
    End Function


    ''' <summary>
    ''' Adds one check box with the check-mark style. FldName serves as both name and export value,
    ''' and the initial state comes from c_bool of DefaultValue.
    ''' </summary>
    Private Function FrmAddFlds_CheckBox(pdf As CPDF, frm As Tab_Frm, page As Tab_FrmPage, fld As Tab_FrmFld) As ixneLiaResult
        Dim RetVal As New ixneLiaResult

        Try
            Dim iFldID As Integer
            Dim FontLeft As Double = cm2Pt(fld.Left) + cm2Pt(frm.PageLeftMargin)
            Dim FontTop As Double = cm2Pt(fld.Top) + cm2Pt(frm.PageTopMargin)

            ' The check box character stays in effect for later fields, and option buttons switch
            ' it to a circle, so it is set again before every check box.
            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCheck)
            Call pdf.SetFieldBorderColor(fld.BorderColor)
            iFldID = pdf.CreateCheckBox(fld.FldName, fld.FldName, c_bool(fld.DefaultValue), -1, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
            Call pdf.SetFieldBorderWidth(iFldID, CDbl(fld.BorderWidth))

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_FrmAddFlds_CheckBox():" & vbNewLine & ex.Message
        End Try

        Return RetVal
    End Function


    ''' <summary>
    ''' Adds one option button and returns the handle that later buttons of the same group attach
    ''' to. The first button of a group becomes a radio button, and its new handle is returned.
    ''' Later buttons are created as check boxes under that parent, and the incoming handle is
    ''' returned unchanged, as it also is after an exception.
    ''' </summary>
    Private Function FrmAddFlds_Option(pdf As CPDF, frm As Tab_Frm, page As Tab_FrmPage, fld As Tab_FrmFld, iGrp As Integer, bFirst As Boolean, iRadioButton As Integer) As Integer
        Dim RetVal As New ixneLiaResult

        Try
            Dim FontLeft As Double = 0
            Dim FontTop As Double = 0

            FontLeft = cm2Pt(fld.Left) + cm2Pt(frm.PageLeftMargin)
            FontTop = cm2Pt(fld.Top) + cm2Pt(frm.PageTopMargin)

            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCircle)
            If bFirst Then
                ' Only the first button of a group takes its initial state from DefaultValue; the
                ' following buttons are always created unchecked.
                iRadioButton = pdf.CreateRadioButton(fld.FldName, fld.FldName, c_bool(fld.DefaultValue), -1, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
            Else
                ' A Nothing name plus a parent handle makes this button a child of the group's
                ' radio parent, set apart only by its export value FldName.
                Call pdf.CreateCheckBox(Nothing, fld.FldName, False, iRadioButton, FontLeft, FontTop, cm2Pt(fld.Width), cm2Pt(fld.Height))
            End If

        Catch ex As Exception
            RetVal.ErrorMsg = "PDF_FrmAddFlds_Option():" & vbNewLine & ex.Message
        End Try
        Return iRadioButton
    End Function
    ''' <summary>
    ''' Hinzufügen von Webseiten, Dateien usw. mittels ZugFerd
    ''' </summary>
    ''' <param name="sFilePDFIn">Pfad der Ausgangsdatei</param>
    ''' <param name="sFileAttach">Pfad der anzuhängenden Datei</param>
    ''' <param name="sFilePDFOut">Pfad der Zieldatei</param>
    ''' <param name="ConformanceType">Konformitätstyp der Zieldatei</param>
    ''' <param name="sBeschreibung">str Detaillierte Beschreibung gemäß ZugFerd-Standart</param>
    ''' <returns></returns>
    Public Function AddAttach(sFilePDFIn As String, sFileAttach As String, sFilePDFOut As String, ConformanceType As TConformanceType, sBeschreibung As String) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oZugferd As New CConvToPDFA

            ' The whole job is delegated to ConvertFileZUGFeRD, whose result is returned. Only
            ' when that result reports failure is its message replaced by one naming the target
            ' and ApplicationPath().
            RetVal = oZugferd.ConvertFileZUGFeRD(ConformanceType, sFilePDFIn, sFileAttach, sFilePDFOut)
            If RetVal.isOK = False Then
                RetVal.ErrorMsg = "Datei '" & sFilePDFOut & "' konnte nicht erstellt werden! " & ApplicationPath()
            End If

        Catch ex As Exception
            RetVal.ErrorMsg = "PDF_AddAttach():" & vbNewLine & ex.Message
        End Try

        Return RetVal
    End Function

    ''' <summary>
    ''' Delegates to CConvToPDFA.ConvertFilePDFA and returns its result. On failure the message is
    ''' replaced by one naming sZFile and ApplicationPath().
    ''' </summary>
    Public Function Convert2PDFA(sQFile As String, sZFile As String, ConformanceType As TConformanceType) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim oPDFA As New CConvToPDFA

            RetVal = oPDFA.ConvertFilePDFA(ConformanceType, sQFile, sZFile)
            If RetVal.isOK = False Then
                RetVal.ErrorMsg = "Datei '" & sZFile & "' konnte nicht erstellt werden! " & ApplicationPath()
            End If

        Catch ex As Exception
            RetVal.ErrorMsg = "Convert2PDFA():" & vbNewLine & ex.Message
        End Try

        Return RetVal
    End Function
    ''' <summary>
    ''' Funktion fügt mehrere PDF-Dateien zu einer zusammen
    ''' </summary>
    ''' <param name="sZFile">str Pfad der Zieldatei</param>
    ''' <param name="sQFileList">str LIste der einzelnen Dateien, die zusammengefügt werden sollen. Die einzelnen Dateien müssen durch ";" voneinander getrennt sein Bsp. "c:\datei1.pdf;d:\temp\datei2.pdf"</param>
    ''' <param name="bPDFA">bool mit PDFA-Konformität</param>
    ''' <returns></returns>
    Public Function Merge(ByVal sZFile As String, ByVal sQFileList As String, ByVal bPDFA As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim FileNames() As String
            Dim FileCount As Integer
            Dim PageCount As Integer
            Dim i As Integer

            Dim bError As Boolean = False

            ' The target is deleted first. If it still exists afterwards, nothing is merged and
            ' the result stays not OK with no message.
            If File_isExist(sZFile) Then File_Delete(sZFile)
            If File_isExist(sZFile) Then bError = True


            If bError = False Then
                ' 'a.pdf;b.pdf;c.pdf' splits into three names and FileCount becomes 2. a.pdf is
                ' imported from page 1, and b.pdf and c.pdf follow in the loop in list order.
                FileNames = Split(sQFileList, ";")
                FileCount = FileNames.Length - 1


                Dim pdf As CPDF = newPDF(AddressOf PDFError)

                Call pdf.CreateNewPDF(sZFile)
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
                Call pdf.OpenImportFile(FileNames(0), TPwdType.ptOpen, "")
                ' The return value is used as the last page filled, and each later file is
                ' imported at that number plus one. A 3-page a.pdf therefore puts the first page
                ' of b.pdf on page 4.
                PageCount = pdf.ImportPDFFile(1, 1.0, 1.0)
                For i = 1 To FileCount

                    Call pdf.OpenImportFile(FileNames(i), TPwdType.ptOpen, "")
                    PageCount = pdf.ImportPDFFile(PageCount + 1, 1.0, 1.0)
                Next
                ' One CloseImportFile after the loop ends the last import source before CloseFile
                ' writes the target.
                Call pdf.CloseImportFile()

                Call pdf.CloseFile()
                pdf = Nothing

                ' Success is judged only by whether the target exists on disk after CloseFile.
                If File_isExist(sZFile) Then
                    RetVal.isOK = True
                Else
                    RetVal.ErrorMsg = "Cmd10_PDF.Merge(): Die Dateien konnen nicht zusammengefügt werden!"
                End If
            End If

        Catch ex As Exception
            ' Merge, FrmFlatten and the background routines also show exceptions in a modal
            ' message box, besides storing them in ErrorMsg.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            RetVal.ErrorMsg = "Cmd10_PDF.Merge() " & ex.Message
        End Try
        Return RetVal
    End Function

    Public Function FrmFlatten(ByVal sQFile As String, ByVal sZFile As String) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim iPage As Integer

            Dim bError As Boolean = False

            ' Here bError means the target path is free. It becomes True when the deletion worked
            ' or there was nothing to delete, and only then is the document built. A target that
            ' survives deletion produces the 'bereits vorhanden' message instead.
            If File_isExist(sZFile) Then File_Delete(sZFile)
            If File_isExist(sZFile) = False Then
                bError = True
            Else
                RetVal.ErrorMsg = "Cmd10_PDF.FrmFlatten(): Zieldatei " & sZFile & " bereits vorhanden!"
            End If

            If bError Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)

                Call pdf.CreateNewPDF(sZFile)
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
                Call pdf.OpenImportFile(sQFile, TPwdType.ptOpen, "")
                ' All pages of sQFile are copied into the new document first, so the flattening
                ' below changes only the copy.
                iPage = pdf.ImportPDFFile(1, 1.0, 1.0)
                Call pdf.CloseImportFile()

                ' Annotations are flattened first, then FlattenForm turns the form fields into
                ' page content, so the written file has no fillable fields left.
                Call pdf.FlattenAnnots(CType(2, TAnnotFlattenFlags))
                Call pdf.FlattenForm()

                Call pdf.CloseFile()
                pdf = Nothing

                If File_isExist(sZFile) Then
                    RetVal.isOK = True
                Else
                    RetVal.ErrorMsg = "Cmd10_PDF.FrmFlatten(): Aktion fehlgeschlagen!"
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            RetVal.ErrorMsg = "Cmd10_PDF.Merge() " & ex.Message
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Deletes sFilePDFOut, then lets COptimize write the optimized copy, passing the three quality
    ''' and resolution arguments through unchanged. A False result becomes an ErrorMsg naming the
    ''' target.
    ''' </summary>
    Public Function Optimize(sFilePDFIn As String, sFilePDFOut As String, iJPEGQuality As Integer, iJP2KQuality As Integer, iMinColorRes As Integer) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            File_Delete(sFilePDFOut)

            Dim oOpt As New COptimize
            Dim bOpt As Boolean = oOpt.Optimize(sFilePDFIn, sFilePDFOut, iJPEGQuality, iJP2KQuality, iMinColorRes)
            If bOpt Then
                RetVal.isOK = True
            Else
                RetVal.ErrorMsg = "Datei '" & sFilePDFOut & "' konnte nicht erstellt werden! " & ApplicationPath()
            End If

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_Optimize():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function
    ''' <summary>
    ''' Funktion fügt ein Hintergrund-PDF unter die vorhandenen Dateien ein
    ''' </summary>
    ''' <param name="sZFile">str Pfad der Zieldatei</param>
    ''' <param name="sVordergrundFile">str Vordergrunddokument</param>
    ''' <param name="sHintergrundFile">str Pfad des Hintergrundes der ersten Seite</param>
    ''' <param name="sHintergrundFile2">str Pfad des Hintergrundes ab der zweiten Seite</param>
    ''' <param name="bPDFA">bool Ausgabe in konformen PDF/A</param>
    ''' <returns></returns>
    Public Function AddHintergrundPDF(ByVal sZFile As String, ByVal sVordergrundFile As String, ByVal sHintergrundFile As String, ByVal sHintergrundFile2 As String, ByVal bPDFA As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim iCountSeitenU As Integer = 0
            ' Two GUID-named files under cEinst.PathTemp hold the first-page part and the
            ' remaining-pages part. Both are deleted at the end, whichever branch ran.
            Dim sTemp1 As String = cEinst.PathTemp & GUID_Create() & ".pdf"
            Dim sTemp3 As String = cEinst.PathTemp & GUID_Create() & ".pdf"

            '-----------------------------------------------------------------------------------
            ' Erst die Dokumente mit dem Hintergrundbild der ersten Seite und den Höhe/Breite-
            ' Einstellungen der ersten Vordergrundseite erstellen
            '-----------------------------------------------------------------------------------
            RetVal = AddHintergrundPDF_USeite1(sTemp1, sVordergrundFile, sHintergrundFile, sHintergrundFile2, bPDFA, iCountSeitenU)
            If RetVal.isOK Then
                ' A 3-page foreground with both backgrounds puts page 1 on background 1 in sTemp1
                ' and pages 2 and 3 on background 2 in sTemp3, and Merge joins them into sZFile. A
                ' 1-page foreground or an empty second background copies sTemp1 straight to
                ' sZFile; in the second case sTemp1 already holds every page on background 1.
                If iCountSeitenU > 1 And Len(sHintergrundFile2) > 0 Then
                    '-----------------------------------------------------------------------------------
                    ' Wenn Hinetergund ab Seite 2 gefordert ist und das Dokument mehr als 1 Seite hat
                    ' Dann weitere Seiten erstellen
                    '-----------------------------------------------------------------------------------
                    RetVal = AddHintergrundPDF_UAbSeite2(sTemp3, sVordergrundFile, sHintergrundFile2, bPDFA)
                    If RetVal.isOK Then
                        RetVal = Merge(sZFile, sTemp1 & ";" & sTemp3, bPDFA)
                    End If
                Else
                    File_Copy(sTemp1, sZFile)
                End If
            End If
            File_Delete(sTemp1)
            File_Delete(sTemp3)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            RetVal.ErrorMsg = "Cmd10_PDF.AddHintergrundPDF() " & ex.Message
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Writes sZFile with the first page of sHintergrundFile as a template under the foreground
    ''' pages, and returns the foreground's page count through iRetCountSeiten. With a second
    ''' background only page 1 is written; without one, every foreground page gets this background.
    ''' </summary>
    Private Function AddHintergrundPDF_USeite1(ByVal sZFile As String, ByVal sVordergrundFile As String, ByVal sHintergrundFile As String, ByVal sHintergrundFile2 As String, ByVal bPDFA As Boolean, ByRef iRetCountSeiten As Integer) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim bError As Boolean = False

            If File_isExist(sZFile) Then File_Delete(sZFile)
            If File_isExist(sZFile) = False Then
                bError = True
            End If


            If bError Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)

                Call pdf.CreateNewPDF(sZFile)
                Call pdf.SetDocInfo(TDocumentInfo.diProducer, "")
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy Or CType(&H40000000, TImportFlags2))
                Call pdf.OpenImportFile(sHintergrundFile, TPwdType.ptOpen, "")
                'Erste Seite einbinden (dient als Vorlage für alle weiteren Seiten)
                Dim iTemplate As Integer = pdf.ImportPage(1)
                'ALle Seiten des Vordergundes werden um das Seitenformat des Hintergundes in der Breite und Höhe verzerrt, 
                'so dass keine Seitenränder zurückbleiben. Dabei passt sich  der Text nach Möglichkeit an
                Call pdf.AutoTemplate(iTemplate, 0, 0, 0, 0)
                Call pdf.CloseImportFile()

                Call pdf.OpenImportFile(sVordergrundFile, TPwdType.ptOpen, "")

                Dim iPage As Integer = 0
                Dim iOutPageCount As Integer
                ' GetInPageCount reads the page count of the foreground now open for import. It is
                ' stored before the loop, so the caller learns the full count even when the loop
                ' stops after page 1.
                iOutPageCount = pdf.GetInPageCount()
                iRetCountSeiten = iOutPageCount
                For iPage = 1 To iOutPageCount
                    'Seite mit dem Hintergrund (Template) zusammenfügen
                    Call pdf.Append()
                    'Seite des Vordergrundes einfügen (Template wird automatisch erkannt)
                    Call pdf.ImportPageEx(iPage, 1.0, 1.0)
                    Call pdf.EndPage()
                    ' A non-empty second background ends the loop after page 1 and leaves pages 2
                    ' onward to AddHintergrundPDF_UAbSeite2.
                    If Len(sHintergrundFile2) Then Exit For
                Next


                Call pdf.CloseImportFile()
                Call pdf.CloseFile()
                pdf = Nothing

                If File_isExist(sZFile) Then
                    RetVal.isOK = True
                Else
                    RetVal.ErrorMsg = "Cmd10_PDF.AddHintergrundPDF(): Aktion fehlgeschlagen!"
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            RetVal.ErrorMsg = "Cmd10_PDF.Merge() " & ex.Message
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Uses the same template scheme with sHintergrundFile2, but the loop starts at foreground page
    ''' 2, so foreground page n becomes page n-1 here. A 1-page foreground leaves this file without
    ''' pages.
    ''' </summary>
    Private Function AddHintergrundPDF_UAbSeite2(ByVal sZFile As String, ByVal sVordergrundFile As String, ByVal sHintergrundFile2 As String, ByVal bPDFA As Boolean) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim bError As Boolean = False

            If File_isExist(sZFile) Then File_Delete(sZFile)
            If File_isExist(sZFile) = False Then
                bError = True
            End If


            If bError Then
                Dim pdf As CPDF = newPDF(AddressOf PDFError)

                Call pdf.CreateNewPDF(sZFile)
                Call pdf.SetDocInfo(TDocumentInfo.diProducer, "")
                Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
                Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy Or CType(&H40000000, TImportFlags2))
                Call pdf.OpenImportFile(sHintergrundFile2, TPwdType.ptOpen, "")
                'Erste Seite einbinden (dient als Vorlage für alle weiteren Seiten)
                Dim iTemplate As Integer = pdf.ImportPage(1)
                'ALle Seiten des Vordergundes werden um das Seitenformat des Hintergundes in der Breite und Höhe verzerrt, 
                'so dass keine Seitenränder zurückbleiben. Dabei passt sich  der Text nach Möglichkeit an
                Call pdf.AutoTemplate(iTemplate, 0, 0, 0, 0)
                Call pdf.CloseImportFile()

                Call pdf.OpenImportFile(sVordergrundFile, TPwdType.ptOpen, "")

                Dim iPage As Integer = 0
                Dim iOutPageCount As Integer
                iOutPageCount = pdf.GetInPageCount()
                For iPage = 2 To iOutPageCount
                    'Seite mit dem Hintergrund (Template) zusammenfügen
                    Call pdf.Append()
                    'Seite des Vordergrundes einfügen (Template wird automatisch erkannt)
                    Call pdf.ImportPageEx(iPage, 1.0, 1.0)
                    Call pdf.EndPage()
                Next


                Call pdf.CloseImportFile()
                Call pdf.CloseFile()
                pdf = Nothing

                If File_isExist(sZFile) Then
                    RetVal.isOK = True
                Else
                    RetVal.ErrorMsg = "Cmd10_PDF.AddHintergrundPDF(): Aktion fehlgeschlagen!"
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            RetVal.ErrorMsg = "Cmd10_PDF.Merge() " & ex.Message
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Imports sFilePDF into a throwaway temp document and writes each embedded file it finds to
    ''' its own GUID-named temp file. It returns the path, name and description of the last one
    ''' written in par2, par3 and par4. The temp document is deleted afterwards, but the extracted
    ''' files stay.
    ''' </summary>
    Public Function getAttach(sFilePDF As String) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim sZFile As String = cEinst.PathTemp & GUID_Create() & ".pdf"
            Dim sDstPath As String = ""
            Dim sFilename As String = ""
            Dim sDescription As String = ""
            Dim bOK As Boolean = False

            Dim pdf As CPDF = newPDF(AddressOf PDFError)

            Call pdf.CreateNewPDF(sZFile)
            Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)
            Call pdf.SetImportFlags2(TImportFlags2.if2UseProxy)
            Call pdf.OpenImportFile(sFilePDF, TPwdType.ptOpen, "")
            Call pdf.ImportPDFFile(1, 1.0, 1.0)

            ' Embedded files are counted on the document built by the import, not read from
            ' sFilePDF directly.
            Dim EmbeddedCount As Integer = pdf.GetEmbeddedFileCount()
            For i As Integer = 0 To EmbeddedCount - 1
                If i > -1 Then
                    Dim fs As New TPDFFileSpec
                    ' Each successful entry overwrites sFilename, sDstPath and sDescription, so
                    ' with three attachments the result names the third while all three files are
                    ' on disk.
                    If pdf.GetEmbeddedFile(i, fs, True) Then
                        sFilename = c_str(fs.FileName)
                        Dim sExt As String = File_GetExt(sFilename)

                        sDstPath = cEinst.PathTemp & GUID_Create() & "." & sExt
                        sDescription = fs.Desc
                        ' An upper bound of BufSize - 1 gives exactly BufSize bytes, which
                        ' Marshal.Copy fills from the unmanaged buffer. BufSize 0 gives an empty
                        ' array and an empty file.
                        Dim bytes(fs.BufSize - 1) As Byte
                        Marshal.Copy(fs.Buffer, bytes, 0, fs.BufSize)
                        IO.File.WriteAllBytes(sDstPath, bytes)
                        ' bOK becomes True as soon as one extracted file exists and never turns
                        ' back. With no embedded file, or none that could be read, the error
                        ' message below is returned.
                        If File_isExist(sDstPath) Then bOK = True
                    End If
                End If
            Next

            Call pdf.CloseFile()
            ' CloseFile writes the throwaway document to sZFile, which is then deleted; it only
            ' exists so the import has a target.
            File_Delete(sZFile)

            pdf = Nothing

            If bOK Then
                RetVal.isOK = True
                RetVal.par2 = sDstPath
                RetVal.par3 = sFilename
                RetVal.par4 = sDescription
            Else
                RetVal.ErrorMsg = "Cmd10_PDF.getAttach(): Es konnte keine Datei aus der PDF-Datei extrahiert werden!"
            End If
        Catch ex As Exception
            RetVal.ErrorMsg = "Cmd10_PDF.getAttach() " & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Error callback given to every CPDF through newPDF. It turns the ANSI message pointer into a
    ''' string, logs it and throws, so the library error surfaces as an exception in whichever
    ''' method's Try block made the failing call. Its Integer return is never reached.
    ''' </summary>
    Private Function PDFError(ByVal Data As System.IntPtr, ByVal ErrCode As Integer, ByVal ErrMessage As System.IntPtr, ByVal ErrType As Integer) As Integer
        Dim sMsg As String = Marshal.PtrToStringAnsi(ErrMessage)
        Console.WriteLine("{0}", sMsg)
        Throw New System.Exception(sMsg)
    End Function

    ''' <summary>
    ''' Loads sFilePDF into an in-memory document and prints it on sPrinterName, or on a printer
    ''' picked in a dialog when the name is empty. The device context is created here and deleted
    ''' after printing; a file that cannot be opened returns early with a message.
    ''' </summary>
    Public Function PrintFile(ByVal sFilePDF As String, ByVal sPrinterName As String) As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim pdf As CPDF = newPDF(AddressOf PDFError)
            ' Passing Nothing as the file name creates a document that lives only in memory and is
            ' used here just for printing.
            Call pdf.CreateNewPDF(Nothing)
            Call pdf.SetImportFlags(TImportFlags.ifImportAll Or TImportFlags.ifImportAsPage)

            ' A negative result from OpenImportFile counts as failure and ends the method before
            ' any printer is touched.
            If pdf.OpenImportFile(sFilePDF, TPwdType.ptOpen, Nothing) < 0 Then
                pdf = Nothing
                RetVal.ErrorMsg = "PDF_PrintFile():" & sFilePDF & "' konnte nicht geöffnet werden!"
                Return RetVal
            End If
            Call pdf.ImportPDFFile(1, 1.0, 1.0)

            ' Applies the document's optional-content state for the print event before the pages
            ' are rendered.
            Call pdf.ApplyAppEvent(TOCAppEvent.aePrint, False)

            Dim hDC As IntPtr
            If Len(sPrinterName) Then
                ' CreateDC with a printer name and no driver or mode data returns a context for
                ' that printer's current settings.
                hDC = WinAPI.CreateDC(Nothing, sPrinterName, IntPtr.Zero, IntPtr.Zero)
            Else
                hDC = GetPrinterDC()
            End If
            ' A zero handle means CreateDC failed or the dialog was cancelled. The message then
            ' names sPrinterName, which is empty in the dialog case.
            If hDC <> IntPtr.Zero Then
                Dim r As New TRectL
                ' The result of PrintPDFFile alone decides isOK, and the context is deleted
                ' afterwards in both outcomes.
                If pdf.PrintPDFFile(Nothing, "Drucke PDF", hDC, CType(20, TPDFPrintFlags), r) Then
                    RetVal.isOK = True
                Else
                    RetVal.ErrorMsg = "PDF_PrintFile():" & vbNewLine & sFilePDF & "konnte nicht gedruckt werden"
                End If

                WinAPI.DeleteDC(hDC)
            Else
                RetVal.ErrorMsg = "PDF_PrintFile():" & vbNewLine & "Es konnte nicht auf den Drucker " & sPrinterName & " zugegriffen werden!"
            End If

        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_PrintFile():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function


    ''' <summary>
    ''' Shows a print dialog limited to whole-document printing and returns a device context for the
    ''' chosen printer, or IntPtr.Zero on cancel. Only the printer name is taken from the dialog;
    ''' other choices made there are not passed on.
    ''' </summary>
    Private Function GetPrinterDC() As IntPtr
        Dim PrintDialog1 As New PrintDialog
        PrintDialog1.AllowCurrentPage = False
        PrintDialog1.AllowPrintToFile = False
        PrintDialog1.AllowSelection = False
        PrintDialog1.AllowSomePages = False
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            Dim hDC As IntPtr = WinAPI.CreateDC(Nothing, PrintDialog1.PrinterSettings.PrinterName, IntPtr.Zero, IntPtr.Zero)
            Return hDC
        End If
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Builds a one-page document with text fields, choice fields, check boxes and radio groups,
    ''' and fills the 'Name' field. It writes the result to Felder_out.pdf in cEinst.PathTemp and
    ''' opens it.
    ''' </summary>
    Public Function CreateFormFields_Test() As ixneLiaResult
        Dim RetVal As New ixneLiaResult
        Try
            Dim sFileOut As String = ""
            Dim pdf As CPDF = newPDF(AddressOf PDFError)
            Call pdf.CreateNewPDF(Nothing)
            Call pdf.SetPageCoords(TPageCoord.pcTopDown)

            Call pdf.Append()

            'Text fields:
            Dim iFldID As Integer
            ' y is the running top-down vertical position: each block advances it, and the
            ' right-hand column starts again at 50.
            Dim y As Double = 50
            Call pdf.SetFont("Helvetica", TFStyle.fsItalic, 10, False, TCodepage.cp1252)
            Call pdf.WriteText(50, y, "Text fields:")

            Call pdf.SetFieldBorderColor(RGB(196, 196, 196))

            y += 15
            ' 'Name' receives '<Name>' as its default value, the same placeholder form that the
            ' fill routines look for.
            iFldID = pdf.CreateTextField("Name", -1, False, 0, 50, y, 200, 20)
            Call pdf.SetTextFieldValue(iFldID, Nothing, "<Name>", TTextAlign.taLeft)
            Call pdf.SetFieldBorderWidth(iFldID, 3)

            y += 30
            iFldID = pdf.CreateTextField("Text2", -1, True, 0, 50, y, 200, 50)
            Call pdf.SetTextFieldValue(iFldID, Nothing, "This field accepts multi-line text. The maximum text length can be restricted if necessary.", TTextAlign.taLeft)
            Call pdf.SetFieldBorderWidth(iFldID, 1)
            Call pdf.SetFieldFlags(iFldID, CType(262144, TFieldFlags), False)

            y += 60
            Call pdf.WriteText(50, y, "A password field:")

            y += 15
            iFldID = pdf.CreateTextField("Text3", -1, False, 0, 50, y, 200, 20)
            Call pdf.SetFieldFlags(iFldID, CType(8192, TFieldFlags), False)
            Call pdf.SetTextFieldValue(iFldID, Nothing, "**********", TTextAlign.taLeft)
            Call pdf.SetFieldBorderWidth(iFldID, 2)

            Call pdf.SetFont("Helvetica", TFStyle.fsBold, 10, False, TCodepage.cp1252)
            y += 30
            Call pdf.WriteText(50, y, "A fixed length field separated into combs:")
            y += 15
            iFldID = pdf.CreateTextField("Text4", -1, False, 10, 50, y, 100, 20)
            Call pdf.SetTextFieldValue(iFldID, Nothing, "Test value", TTextAlign.taLeft)
            Call pdf.SetFieldFlags(iFldID, CType(16777216, TFieldFlags), False)
            Call pdf.SetFieldBorderColor(RGB(255, 128, 128))

            'Choice fields:
            y = 50
            Call pdf.WriteText(350, y, "Choice fields:")
            y += 15
            ' The first entry has Nothing as export value and is preselected. 'Apple1' and
            ' 'Apple2' show that the two strings can differ, whereas FrmAddFlds_ComboBox always
            ' passes the same string twice.
            iFldID = pdf.CreateComboBox("Combo1", True, -1, 350, y, 200, 20)
            Call pdf.AddValToChoiceField(iFldID, Nothing, " Select a value...", True)
            Call pdf.AddValToChoiceField(iFldID, "Apple1", "Apple2", False)
            Call pdf.AddValToChoiceField(iFldID, "Banana", "Banana", False)
            Call pdf.AddValToChoiceField(iFldID, "Pear", "Pear", False)
            Call pdf.AddValToChoiceField(iFldID, "Grape", "Grape", False)
            Call pdf.AddValToChoiceField(iFldID, "Orange", "Orange", False)

            Call pdf.SetFont("Helvetica", TFStyle.fsItalic Or TFStyle.fsBold Or TFStyle.fsUnderlined, 10, False, TCodepage.cp1252)
            y += 30
            iFldID = pdf.CreateListBox("List", True, -1, 350, y, 200, 50)
            Call pdf.SetFieldColor(iFldID, CType(1, TFieldColor), TPDFColorSpace.esDeviceRGB, RGB(0, 0, 255))
            Call pdf.AddValToChoiceField(iFldID, "Apple", "Apple", False)
            Call pdf.AddValToChoiceField(iFldID, "Banana", "Banana", True)
            Call pdf.AddValToChoiceField(iFldID, "Pear", "Pear", False)
            Call pdf.AddValToChoiceField(iFldID, "Grape", "Grape", False)
            Call pdf.AddValToChoiceField(iFldID, "Orange", "Orange", False)

            y += 60
            Call pdf.WriteText(350, y, "Editable combo box:")
            y += 15
            iFldID = pdf.CreateComboBox("Combo2", True, -1, 350, y, 200, 20)
            Call pdf.AddValToChoiceField(iFldID, "Apple", "Apple", False)
            Call pdf.AddValToChoiceField(iFldID, "Banana", "Banana", False)
            Call pdf.AddValToChoiceField(iFldID, "Pear", "Pear", False)
            Call pdf.AddValToChoiceField(iFldID, "Grape", "Grape", False)
            Call pdf.AddValToChoiceField(iFldID, "Orange", "Orange", False)
            Call pdf.SetFieldFlags(iFldID, CType(262144, TFieldFlags), False)
            Call pdf.SetFieldExpValue(iFldID, 1000, "Select or enter a value...", Nothing, True)

            'check boxes / radio buttons
            y += 30
            Call pdf.WriteText(350, y, "Check boxes / Radio buttons:")
            y += 15

            Call pdf.ChangeFontSize(1)
            ' N1 and N3 share the export value C1 but have different names, so each is a separate
            ' check box.
            iFldID = pdf.CreateCheckBox("N1", "C1", True, -1, 350, y, 20, 20)
            iFldID = pdf.CreateCheckBox("N2", "C2", True, -1, 380, y, 20, 20)
            iFldID = pdf.CreateCheckBox("N3", "C1", True, -1, 410, y, 20, 20)

            Call pdf.SetFieldBorderWidth(iFldID, 0)
            'set char to radio button
            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCircle)
            ' Four check boxes share the name G1 and differ only in export value. They use the
            ' circle character set just before them.
            Call pdf.CreateCheckBox("G1", "C1", False, -1, 450, y, 20, 20)
            Call pdf.CreateCheckBox("G1", "C2", False, -1, 480, y, 20, 20)
            Call pdf.CreateCheckBox("G1", "C3", False, -1, 510, y, 20, 20)
            Call pdf.CreateCheckBox("G1", "C4", False, -1, 540, y, 20, 20)

            y = y + 30
            Call pdf.ChangeFontSize(15)
            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCircle)
            ' The radio parent is created checked and then has its default state cleared. R2 and
            ' R3 join it by handle with a Nothing name, the same pattern FrmAddFlds_Option uses
            ' for the buttons after the first.
            iFldID = pdf.CreateRadioButton("R1", "R1", True, -1, 350, y, 20, 20) 'create a radio button
            Call pdf.SetCheckBoxDefState(iFldID, False)
            Call pdf.CreateCheckBox(Nothing, "R2", False, iFldID, 380, y, 20, 20)
            Call pdf.CreateCheckBox(Nothing, "R3", False, iFldID, 410, y, 20, 20)

            'second group
            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCircle)
            iFldID = pdf.CreateRadioButton("Radio2", "R1", True, -1, 450, y, 20, 20) 'create another radio buttons
            Call pdf.CreateCheckBox("R101", "R10", False, iFldID, 480, y, 20, 20)
            Call pdf.CreateCheckBox("R102", "R20", True, iFldID, 510, y, 20, 20)
            Call pdf.CreateCheckBox("R103", "R30", False, iFldID, cm2Pt(10), cm2Pt(10), cm2Pt(2), cm2Pt(2))

            y = y + 30
            Call pdf.SetCheckBoxChar(TCheckBoxChar.ccCircle)
            iFldID = pdf.CreateRadioButton("Radio5", "R15", False, -1, 350, y, 20, 20) 'create a 3rd radio button
            iFldID = pdf.CreateRadioButton("Radio6", "R16", True, -1, 410, y, 20, 20)


            y += 30
            ' The value is set only when FindField returns 0 or more, that is, when a field named
            ' 'Name' was found.
            iFldID = pdf.FindField("Name")
            If iFldID >= 0 Then
                Call pdf.SetTextFieldValue(iFldID, "Fritz", "<Name>", TTextAlign.taLeft)
            End If

            ' The scan finds the same field again by its '<Name>' default value and replaces its
            ' value, the matching step the resolvers perform with Like '<*>'.
            Dim fcount As Integer = pdf.GetFieldCount()
            For i As Integer = 0 To fcount - 1
                Dim fld As TPDFFieldEx
                With fld
                    If pdf.GetFieldEx(i, fld) Then
                        Dim v As String = .DefValue
                        Dim v2 As String = .Value
                        If fld.DefValue = "<Name>" Then
                            .Value = "Neuer Wert"
                            Call pdf.SetTextFieldValue(.Handle, .Value, .DefValue, .TextAlign)
                        End If
                    End If
                End With
            Next

            Call pdf.EndPage()

            ' The output path is the same on every run, in the temp folder from cEinst.
            sFileOut = cEinst.PathTemp & "Felder_out.pdf"

            If pdf.HaveOpenDoc Then
                If pdf.OpenOutputFile(sFileOut) Then
                    If pdf.CloseFile() Then
                        Dim prc As New Process
                        prc.StartInfo.FileName = sFileOut
                        prc.Start()
                    End If
                End If

            End If


        Catch ex As Exception
            System.Console.Write(ex.Message & vbLf)
            System.Console.Read()
            RetVal.ErrorMsg = "PDF_CreateFormFiels_test():" & vbNewLine & ex.Message
        End Try
        Return RetVal
    End Function

End Class
