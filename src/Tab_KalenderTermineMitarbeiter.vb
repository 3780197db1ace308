' Concrete subclass whose two constructors pass straight to Tab_KalenderTermineMitarbeiter_Base,
' including the _KalID and _MitarbeiterNr pair.
Option Explicit On
Public Class Tab_KalenderTermineMitarbeiter
    Inherits Tab_KalenderTermineMitarbeiter_Base


    Public Sub New()
        MyBase.new()


    End Sub
    Public Sub New(_KalID As Integer, _MitarbeiterNr As Integer)
        MyBase.New(_KalID, _MitarbeiterNr)

    End Sub
End Class
