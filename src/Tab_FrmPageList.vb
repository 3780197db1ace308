''' <summary>
''' Instantiable list that forwards its filter and order to Tab_FrmPageList_Base, which loads the
''' rows.
''' </summary>
Public Class Tab_FrmPageList

    Inherits Tab_FrmPageList_Base

    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")

        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
