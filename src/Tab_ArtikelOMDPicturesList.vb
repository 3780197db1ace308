''' <summary>
''' Thin subclass that passes the filter and sort order to the base loader.
''' </summary>
Public Class Tab_ArtikelOMDPicturesList
    Inherits Tab_ArtikelOMDPicturesList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub

End Class
