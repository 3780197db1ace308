' Stand-in for eTermin (online appointment booking) used by Cmd19_eTermin: calendars, appointments
' and the change feed behind the sync token. Every request is signed: header publickey, a salt and
' signature = Base64(HMAC-SHA256(UTF8(privateKey), UTF8(salt))). Keys and calendars come from the
' config ("etermin"); the appointments live in memory.
Imports System.Globalization
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports Newtonsoft.Json.Linq

''' <summary>
''' Only calendar, appointment and appointmentsync are served, and every other resource gives 404,
''' where the real booking service offers many more; a restart drops all appointments and change
''' numbers.
''' </summary>
Module ETermin

    Private Class Termin
        Public IID As Integer, GUID As String, CalendarID As Integer
        Public Start, Ende, CreationDate As Date
        Public CreatedSeq, ChangedSeq As Integer
        Public Deleted As Boolean
        Public Werte As New Dictionary(Of String, String)
    End Class

    ' Query key → JSON key of the address and text fields.
    Private ReadOnly mFelder As String(,) = {{"notes", "Notes"}, {"lastname", "LastName"}, {"street", "Street"}, {"zip", "ZIP"}, {"city", "City"}, {"phone", "Phone"}}
    Private ReadOnly mKeys As New Dictionary(Of String, String)
    Private ReadOnly mKalender As New Dictionary(Of Integer, String)
    Private ReadOnly mTermine As New List(Of Termin)
    Private mSeq As Integer          ' number of the last change; a sync token is the next one
    Private mNextIID As Integer = 1001

    Sub Init(cfg As JToken)
        For Each k In cfg("keys")
            mKeys(CStr(k("publicKey"))) = CStr(k("privateKey"))
        Next
        For Each c In cfg("calendars")
            mKalender(CInt(c("CalendarID"))) = CStr(c("CalendarName"))
        Next
    End Sub

    ' /etermin/[api/]<calendar|appointment|appointmentsync>
    Sub Handle(ctx As HttpListenerContext, teile As String())
        Dim h = ctx.Request.Headers
        Dim priv As String = Nothing
        If h("publickey") Is Nothing OrElse h("salt") Is Nothing OrElse Not mKeys.TryGetValue(h("publickey"), priv) OrElse
            h("signature") <> Convert.ToBase64String(New HMACSHA256(Encoding.UTF8.GetBytes(priv)).ComputeHash(Encoding.UTF8.GetBytes(h("salt")))) Then
            Send(ctx, 401, "{""Status"":401,""Message"":""invalid signature""}") : Return
        End If
        Dim q = Query(ctx)
        Dim m As String = ctx.Request.HttpMethod
        If m = "GET" Then ctx.Response.AddHeader("SyncToken", CStr(mSeq + 1))
        Select Case teile(teile.Length - 1).ToLowerInvariant() & " " & m
            Case "calendar GET"
                Dim a As New JArray
                For Each c In mKalender
                    If Not q.ContainsKey("calendarid") OrElse q("calendarid") = CStr(c.Key) Then
                        a.Add(New JObject From {{"CalendarID", c.Key}, {"CalendarName", c.Value}})
                    End If
                Next
                Send(ctx, 200, a.ToString())
            Case "appointment GET"
                Dim kal As Integer, von As Date
                If Not Integer.TryParse(Wert(q, "calendarid"), kal) OrElse Not mKalender.ContainsKey(kal) OrElse Not Datum(Wert(q, "start"), von) Then
                    Send(ctx, 400, "{""Status"":400}") : Return
                End If
                Dim nachErstellung As Boolean = Wert(q, "bycreationdate") = "true"
                Liste(ctx, mTermine.Where(Function(t) Not t.Deleted AndAlso t.CalendarID = kal AndAlso
                                              If(nachErstellung, t.CreationDate, t.Start) >= von).OrderBy(Function(t) t.Start), 0)
            Case "appointmentsync GET"
                Dim ab As Integer
                If Not Integer.TryParse(Wert(q, "synctoken"), ab) OrElse ab < 1 Then Send(ctx, 400, "{""Status"":400}") : Return
                Liste(ctx, mTermine.Where(Function(t) t.ChangedSeq >= ab).OrderBy(Function(t) t.ChangedSeq), ab)
            Case "appointment POST"
                Dim kal As Integer
                If Not Integer.TryParse(Wert(q, "calendarid"), kal) OrElse Not mKalender.ContainsKey(kal) Then
                    Send(ctx, 404, "{""Status"":404}") : Return
                End If
                Dim t As New Termin With {.IID = mNextIID, .GUID = Guid.NewGuid().ToString(), .CalendarID = kal, .CreationDate = Now}
                If Not Setzen(ctx, q, t) Then Return
                mSeq += 1
                t.CreatedSeq = mSeq : t.ChangedSeq = mSeq
                mNextIID += 1
                mTermine.Add(t)
                Antwort(ctx, t)
            Case "appointment PUT"
                Dim t As Termin = Finde(Wert(q, "id"))
                If t Is Nothing OrElse t.Deleted Then Send(ctx, 404, "{""Status"":404}") : Return
                If Not Setzen(ctx, q, t) Then Return
                mSeq += 1
                t.ChangedSeq = mSeq
                Antwort(ctx, t)
            Case "appointment DELETE"
                Dim t As Termin = Finde(Wert(q, "appid"))
                If t Is Nothing Then Send(ctx, 404, "{""Status"":404}") : Return
                If Not t.Deleted Then
                    mSeq += 1
                    t.Deleted = True
                    t.ChangedSeq = mSeq
                End If
                Antwort(ctx, t)
            Case Else
                Send(ctx, 404, "{""Status"":404}")
        End Select
    End Sub

    Private Function Wert(d As Dictionary(Of String, String), k As String) As String
        Return If(d.ContainsKey(k), d(k), "")
    End Function

    Private Function Datum(s As String, ByRef d As Date) As Boolean
        Return Date.TryParseExact(s, {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
    End Function

    Private Function Finde(id As String) As Termin
        Return mTermine.FirstOrDefault(Function(t) t.GUID = id OrElse CStr(t.IID) = id)
    End Function

    ' Start, end and the text fields from the query; 400 (and False) for a missing or bad period.
    Private Function Setzen(ctx As HttpListenerContext, q As Dictionary(Of String, String), t As Termin) As Boolean
        Dim s, e As Date
        If Not Datum(Wert(q, "start"), s) OrElse Not Datum(Wert(q, "end"), e) OrElse e < s Then
            Send(ctx, 400, "{""Status"":400,""Message"":""invalid start or end""}") : Return False
        End If
        t.Start = s : t.Ende = e
        For i = 0 To mFelder.GetUpperBound(0)
            t.Werte(mFelder(i, 1)) = Wert(q, mFelder(i, 0))
        Next
        Return True
    End Function

    Private Sub Antwort(ctx As HttpListenerContext, t As Termin)
        Send(ctx, 200, New JObject From {{"ID", t.GUID}, {"IID", t.IID}, {"Status", 200}}.ToString())
    End Sub

    ' The appointments as a JSON array. ab = 0: plain list (status "U"); else the change feed from
    ' change number ab on: "D" deleted, "I" created since then, "U" changed.
    Private Sub Liste(ctx As HttpListenerContext, termine As IEnumerable(Of Termin), ab As Integer)
        Const f As String = "yyyy-MM-dd HH:mm:ss"
        Dim a As New JArray
        For Each t In termine
            Dim o As New JObject From {
                {"ID", t.IID}, {"ExternalID", t.GUID}, {"CalendarID", t.CalendarID},
                {"CalendarName", If(mKalender.ContainsKey(t.CalendarID), mKalender(t.CalendarID), "")},
                {"StartDateTime", t.Start.ToString(f, CultureInfo.InvariantCulture)}, {"EndDateTime", t.Ende.ToString(f, CultureInfo.InvariantCulture)},
                {"CreationDate", t.CreationDate.ToString(f, CultureInfo.InvariantCulture)}}
            For Each w In t.Werte
                o(w.Key) = w.Value
            Next
            o("SyncStatus") = If(t.Deleted, "D", If(ab > 0 AndAlso t.CreatedSeq >= ab, "I", "U"))
            a.Add(o)
        Next
        Send(ctx, 200, a.ToString())
    End Sub

End Module
