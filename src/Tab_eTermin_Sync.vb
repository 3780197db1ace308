''' <summary>
''' Thin subclass whose two constructors forward directly to Tab_eTermin_Sync_Base.
''' </summary>
Public Class Tab_eTermin_Sync
    Inherits Tab_eTermin_Sync_Base

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(_KalID As Integer)
        MyBase.New(_KalID)
    End Sub

End Class
