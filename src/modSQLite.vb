Imports System.Data.SQLite
''' <summary>
''' The SQLite files of the mobile export (Cmd13_Exp_SQLite): create, open, close, run a statement.
''' </summary>
Public Module modSQLite
    ''' <summary>Creates an empty SQLite file; the caller checks File_isExist afterwards.</summary>
    Public Function CreateDataBase(sFile As String) As Boolean
        Try
            SQLiteConnection.CreateFile(sFile)
            Return True
        Catch ex As Exception
            msgError(ex, sFile)
            Return False
        End Try
    End Function

    ''' <summary>Opens the file on a new connection handed back in conn; True when open.</summary>
    Public Function Conn_Open(ByRef conn As SQLiteConnection, sFile As String) As Boolean
        Try
            conn = New SQLiteConnection("Data Source=" & sFile)
            conn.Open()
            Return True
        Catch ex As Exception
            msgError(ex, sFile)
            Return False
        End Try
    End Function

    ''' <summary>Closes and releases the connection; Nothing is left alone.</summary>
    Public Sub Conn_Close(conn As SQLiteConnection)
        If IsNothing(conn) Then Exit Sub
        Try
            conn.Close()
            conn.Dispose()
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>Runs one statement; the number of rows changed, -1 on error.</summary>
    Public Function ExecuteNonQuery(conn As SQLiteConnection, sSQL As String) As Integer
        Try
            Using cmd As New SQLiteCommand(sSQL, conn)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            msgError(ex, sSQL)
            Return -1
        End Try
    End Function

    ''' <summary>Creates sTable; each entry of asCols is "Name TYPE".</summary>
    Friend Sub Table_Create(conn As SQLiteConnection, sTable As String, asCols As IEnumerable(Of String))
        ExecuteNonQuery(conn, "CREATE TABLE " & sTable & " (" & String.Join(", ", asCols) & ")")
    End Sub

    ''' <summary>Writes one row into sTable: value i into column i of asCols, as parameters. sInsert
    ''' is "INSERT" or "INSERT OR REPLACE". False on error (reported).</summary>
    Friend Function Row_Insert(conn As SQLiteConnection, sInsert As String, sTable As String, asCols As IEnumerable(Of String), aoWerte As IEnumerable(Of Object)) As Boolean
        Dim asNamen As String() = asCols.Select(Function(c) Split(c, " ")(0)).ToArray()
        Dim aoW As Object() = aoWerte.ToArray()
        Try
            Using cmd As New SQLiteCommand(sInsert & " INTO " & sTable & " (" & Join(asNamen, ", ") & ") VALUES (@" & Join(asNamen, ", @") & ")", conn)
                For i As Integer = 0 To asNamen.Length - 1
                    cmd.Parameters.AddWithValue("@" & asNamen(i), aoW(i))
                Next
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            msgError(ex, sTable)
            Return False
        End Try
    End Function

    ''' <summary>The numbered columns sName01 … sNameNN, each "Name TYPE".</summary>
    Friend Function Cols_Nr(sName As String, n As Integer, sTyp As String) As IEnumerable(Of String)
        Return Enumerable.Range(1, n).Select(Function(i) sName & Format(i, "00") & " " & sTyp)
    End Function
End Module
