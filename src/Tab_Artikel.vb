''' <summary>
''' Article record by IdentNr. All reading and writing is done in Tab_Artikel_Base.
''' </summary>
Public Class Tab_Artikel
    Inherits Tab_Artikel_Base

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal _IdentNr As String)
        MyBase.New(_IdentNr)
    End Sub

    ''' <summary>
    ''' Rebuilds the search index Idx1 to idx12 from the article texts (Kurztext1, Kurztext2,
    ''' Langtext, and BemerkungenIntern when bMitBemerkungenIntern): their words in upper case,
    ''' each cut to the 10 characters of an index field, without repeats and sorted, the first 12
    ''' of them; unused fields become "". Example: "Kabel H07 VD200" gives H07, KABEL, VD200.
    ''' </summary>
    Public Sub IDX_Refresh(bMitBemerkungenIntern As Boolean)
        Dim sText As String = Kurztext1 & " " & Kurztext2 & " " & Langtext
        If bMitBemerkungenIntern Then sText &= " " & BemerkungenIntern
        Dim W As New SortedSet(Of String)(StringComparer.Ordinal)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(UCase(sText), "\w+")
            W.Add(c_left(m.Value, 10))
        Next
        Dim s(11) As String
        Dim a = W.ToArray()
        For i As Integer = 0 To 11
            s(i) = If(i < a.Length, a(i), "")
        Next
        Idx1 = s(0) : Idx2 = s(1) : Idx3 = s(2) : Idx4 = s(3) : Idx5 = s(4) : Idx6 = s(5)
        Idx7 = s(6) : Idx8 = s(7) : Idx9 = s(8) : Idx10 = s(9) : idx11 = s(10) : idx12 = s(11)
    End Sub

    ''' <summary>
    ''' Makes the OMD default picture of the article (Tab_ArtikelOMDPictures.GetDefaultPic) its
    ''' standard picture: KzStandard in ArtikelBilder and the article's BildID. Without a picture
    ''' nothing changes.
    ''' </summary>
    Public Shared Sub SetDefaultPic(sIdentNr As String)
        Try
            Dim iBildID As Integer = Tab_ArtikelOMDPictures.GetDefaultPic(sIdentNr)
            If iBildID = 0 Then Exit Sub
            Dim art As New Tab_Artikel(sIdentNr)
            Tab_ArtikelBilder.SetKzStandard(sIdentNr, iBildID)
            If Not art.NoMatch AndAlso art.BildID <> iBildID Then
                art.BildID = iBildID
                art.Update()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>Number of articles matching sFilter ("" counts all).</summary>
    Public Shared Function GetCount(sFilter As String) As Integer
        modDB.DB_Check_Init("MATERIAL")
        Return modDB.DB_GetCount(dbMaterial, "Artikel", sFilter)
    End Function

End Class
