''' <summary>
''' Shows what the clipboard holds, as Cmd12_Clipboard.ClipBoard_2Files takes it: the saved image
''' file or the list of copied files. ClipBoard_2Files_Dlg opens it modal and hands back its Res on OK.
''' OK has the focus, so Return confirms; Escape cancels.
''' </summary>
Public Class DlgClipboard
    Inherits Form

    Private WithEvents btnOK As New Button With {.Text = "OK"}
    Private WithEvents btnAbbrechen As New Button With {.Text = "Abbrechen"}
    Private lblInfo As New Label With {.Dock = DockStyle.Top, .AutoEllipsis = True}
    Private picBild As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
    Private lstDateien As New ListBox With {.Dock = DockStyle.Fill}
    Public Property Res As ixneLiaResult

    Public Sub New()
        Text = "Zwischenablage"
        ClientSize = New Size(480, 360)
        StartPosition = FormStartPosition.CenterScreen
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        pnlButtons.Controls.AddRange({btnAbbrechen, btnOK})
        Controls.AddRange({picBild, lstDateien, lblInfo, pnlButtons})
        AcceptButton = btnOK
        CancelButton = btnAbbrechen
    End Sub

    Private Sub DlgClipboard_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim ret As ixneLiaResult = Cmd12_Clipboard.ClipBoard_2Files()
        Res = ret
        ActiveControl = btnOK
        picBild.Visible = Len(ret.par3) > 0
        lstDateien.Visible = Len(ret.par2) > 0
        If picBild.Visible Then
            picBild.Image = Image.FromFile(ret.par3)
            lblInfo.Text = ret.par3
        ElseIf lstDateien.Visible Then
            lstDateien.Items.AddRange(Split(ret.par2, ";"))
            lblInfo.Text = lstDateien.Items.Count & " Datei(en)"
        Else
            lblInfo.Text = ret.ErrorMsg
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub btnAbbrechen_Click(sender As Object, e As EventArgs) Handles btnAbbrechen.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
