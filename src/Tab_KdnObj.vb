''' <summary>
''' Object (site) address of a customer by ObjID. All reading and writing is done in
''' Tab_KdnObj_Base.
''' </summary>
Public Class Tab_KdnObj
    Inherits Tab_KdnObj_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _ObjID As Integer)
        MyBase.New(_ObjID)
    End Sub

    ''' <summary>
    ''' ObjName1 to ObjName3, street and "PLZ Ort", one a line (CR+LF); "" without an object address.
    ''' </summary>
    Public ReadOnly Property ObjektAdresse As String
        Get
            Return str_Adresse(ObjName1, ObjName2, ObjName3, ObjStrasse, ObjSPLZ, ObjSOrt)
        End Get
    End Property

    ''' <summary>
    ''' Loads object iObjID into o unless o already holds that ObjID. A new empty object is loaded
    ''' as well; Nothing becomes a new object first.
    ''' </summary>
    Public Shared Sub Open_IfNothing(ByRef o As Tab_KdnObj, iObjID As Integer)
        If o Is Nothing Then o = New Tab_KdnObj
        If o.ObjID <> iObjID Then o.Read(iObjID)
    End Sub

    ''' <summary>Number of object addresses matching sFilter ("" counts all).</summary>
    Public Shared Function GetCount(sFilter As String) As Integer
        modDB.DB_Check_Init("ADRESSEN")
        Return modDB.DB_GetCount(dbAdressen, "KdnObj", sFilter)
    End Function

End Class
