''' <summary>
''' Adds nothing to Tab_Frm_Base; both constructors, parameterless and integer-ID, pass straight
''' through to the matching base constructors.
''' </summary>
Public Class Tab_Frm
    Inherits Tab_Frm_Base
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(_ID As Integer)
        MyBase.New(_ID)
    End Sub
End Class
