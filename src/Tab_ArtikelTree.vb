''' <summary>
''' A node of the article tree. All reading and writing is done in Tab_ArtikelTree_Base.
''' </summary>
Public Class Tab_ArtikelTree
    Inherits Tab_ArtikelTree_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_ID As Integer)
        MyBase.New(_ID)
    End Sub

    ''' <summary>Number of tree nodes matching sFilter ("" counts all).</summary>
    Public Shared Function GetCount(sFilter As String) As Integer
        modDB.DB_Check_Init("MATERIAL")
        Return modDB.DB_GetCount(dbMaterial, "ArtikelTree", sFilter)
    End Function

End Class
