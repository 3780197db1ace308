Imports System.Data.SQLite
''' <summary>
''' One node of the article tree in the mobile export (material.db, table ArtikelTree); the roots
''' have ParentID 0.
''' </summary>
Public Class Mob_ArtikelTree
    Public ID, ParentID As Integer
    Public Text As String

    Private Shared ReadOnly mCols As String() = {"ID INTEGER", "ParentID INTEGER", "Text TEXT"}

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "ArtikelTree", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "ArtikelTree", mCols, {ID, ParentID, Text})
    End Function
End Class
