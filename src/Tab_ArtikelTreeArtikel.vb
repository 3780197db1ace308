''' <summary>
''' An article below a node of the article tree. Thin subclass that only forwards both constructors
''' to Tab_ArtikelTreeArtikel_Base.
''' </summary>
Public Class Tab_ArtikelTreeArtikel
    Inherits Tab_ArtikelTreeArtikel_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_NodeID As Integer, _IdentNr As String)
        MyBase.New(_NodeID, _IdentNr)
    End Sub

End Class
