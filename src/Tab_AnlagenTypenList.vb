''' <summary>
''' A filtered, optionally ordered list; all loading is done by Tab_AnlagenTypenList_Base.
''' </summary>
Public Class Tab_AnlagenTypenList
    Inherits Tab_AnlagenTypenList_Base

    Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class
