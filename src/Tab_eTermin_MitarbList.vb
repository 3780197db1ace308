''' <summary>
''' List wrapper that passes filter and sort order to Tab_eTermin_MitarbList_Base.
''' </summary>
Public Class Tab_eTermin_MitarbList
    Inherits Tab_eTermin_MitarbList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class
