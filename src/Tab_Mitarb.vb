''' <summary>
''' Adds a shared GetMatchcode that loads the record with the given number through the base
''' constructor and returns its Matchcode. It returns an empty string on NoMatch or on any
''' exception.
''' </summary>
Public Class Tab_Mitarb
    Inherits Tab_Mitarb_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _Nr As Integer)
        MyBase.New(_Nr)
    End Sub
    Public Shared Function GetMatchcode(ByVal iNr As Integer) As String
        Dim sRet As String = ""
        Try
            Dim MD As New Tab_Mitarb(iNr)
            If Not MD.NoMatch Then
                sRet = MD.Matchcode
            End If
        Catch ex As Exception
        End Try
        Return sRet
    End Function

End Class
