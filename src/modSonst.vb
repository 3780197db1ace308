Imports System.IO
''' <summary>
''' Error reporting. The jobs run unattended: an error goes to the error log and to standard
''' error, never to a dialog, and reporting never throws.
''' </summary>
Public Module modSonst
    Public Sub msgError(ex As Exception, Optional sInfo As String = "")
        If IsNothing(ex) Then Exit Sub
        WriteErrorLog(str_sNLs(ex.Message, sInfo) & vbCrLf & ex.StackTrace)
    End Sub
    Public Sub msgError(sMsg As String)
        WriteErrorLog(sMsg)
    End Sub
    Public Sub WriteErrorLog(s As String)
        Try
            Console.Error.WriteLine(s)
            File.AppendAllText(cEinst.PathTemp & "IxneLia_Error.log", Date.Now.ToString("s") & " " & s & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub
End Module

''' <summary>Web service log of Tab_AnlagenTypen; it writes to the same error log.</summary>
Public Class cWSLog
    Public Shared Sub WriteLog(s1 As String, sErrTxt As String, s3 As String, iLevel As Integer, sMessage As String, sStack As String)
        WriteErrorLog(str_sNLs(sErrTxt, sMessage) & vbCrLf & sStack)
    End Sub
End Class

Public Module modApp
End Module
