''' <summary>
''' Customer record by number. All reading and writing is done in Tab_Kdn_Base.
''' </summary>
Public Class Tab_Kdn
    Inherits Tab_Kdn_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _Nr As Integer)
        MyBase.New(_Nr)
    End Sub

    ''' <summary>
    ''' Name1 to Name3, street and "PLZ Ort", one a line (CR+LF); empty parts leave no line.
    ''' </summary>
    Public ReadOnly Property KundenAdresse As String
        Get
            Return str_Adresse(Name1, Name2, Name3, Strasse, SPLZ, SOrt)
        End Get
    End Property

    ''' <summary>
    ''' Loads customer iNr into kdn unless kdn already holds that number. A new empty object is
    ''' loaded as well; Nothing becomes a new object first.
    ''' </summary>
    Public Shared Sub Open_IfNothing(ByRef kdn As Tab_Kdn, iNr As Integer)
        If kdn Is Nothing Then kdn = New Tab_Kdn
        If kdn.Nr <> iNr Then kdn.Read(iNr)
    End Sub

    ''' <summary>Number of customers matching sFilter ("" counts all).</summary>
    Public Shared Function GetCount(sFilter As String) As Integer
        modDB.DB_Check_Init("ADRESSEN")
        Return modDB.DB_GetCount(dbAdressen, "Kdn", sFilter)
    End Function

End Class
