' Stand-in for the project class CConvToPDFA, which hands PDF/A and ZUGFeRD conversion to the
' commercial DynaPDF library (not available here). With iTextSharp.LGPLv2.Core it marks a copy as
' PDF/A (XMP identification; PDF/A-3 for ZUGFeRD with the ZUGFeRD schema) and embeds the invoice
' file as the document's associated file. It neither checks nor repairs conformance (fonts,
' colour profile), as DynaPDF's conversion would.
Imports System.IO
Imports iTextSharp.text.pdf

Namespace DynaPDF

    Public Class CConvToPDFA

        ''' <summary>sFilePDFIn as PDF/A-3 with sFileAttach embedded, written to sFilePDFOut.</summary>
        Public Function ConvertFileZUGFeRD(ByVal ConformanceType As TConformanceType, ByVal sFilePDFIn As String, ByVal sFileAttach As String, ByVal sFilePDFOut As String) As CConvResult
            Return Konvertieren(ConformanceType, sFilePDFIn, sFileAttach, sFilePDFOut)
        End Function

        Public Function ConvertFilePDFA(ByVal ConformanceType As TConformanceType, ByVal sFileIn As String, ByVal sFileOut As String) As CConvResult
            Return Konvertieren(ConformanceType, sFileIn, Nothing, sFileOut)
        End Function

        Private Function Konvertieren(ByVal Typ As TConformanceType, ByVal sIn As String, ByVal sAnhang As String, ByVal sOut As String) As CConvResult
            Try
                Dim rdr As New PdfReader(File.ReadAllBytes(sIn))
                Dim iTeil As Integer = If(Typ = TConformanceType.ctPDFA_1b_2005, 1, If(Typ = TConformanceType.ctPDFA_2b, 2, 3))
                If Len(sAnhang) Then iTeil = 3
                Using fs As New FileStream(sOut, FileMode.Create)
                    Dim st As New PdfStamper(rdr, fs, If(iTeil = 1, PdfWriter.VERSION_1_4, PdfWriter.VERSION_1_7))
                    Dim sName As String = ""
                    If Len(sAnhang) Then
                        sName = Path.GetFileName(sAnhang)
                        Dim par As New PdfDictionary
                        par.Put(PdfName.Moddate, New PdfDate(File.GetLastWriteTime(sAnhang)))
                        Dim spec As PdfFileSpecification = PdfFileSpecification.FileEmbedded(st.Writer, sAnhang, sName, File.ReadAllBytes(sAnhang), If(sName.EndsWith(".xml", StringComparison.OrdinalIgnoreCase), "text/xml", "application/octet-stream"), par, PdfStream.BEST_COMPRESSION)
                        spec.Put(New PdfName("AFRelationship"), New PdfName("Alternative"))
                        spec.SetUnicodeFileName(sName, True)
                        st.AddFileAttachment(sName, spec)
                        rdr.Catalog.Put(New PdfName("AF"), New PdfArray(spec.Reference))
                    End If
                    If Typ <> TConformanceType.ctNormalize Then st.XmpMetadata = System.Text.Encoding.UTF8.GetBytes(Xmp(Typ, iTeil, sName))
                    st.Close()
                End Using
                Return New CConvResult With {.isOK = True}
            Catch ex As Exception
                Return New CConvResult With {.ErrorMsg = ex.Message}
            End Try
        End Function

        Private Shared Function Xmp(ByVal Typ As TConformanceType, ByVal iTeil As Integer, ByVal sDatei As String) As String
            Dim s As String = "<?xpacket begin=""" & ChrW(&HFEFF) & """ id=""W5M0MpCehiHzreSzNTczkc9d""?>" &
                "<x:xmpmeta xmlns:x=""adobe:ns:meta/""><rdf:RDF xmlns:rdf=""http://www.w3.org/1999/02/22-rdf-syntax-ns#"">" &
                "<rdf:Description rdf:about="""" xmlns:pdfaid=""http://www.aiim.org/pdfa/ns/id/""><pdfaid:part>" & iTeil & "</pdfaid:part><pdfaid:conformance>B</pdfaid:conformance></rdf:Description>"
            If Typ >= TConformanceType.ctZUGFeRD_Basic Then
                Dim sStufe As String = {"BASIC", "COMFORT", "EXTENDED"}(Typ - TConformanceType.ctZUGFeRD_Basic)
                s &= "<rdf:Description rdf:about="""" xmlns:zf=""urn:ferd:pdfa:CrossIndustryDocument:invoice:1p0#""><zf:DocumentType>INVOICE</zf:DocumentType>" &
                    "<zf:DocumentFileName>" & System.Security.SecurityElement.Escape(sDatei) & "</zf:DocumentFileName><zf:Version>1.0</zf:Version><zf:ConformanceLevel>" & sStufe & "</zf:ConformanceLevel></rdf:Description>" &
                    "<rdf:Description rdf:about="""" xmlns:pdfaExtension=""http://www.aiim.org/pdfa/ns/extension/"" xmlns:pdfaSchema=""http://www.aiim.org/pdfa/ns/schema#"" xmlns:pdfaProperty=""http://www.aiim.org/pdfa/ns/property#"">" &
                    "<pdfaExtension:schemas><rdf:Bag><rdf:li rdf:parseType=""Resource""><pdfaSchema:schema>ZUGFeRD PDFA Extension Schema</pdfaSchema:schema>" &
                    "<pdfaSchema:namespaceURI>urn:ferd:pdfa:CrossIndustryDocument:invoice:1p0#</pdfaSchema:namespaceURI><pdfaSchema:prefix>zf</pdfaSchema:prefix><pdfaSchema:property><rdf:Seq>"
                For Each p As String In {"DocumentFileName", "DocumentType", "Version", "ConformanceLevel"}
                    s &= "<rdf:li rdf:parseType=""Resource""><pdfaProperty:name>" & p & "</pdfaProperty:name><pdfaProperty:valueType>Text</pdfaProperty:valueType>" &
                        "<pdfaProperty:category>external</pdfaProperty:category><pdfaProperty:description>" & p & "</pdfaProperty:description></rdf:li>"
                Next
                s &= "</rdf:Seq></pdfaSchema:property></rdf:li></rdf:Bag></pdfaExtension:schemas></rdf:Description>"
            End If
            Return s & "</rdf:RDF></x:xmpmeta><?xpacket end=""w""?>"
        End Function

    End Class

    ''' <summary>Result of a conversion; the caller takes it as its own result type.</summary>
    Public Class CConvResult
        Public isOK As Boolean
        Public ErrorMsg As String = ""
    End Class

End Namespace
