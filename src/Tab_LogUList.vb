''' <summary>
''' Concrete list type whose constructor passes the filter and sort order straight to the base
''' loader.
''' </summary>
Public Class Tab_LogUList
    Inherits Tab_LogUList_Base

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
