' Converts JSON files to XML and pretty-prints JSON text, reporting the outcome through the shared
' Res property. Each method sets Res.par0 to "OK" or "Error", with the message in par1.
' Json_FileFormat relies on Json_Format having set Res before it checks for "Error".
Imports System
Imports System.IO
Imports Google.Apis.Calendar.v3.Data
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class Cmd06_Json

    Public Property Res As New ixneLiaResult
    Public Function Json_2Xml(sFileJson As String, sFileXml As String, sRoot As String) As Boolean
        Dim bRet As Boolean = False
        Try
            ProBar1_set("RTF_2PlainText ...", 0, 0)
            Dim sJsonText As String = File_ReadAllText(sFileJson)
            ' The JSON is placed under an element named sRoot so the XML has a single root;
            ' XNode.ToString writes it indented.
            Dim XMLText As String = JsonConvert.DeserializeXNode(sJsonText, sRoot).ToString()
            File_WriteAllText(sFileXml, XMLText, True)
            bRet = True
            Me.Res.par0 = "OK"
        Catch ex As Exception
            Me.Res.par0 = "Error"
            Me.Res.par1 = ex.Message
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Json_FileFormat: Formatieren einer json Datei (UnFormated - Schön, Lesefreundlich)
    ''' </summary>
    ''' <param name="sFileInput">Input File, UnFormated</param>
    ''' <param name="sFileOutput">Output File, Formatiert </param>
    ''' <returns></returns>
    Public Function Json_FileFormat(sFileInput As String, sFileOutput As String) As Boolean
        Dim bRet As Boolean = False
        Try
            ProBar1_set("Json_FileFormat ...", 0, 0)
            Dim sJsonText As String = File_ReadAllText(sFileInput)
            Dim XMLText As String = Json_Format(sJsonText)
            ' Json_Format catches its own errors and returns an empty string, so Res is the only
            ' sign of a parse failure; without this check an empty output file would be written.
            If Me.Res.par0 = "Error" Then Return bRet
            File_WriteAllText(sFileOutput, XMLText, False)
            bRet = True
            Me.Res.par0 = "OK"
        Catch ex As Exception
            Me.Res.par0 = "Error"
            Me.Res.par1 = ex.Message
        End Try
        Return bRet
    End Function
    Public Function Json_Format(sJsonUnFormated As String) As String
        Dim sJsonFormated As String = ""
        Try
            ' JObject.Parse accepts only an object at the top level; a JSON array there ends in
            ' "Error".
            Dim parsedJson As JObject = JObject.Parse(sJsonUnFormated)
            sJsonFormated = parsedJson.ToString()
            Me.Res.par0 = "OK"
        Catch ex As Exception
            Me.Res.par0 = "Error"
            Me.Res.par1 = ex.Message
        End Try
        Return sJsonFormated
    End Function

End Class
