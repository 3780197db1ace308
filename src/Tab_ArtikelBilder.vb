''' <summary>
''' Marks the picture with a given BildID as the standard picture of an article. SetKzStandard loads
''' every ArtikelBilder row for the IdentNr through Tab_ArtikelBilderList, sets KzStandard on each
''' matching row and clears it on all others. It saves each changed row with Update. The
''' constructors only pass through to the base class.
''' </summary>
Public Class Tab_ArtikelBilder
    Inherits Tab_ArtikelBilder_Base

    Sub New()
        MyBase.New()
    End Sub

    Sub New(_ID As Integer)
        MyBase.New(_ID)
    End Sub

    Public Shared Function SetKzStandard(sIdentNr As String, iBildID As Integer) As Boolean
        SetKzStandard = False
        Try
            modDB.DB_Check_Init("MATERIAL")
            ' Single quotes are doubled so the number stays one literal inside the quoted filter;
            ' for example AB'1 becomes AB''1.
            Dim sIdent As String = Replace(sIdentNr, "'", "''")
            ' MySQL also reads a backslash as an escape inside literals, so it is doubled only on
            ' that backend.
            If dbMaterial.IsMySQL Then sIdent = Replace(sIdent, "\", "\\")
            Dim liste As New Tab_ArtikelBilderList("IdentNr = '" & sIdent & "'", "")

            For Each ab As Tab_ArtikelBilder In liste.Items
                ' If no row has iBildID, every flag is cleared and the function still returns
                ' True.
                If ab.BildID = iBildID Then
                    ' ---------------------------------------------------------------------
                    ' das ist das Standard-Bild für diesen Artikel >>>>>>>>>>>>>>>>>>>>>>>
                    ' ---------------------------------------------------------------------
                    ab.KzStandard = True
                    ' Update runs row by row, so an exception mid-loop returns False while rows
                    ' already written keep their new flag.
                    ab.Update()
                Else
                    ' --------------------------------------------------------
                    ' alle anderen Bilder dürfen kein Standard-Bild sein >>>>
                    ' --------------------------------------------------------
                    If ab.KzStandard Then
                        ' Only rows that currently carry the flag are written back; unflagged rows
                        ' need no Update.
                        ab.KzStandard = False
                        ab.Update()
                    End If
                End If
            Next
            ' ------------------------------------------------
            ' und wenn ich komplett hier angenhommen werde...
            ' ------------------------------------------------
            SetKzStandard = True
        Catch ex As Exception

        End Try
    End Function

End Class
