' Stand-in for the upload web service of the mobile export (Cmd13_Exp_SQLite → Cmd03_UploadWCF):
'   POST /upload/<file name>, body = the file's bytes, Authorization: Basic base64(user:password).
' Users come from the config ("upload"); each file is stored under its name in the folder given on
' the command line. Answers 200 {"file","size"}, 401 for wrong credentials.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Upload

    Private ReadOnly mBenutzer As New Dictionary(Of String, String)

    Sub Init(cfg As JToken)
        For Each u In cfg("users")
            mBenutzer(CStr(u("user"))) = CStr(u("password"))
        Next
    End Sub

    Sub Handle(ctx As HttpListenerContext, teile As String())
        Dim daten As New MemoryStream()
        ctx.Request.InputStream.CopyTo(daten)
        Dim a As String = If(ctx.Request.Headers("Authorization"), "")
        Dim anmeldung As String = ""
        Try
            If a.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then anmeldung = Encoding.UTF8.GetString(Convert.FromBase64String(a.Substring(6).Trim()))
        Catch
        End Try
        Dim i As Integer = anmeldung.IndexOf(":"c)
        If i < 0 OrElse Not mBenutzer.ContainsKey(anmeldung.Substring(0, i)) OrElse mBenutzer(anmeldung.Substring(0, i)) <> anmeldung.Substring(i + 1) Then
            ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""upload""")
            Send(ctx, 401, "{""error"":""unauthorized""}") : Return
        End If
        Dim name As String = If(teile.Length = 2, Uri.UnescapeDataString(teile(1)), "")
        If ctx.Request.HttpMethod <> "POST" OrElse name = "" OrElse name = ".." OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
            Send(ctx, 400, "{""error"":""POST /upload/<file name> expected""}") : Return
        End If
        File.WriteAllBytes(Path.Combine(Ordner, name), daten.ToArray())
        Send(ctx, 200, New JObject From {{"file", name}, {"size", daten.Length}}.ToString())
    End Sub

End Module
