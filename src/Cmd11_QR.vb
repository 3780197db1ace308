' Builds the text of an EPC payment QR code for a SEPA credit transfer from recipient, IBAN, BIC,
' amount and remittance text, and renders it as a black-on-white bitmap file. CreateEpcCodeBmp
' assembles the payload and hands it to Create_QR_BMP, which encodes and draws it; Test runs this
' with sample values. Results come back in an ixneLiaResult, with par0 set to "OK" or "Error" and
' par1 holding the error message.
Imports Gma.QrCodeNet.Encoding
Imports Gma.QrCodeNet.Encoding.Windows.Render

Public Class Cmd11_QR

    Public Shared Function Test() As ixneLiaResult

        Dim ret As New ixneLiaResult

        Try
            Dim sEmpfaenger As String = "Erika Beispiel"
            Dim sIBAN As String = "DE00123456780000000000"

            Dim sBic As String = ""

            ' The amount is passed through as written, currency code first, e.g. "EUR12.10"; no
            ' formatting is applied to it.
            Dim sBetrag As String = "EUR12.10"
            Dim sVerwendungszweck As String = "Test ÖÖÄÜ"
            Dim sFilename As String = "d:\pns2000\temp\qr123.bmp"

            ret = CreateEpcCodeBmp(sEmpfaenger, sIBAN, sBic, sBetrag, sVerwendungszweck, sFilename)

        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try

        Return ret
    End Function
    Public Shared Function CreateEpcCodeBmp(sEmpfaenger As String, sIBAN As String, sBic As String, sBetrag As String, sVerwendungszweck As String, sFilename As String) As ixneLiaResult

        Dim ret As New ixneLiaResult
        Try

            ' EPC Code aufbauen
            Dim sText As String = ""
            sText = "BCD" & vbCrLf            'Servicekennung
            sText = sText & "001" & vbCrLf    'Version
            sText = sText & "1" & vbCrLf      'Zeichensatz 'UTF-8'
            sText = sText & "SCT" & vbCrLf    'Identifikation
            sText = sText & sBic & vbCrLf     'BIC
            sText = sText & sEmpfaenger & vbCrLf   'Name des Empfaengers
            sText = sText & sIBAN & vbCrLf      'IBAN
            sText = sText & sBetrag & vbCrLf       'Betrag
            sText = sText & vbCrLf                 'Purpose(optional)
            sText = sText & vbCrLf                 'Reference(optional)
            sText = sText & sVerwendungszweck & vbCrLf      'Verwendungszweck/Remittance Information (optional)

            ' Create_QR_BMP is an instance method, so the shared caller needs an instance.
            Dim cQR As New Cmd11_QR
            ret = cQR.Create_QR_BMP(sText, sFilename)
        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try
        Return ret

    End Function
    Private Function Create_QR_BMP(sText As String, sFilename As String) As ixneLiaResult
        Dim ret As New ixneLiaResult
        Try
            ' Each module is drawn 2 pixels wide, with a quiet zone of two modules on every side.
            Dim mFixedModuleSize As New FixedModuleSize(2, QuietZoneModules.Two)
            Dim mGraphicsRenderer = New GraphicsRenderer(mFixedModuleSize, Brushes.Black, Brushes.White)

            Dim mQrEncoder = New QrEncoder(ErrorCorrectionLevel.M)
            Dim mQrCode = mQrEncoder.Encode(sText)

            ' The size follows from the renderer settings: 2 pixels per module, plus a quiet zone
            ' of 2 modules × 2 pixels on each side, which adds 8. A 25-module matrix yields 25*2+8
            ' = 58 pixels, and changing FixedModuleSize requires changing these numbers too.
            Using mImage = New Bitmap((mQrCode.Matrix.Width * 2) + 8, (mQrCode.Matrix.Height * 2) + 8)
                Using mGraphics = Graphics.FromImage(mImage)
                    mGraphicsRenderer.Draw(mGraphics, mQrCode.Matrix)
                End Using
                mImage.Save(sFilename)
            End Using

            ' par0 is set to "OK" only when the file exists afterwards; otherwise it keeps its
            ' default.
            If File_isExist(sFilename) Then
                ret.par0 = "OK"
            End If
        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try
        Return ret

    End Function


End Class
