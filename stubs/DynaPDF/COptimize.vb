' Stand-in for the project class COptimize, which hands PDF optimisation to the commercial DynaPDF
' library (not available here). With iTextSharp.LGPLv2.Core it finds the size each image is drawn at
' (pages and the forms they draw); JPEG images in DeviceRGB or DeviceGray drawn above iMinColorRes are
' scaled down to it, and each of them is re-encoded at iJPEGQuality with System.Drawing where that makes
' it smaller. Then it drops unused objects and writes the file with full compression (object streams).
' Other images stay as they are; JPEG 2000 is not written, so iJP2KQuality has no effect.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports iTextSharp.text.pdf

Namespace DynaPDF

    Public Class COptimize

        Public Function Optimize(ByVal sFileIn As String, ByVal sFileOut As String, ByVal iJPEGQuality As Integer, ByVal iJP2KQuality As Integer, ByVal iMinColorRes As Integer) As Boolean
            Try
                Dim rdr As New PdfReader(File.ReadAllBytes(sFileIn))
                Dim faktor As New Dictionary(Of PrStream, Double)
                For p As Integer = 1 To rdr.NumberOfPages
                    Bilder(rdr.GetPageContent(p), rdr.GetPageN(p).GetAsDict(PdfName.Resources), New Matrix, iMinColorRes, faktor)
                Next
                For Each kv As KeyValuePair(Of PrStream, Double) In faktor
                    Verkleinern(kv.Key, Math.Min(1, kv.Value), iJPEGQuality)
                Next
                rdr.RemoveUnusedObjects()
                Using fs As New FileStream(sFileOut, FileMode.Create)
                    Dim st As New PdfStamper(rdr, fs, PdfWriter.VERSION_1_5)
                    st.SetFullCompression()
                    st.Close()
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Notes for each image the content draws the scale that brings it down to iRes; an image
        ''' drawn more than once keeps the largest.</summary>
        Private Shared Sub Bilder(ByVal inhalt As Byte(), ByVal res As PdfDictionary, ByVal ctm As Matrix, ByVal iRes As Integer, ByVal faktor As Dictionary(Of PrStream, Double))
            Dim xo As PdfDictionary = If(res Is Nothing, Nothing, res.GetAsDict(PdfName.Xobject))
            If xo Is Nothing Then Return
            Dim stapel As New Stack(Of Matrix)
            Dim parser As New PdfContentParser(New PrTokeniser(inhalt))
            Dim ops As New List(Of PdfObject)
            Do While parser.Parse(ops).Count > 0
                Select Case ops(ops.Count - 1).ToString()
                    Case "q" : stapel.Push(ctm.Clone())
                    Case "Q" : If stapel.Count > 0 Then ctm = stapel.Pop()
                    Case "cm" : ctm.Multiply(AlsMatrix(ops), MatrixOrder.Prepend)
                    Case "BI" : Exit Do ' inline images are left alone; the parser cannot read on past them
                    Case "Do"
                        Dim x As PrStream = TryCast(PdfReader.GetPdfObject(xo.Get(CType(ops(0), PdfName))), PrStream)
                        If x Is Nothing Then Continue Do
                        Dim m As Single() = ctm.Elements
                        If PdfName.Image.Equals(x.Get(PdfName.Subtype)) Then
                            Dim f As Double = iRes / 72 * Math.Max(Math.Sqrt(m(0) ^ 2 + m(1) ^ 2) / x.GetAsNumber(PdfName.Width).FloatValue, Math.Sqrt(m(2) ^ 2 + m(3) ^ 2) / x.GetAsNumber(PdfName.Height).FloatValue)
                            faktor(x) = If(faktor.ContainsKey(x), Math.Max(faktor(x), f), f)
                        ElseIf PdfName.Form.Equals(x.Get(PdfName.Subtype)) Then
                            Dim fm As Matrix = ctm.Clone()
                            If x.GetAsArray(PdfName.Matrix) IsNot Nothing Then fm.Multiply(AlsMatrix(x.GetAsArray(PdfName.Matrix).ArrayList), MatrixOrder.Prepend)
                            Bilder(PdfReader.GetStreamBytes(x), x.GetAsDict(PdfName.Resources), fm, iRes, faktor)
                        End If
                End Select
            Loop
        End Sub

        Private Shared Function AlsMatrix(ByVal zahlen As IList(Of PdfObject)) As Matrix
            Dim z As Single() = Enumerable.Range(0, 6).Select(Function(i) CType(zahlen(i), PdfNumber).FloatValue).ToArray()
            Return New Matrix(z(0), z(1), z(2), z(3), z(4), z(5))
        End Function

        ''' <summary>Re-encodes a JPEG image in DeviceRGB or DeviceGray at iQualitaet, scaled by f; unscaled
        ''' only where that makes it smaller.</summary>
        Private Shared Sub Verkleinern(ByVal bild As PrStream, ByVal f As Double, ByVal iQualitaet As Integer)
            Dim farbe As PdfObject = bild.Get(PdfName.Colorspace)
            If Not PdfName.Dctdecode.Equals(bild.Get(PdfName.Filter)) OrElse bild.Get(PdfName.Decode) IsNot Nothing OrElse
               Not (PdfName.Devicergb.Equals(farbe) OrElse PdfName.Devicegray.Equals(farbe)) Then Return
            Dim alt As Byte() = PdfReader.GetStreamBytesRaw(bild)
            Using img As Image = Image.FromStream(New MemoryStream(alt)), ms As New MemoryStream,
                  bmp As New Bitmap(Math.Max(1, CInt(img.Width * f)), Math.Max(1, CInt(img.Height * f)), PixelFormat.Format24bppRgb)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic
                    g.DrawImage(img, 0, 0, bmp.Width, bmp.Height)
                End Using
                Dim par As New EncoderParameters(1)
                par.Param(0) = New EncoderParameter(Encoder.Quality, CLng(iQualitaet))
                bmp.Save(ms, ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid), par)
                If f >= 1 AndAlso ms.Length >= alt.Length Then Return
                bild.SetData(ms.ToArray(), False)
                bild.Put(PdfName.Filter, PdfName.Dctdecode)
                bild.Remove(PdfName.Decodeparms)
                bild.Put(PdfName.Width, New PdfNumber(bmp.Width))
                bild.Put(PdfName.Height, New PdfNumber(bmp.Height))
                bild.Put(PdfName.Colorspace, PdfName.Devicergb)
                bild.Put(PdfName.Bitspercomponent, New PdfNumber(8))
            End Using
        End Sub

    End Class

End Namespace
