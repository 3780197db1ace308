Imports System.Data.SQLite
''' <summary>
''' One measurement of a system in the mobile export (adressen.db, table AnlagenMesswerte), linked to
''' the system by MesswAnlGUID, with its 60 values Messw(1) … Messw(60).
''' </summary>
Public Class Mob_AnlagenMesswerte
    Public MesswGUID, MesswAnlGUID, MesswBemerkung, MesswKurzBemerkung, MesswMitarbeiterNr As String
    Public MesswDatum As Date
    Public Messw(60) As String

    Private Shared ReadOnly mCols As String() = {"MesswGUID TEXT", "MesswAnlGUID TEXT", "MesswDatum DATETIME",
        "MesswBemerkung TEXT", "MesswKurzBemerkung TEXT", "MesswMitarbeiterNr TEXT"}.Concat(Cols_Nr("Messw", 60, "TEXT")).ToArray()

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "AnlagenMesswerte", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "AnlagenMesswerte", mCols, New Object() {MesswGUID, MesswAnlGUID, MesswDatum,
            MesswBemerkung, MesswKurzBemerkung, MesswMitarbeiterNr}.Concat(Messw.Skip(1)))
    End Function
End Class
