' Sends GET and POST requests to a REST service under mURL and turns each JSON reply into an
' XmlDocument, authenticating with mAPIKey in a request header. Get_projects and
' test_Projects_post are thin callers of Request_Get and Request_Post. Those two share the same
' steps: force TLS 1.2, build and escape the URL, send the request, read the body through
' GetResponseText, convert it under a root element and save a copy in the temp folder. Both return
' Nothing for a 204 reply, a failed request or an error.
Imports System
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp
Imports sevDTA

Public Class Cmd08_CraftNote

    Public Property mAPIKey As String = "YOUR_CRAFTNOTE_API_KEY"
    ''' <summary>
    ''' Base address without a trailing slash; the request methods append "/" and the resource name,
    ''' e.g. "projects" gives mURL &amp; "/projects".
    ''' </summary>
    Public Property mURL As String = "https://europe-west1-craftnote-live.cloudfunctions.net/api/v1"

    ''' <summary>
    ''' Returns Nothing when the service answers 204 or with an error status, so callers must check
    ''' for Nothing before reading the document.
    ''' </summary>
    Public Function Get_projects() As XmlDocument
        Dim sFunc As String = "Sub ApiRequest.api_request "
        Dim xmlLogin As XmlDocument = Nothing
        Try
            xmlLogin = Me.Request_Get("projects")
        Catch ex As Exception
            msgError(ex)
        End Try
        Return xmlLogin
    End Function

    Public Function Request_Get(sPar As String, Optional iOffset As Integer = 0, Optional iLimit As Integer = 0) As XmlDocument
        Dim sFunc As String = "Sub ApiRequest.api_request "
        Dim ret As XmlDocument = Nothing
        Try
            ' Sets the protocol for the whole process, so later connections made by any code in it
            ' also use TLS 1.2; it must be set before the request is created.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sURL As String = mURL & "/" & sPar
            ' Escapes the whole URL at once: spaces and non-ASCII letters become percent-encoded
            ' UTF-8, while / ? & stay as they are, so sPar may carry a path or a query string.
            sURL = Uri.EscapeUriString(sURL)  'Sonderzeichen Brandenburgstraße, Straße


            Dim http As HttpWebRequest = WebRequest.Create(sURL)
            http.Method = "GET"
            http.Accept = "application/json"
            http.Headers.Add("X-CN-API-Key", mAPIKey)
            http.ContentType = "application/json"
            http.Accept = "application/json"


            Dim dLogin As DateTime = Now()

            Dim response As HttpWebResponse

            Try
                ' GetResponse throws a WebException for error statuses such as 401 or 404; the
                ' empty handler below then leaves ret as Nothing.
                response = DirectCast(http.GetResponse(), HttpWebResponse)
                Dim sc As HttpStatusCode = response.StatusCode
                If response.StatusCode = HttpStatusCode.NoContent Then
                    '204 Antwort: Es gibt keinen Inhalt, der zurückgegeben werden könnte.
                    response.Close()
                Else
                    Dim responseText As String = GetResponseText(response)
                    ' Wrapping the JSON under an element named root gives the XML document a
                    ' single root even when the JSON top level holds several properties.
                    ret = JsonConvert.DeserializeXmlNode(responseText, "root")
                    Dim sPar_xYz As String = sPar
                    ' Each call for the same sPar overwrites the previous copy, e.g. "projects"
                    ' writes craftnode_get_projects_response.xml in cEinst.PathTemp.
                    ret.Save(cEinst.PathTemp & "craftnode_get_" & sPar_xYz & "_response.xml")
                End If

            Catch ex As WebException

            End Try
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Posts a fixed sample project with name, projectType and orderNumber to "projects"; the
    ''' returned document is discarded and any exception is swallowed.
    ''' </summary>
    Public Function test_Projects_post()
        Try
            Dim json = New JObject()
            json.Add("name", "RestApi Test 1")
            json.Add("projectType", "PROJECT")
            json.Add("orderNumber", "P21-0001")
            Dim st As String = json.ToString()

            Me.Request_Post("projects", st)

        Catch ex As Exception

        End Try

    End Function
    Public Function Request_Post(sPar As String, sBody As String) As XmlDocument
        Dim sFunc As String = "Sub ApiRequest.api_request "
        Dim ret As XmlDocument = Nothing
        Try
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sURL As String = mURL & "/" & sPar
            sURL = Uri.EscapeUriString(sURL)  'Sonderzeichen Brandenburgstraße, Straße

            Dim http As HttpWebRequest = WebRequest.Create(sURL)
            http.Method = "POST"
            http.Accept = "application/json"
            http.Headers.Add("X-CN-API-Key", mAPIKey)
            http.ContentType = "application/json"
            http.Accept = "application/json"


            Dim dLogin As DateTime = Now()

            Dim response As HttpWebResponse

            Dim utf8Encoding = Encoding.UTF8
            ' ContentLength must be the byte count of the UTF-8 body, not its character count:
            ' "Größe" is 5 characters but 7 bytes.
            Dim requestBody As Byte() = utf8Encoding.GetBytes(sBody)

            ' HttpWebRequest needs the length set before GetRequestStream is called; setting it
            ' afterwards throws.
            http.ContentLength = requestBody.Length


            Dim requestStream As Stream = http.GetRequestStream()
            requestStream.Write(requestBody, 0, requestBody.Length)

            Try
                response = DirectCast(http.GetResponse(), HttpWebResponse)
                Dim sc As HttpStatusCode = response.StatusCode
                If response.StatusCode = HttpStatusCode.NoContent Then
                    '204 Antwort: Es gibt keinen Inhalt, der zurückgegeben werden könnte.
                    response.Close()
                Else
                    Dim responseText As String = GetResponseText(response)
                    ret = JsonConvert.DeserializeXmlNode(responseText, "root")
                    Dim sPar_xYz As String = sPar
                    ' Same naming as the GET copy but with craftnode_post_ as prefix, so GET and
                    ' POST replies for one resource do not overwrite each other.
                    ret.Save(cEinst.PathTemp & "craftnode_post_" & sPar_xYz & "_response.xml")
                End If

            Catch ex As WebException

            End Try
        Catch ex As Exception
            msgError(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Reads the whole body as text; if reading throws a WebException, the result stays the empty
    ''' string rather than a partial body.
    ''' </summary>
    Public Function GetResponseText(response As WebResponse) As String
        Dim responseText As String = ""
        Try
            ' The reader closes the response, so its connection is free for the next request.
            Using reader As New StreamReader(response.GetResponseStream())
                responseText = reader.ReadToEnd()
            End Using
        Catch ex As WebException
        End Try
        Return responseText
    End Function
End Class
