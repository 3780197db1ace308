''' <summary>
''' Project record by ProjektID. All reading and writing is done in Tab_Projekt_Base.
''' </summary>
Public Class Tab_Projekt
    Inherits Tab_Projekt_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _ProjektID As Integer)
        MyBase.New(_ProjektID)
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

    ''' <summary>
    ''' The project's Bez; "" when no project has this ID or the lookup throws.
    ''' </summary>
    Public Shared Function GetBez(ByVal iProjektID As Integer) As String
        Dim sRet As String = ""
        Try
            Dim P As New Tab_Projekt(iProjektID)
            If Not P.NoMatch Then sRet = P.Bez
        Catch ex As Exception
        End Try
        Return sRet
    End Function

End Class
