''' <summary>
''' Concrete list class whose constructor hands the filter and sort order unchanged to its base.
''' </summary>
Public Class Tab_KalenderTermineSerieExceptionsList
    Inherits Tab_KalenderTermineSerieExceptionsList_Base


    Public Sub New(ByVal sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)

    End Sub

End Class
