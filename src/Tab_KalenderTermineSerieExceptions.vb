''' <summary>
''' Concrete row class whose two constructors pass straight to
''' Tab_KalenderTermineSerieExceptions_Base.
''' </summary>
Public Class Tab_KalenderTermineSerieExceptions
    Inherits Tab_KalenderTermineSerieExceptions_Base

    Public Sub New()
        MyBase.New()

    End Sub
    Public Sub New(_ExID As Integer)
        MyBase.New(_ExID)

    End Sub


End Class
