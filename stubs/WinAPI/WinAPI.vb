' Stand-in for Windows' gdi32 printer device context (CreateDC, DeleteDC), which does not exist
' here. A printer is a folder below PathTemp & "Drucker\" named after it (PathTemp: appSettings of
' the host's .config, default the system temp folder). The DynaPDF stand-in's PrintPDFFile writes
' the printed pages as a PDF into the folder behind the handle.
Imports System.Configuration
Imports System.IO

Public NotInheritable Class WinAPI

    Private Shared ReadOnly mDrucker As New Dictionary(Of IntPtr, String)
    Private Shared mLetzterDC As Integer = 0

    ''' <summary>Handle for the printer lpszDevice, or IntPtr.Zero if there is no such printer.</summary>
    Public Shared Function CreateDC(ByVal lpszDriver As String, ByVal lpszDevice As String, ByVal lpszOutput As IntPtr, ByVal lpInitData As IntPtr) As IntPtr
        If String.IsNullOrEmpty(lpszDevice) Then Return IntPtr.Zero
        Dim sOrdner As String = PathTemp() & "Drucker" & Path.DirectorySeparatorChar & lpszDevice
        If Not Directory.Exists(sOrdner) Then Return IntPtr.Zero
        SyncLock mDrucker
            mLetzterDC += 1
            mDrucker(New IntPtr(mLetzterDC)) = sOrdner
            Return New IntPtr(mLetzterDC)
        End SyncLock
    End Function

    Public Shared Function DeleteDC(ByVal hdc As IntPtr) As Boolean
        SyncLock mDrucker
            Return mDrucker.Remove(hdc)
        End SyncLock
    End Function

    ''' <summary>Folder of the printer behind hdc, or Nothing for an unknown or released handle.</summary>
    Public Shared Function DruckerOrdner(ByVal hdc As IntPtr) As String
        SyncLock mDrucker
            Dim sOrdner As String = Nothing
            mDrucker.TryGetValue(hdc, sOrdner)
            Return sOrdner
        End SyncLock
    End Function

    Private Shared Function PathTemp() As String
        Dim s As String = ConfigurationManager.AppSettings("PathTemp")
        If String.IsNullOrEmpty(s) Then s = Path.GetTempPath()
        If Not s.EndsWith("/") AndAlso Not s.EndsWith("\") Then s &= Path.DirectorySeparatorChar
        Return s
    End Function

End Class
