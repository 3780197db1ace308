Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>The EPC QR code (Cmd11_QR) and the clipboard's files (Cmd12_Clipboard; needs a display: xvfb-run).</summary>
Public Class QrClipboardTests

    <Fact>
    Public Sub CreateEpcCodeBmp_writes_the_payload_as_a_QR_code()
        Dim sFile = NewFolder() & "qr.bmp"
        Assert.Equal("OK", IxneLia.Cmd11_QR.CreateEpcCodeBmp("Erika Beispiel", "DE00123456780000000000", "", "EUR12.10", "Test ÖÖÄÜ", sFile).par0)
        Using b As New Bitmap(sFile)
            Dim r As New ZXing.BarcodeReader With {.Options = New ZXing.Common.DecodingOptions With {.CharacterSet = "UTF-8", .PureBarcode = True}}
            Assert.Equal(String.Join(vbCrLf, "BCD", "001", "1", "SCT", "", "Erika Beispiel", "DE00123456780000000000", "EUR12.10", "", "", "Test ÖÖÄÜ", ""), r.Decode(b)?.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClipBoard_2Files_saves_an_image_as_jpeg_in_PathTemp()
        Dim r = Clip(Sub() Clipboard.SetImage(New Bitmap(30, 20)))
        Assert.True(r.isOK)
        Assert.Equal("", r.par2)
        Assert.StartsWith(IxneLia.cEinst.PathTemp, r.par3)
        Using b As New Bitmap(r.par3)
            Assert.Equal(Imaging.ImageFormat.Jpeg, b.RawFormat)
            Assert.Equal(New Size(30, 20), b.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ClipBoard_2Files_gives_copied_files_separated_by_semicolons()
        Dim r = Clip(Sub() Clipboard.SetFileDropList(New StringCollection From {"/tmp/a.txt", "/tmp/b c.pdf"}))
        Assert.True(r.isOK)
        Assert.Equal("/tmp/a.txt;/tmp/b c.pdf", r.par2)
        Assert.Equal("", r.par3)
    End Sub

    <Fact>
    Public Sub ClipBoard_2Files_says_when_the_clipboard_is_empty()
        Dim r = Clip(Sub() Clipboard.Clear())
        Assert.False(r.isOK)
        Assert.Equal("Zwischenablage ist leer", r.ErrorMsg)
    End Sub

    ''' <summary>Fills the clipboard and calls the job on one STA thread, as the host does. Mono's X11
    ''' clipboard drops the data of the X atom BITMAP that its "Bitmap" format uses, so there the
    ''' format gets an id of its own, under which Mono hands the image over as it does other objects.</summary>
    Private Function Clip(fuellen As Action) As IxneLia.ixneLiaResult
        Dim r As IxneLia.ixneLiaResult = Nothing
        Dim t As New Threading.Thread(Sub()
                                          If Type.GetType("Mono.Runtime") IsNot Nothing Then
                                              GetType(DataFormats.Format).GetField("id", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                                  SetValue(DataFormats.GetFormat(DataFormats.Bitmap), DataFormats.GetFormat("IxneLia.Bitmap").Id)
                                          End If
                                          fuellen()
                                          r = IxneLia.Cmd12_Clipboard.ClipBoard_2Files()
                                      End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        Return r
    End Function
End Class
