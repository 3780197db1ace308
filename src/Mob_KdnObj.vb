Imports System.Data.SQLite
''' <summary>
''' One object (site) of a customer in the mobile export (adressen.db, table KdnObj), linked to the
''' customer by ObjKdnNr; its systems refer to it by customer number and Objekt.
''' </summary>
Public Class Mob_KdnObj
    Public ObjKdnNr As Integer
    Public Objekt, ObjSuchbegriff, ObjAnrede, ObjName1, ObjName2, ObjName3, ObjStrasse, ObjPLZ, ObjOrt As String
    Public ObjAnsprechpartner, ObjTel1, ObjTel2, ObjTel3, ObjMail, ObjBemerkungen, ObjHinweis As String
    Public ObjBreitengrad, ObjLaengengrad As String

    Private Shared ReadOnly mCols As String() = {"ObjKdnNr INTEGER", "Objekt TEXT", "ObjSuchbegriff TEXT",
        "ObjAnrede TEXT", "ObjName1 TEXT", "ObjName2 TEXT", "ObjName3 TEXT", "ObjStrasse TEXT", "ObjPLZ TEXT",
        "ObjOrt TEXT", "ObjAnsprechpartner TEXT", "ObjTel1 TEXT", "ObjTel2 TEXT", "ObjTel3 TEXT", "ObjMail TEXT",
        "ObjBemerkungen TEXT", "ObjHinweis TEXT", "ObjBreitengrad TEXT", "ObjLaengengrad TEXT"}

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "KdnObj", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "KdnObj", mCols, {ObjKdnNr, Objekt, ObjSuchbegriff, ObjAnrede, ObjName1,
            ObjName2, ObjName3, ObjStrasse, ObjPLZ, ObjOrt, ObjAnsprechpartner, ObjTel1, ObjTel2, ObjTel3, ObjMail,
            ObjBemerkungen, ObjHinweis, ObjBreitengrad, ObjLaengengrad})
    End Function
End Class
