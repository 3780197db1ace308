''' <summary>
''' Forwards the filter and optional sort order to Tab_eTermin_SyncList_Base unchanged.
''' </summary>
Public Class Tab_eTermin_SyncList
    Inherits Tab_eTermin_SyncList_Base

    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
