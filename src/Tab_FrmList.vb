''' <summary>
''' Adds nothing to Tab_FrmList_Base; its one constructor passes the filter and optional order-by
''' strings unchanged to the base constructor.
''' </summary>
Public Class Tab_FrmList
    Inherits Tab_FrmList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class
