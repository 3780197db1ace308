' Two thin subclasses add no members and pass every constructor argument unchanged to their
' base-class constructors.
Imports sev.DTA
Public Class Tab_LF
    Inherits Tab_LF_Base

    Public Sub New()
        MyBase.New()
    End Sub


    Public Sub New(ByVal _Nr As Integer)
        MyBase.New(_Nr)
    End Sub


End Class

Public Class Tab_LFList
    Inherits Tab_LFList_Base

    ''' <summary>
    ''' Omitting sOrderBy passes an empty string on to the base constructor.
    ''' </summary>
    Public Sub New(ByVal sFilter As String, Optional ByVal sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub


End Class
