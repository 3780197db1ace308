''' <summary>
''' OMD settings of a supplier group. Thin subclass that only forwards both constructors to
''' Tab_LF_OMDGrp_Base.
''' </summary>
Public Class Tab_LF_OMDGrp
    Inherits Tab_LF_OMDGrp_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_LFGrp As String)
        MyBase.New(_LFGrp)
    End Sub

End Class
