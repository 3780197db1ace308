Imports System.Configuration
Imports System.IO
''' <summary>
''' Globals of the library: one DB object per database group, the settings of the host, and the
''' status lines. The library runs with and without a window, so the status goes to the console.
''' </summary>
Public Module modGlobals
    Public dbAdressen As DB
    Public dbDaten As DB
    Public dbMaterial As DB
    Public dbSet As DB
    Public dbBriefe As DB
    Public dbBestell As DB
    Public dbHWINI As DB
    Public dbProjekt As DB
    Public dbAngebot As DB
    Public dbAuftrag As DB
    Public dbLiefers As DB
    Public dbRechnung As DB
    Public dbGutschr As DB
    Public dbWartung As DB

    Public cEinst As New clsEinst
    Public Debug_InfoText As String = ""
    Private mMsg3Count As Integer = 0

    Public Sub ProBar1_set(sText As String, iValue As Integer, iMax As Integer)
        StatusLine(sText, iValue, iMax)
    End Sub
    Public Sub ProBar2_set(sText As String, iValue As Integer, iMax As Integer, b As Boolean)
        StatusLine(sText, iValue, iMax)
    End Sub
    Private Sub StatusLine(sText As String, iValue As Integer, iMax As Integer)
        ' (text, 0, 0) only resets the bar: nothing to show.
        If Len(Trim(sText)) = 0 Then Exit Sub
        Console.WriteLine(sText & If(iMax > 0, " " & iValue & "/" & iMax, ""))
    End Sub
    Public Sub Msg3_Init()
        mMsg3Count = 0
    End Sub
    Public Sub Msg3_Set(sTemplate As String, iAdd As Integer)
        Msg3_SetCount(sTemplate, mMsg3Count + iAdd)
    End Sub
    Public Sub Msg3_SetCount(sTemplate As String, iCount As Integer)
        mMsg3Count = iCount
        Console.WriteLine(Replace(sTemplate, "{count}", CStr(iCount)))
    End Sub
    Public Sub DebugInfo_add(s As String)
        Try
            File.AppendAllText(cEinst.PathTemp & "IxneLia_Debug.log", Date.Now.ToString("s") & " " & s & vbCrLf)
        Catch ex As Exception
        End Try
    End Sub
End Module

''' <summary>
''' The host's settings, read from the appSettings of its .config file. Folder settings end with a
''' separator.
''' </summary>
Public Class clsEinst
    Public Property PathTemp As String = Folder(ConfigurationManager.AppSettings("PathTemp"), Path.GetTempPath())
    Public Property Datenpfad As String = Folder(ConfigurationManager.AppSettings("Datenpfad"), "")
    Public Property DebugModus As Boolean = c_bool(ConfigurationManager.AppSettings("DebugModus"))
    Private Shared Function Folder(s As String, sDefault As String) As String
        If Len(s) = 0 Then s = sDefault
        If Len(s) > 0 AndAlso Not s.EndsWith("\") AndAlso Not s.EndsWith("/") Then s &= Path.DirectorySeparatorChar
        Return s
    End Function
End Class

''' <summary>
''' One database group of the host, built from its connection string of the same name. providerName
''' MySql.Data.MySqlClient means MySQL/MariaDB, any other provider OLE DB (Access).
''' </summary>
Public Class DB
    Private mConnStr As String = ""
    Public ReadOnly Property IsMySQL As Boolean = False
    Public Sub New(sDBGrp As String)
        For Each cs As ConnectionStringSettings In ConfigurationManager.ConnectionStrings
            If String.Equals(cs.Name, sDBGrp, StringComparison.OrdinalIgnoreCase) Then
                mConnStr = cs.ConnectionString
                _IsMySQL = String.Equals(cs.ProviderName, "MySql.Data.MySqlClient", StringComparison.OrdinalIgnoreCase)
            End If
        Next
    End Sub
    ''' <summary>A new, closed connection on every call; Nothing without a connection string.</summary>
    Public Function getConnMySQL() As MySql.Data.MySqlClient.MySqlConnection
        If Len(mConnStr) = 0 Then Return Nothing
        Return New MySql.Data.MySqlClient.MySqlConnection(mConnStr)
    End Function
    Public Function getConnOleDB() As OleDb.OleDbConnection
        If Len(mConnStr) = 0 Then Return Nothing
        Return New OleDb.OleDbConnection(mConnStr)
    End Function
    ''' <summary>The data folder: pictures below it in Bilder\, documents in Dokumente\.</summary>
    Public ReadOnly Property PathMDB As String
        Get
            Return cEinst.Datenpfad
        End Get
    End Property
End Class
