Option Compare Text

Public Class Tab_ArtikelOMDPackagingUnit
    Inherits Tab_ArtikelOMDPackagingUnit_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_GUID As String)
        MyBase.New(_GUID)
    End Sub

    ''' <summary>
    ''' Deletes all packaging units of the article before the import rebuilds them; an empty
    ''' article number deletes nothing.
    ''' </summary>
    Public Sub deleteByIdentNr(sIdentNr As String)
        Try
            If (c_len(sIdentNr) = 0) Then Exit Sub
            If dbSet.IsMySQL Then sIdentNr = Replace(sIdentNr, "\", "\\")
            DeleteByFilter("IdentNr = '" & Replace(sIdentNr, "'", "''") & "'")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The German text of the packaging type or unit code (UN/ECE) in packagingType; "" for an
    ''' unknown code.
    ''' </summary>
    Public ReadOnly Property packagingTypeBeschreibung As String
        Get
            Select Case Trim(packagingType)
                Case "PCE", "C62" : Return "Stück"
                Case "PR" : Return "Paar"
                Case "SET" : Return "Satz"
                Case "MTR" : Return "Meter"
                Case "MTK" : Return "Quadratmeter"
                Case "MTQ" : Return "Kubikmeter"
                Case "LTR" : Return "Liter"
                Case "KGM" : Return "Kilogramm"
                Case "CT" : Return "Karton"
                Case "PK" : Return "Packung"
                Case "PA" : Return "Päckchen"
                Case "BX", "CS" : Return "Kiste"
                Case "PX" : Return "Palette"
                Case "BG" : Return "Beutel"
                Case "SA" : Return "Sack"
                Case "BE" : Return "Bündel"
                Case "RO" : Return "Rolle"
                Case "DR" : Return "Fass"
                Case "CA" : Return "Dose"
                Case "TU" : Return "Tube"
                Case "BO" : Return "Flasche"
                Case "PL" : Return "Eimer"
                Case Else : Return ""
            End Select
        End Get
    End Property

End Class
