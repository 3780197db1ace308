' Holds one record of table ff_ME, its key DN_ME and value pME, and reads, inserts, updates and
' deletes it against MySQL or, through OleDb, an Access database. Each public operation checks
' dbDaten.IsMySQL and forwards to a backend method that gets a connection from dbDaten, wraps it
' in Using blocks, runs one command and reports failures through msgError instead of throwing.
' Reads copy the first matching row into the fields and set NoMatch; writes send the current DN_ME
' and pME as parameters. Both constructors initialize the database group before any of this.
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb


Public MustInherit Class Tab_ff_ME_Base


    ''' <summary>
    ''' Group name passed to DB_Check_Init; property initializers run before the constructor bodies,
    ''' so the constructors already see DATEN.
    ''' </summary>
    Public Property DBGrp As String = "DATEN"
    Public Property TableName As String = "ff_ME"
    ''' <summary>
    ''' True after a read that found no row, had no connection or failed; Read and ReadByFilter
    ''' return its negation.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property DN_ME As String = ""
    Public Property pME As String = ""


    ''' <summary>
    ''' Creates an empty record, to be filled in and written with Insert.
    ''' </summary>
    Sub New()
        DB_Check_Init(DBGrp)

    End Sub
    ''' <summary>
    ''' Loads the record with the given key at once; check NoMatch afterwards to learn whether it
    ''' was found.
    ''' </summary>
    Sub New(_DN_ME As String)
        Dim sT As String = "Sub Tab_ff_ME.new "
        Try
            DB_Check_Init(DBGrp)
            DN_ME = _DN_ME
            ' The key is embedded as a string literal, so single quotes are doubled: kg's becomes
            ' DN_ME = 'kg''s'. On MySQL backslashes are doubled as well, because MySQL reads them
            ' as escape characters inside literals.
            Dim sKey As String = Replace(DN_ME, "'", "''")
            If dbDaten.IsMySQL Then sKey = Replace(sKey, "\", "\\")
            Dim sFilter As String = "DN_ME = '" & sKey & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception
            NoMatch = True
            msgError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' DN_ME is set to the requested key before reading, so after a miss it holds the searched key
    ''' while pME keeps its earlier value.
    ''' </summary>
    Public Function Read(_DN_ME As String) As Boolean
        Dim sT As String = "Function Tab_ff_ME.Read "
        Try
            DN_ME = _DN_ME
            Dim sKey As String = Replace(DN_ME, "'", "''")
            If dbDaten.IsMySQL Then sKey = Replace(sKey, "\", "\\")
            Dim sFilter As String = "DN_ME = '" & sKey & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' sFilter is SQL text placed after WHERE. An empty filter reads the first row of the whole
    ''' table, and sOrderBy decides which row comes first when several match.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_ME.ReadByFilter " & sFilter
        Try
            If dbDaten.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_ME.ReadByFilterAccess " & sFilter
        Try
            ' Marked as not found first, so a missing connection or any error leaves NoMatch True.
            NoMatch = True

            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                ' The Using block disposes the connection obtained here when the method leaves it.
                Using conn
                    Dim sSQL As String = "SELECT * FROM " & TableName
                    If Len(sFilter) Then
                        ' Every asterisk becomes the SQL LIKE wildcard %, so ME LIKE 'k*' runs as
                        ' ME LIKE 'k%'.
                        sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
                        sSQL &= " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL &= " ORDER BY " & sOrderBy
                    End If
                    Using cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As OleDbDataReader = cmd.ExecuteReader() ' erstmal nur die erste
                            ' Only the first row is used: the loop exits right after copying it
                            ' and sets NoMatch False.
                            While dr.Read()
                                DN_ME = Col_Str(dr, "DN_ME", 0)
                                pME = Col_Str(dr, "ME", 0)
                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex2 As Exception
                            msgError(ex2)
                        End Try
                    End Using

                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MySQL twin of ReadByFilterAccess, with the same asterisk replacement, first-row and NoMatch
    ''' rules.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sT As String = "Function Tab_ff_ME.Read "
        Try
            NoMatch = True

            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    Dim sSQL As String = "SELECT * FROM " & TableName
                    If Len(sFilter) Then
                        sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
                        sSQL &= " WHERE " & sFilter
                    End If
                    If Len(sOrderBy) Then
                        sSQL &= " ORDER BY " & sOrderBy
                    End If
                    Using cmd As MySqlCommand = New MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As MySqlDataReader = cmd.ExecuteReader() ' erstmal nur die erste
                            While dr.Read()
                                DN_ME = Col_Str(dr, "DN_ME", 0)
                                pME = Col_Str(dr, "ME", 0)
                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex2 As Exception
                            msgError(ex2)
                        End Try
                    End Using

                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Writes DN_ME and pME as a new row; True means only that the statement ran without an
    ''' exception.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim sT As String = "Function Tab_ff_ME.Insert "
        Dim bOK As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bOK = InsertMySQL()
            Else
                bOK = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function


    Private Function InsertAccess() As Boolean
        Dim sT As String = "Function Tab_ff_ME.InsertAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    ' OleDb binds ? placeholders by position, so the parameters must be added in
                    ' column order, DN_ME then ME; the names given to Add play no part in
                    ' matching.
                    Dim SQL As String = "INSERT INTO " & TableName & " ([DN_ME], [ME]) VALUES (?, ?)"
                    Using cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, conn)
                        ' Both values pass through c_left with width 4 before they are bound.
                        cmd.Parameters.Add("@DN_ME", OleDb.OleDbType.VarChar).Value = c_left(DN_ME, 4)
                        cmd.Parameters.Add("@pME", OleDb.OleDbType.VarChar).Value = c_left(pME, 4)
                        Try
                            conn.Open()
                            ' ExecuteScalar runs the INSERT and its return value is ignored, so
                            ' only an exception marks failure.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            ' The ConnectionState value is tested as a number: any state other
                            ' than Closed, which is 0, is nonzero and leads to Close.
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    Private Function InsertMySQL() As Boolean
        Dim sT As String = "Function Tab_ff_ME.InsertMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    ' MySQL parameters are matched by name, so the order in which they are added
                    ' does not matter here.
                    Dim SQL As String = "INSERT INTO " & TableName & " (`DN_ME`, `ME`) VALUES (@DN_ME, @pME)"
                    Using cmd As MySqlCommand = New MySqlCommand(SQL, conn)
                        cmd.Parameters.AddWithValue("@DN_ME", c_left(DN_ME, 4))
                        cmd.Parameters.AddWithValue("@pME", c_left(pME, 4))
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Changes ME of the row whose DN_ME equals the current key; the key itself cannot be changed
    ''' this way. True only means no error occurred, so a key with no matching row still returns
    ''' True.
    ''' </summary>
    Public Function Update() As Boolean
        Dim sT As String = "Function Tab_ff_ME.Update "
        Dim bOK As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bOK = UpdateMySQL()
            Else
                bOK = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    Public Function UpdateAccess() As Boolean
        Dim sT As String = "Function Tab_ff_ME.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    ' The placeholders come in the order ME, then DN_ME, so the parameters below
                    ' are added in that order to match OleDb positional binding.
                    Dim SQL As String = "UPDATE " & TableName & " SET " &
                        " [ME] = ? " &
                        " WHERE DN_ME = ?"
                    Using cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, conn)
                        ' Same c_left width of 4 as Insert, so the WHERE key matches what Insert
                        ' stored.
                        cmd.Parameters.Add("@pME", OleDb.OleDbType.VarChar).Value = c_left(pME, 4)
                        cmd.Parameters.Add("@DN_ME", OleDb.OleDbType.VarChar).Value = c_left(DN_ME, 4)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    Private Function UpdateMySQL() As Boolean
        Dim sT As String = "Function Tab_ff_ME.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    Dim SQL As String = "UPDATE " & TableName & " SET " &
                        " `ME` = @pME " &
                        " WHERE DN_ME = @DN_ME"
                    Using cmd As MySqlCommand = New MySqlCommand(SQL, conn)
                        cmd.Parameters.AddWithValue("@pME", c_left(pME, 4))
                        cmd.Parameters.AddWithValue("@DN_ME", c_left(DN_ME, 4))
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' sFilter is appended after WHERE as is, in the form ReadByFilter takes, for example DN_ME =
    ''' 'kg'. The caller must quote values as the constructor does, and asterisks are not turned
    ''' into % here. An empty filter leaves WHERE without a condition, which the database rejects,
    ''' so the error goes to msgError and the method returns False.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim sT As String = "Function Tab_ff_ME.DeleteByFilter "
        Dim bOK As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bOK = DeleteByFilterMySQL(sFilter)
            Else
                bOK = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim sT As String = "Function Tab_ff_ME.DeleteByFilterMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    Dim SQL As String = "Delete from " & TableName & " where " & sFilter
                    Using cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, conn)
                        Try
                            conn.Open()
                            ' Like the write methods, success is judged only by the absence of an
                            ' exception, so a filter matching no rows still yields True.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' MySQL counterpart of DeleteByFilterAccess, with the same rules for the filter text and the
    ''' result.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim sT As String = "Function Tab_ff_ME.DeleteByFilterAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    Dim SQL As String = "Delete  from " & TableName & " where " & sFilter
                    Using cmd As MySqlCommand = New MySqlCommand(SQL, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State Then conn.Close()
                            msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return bOK
    End Function

End Class
