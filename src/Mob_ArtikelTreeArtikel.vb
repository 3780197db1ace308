Imports System.Data.SQLite
''' <summary>
''' One article in a node of the article tree in the mobile export (material.db, table
''' ArtikelTreeArtikel), in the order Sort.
''' </summary>
Public Class Mob_ArtikelTreeArtikel
    Public ArtikelTreeID As Integer
    Public IdentNr As String
    Public Sort As Integer

    Private Shared ReadOnly mCols As String() = {"ArtikelTreeID INTEGER", "IdentNr TEXT", "Sort INTEGER"}

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "ArtikelTreeArtikel", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "ArtikelTreeArtikel", mCols, {ArtikelTreeID, IdentNr, Sort})
    End Function
End Class
