' Reads the clipboard and turns its content into files: an image is saved as a JPEG in the temp
' folder, and a list of copied files is returned as their paths. On Windows the Forms Clipboard is
' used; under Mono, XClip reads the X clipboard through the xclip program. ClipBoard_2Files_Dlg
' gets a result through a dialog instead, and Test just calls ClipBoard_2Files.
Imports System
Imports System.Collections.Specialized
Imports System.Drawing
Imports System.Windows.Forms

Public Class Cmd12_Clipboard

    ''' <summary>
    ''' An image takes precedence over a file list; an image path goes to par3 and file paths go to
    ''' par2. ErrorMsg is set when neither is found.
    ''' </summary>
    Public Shared Function ClipBoard_2Files() As ixneLiaResult
        Dim ret As New ixneLiaResult
        Dim sFileDestination As String = ""

        Try
            ' Clipboard access requires an STA thread. On any other thread it throws.
            ' Under Mono, Clipboard gives nothing of what another program put on the X clipboard: xclip reads it.
            Dim bMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
            ' TARGETS lists the formats the X clipboard currently offers, so only formats that are
            ' present get requested.
            Dim sTargets As String = If(bMono, System.Text.Encoding.UTF8.GetString(XClip("TARGETS")), "")
            Dim img As Image = If(bMono, If(sTargets.Contains("image/png"), Image.FromStream(New IO.MemoryStream(XClip("image/png"))), Nothing), Windows.Forms.Clipboard.GetImage())
            If img IsNot Nothing Then
                ' A new GUID per call keeps earlier clipboard images from being overwritten.
                sFileDestination = cEinst.PathTemp & GUID_Create() & ".jpg"
                img.Save(sFileDestination, Imaging.ImageFormat.Jpeg)
                ret.isOK = True
                ret.par3 = sFileDestination
            Else
                If If(bMono, sTargets.Contains("text/uri-list"), Clipboard.ContainsFileDropList()) Then
                    Dim filesCollection As StringCollection = If(bMono, New StringCollection, Clipboard.GetFileDropList())
                    If bMono Then filesCollection.AddRange(Split(System.Text.Encoding.UTF8.GetString(XClip("text/uri-list")), vbLf).Where(Function(s) s.StartsWith("file:")).Select(Function(s) New Uri(s.Trim()).LocalPath).ToArray())
                    Dim tmpFilename2 As String
                    Dim e = filesCollection.GetEnumerator()
                    While e.MoveNext()
                        tmpFilename2 = CStr(e.Current)
                        ' Each path is passed to str_sTrenners with ";" together with the paths
                        ' gathered so far, so par2 ends up with all copied files in one string.
                        sFileDestination = str_sTrenners(sFileDestination, ";", tmpFilename2)
                    End While
                    ret.isOK = True
                    ret.par2 = sFileDestination
                End If

            End If
            If Len(sFileDestination) = 0 Then
                ret.ErrorMsg = "Zwischenablage ist leer"
            End If
        Catch ex As Exception
            ret.ErrorMsg = ex.Message
        End Try
        Return ret
    End Function
    ''' <summary>Under Mono: what the X clipboard holds as sTarget, read through xclip; empty where it holds none.</summary>
    Private Shared Function XClip(sTarget As String) As Byte()
        Dim ms As New IO.MemoryStream
        Using p As Process = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard -o -t " & sTarget) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Reads all output before WaitForExit, since waiting first could block once the pipe
            ' buffer is full.
            p.StandardOutput.BaseStream.CopyTo(ms)
            p.WaitForExit()
        End Using
        Return ms.ToArray()
    End Function
    Public Shared Function ClipBoard_2Files_Dlg() As ixneLiaResult
        Dim ret As New ixneLiaResult
        Try


            ' Switches debug mode on for the whole program before the dialog is shown; it stays on
            ' after return.
            cEinst.DebugModus = True

            Dim dlg As New DlgClipboard
            dlg.ShowDialog()

            ' A cancelled or closed dialog returns the new, empty ixneLiaResult.
            If dlg.DialogResult = DialogResult.OK Then
                ret = dlg.Res
            End If
        Catch ex As Exception
            ret.ErrorMsg = ex.Message
        End Try
        Return ret
    End Function
    Public Shared Function Test() As ixneLiaResult
        Dim ret As New ixneLiaResult

        Try
            ret = ClipBoard_2Files()

        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try

        Return ret
    End Function

End Class
