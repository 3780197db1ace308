Imports System.Data.SQLite
''' <summary>
''' One system type in the mobile export (adressen.db, table AnlagenTypen): the captions of the 60
''' system fields AnlFld(1) … AnlFld(60) and of the 60 measurement fields MesswFld(1) … MesswFld(60).
''' </summary>
Public Class Mob_AnlagenTypen
    Public AnlTypeBez As String
    Public AnlFld(60), MesswFld(60) As String

    Private Shared ReadOnly mCols As String() = {"AnlTypeBez TEXT"}.Concat(Cols_Nr("AnlFld", 60, "TEXT")).Concat(Cols_Nr("MesswFld", 60, "TEXT")).ToArray()

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "AnlagenTypen", mCols)
    End Sub

    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT", "AnlagenTypen", mCols, New Object() {AnlTypeBez}.Concat(AnlFld.Skip(1)).Concat(MesswFld.Skip(1)))
    End Function
End Class
