' Holds picture records of the ArtikelOMDPictures table for one IdentNr. It can load a record by
' IdentNr and url, delete unlinked rows and pick a default picture. Every value is escaped with
' SqlText before it goes into a filter. Option Compare Text makes the type checks
' case-insensitive.
Option Compare Text

Public Class Tab_ArtikelOMDPictures
    Inherits Tab_ArtikelOMDPictures_Base
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(_GUID As String)
        MyBase.New(_GUID)
    End Sub
    Public Sub New(sIdentNr As String, sURL As String)
        IdentNr = sIdentNr
        url = sURL
        Dim sFilter As String = "IdentNr = '" & SqlText(sIdentNr) & "' and url = '" & SqlText(sURL) & "'"
        ReadByFilter(sFilter, "")
    End Sub

    Public Sub deleteByIdentNr(sIdentNr As String)
        Try
            If (c_len(sIdentNr) = 0) Then Exit Sub
            ' Only rows with BildID 0 are removed. An empty IdentNr returns before any delete
            ' runs.
            DeleteByFilter("IdentNr = '" & SqlText(sIdentNr) & "' and BildID = 0")
        Catch ex As Exception
        End Try
    End Sub


    Public Shared Function GetDefaultPic(sIdentNr As String) As Integer
        Dim result As Integer = 0
        Dim prio As Integer = 5
        Try
            Dim aL As New Tab_ArtikelOMDPicturesList("IdentNr = '" & SqlText(sIdentNr) & "'", "")
            ' Type B_ wins at once. Otherwise the lowest prio seen keeps its BildID: DT is 2, S_
            ' is 3, any other type is 4, and ties keep the first row. For types S_, DT, X the
            ' result is DT's BildID; with no rows it is 0.
            For Each pic In aL.Items
                Select Case pic.type
                    Case "B_"
                        result = pic.BildID
                        Exit For
                    Case "DT"
                        If prio > 2 Then
                            result = pic.BildID
                            prio = 2
                        End If
                    Case "S_"
                        If prio > 3 Then
                            result = pic.BildID
                            prio = 3
                        End If
                    Case Else
                        If prio > 4 Then
                            result = pic.BildID
                            prio = 4
                        End If
                End Select
            Next
        Catch ex As Exception
        End Try
        Return result
    End Function

    Private Shared Function SqlText(sValue As String) As String
        ' MySQL treats a backslash in a literal as an escape, so it is doubled there. Single
        ' quotes are doubled for both databases.
        If dbSet IsNot Nothing AndAlso dbSet.IsMySQL Then sValue = Replace(sValue, "\", "\\")
        Return Replace(sValue, "'", "''")
    End Function
End Class
