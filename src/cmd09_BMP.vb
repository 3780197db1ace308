' Scales images down so their longer edge fits a pixel limit, and rotates images by 90 degrees
' clockwise, writing to a new file whose format follows its extension. Both methods pick the
' output encoder from the target extension with the same mapping. Both report par0 "OK" only when
' the target file exists afterwards, while exceptions give par0 "Error" with par1 holding the
' message. Option Compare Text makes the = and <> string comparisons below case-insensitive.
Option Compare Text
Public Class Cmd09_BMP

    Public Property Res As New ixneLiaResult
    ''' <summary>
    ''' Images already small enough are not re-encoded when source and target share an extension:
    ''' they are copied, or left as they are when both paths are the same.
    ''' </summary>
    Public Shared Function BMP_FileVerkleinern(sFileName As String, sFilenameNew As String, iMaxXYPixNew As Integer) As ixneLiaResult

        Dim ret As ixneLiaResult = New ixneLiaResult
        Try

            ' GDI+ takes the path as it is; MONO_IOMAP maps the separators of managed file calls only.
            sFileName = sFileName.Replace("\"c, IO.Path.DirectorySeparatorChar) : sFilenameNew = sFilenameNew.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Using imgB As Bitmap = New Bitmap(sFileName)
                Dim iPixX As Integer = 0
                Dim resize As Single = 0
                Dim iMaxPixOriginal As Integer
                Dim sExtOriginal As String = File_GetExt(sFileName)
                Dim sExtNew As String = File_GetExt(sFilenameNew)
                Dim mImageFormat As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg

                ' The first matching case wins; an extension outside this list keeps the JPEG
                ' default, so e.g. "tif" is written as JPEG data under a .tif name.
                Select Case True
                    Case sExtNew.Equals("bmp", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Bmp
                    Case sExtNew.Equals("jpg", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Jpeg
                    Case sExtNew.Equals("jpeg", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Jpeg
                    Case sExtNew.Equals("png", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Png
                    Case sExtNew.Equals("gif", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Gif
                    Case sExtNew.Equals("ico", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Icon
                End Select


                'Bestimme die größere Kante
                If imgB.Width > imgB.Height Then
                    iMaxPixOriginal = imgB.Width
                Else
                    iMaxPixOriginal = imgB.Height
                End If
                ' Only a limit smaller than the longer edge triggers scaling; an equal or larger
                ' limit never enlarges the image.
                If iMaxXYPixNew < iMaxPixOriginal Then

                    'Resize Bild
                    resize = CSng(iMaxXYPixNew / iMaxPixOriginal)
                    Dim SizeNOK = New Size(c_int(imgB.Width * resize), c_int(imgB.Height * resize))

                    Using newBitmap = New Bitmap(imgB, SizeNOK)
                        newBitmap.Save(sFilenameNew, mImageFormat)
                    End Using
                Else

                    ' Under Option Compare Text "JPG" equals "jpg" and C:\A.jpg equals c:\a.jpg,
                    ' so those cases copy or skip rather than re-encode.
                    If sExtOriginal = sExtNew Then
                        If sFileName <> sFilenameNew Then
                            File_Copy(sFileName, sFilenameNew)
                        End If
                    Else
                        ' Different extension but no scaling: the original pixels are re-encoded
                        ' in the target format.
                        imgB.Save(sFilenameNew, mImageFormat)
                    End If

                End If
            End Using

            If File_isExist(sFilenameNew) Then
                ret.par0 = "OK"
            End If

        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try
        Return ret

    End Function

    Public Shared Function BMP_FileRotate90R(sFileName As String, sFilenameNew As String) As ixneLiaResult

        Dim ret As ixneLiaResult = New ixneLiaResult
        Try


            ' Reading the bytes into memory first leaves the source file unlocked while the bitmap
            ' is open, so sFilenameNew may be the same path as sFileName.
            Using img As Bitmap = New Bitmap(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(sFileName)))
                ' Rotate90FlipNone turns the image clockwise and swaps width and height, e.g.
                ' 800×600 becomes 600×800.
                img.RotateFlip(RotateFlipType.Rotate90FlipNone)

                Dim sExt As String = File_GetExt(sFilenameNew)
                Dim mImageFormat As Imaging.ImageFormat = Imaging.ImageFormat.Jpeg

                Select Case True
                    Case sExt.Equals("bmp", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Bmp
                    Case sExt.Equals("jpg", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Jpeg
                    Case sExt.Equals("jpeg", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Jpeg
                    Case sExt.Equals("png", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Png
                    Case sExt.Equals("gif", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Gif
                    Case sExt.Equals("ico", StringComparison.CurrentCultureIgnoreCase)
                        mImageFormat = Imaging.ImageFormat.Icon
                End Select
                img.Save(sFilenameNew, mImageFormat)
            End Using

            If File_isExist(sFilenameNew) Then
                ret.par0 = "OK"
            End If
        Catch ex As Exception
            ret.par0 = "Error"
            ret.par1 = ex.Message
        End Try
        Return ret

    End Function

End Class
