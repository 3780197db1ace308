' Stand-in for the CraftNote project service used by Cmd08_CraftNote: the projects, kept in memory.
' Every request needs an API key from the config ("craftnote") in the header X-CN-API-Key.
Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' Unlike the real service, projects exist only in this process, so a restart loses them; only a
''' path ending in "projects" answers, and every other resource gives 404.
''' </summary>
Module CraftNote

    Private ReadOnly mKeys As New HashSet(Of String)
    Private ReadOnly mProjekte As New JArray

    Sub Init(cfg As JToken)
        For Each k In cfg("apiKeys")
            mKeys.Add(CStr(k))
        Next
    End Sub

    ' /craftnote/[api/v1/]projects
    Sub Handle(ctx As HttpListenerContext, teile As String())
        If Not mKeys.Contains(If(ctx.Request.Headers("X-CN-API-Key"), "")) Then
            Send(ctx, 401, "{""error"":""unauthorized""}") : Return
        End If
        If teile(teile.Length - 1) <> "projects" Then Send(ctx, 404, "{""error"":""not found""}") : Return
        Select Case ctx.Request.HttpMethod
            Case "GET"
                Send(ctx, 200, New JObject From {{"projects", mProjekte}, {"count", mProjekte.Count}}.ToString())
            Case "POST"
                Dim p As JObject
                Try
                    p = JObject.Parse(Body(ctx))
                Catch ex As Exception
                    Send(ctx, 400, New JObject From {{"error", ex.Message}}.ToString()) : Return
                End Try
                If p("name")?.Type <> JTokenType.String OrElse CStr(p("name")) = "" OrElse
                    p("projectType")?.Type <> JTokenType.String OrElse CStr(p("projectType")) = "" Then
                    Send(ctx, 400, "{""error"":""name and projectType are required""}") : Return
                End If
                Dim neu As New JObject From {{"id", Guid.NewGuid().ToString()}, {"name", p("name")},
                    {"projectType", p("projectType")}, {"orderNumber", If(p("orderNumber"), "")},
                    {"creationDate", Date.UtcNow.ToString("o")}}
                mProjekte.Add(neu)
                Send(ctx, 201, neu.ToString())
            Case Else
                Send(ctx, 405, "{""error"":""method not allowed""}")
        End Select
    End Sub

End Module
