''' <summary>
''' One run of a job in the Log table: start inserts the row, Ende writes its end time.
''' </summary>
Public Class Tab_Log
    Inherits Tab_Log_Base

    ''' <summary>The row that start inserted and Ende has not closed yet.</summary>
    Private Shared mLauf As Tab_Log

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _PNGUID As String)
        MyBase.New(_PNGUID)
    End Sub

    ''' <summary>
    ''' Inserts the Log row of a run of sVorgang: a new PNGUID, the start time, PC, program and data
    ''' path, Windows user and library version. EndeDateTime stays unset (NULL) until Ende. The
    ''' callers always pass False as b; nothing here depends on it.
    ''' </summary>
    Public Shared Sub start(sVorgang As String, b As Boolean)
        Try
            Dim L As New Tab_Log
            L.PNGUID = GUID_Create()
            L.Version = GetType(Tab_Log).Assembly.GetName().Version.ToString()
            L.Vorgang = sVorgang
            L.StartDateTime = Date.Now
            L.PC = Environment.MachineName
            L.Programmpfad = ApplicationPath()
            L.Datenpfad = cEinst.Datenpfad
            L.WinBenutzer = Environment.UserName
            mLauf = If(L.Insert(), L, Nothing)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the end time into the row of the open run; without one nothing is written. The Log
    ''' row has no column for the result, so res is not stored.
    ''' </summary>
    Public Shared Sub Ende(res As ixneLiaResult)
        Try
            If mLauf Is Nothing Then Exit Sub
            mLauf.EndeDateTime = Date.Now
            mLauf.Update()
            mLauf = Nothing
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

End Class
