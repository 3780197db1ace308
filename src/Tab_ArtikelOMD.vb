Option Compare Text

Public Class Tab_ArtikelOMD
    Inherits Tab_ArtikelOMD_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_IdentNr As String)
        MyBase.New(_IdentNr)
    End Sub

    ''' <summary>
    ''' The German text of the OMD product type code in bas_productType; "" for an unknown code.
    ''' </summary>
    Public ReadOnly Property ProductTypeBeschreibung As String
        Get
            Select Case Trim(bas_productType)
                Case "STD" : Return "Standardartikel"
                Case "ERS" : Return "Ersatzteil"
                Case "ZUB" : Return "Zubehör"
                Case "SET" : Return "Set"
                Case Else : Return ""
            End Select
        End Get
    End Property

End Class
