''' <summary>
''' Result of every public job: isOK and ErrorMsg for the caller's check, par0 to par4 for the
''' values a job hands back (par0 "OK"/"Error"/"Msg", par1 the message text, ...).
''' </summary>
Public Class ixneLiaResult
    Public Property isOK As Boolean = False
    Public Property ErrorMsg As String = ""
    Public Property par0 As String = ""
    Public Property par1 As String = ""
    Public Property par2 As String = ""
    Public Property par3 As String = ""
    Public Property par4 As String = ""
End Class
