''' <summary>
''' A document (Angebot, Auftrag, Lieferschein, Rechnung, Gutschrift, WaBericht): the Belegart picks
''' the table and database in Tab_Auftrag_Base.Init.
''' </summary>
Public Class Tab_Auftrag
    Inherits Tab_Auftrag_Base

    Public Sub New(sBelegart As String)
        MyBase.New(sBelegart)
    End Sub
    Public Sub New(sBelegart As String, _Nr As Integer)
        MyBase.New(sBelegart, _Nr)
    End Sub

    ''' <summary>The customer's address block, lines joined by CR+LF.</summary>
    Public ReadOnly Property KundenAdresse As String
        Get
            Return str_Adresse(Name1, Name2, Name3, Strasse, SPLZ, SOrt)
        End Get
    End Property

    ''' <summary>The object's address block, lines joined by CR+LF; "" without an object address.</summary>
    Public ReadOnly Property ObjektAdresse As String
        Get
            Return str_Adresse(ObjName1, ObjName2, ObjName3, ObjStrasse, ObjSPLZ, ObjSOrt)
        End Get
    End Property

End Class
