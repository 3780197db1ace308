''' <summary>
''' Passes filter and optional sort order unchanged to the Tab_MitarbList_Base constructor.
''' </summary>
Public Class Tab_MitarbList
    Inherits Tab_MitarbList_Base

    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class
