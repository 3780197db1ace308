Option Compare Text

Public Class Tab_ArtikelOMDDocuments
    Inherits Tab_ArtikelOMDDocuments_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_GUID As String)
        MyBase.New(_GUID)
    End Sub
    ''' <summary>
    ''' Documents are keyed by article and URL, like pictures: both keys are set, then the row is
    ''' read (check NoMatch).
    ''' </summary>
    Public Sub New(sIdentNr As String, sURL As String)
        IdentNr = sIdentNr
        url = sURL
        ReadByFilter("IdentNr = '" & SqlText(sIdentNr) & "' and url = '" & SqlText(sURL) & "'", "")
    End Sub

    ''' <summary>
    ''' Deletes all documents of the article, so that the import rebuilds the list; an empty
    ''' article number deletes nothing.
    ''' </summary>
    Public Sub deleteByIdentNr(sIdentNr As String)
        Try
            If (c_len(sIdentNr) = 0) Then Exit Sub
            DeleteByFilter("IdentNr = '" & SqlText(sIdentNr) & "'")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The German text of the OMD document type code in type; "" for an unknown code.
    ''' </summary>
    Public ReadOnly Property TypeBeschreibung As String
        Get
            Select Case Trim(type)
                Case "B_" : Return "Produktbild"
                Case "S_" : Return "Strichzeichnung"
                Case "X_" : Return "Explosionszeichnung"
                Case "DT" : Return "Detailansicht"
                Case "MI" : Return "Milieubild"
                Case "LO" : Return "Logo"
                Case "MZ" : Return "Maßzeichnung"
                Case "TZ" : Return "Technische Zeichnung"
                Case "DB" : Return "Datenblatt"
                Case "TI" : Return "Technische Information"
                Case "PI" : Return "Produktinformation"
                Case "MA" : Return "Montageanleitung"
                Case "BA" : Return "Bedienungsanleitung"
                Case "WA" : Return "Wartungsanleitung"
                Case "SI" : Return "Sicherheitsdatenblatt"
                Case "ZL" : Return "Zulassung"
                Case "ZE" : Return "Zertifikat"
                Case "LE" : Return "Leistungserklärung"
                Case "KA" : Return "Katalog"
                Case "PA" : Return "Prospekt"
                Case "VI" : Return "Video"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Doubles single quotes; on MySQL also doubles backslashes, which MySQL reads as escapes
    ''' inside string literals.
    ''' </summary>
    Private Shared Function SqlText(sValue As String) As String
        If dbSet IsNot Nothing AndAlso dbSet.IsMySQL Then sValue = Replace(sValue, "\", "\\")
        Return Replace(sValue, "'", "''")
    End Function
End Class
