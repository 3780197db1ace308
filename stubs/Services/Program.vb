' Stand-in for the outside services IxneLia talks to (OMD, eTermin, CraftNote, the mobile export's
' upload): one HttpListener on http://127.0.0.1:<port>/, one path prefix per service.
'   mono Services.exe <port> <folder> <config.json>
' The config file holds what each service knows (catalogue, clients, keys, users); the folder takes
' the uploaded files. Requests are served one at a time, so the state needs no locks.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program

    Public Ordner As String

    Sub Main(args As String())
        Ordner = args(1)
        Directory.CreateDirectory(Ordner)
        Dim cfg As JObject = JObject.Parse(File.ReadAllText(args(2)))
        Omd.Init(cfg("omd"))
        ETermin.Init(cfg("etermin"))
        CraftNote.Init(cfg("craftnote"))
        Upload.Init(cfg("upload"))
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("Services listening on port " & args(0))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Dim sPfad As String = ctx.Request.RawUrl.Split("?"c)(0)
                Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl)
                Dim teile As String() = sPfad.Trim("/"c).Split("/"c)
                Select Case teile(0).ToLowerInvariant()
                    Case "omd" : Omd.Handle(ctx, teile)
                    Case "etermin" : ETermin.Handle(ctx, teile)
                    Case "craftnote" : CraftNote.Handle(ctx, teile)
                    Case "upload" : Upload.Handle(ctx, teile)
                    Case Else : Send(ctx, 404, "{""error"":""not found""}")
                End Select
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Try
                    Send(ctx, 500, New JObject From {{"error", ex.Message}}.ToString())
                Catch
                End Try
            End Try
        Loop
    End Sub

    ''' <summary>Parses a raw query or form body: split on &amp; and the first =, percent-decode, and
    ''' leave a + as it is (eTermin sends phone numbers like +49 unescaped). Keys ignore case.</summary>
    Function Query(ctx As HttpListenerContext) As Dictionary(Of String, String)
        Dim raw As String = ctx.Request.RawUrl
        Return ParseQuery(If(raw.Contains("?"), raw.Substring(raw.IndexOf("?"c) + 1), ""))
    End Function

    Function ParseQuery(s As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each p In s.Split("&"c)
            If p = "" Then Continue For
            Dim i As Integer = p.IndexOf("="c)
            Dim k As String = Uri.UnescapeDataString(If(i < 0, p, p.Substring(0, i)))
            d(k) = If(i < 0, "", Uri.UnescapeDataString(p.Substring(i + 1)))
        Next
        Return d
    End Function

    Function Body(ctx As HttpListenerContext) As String
        Using r As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            Return r.ReadToEnd()
        End Using
    End Function

    Sub Send(ctx As HttpListenerContext, status As Integer, sBody As String)
        SendBytes(ctx, status, Encoding.UTF8.GetBytes(sBody), "application/json; charset=utf-8")
    End Sub

    Sub SendBytes(ctx As HttpListenerContext, status As Integer, b As Byte(), contentType As String)
        Dim r As HttpListenerResponse = ctx.Response
        r.StatusCode = status
        r.ContentType = contentType
        r.ContentLength64 = b.Length
        r.OutputStream.Write(b, 0, b.Length)
        r.Close()
    End Sub

End Module
