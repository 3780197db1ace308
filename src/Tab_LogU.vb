''' <summary>
''' Log entry record that the list loaders create and fill; both constructors pass straight to the
''' base class.
''' </summary>
Public Class Tab_LogU
    Inherits Tab_LogU_Base

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(_ID As Integer)
        MyBase.New(_ID)
    End Sub

End Class
