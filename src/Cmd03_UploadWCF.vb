Imports System.Net
Imports System.Text
''' <summary>
''' Upload of a file to the web service of the mobile app: an HTTP POST of the file's bytes to
''' sWSURL/&lt;file name&gt;, signed in with user and password (HTTP Basic). The upload runs in the
''' constructor; its result is kept in isOK, ErrorMsg and Antwort (the service's reply).
''' </summary>
Public Class Cmd03_UploadWCF
    Public isOK As Boolean = False
    Public ErrorMsg As String = ""
    Public Antwort As String = ""

    Public Sub New(sFileName As String, sWSURL As String, sWSBenutzer As String, sWSPasswort As String, sFileFullPath As String)
        Try
            Using wc As New WebClient
                wc.Headers(HttpRequestHeader.Authorization) = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(sWSBenutzer & ":" & sWSPasswort))
                Antwort = Encoding.UTF8.GetString(wc.UploadData(sWSURL.TrimEnd("/"c) & "/" & Uri.EscapeDataString(sFileName), "POST", IO.File.ReadAllBytes(sFileFullPath)))
            End Using
            isOK = True
        Catch ex As Exception
            ErrorMsg = ex.Message
            msgError(ex, "Upload " & sFileName & " -> " & sWSURL)
        End Try
    End Sub
End Class
