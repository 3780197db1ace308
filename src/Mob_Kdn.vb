Imports System.Data.SQLite
''' <summary>
''' One customer in the mobile export (adressen.db, table Kdn).
''' </summary>
Public Class Mob_Kdn
    Public KdnNr As Integer
    Public KdnSuchbegriff, KdnAnrede, KdnName1, KdnName2, KdnName3, KdnStrasse, KdnPLZ, KdnOrt As String
    Public KdnTel1, KdnTel2, KdnTel3, KdnMail, KdnAnsprechpartner, KdnBemerkungen, KdnHinweis As String

    ''' <summary>
    ''' Row_Insert pairs these columns with the values in insert by position. A new field needs its
    ''' column and its value at the same place in both lists.
    ''' </summary>
    Private Shared ReadOnly mCols As String() = {"KdnNr INTEGER", "KdnSuchbegriff TEXT", "KdnAnrede TEXT",
        "KdnName1 TEXT", "KdnName2 TEXT", "KdnName3 TEXT", "KdnStrasse TEXT", "KdnPLZ TEXT", "KdnOrt TEXT",
        "KdnTel1 TEXT", "KdnTel2 TEXT", "KdnTel3 TEXT", "KdnMail TEXT", "KdnAnsprechpartner TEXT",
        "KdnBemerkungen TEXT", "KdnHinweis TEXT"}

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "Kdn", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        ' The 16 values follow mCols one for one, with KdnNr first as the only INTEGER column.
        Return Row_Insert(conn, "INSERT", "Kdn", mCols, {KdnNr, KdnSuchbegriff, KdnAnrede, KdnName1, KdnName2, KdnName3,
            KdnStrasse, KdnPLZ, KdnOrt, KdnTel1, KdnTel2, KdnTel3, KdnMail, KdnAnsprechpartner, KdnBemerkungen, KdnHinweis})
    End Function
End Class
