Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

''' <summary>The EPC QR code (Cmd11_QR) and the clipboard's files (Cmd12_Clipboard as another program copies them, and its dialog; needs a display, xvfb-run, and xclip).</summary>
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
    Public Sub ClipBoard_2Files_gives_the_files_and_the_picture_that_another_program_copied()
        Dim sDir = NewFolder()
        IO.File.WriteAllText(sDir & "liste.txt", $"file://{sDir}a.txt{vbCrLf}file://{sDir}b%20c.pdf{vbCrLf}")
        Dim r = Kopiert("text/uri-list", sDir & "liste.txt", AddressOf IxneLia.Cmd12_Clipboard.ClipBoard_2Files)
        Assert.True(r.isOK)
        Assert.Equal($"{sDir}a.txt;{sDir}b c.pdf", r.par2)
        Assert.Equal("", r.par3)

        Using b As New Bitmap(30, 20)
            b.Save(sDir & "bild.png", Imaging.ImageFormat.Png)
        End Using
        r = Kopiert("image/png", sDir & "bild.png", AddressOf IxneLia.Cmd12_Clipboard.ClipBoard_2Files)
        Assert.True(r.isOK)
        Assert.Equal("", r.par2)
        Assert.StartsWith(IxneLia.cEinst.PathTemp, r.par3)
        Using b As New Bitmap(r.par3)
            Assert.Equal(Imaging.ImageFormat.Jpeg, b.RawFormat)
            Assert.Equal(New Size(30, 20), b.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ClipBoard_2Files_says_when_the_clipboard_is_empty()
        Dim r = Kopiert(Nothing, Nothing, AddressOf IxneLia.Cmd12_Clipboard.ClipBoard_2Files)
        Assert.False(r.isOK)
        Assert.Equal("Zwischenablage ist leer", r.ErrorMsg)
    End Sub

    <Fact>
    Public Sub ClipBoard_2Files_Dlg_hands_back_the_files_on_Return_and_nothing_on_Escape()
        Dim sDir = NewFolder()
        IO.File.WriteAllText(sDir & "liste.txt", $"file://{sDir}a.txt{vbLf}")
        ' Once the dialog shows (the first timer tick of its modal loop), xdotool gives it the X focus
        ' (Xvfb has no window manager) and presses the key, as a user does.
        Dim Dlg = Function(sKey As String) As IxneLia.ixneLiaResult
                      Dim t As New Timer With {.Interval = 100, .Enabled = True}
                      AddHandler t.Tick, Sub()
                                             t.Stop()
                                             Process.Start("xdotool", "search --sync --onlyvisible --name ^Zwischenablage$ windowfocus --sync key --window 0 " & sKey)
                                         End Sub
                      Return IxneLia.Cmd12_Clipboard.ClipBoard_2Files_Dlg()
                  End Function
        Dim r = Kopiert("text/uri-list", sDir & "liste.txt", Function() Dlg("Return"))
        Assert.True(r.isOK)
        Assert.Equal(sDir & "a.txt", r.par2)
        Assert.False(Kopiert("text/uri-list", sDir & "liste.txt", Function() Dlg("Escape")).isOK)
    End Sub

    ''' <summary>Puts sFile on the X clipboard as sTarget from another process, as a user copies it
    ''' (xclip, in the foreground as the clipboard's owner; none if sTarget is Nothing), then calls the
    ''' job on an STA thread, as the host does, and ends xclip, which leaves the clipboard empty.</summary>
    Private Function Kopiert(sTarget As String, sFile As String, job As Func(Of IxneLia.ixneLiaResult)) As IxneLia.ixneLiaResult
        Dim p As Process = Nothing
        If sTarget IsNot Nothing Then
            p = Process.Start(New ProcessStartInfo("xclip", $"-quiet -selection clipboard -t {sTarget} -i ""{sFile}""") With {.UseShellExecute = False, .RedirectStandardError = True})
            p.StandardError.ReadLine() ' "Waiting for selection requests": xclip owns the clipboard
        End If
        Try
            Dim r As IxneLia.ixneLiaResult = Nothing
            Dim t As New Threading.Thread(Sub() r = job()) With {.IsBackground = True}
            t.SetApartmentState(Threading.ApartmentState.STA)
            t.Start()
            Assert.True(t.Join(60000), "the job did not return")
            Return r
        Finally
            If p IsNot Nothing Then p.Kill() : p.WaitForExit()
        End Try
    End Function
End Class
