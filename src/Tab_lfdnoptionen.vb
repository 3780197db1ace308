Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' The Datanorm options of the suppliers (table lfdnoptionen): one row per supplier, keyed by
''' LFNr, one column per option (e.g. DNOptStdrdVK).
''' </summary>
Public Class Tab_lfdnoptionen
    Public Const DBGrp As String = "ADRESSEN"
    Public Const TableName As String = "lfdnoptionen"

    ''' <summary>
    ''' The value of the option sOption for the supplier iLFNr. iDefault when the supplier has no
    ''' row, the value is NULL, or the read fails.
    ''' </summary>
    Public Shared Function Get_Opt(iLFNr As Integer, sOption As String, iDefault As Integer) As Integer
        Dim v As Object = Nothing
        Try
            DB_Check_Init(DBGrp)
            If dbAdressen.IsMySQL Then
                Using conn As MySqlConnection = dbAdressen.getConnMySQL(), cmd As New MySqlCommand("SELECT `" & sOption & "` FROM " & TableName & " WHERE LFNr = @LFNr", conn)
                    cmd.Parameters.AddWithValue("@LFNr", iLFNr)
                    conn.Open()
                    v = cmd.ExecuteScalar()
                End Using
            Else
                Using conn As OleDbConnection = dbAdressen.getConnOleDB(), cmd As New OleDbCommand("SELECT [" & sOption & "] FROM " & TableName & " WHERE LFNr = ?", conn)
                    cmd.Parameters.Add("@LFNr", OleDbType.Integer).Value = iLFNr
                    conn.Open()
                    v = cmd.ExecuteScalar()
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        If v Is Nothing OrElse IsDBNull(v) Then Return iDefault
        Return c_int(v)
    End Function
End Class
