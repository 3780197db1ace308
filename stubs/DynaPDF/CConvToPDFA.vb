' Stand-in for the project class CConvToPDFA, which hands PDF/A and ZUGFeRD conversion to the
' commercial DynaPDF library (not available here). The PDF/A conversion (fonts embedded, sRGB output
' intent, pdfaid identification, PDF 1.4 for PDF/A-1) is handed on to Debian's ghostscript: pdfwrite
' with the PDF/A prolog and the sRGB profile that ghostscript ships. With iTextSharp.LGPLv2.Core the
' invoice file is then embedded as the document's associated file and the ZUGFeRD schema added to
' the XMP metadata. The target is written only when all of it worked.
Imports System.Diagnostics
Imports System.IO
Imports System.Text.RegularExpressions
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
                Dim iTeil As Integer = If(Typ = TConformanceType.ctPDFA_1b_2005, 1, If(Typ = TConformanceType.ctPDFA_2b, 2, 3))
                If Len(sAnhang) Then iTeil = 3
                Dim rdr As New PdfReader(If(Typ = TConformanceType.ctNormalize, File.ReadAllBytes(sIn), PdfA(iTeil, sIn)))
                Using ms As New MemoryStream
                    Dim st As New PdfStamper(rdr, ms, If(iTeil = 1, PdfWriter.VERSION_1_4, PdfWriter.VERSION_1_7))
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
                    If Typ <> TConformanceType.ctNormalize Then st.XmpMetadata = System.Text.Encoding.UTF8.GetBytes(Xmp(Typ, System.Text.Encoding.UTF8.GetString(rdr.Metadata), sName))
                    st.Close()
                    File.WriteAllBytes(sOut, ms.ToArray())
                End Using
                Return New CConvResult With {.isOK = True}
            Catch ex As Exception
                Return New CConvResult With {.ErrorMsg = ex.Message}
            End Try
        End Function

        ''' <summary>sIn converted to PDF/A-iTeil (level B) by ghostscript.</summary>
        Private Shared Function PdfA(ByVal iTeil As Integer, ByVal sIn As String) As Byte()
            Const sIcc As String = "/usr/share/color/icc/ghostscript/srgb.icc"
            Dim sQuelle As String = Path.GetTempFileName(), sProlog As String = Path.GetTempFileName(), sZiel As String = Path.GetTempFileName()
            Try
                File.Copy(sIn, sQuelle, True)
                ' ghostscript's own PDF/A prolog, with the profile's full path and without its sample title
                Dim sDef As String = Directory.GetFiles("/usr/share/ghostscript", "PDFA_def.ps", SearchOption.AllDirectories)(0)
                File.WriteAllText(sProlog, File.ReadAllText(sDef).Replace("(srgb.icc)", "(" & sIcc & ")").Replace("/Title (Title)", ""))
                Dim psi As New ProcessStartInfo("gs", String.Format("-q -dBATCH -dNOPAUSE -sstdout=%stderr -sDEVICE=pdfwrite -dPDFA={0} -dPDFACompatibilityPolicy=1 -dCompatibilityLevel={1} -sColorConversionStrategy=RGB --permit-file-read={2} -sOutputFile={3} {4} {5}",
                                                               iTeil, If(iTeil = 1, "1.4", "1.7"), sIcc, sZiel, sProlog, sQuelle)) With {.UseShellExecute = False, .RedirectStandardError = True}
                Using p As Process = Process.Start(psi)
                    Dim sMeldung As String = p.StandardError.ReadToEnd()
                    p.WaitForExit()
                    If p.ExitCode <> 0 Then Throw New Exception("ghostscript: " & sMeldung)
                End Using
                Return File.ReadAllBytes(sZiel)
            Finally
                File.Delete(sQuelle) : File.Delete(sProlog) : File.Delete(sZiel)
            End Try
        End Function

        ''' <summary>ghostscript's XMP packet sAlt (with the pdfaid identification), for ZUGFeRD with the ZUGFeRD schema.
        ''' ghostscript writes the producer as an attribute; as an element the stamper sets it as in the document info.</summary>
        Private Shared Function Xmp(ByVal Typ As TConformanceType, ByVal sAlt As String, ByVal sDatei As String) As String
            Dim s As String = ""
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
            Return Regex.Replace(sAlt, "pdf:Producer='([^']*)'/>", "><pdf:Producer>$1</pdf:Producer></rdf:Description>").Replace("</rdf:RDF>", s & "</rdf:RDF>")
        End Function

    End Class

    ''' <summary>Result of a conversion; the caller takes it as its own result type.</summary>
    Public Class CConvResult
        Public isOK As Boolean
        Public ErrorMsg As String = ""
    End Class

End Namespace
