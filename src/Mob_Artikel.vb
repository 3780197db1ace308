Imports System.Data.SQLite
''' <summary>
''' One article in the mobile export (material.db, table Artikel, one row per IdentNr), and the
''' full-text table fts_artikel over it.
''' </summary>
Public Class Mob_Artikel
    Public IdentNr, LfKennz, ArtikelNr, Matchcode, PosArt, Kurztext, Langtext, pME, EAN As String
    Public VPE, EK, Aufschlag, VK As Double
    Public FormelID As Integer
    Public KzStandard As Boolean

    Private Shared ReadOnly mCols As String() = {"IdentNr TEXT PRIMARY KEY", "LfKennz TEXT", "ArtikelNr TEXT",
        "Matchcode TEXT", "PosArt TEXT", "Kurztext TEXT", "Langtext TEXT", "VPE REAL", "pME TEXT", "EAN TEXT",
        "EK REAL", "Aufschlag REAL", "VK REAL", "FormelID INTEGER", "KzStandard INTEGER"}

    Public Shared Sub createTable(conn As SQLiteConnection)
        Table_Create(conn, "Artikel", mCols)
    End Sub

    ''' <summary>
    ''' The full-text table over the article table (FTS4, external content: it keeps only the index,
    ''' the text stays in Artikel). It starts empty; the export fills it at the end with
    ''' INSERT INTO fts_artikel(fts_artikel) VALUES('rebuild').
    ''' </summary>
    Public Shared Sub createTableFts(conn As SQLiteConnection)
        ExecuteNonQuery(conn, "CREATE VIRTUAL TABLE fts_artikel USING fts4(content=""Artikel"", IdentNr, ArtikelNr, Matchcode, Kurztext, Langtext, EAN)")
    End Sub

    ''' <summary>
    ''' An article that is written again (it matches the filter and sits in a tree node, or sits in
    ''' two nodes) replaces its earlier row, so each IdentNr is there once.
    ''' </summary>
    Public Function insert(conn As SQLiteConnection) As Boolean
        Return Row_Insert(conn, "INSERT OR REPLACE", "Artikel", mCols, {IdentNr, LfKennz, ArtikelNr, Matchcode, PosArt,
            Kurztext, Langtext, VPE, pME, EAN, EK, Aufschlag, VK, FormelID, KzStandard})
    End Function
End Class
