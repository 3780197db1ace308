Imports System.Data.SQLite
''' <summary>
''' One system (Anlage) at a customer's object in the mobile export (adressen.db, table Anlagen),
''' with its 60 field values Anl(1) … Anl(60); its measurements refer to it by AnlGUID.
''' </summary>
Public Class Mob_Anlagen
    Public AnlTypeBez, AnlGUID, AnlObjekt, AnlHinweis, AnlSpezielles As String
    Public AnlKdnNr As Integer
    Public AnlLetzteWartung As Date
    Public Anl(60) As String

    Private Shared ReadOnly mCols As String() = {"AnlTypeBez TEXT", "AnlGUID TEXT", "AnlKdnNr INTEGER", "AnlObjekt TEXT",
        "AnlHinweis TEXT", "AnlSpezielles TEXT", "AnlLetzteWartung DATETIME"}.Concat(Cols_Nr("Anl", 60, "TEXT")).ToArray()

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "Anlagen", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "Anlagen", mCols, New Object() {AnlTypeBez, AnlGUID, AnlKdnNr, AnlObjekt,
            AnlHinweis, AnlSpezielles, AnlLetzteWartung}.Concat(Anl.Skip(1)))
    End Function
End Class
