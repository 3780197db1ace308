' Stand-in for the OMD service (supplier article master data) used by Cmd07_OMD: the OAuth token
' endpoint, the product data by supplierPid and data package, and the products' pictures and PDF
' documents. Clients, users, customer rebates and the catalogue come from the config ("omd").
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

''' <summary>
''' Issued tokens live only in this process, so a restart invalidates them all, and the products are
''' whatever the config lists rather than real supplier master data.
''' </summary>
Module Omd

    Private Class TokenInfo
        Public Kunde As String
        Public Ablauf As Date
    End Class

    Private mCfg As JToken
    Private ReadOnly mTokens As New Dictionary(Of String, TokenInfo)

    Sub Init(cfg As JToken)
        mCfg = cfg
    End Sub

    ' /omd/token, /omd/<version>/product[/bySupplierPID], /omd/files/<supplierPid>/<name>
    Sub Handle(ctx As HttpListenerContext, teile As String())
        Dim m As String = ctx.Request.HttpMethod
        If teile.Length = 2 AndAlso teile(1) = "token" AndAlso m = "POST" Then
            Token(ctx)
        ElseIf teile.Length >= 4 AndAlso teile(1) = "files" AndAlso m = "GET" Then
            Datei(ctx, teile)
        ElseIf Array.IndexOf(teile, "product") > 0 AndAlso m = "GET" Then
            Produktdaten(ctx)
        Else
            Send(ctx, 404, "{""error"":""not found""}")
        End If
    End Sub

    Private Function Wert(d As Dictionary(Of String, String), k As String) As String
        Return If(d.ContainsKey(k), d(k), "")
    End Function

    Private Function Finde(liste As JToken, key As String, value As String) As JToken
        If liste Is Nothing Then Return Nothing
        Return liste.FirstOrDefault(Function(x) String.Equals(CStr(x(key)), value, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Sub Token(ctx As HttpListenerContext)
        Dim f = ParseQuery(Body(ctx))
        Dim grant As String = Wert(f, "grant_type")
        If grant <> "client_credentials" AndAlso grant <> "password" Then
            Send(ctx, 400, "{""error"":""unsupported_grant_type""}") : Return
        End If
        Dim client As JToken = Finde(mCfg("clients"), "client_id", Wert(f, "client_id"))
        If client Is Nothing OrElse Wert(f, "client_secret") <> If(CStr(client("client_secret")), "") Then
            Send(ctx, 401, "{""error"":""invalid_client""}") : Return
        End If
        ' Password grant: the user must match. A username "name<TAB>customerId" binds the token to
        ' that customer, who must be the user's.
        Dim sKunde As String = ""
        If grant = "password" Then
            Dim u As String() = Wert(f, "username").Split(ControlChars.Tab)
            Dim user As JToken = Finde(mCfg("users"), "username", u(0))
            If u.Length > 1 Then sKunde = u(1)
            If user Is Nothing OrElse Wert(f, "password") <> CStr(user("password")) OrElse
                (sKunde <> "" AndAlso sKunde <> CStr(user("customerId"))) Then
                Send(ctx, 401, "{""error"":""invalid_grant""}") : Return
            End If
        End If
        Dim scope As String = Wert(f, "scope")
        Dim erlaubt = If(client("scopes"), New JArray()).Select(Function(s) CStr(s)).ToList()
        If scope.Split(" "c).Any(Function(s) s <> "" AndAlso Not erlaubt.Contains(s)) Then
            Send(ctx, 400, "{""error"":""invalid_scope""}") : Return
        End If
        Dim laufzeit As Integer = If(mCfg.Value(Of Integer?)("tokenLifetime"), 3600)
        Dim t As String = Guid.NewGuid().ToString("N")
        mTokens(t) = New TokenInfo With {.Kunde = sKunde, .Ablauf = Now.AddSeconds(laufzeit)}
        Send(ctx, 200, New JObject From {{"access_token", t}, {"token_type", "Bearer"}, {"expires_in", laufzeit}, {"scope", scope}}.ToString())
    End Sub

    ' Nothing when the Bearer token is missing, unknown or expired.
    Private Function Angemeldet(ctx As HttpListenerContext) As TokenInfo
        Dim a As String = If(ctx.Request.Headers("Authorization"), "")
        Dim info As TokenInfo = Nothing
        If a.StartsWith("Bearer ", StringComparison.OrdinalIgnoreCase) AndAlso
            mTokens.TryGetValue(a.Substring(7).Trim(), info) AndAlso info.Ablauf > Now Then Return info
        Return Nothing
    End Function

    Private Sub Produktdaten(ctx As HttpListenerContext)
        Dim info As TokenInfo = Angemeldet(ctx)
        If info Is Nothing Then Send(ctx, 401, "{""error"":""invalid_token""}") : Return
        Dim q = Query(ctx)
        Dim pid As String = Wert(q, "supplierPid"), sKunde As String = Wert(q, "customerId")
        If pid = "" Then Send(ctx, 400, "{""error"":""supplierPid missing""}") : Return
        If info.Kunde <> "" AndAlso sKunde <> "" AndAlso sKunde <> info.Kunde Then
            Send(ctx, 403, "{""error"":""customerId does not match the token""}") : Return
        End If
        Dim p As JToken = Finde(mCfg("products"), "supplierPid", pid)
        If p Is Nothing Then
            Send(ctx, 404, New JObject From {{"error", "not found"}, {"supplierPid", pid}}.ToString()) : Return
        End If
        Dim o As New JObject
        For Each k In {"supplierPid", "gtin", "manufacturerId", "manufacturerIdType", "manufacturerPid"}
            o(k) = If(p(k), New JValue(""))
        Next
        Dim pakete = Wert(q, "datapackage").ToLowerInvariant().Split("|"c, ","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
        If pakete.Count = 0 Then pakete.Add("basic")
        For Each pk In pakete
            Select Case pk
                Case "basic", "additional", "descriptions", "logistics", "sparepartlists"
                    If p(pk) IsNot Nothing Then o(pk) = p(pk).DeepClone()
                Case "prices"
                    o(pk) = Preise(p, sKunde)
                Case "pictures", "documents"
                    Dim a As New JArray
                    For Each d In If(p(pk), New JArray())
                        Dim name As String = CStr(d("name"))
                        a.Add(New JObject From {
                            {"url", "http://" & ctx.Request.Url.Authority & "/omd/files/" & Uri.EscapeDataString(CStr(p("supplierPid"))) & "/" & name},
                            {"urlThumbnail", ""}, {"type", d("type")}, {"substituteId", False},
                            {"description", d("description")}, {"sortOrder", a.Count + 1},
                            {"size", Inhalt(p, name).Length}, {"filename", CStr(p("supplierPid")) & "_" & name}})
                    Next
                    o(pk) = a
            End Select
        Next
        Send(ctx, 200, o.ToString())
    End Sub

    ' The catalogue's prices, plus the net price for the customer: list price less his rebate.
    Private Function Preise(p As JToken, sKunde As String) As JObject
        Dim o As JObject = If(TryCast(p("prices"), JObject), New JObject()).DeepClone()
        Dim lp As JToken = o("listPrice")
        If sKunde <> "" AndAlso lp IsNot Nothing Then
            Dim k As JToken = Finde(mCfg("customers"), "customerId", sKunde)
            Dim rabatt As Decimal = If(k Is Nothing, 0D, CDec(k("rebatePercent")))
            o("netPrice") = New JObject From {{"value", Math.Round(CDec(lp("value")) * (1D - rabatt / 100D), 2)},
                                              {"basis", lp("basis")}, {"quantityUnit", lp("quantityUnit")}}
        End If
        Return o
    End Function

    Private Sub Datei(ctx As HttpListenerContext, teile As String())
        If ctx.Request.Headers("Authorization") IsNot Nothing AndAlso Angemeldet(ctx) Is Nothing Then
            Send(ctx, 401, "{""error"":""invalid_token""}") : Return
        End If
        Dim p As JToken = Finde(mCfg("products"), "supplierPid", Uri.UnescapeDataString(teile(2)))
        Dim name As String = Uri.UnescapeDataString(teile(3))
        If teile.Length <> 4 OrElse p Is Nothing OrElse Not {"pictures", "documents"}.Any(Function(s) Finde(p(s), "name", name) IsNot Nothing) Then
            Send(ctx, 404, "{""error"":""not found""}") : Return
        End If
        Dim ext As String = Path.GetExtension(name).ToLowerInvariant()
        SendBytes(ctx, 200, Inhalt(p, name), If(ext = ".pdf", "application/pdf", If(ext = ".png", "image/png", "image/jpeg")))
    End Sub

    ' The file's bytes, made from the product: a picture with its number and name, or a PDF page.
    Private Function Inhalt(p As JToken, name As String) As Byte()
        Dim pid As String = CStr(p("supplierPid"))
        Dim text As String = If(CStr(p.SelectToken("basic.productShortDescr")), "")
        Dim ext As String = Path.GetExtension(name).ToLowerInvariant()
        If ext = ".pdf" Then Return Pdf({pid, text, name})
        Using bmp As New Bitmap(320, 240), g As Graphics = Graphics.FromImage(bmp),
              f As New Font(FontFamily.GenericSansSerif, 16), ms As New MemoryStream()
            g.Clear(Color.FromArgb(200, 200 - name.Length * 5 Mod 100, 120 + pid.Length * 7 Mod 100))
            g.DrawString(pid & vbLf & name & vbLf & text, f, Brushes.Black, 10, 10)
            bmp.Save(ms, If(ext = ".png", ImageFormat.Png, ImageFormat.Jpeg))
            Return ms.ToArray()
        End Using
    End Function

    ' A one-page PDF with the given lines, written as PDF syntax; the content stream is padded with
    ' blanks so that the file has at least 2 KiB (the caller skips documents under 1 KiB).
    Private Function Pdf(zeilen As String()) As Byte()
        Dim s As New StringBuilder("BT /F1 14 Tf 50 790 Td 20 TL")
        For Each z In zeilen
            s.Append(" (" & z.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj T*")
        Next
        s.Append(" ET" & vbLf)
        s.Append(" "c, Math.Max(0, 1700 - s.Length))
        Dim obj As String() = {
            "<< /Type /Catalog /Pages 2 0 R >>",
            "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
            "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
            "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
            "<< /Length " & s.Length & " >>" & vbLf & "stream" & vbLf & s.ToString() & vbLf & "endstream"}
        Dim pdfText As New StringBuilder("%PDF-1.4" & vbLf)
        Dim xref As New StringBuilder("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf)
        For i = 0 To obj.Length - 1
            xref.Append(pdfText.Length.ToString("0000000000") & " 00000 n " & vbLf)
            pdfText.Append((i + 1) & " 0 obj" & vbLf & obj(i) & vbLf & "endobj" & vbLf)
        Next
        Dim start As Integer = pdfText.Length
        pdfText.Append(xref).Append("trailer << /Size 6 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & start & vbLf & "%%EOF" & vbLf)
        Return Encoding.GetEncoding(28591).GetBytes(pdfText.ToString())
    End Function

End Module
