' Concrete list class that hands its filter and sort order unchanged to Tab_FrmFldList_Base.
Option Explicit On
Public Class Tab_FrmFldList
    Inherits Tab_FrmFldList_Base

    Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
