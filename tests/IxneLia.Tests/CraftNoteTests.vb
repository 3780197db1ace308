Imports Xunit

''' <summary>Projects at the project service (the stand-in started by the test command).</summary>
Public Class CraftNoteTests
    Private Function NewCmd(Optional sKey As String = "cn-key-123") As IxneLia.Cmd08_CraftNote
        Return New IxneLia.Cmd08_CraftNote With {.mURL = ServicesUrl & "craftnote/api/v1", .mAPIKey = sKey}
    End Function

    <Fact>
    Public Sub Posted_projects_come_back_from_Get_projects()
        Dim cn = NewCmd()
        ' Request_Post returns the JSON answer as XML under /root, and the service gives the
        ' project its id.
        Dim x = cn.Request_Post("projects", "{""name"":""Bad Müller"",""projectType"":""PROJECT"",""orderNumber"":""P26-0001""}")
        Assert.Equal("Bad Müller", x.SelectSingleNode("/root/name").InnerText)
        Dim sId = x.SelectSingleNode("/root/id").InnerText
        Assert.NotEqual("", sId)
        ' test_Projects_post posts a project named "RestApi Test 1", as the lookup by that name
        ' below shows.
        cn.test_Projects_post()
        Dim all = cn.Get_projects()
        ' Get_projects lists each project as a /root/projects element, and the XPath predicate
        ' picks out the posted one by its id.
        Assert.NotNull(all.SelectSingleNode("/root/projects[id='" & sId & "']"))
        Assert.NotNull(all.SelectSingleNode("/root/projects[name='RestApi Test 1']"))
        ' the response is kept in PathTemp
        Dim saved As New Xml.XmlDocument
        saved.Load(IxneLia.cEinst.PathTemp & "craftnode_get_projects_response.xml")
        Assert.Equal(all.OuterXml, saved.OuterXml)
    End Sub

    <Fact>
    Public Sub A_wrong_key_or_a_project_without_name_gives_Nothing()
        ' Both failures come back as Nothing rather than as an exception.
        Assert.Null(NewCmd("falsch").Get_projects())
        Assert.Null(NewCmd().Request_Post("projects", "{""projectType"":""PROJECT""}"))
    End Sub

    <Fact>
    Public Sub Special_characters_of_the_endpoint_are_escaped_once()
        ' A listener of the test's own on a fixed port records the raw URL exactly as it arrives.
        Using l As New Net.HttpListener
            l.Prefixes.Add("http://127.0.0.1:18766/")
            l.Start()
            Dim url = Threading.Tasks.Task.Run(Function()
                                                   Dim ctx = l.GetContext()
                                                   ctx.Response.Close(Text.Encoding.UTF8.GetBytes("{}"), False)
                                                   Return ctx.Request.RawUrl
                                               End Function)
            Dim cn As New IxneLia.Cmd08_CraftNote With {.mURL = "http://127.0.0.1:18766/api/v1"}
            cn.Request_Get("projects?street=Brandenburgstraße 1")
            ' ß becomes its UTF-8 bytes %C3%9F and the space becomes %20. A second round of
            ' escaping would have turned these into %25C3 and the like.
            Assert.Equal("/api/v1/projects?street=Brandenburgstra%C3%9Fe%201", url.Result)
        End Using
    End Sub
End Class
