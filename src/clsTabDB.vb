' Stores and reads named default values in the Stdrdwerte table, where each row is keyed by feld
' and carries a typ and a Wert. It works against either MySQL or an OleDb (Access) database,
' chosen on every call by dbDaten.IsMySQL. Tab_Stdrdwerte_Base holds one row: its keyed
' constructor reads at once and sets NoMatch, and Insert, Update and DeleteByFilter each open
' their own connection and dispatch to an engine-specific variant. Failures are reported through
' msgError and turned into False or NoMatch rather than thrown. Tab_Stdrdwerte adds shared
' one-call helpers that decide between Insert and Update from NoMatch, and Tab_StdrdwerteList_Base
' loads every row matching a raw WHERE filter into Items.
Option Compare Text
''' <summary>
''' Concrete row class; each shared helper builds a fresh keyed instance, so every call costs one
''' database read before anything else happens.
''' </summary>
Public Class Tab_Stdrdwerte
    Inherits Tab_Stdrdwerte_Base
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Reads the row for _feld immediately; callers must check NoMatch before trusting typ and
    ''' Wert.
    ''' </summary>
    Public Sub New(_feld As String)
        MyBase.New(_feld)
    End Sub
    Public Shared Function getWert(sFld As String) As String
        ' An empty string comes back both when no row has this key and when anything throws, so a
        ' missing key cannot be told apart from a stored empty value.
        Dim s As String = ""
        Try
            Dim db As Tab_Stdrdwerte = New Tab_Stdrdwerte(sFld)
            ' NoMatch is True when no row matched and also when the read failed, because the read
            ' variants set it True before querying.
            If db.NoMatch = False Then
                s = db.Wert
            End If
        Catch ex As Exception
        End Try
        Return s
    End Function
    Public Shared Function getBool(sFld As String) As Boolean
        ' False is the result for a missing key, for a failed read, and for whatever stored value
        ' c_bool maps to False.
        Dim b As Boolean = False
        Try
            Dim db As Tab_Stdrdwerte = New Tab_Stdrdwerte(sFld)
            If db.NoMatch = False Then
                b = c_bool(db.Wert)
            End If
        Catch ex As Exception
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Returns the result of Insert or Update, so False when either reports a failure.
    ''' </summary>
    Public Shared Function setWert(sFeld As String, sWert As String) As Boolean
        ' Reads by key first and lets NoMatch pick the statement. Example: setWert("Land", "DE")
        ' with no Land row inserts feld Land, typ "" and Wert DE; with an existing row only Wert
        ' changes, and typ is written back as just read.
        Dim b As Boolean = False
        Try
            Dim db As Tab_Stdrdwerte = New Tab_Stdrdwerte(sFeld)
            db.Wert = sWert
            ' A failed read also leaves NoMatch True, so a lost connection leads to an Insert
            ' attempt rather than an Update.
            If db.NoMatch Then
                b = db.Insert()
            Else
                b = db.Update()
            End If
        Catch ex As Exception
        End Try
        Return b
    End Function
End Class
''' <summary>
''' Thin subclass that only forwards to the base constructor, which runs the query at once.
''' </summary>
Public Class Tab_StdrdwerteList
    Inherits Tab_StdrdwerteList_Base
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        MyBase.New(sFilter, sOrderBy)
    End Sub
End Class
''' <summary>
''' Loads many rows at once through a DataTable instead of the one-row reader used by
''' Tab_Stdrdwerte_Base.
''' </summary>
Public MustInherit Class Tab_StdrdwerteList_Base
    ''' <summary>
    ''' Property initializers run before the constructor body, so DB_Check_Init below already
    ''' receives "DATEN".
    ''' </summary>
    Public Property DBGrp As String = "DATEN"
    ''' <summary>
    ''' True only after the most recent Fill ran its query without failure; zero matching rows still
    ''' count as OK.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Tab_Stdrdwerte)
    ''' <summary>
    ''' Fills during construction; errors go to msgError, so a failed construction leaves an object
    ''' with Items empty and OK False instead of throwing.
    ''' </summary>
    Public Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim T As String = "Sub Tab_StdrdwerteList.new " & sFilter
        Try
            DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_StdrdwerteList.Fill "
        Dim b As Boolean = False
        Try
            ' The engine is checked on every call, so the same object follows whichever database
            ' dbDaten currently points to.
            If dbDaten.IsMySQL Then
                b = Fill_MySQL(sFilter, sOrderBy)
            Else
                b = Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_StdrdwerteList.Fill " & sFilter
        Dim b As Boolean = False
        Try
            ' Resetting first means a failed query leaves an empty list and OK False, never rows
            ' from an earlier Fill.
            Me.OK = False
            Items.Clear()
            Dim SQL As String
            ' Column names use MySQL backtick quoting; sFilter is appended as a raw WHERE clause,
            ' so quoting and escaping any literals is the caller's job.
            SQL = "SELECT `feld`, `typ`, `Wert`  FROM Stdrdwerte "
            If c_len(sFilter) Then
                SQL &= " WHERE " & sFilter
            End If
            ' Len returns an Integer that converts to True when nonzero. Example: filter "typ =
            ' 'B'" with order "feld" gives "SELECT `feld`, `typ`, `Wert`  FROM Stdrdwerte  WHERE
            ' typ = 'B' ORDER BY feld".
            If Len(sOrderBy) Then
                SQL += " ORDER BY " + sOrderBy
            End If
            b = Fill_MySQL_U(SQL)
            Me.OK = b
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Does not clear Items, so calling it directly appends to what is already loaded. Returns True
    ''' once DT_FromSQL_MySQL succeeds, even for zero rows.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim T As String = "Function Tab_StdrdwerteList.Fill_U "
        Dim b As Boolean = False
        Try
            Dim DT As New DataTable
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
            ' A Nothing connection skips the query and returns False with Items unchanged.
            If Not IsNothing(conn) Then
                If DT_FromSQL_MySQL(conn, DT, SQL, "Stdrdwerte", "Stdrdwerte") Then
                    ' Each DataRow becomes a new Tab_Stdrdwerte built with the parameterless
                    ' constructor, so no per-row read happens; values pass through c_str.
                    For Each dr In DT.Rows
                        Dim it As New Tab_Stdrdwerte
                        it.feld = c_str(dr("feld"))
                        it.typ = c_str(dr("typ"))
                        it.Wert = c_str(dr("Wert"))

                        Items.Add(it)
                    Next
                    b = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Mirrors Fill_MySQL, but uses square-bracket column quoting for the OleDb/Access dialect.
    ''' </summary>
    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_StdrdwerteList.Fill_Access " & sFilter
        Dim b As Boolean = False
        Try
            Me.OK = False
            Items.Clear()
            Dim SQL As String
            SQL = "SELECT [feld], [typ], [Wert]  FROM Stdrdwerte "
            If c_len(sFilter) Then
                SQL &= " WHERE " & sFilter
            End If
            If Len(sOrderBy) Then
                SQL += " ORDER BY " + sOrderBy
            End If
            b = Fill_Access_U(SQL)
            Me.OK = b
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Like Fill_MySQL_U, this appends to Items without clearing it and reports success even when
    ''' no rows match.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim T As String = "Function Tab_StdrdwerteList.Fill_Access_U "
        Dim b As Boolean = False
        Try
            Dim DT As New DataTable
            Dim conn As System.Data.OleDb.OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                If DT_FromSQL_Access(conn, DT, SQL, "Stdrdwerte", "Stdrdwerte") Then
                    For Each dr In DT.Rows
                        Dim it As New Tab_Stdrdwerte
                        it.feld = c_str(dr("feld"))
                        it.typ = c_str(dr("typ"))
                        it.Wert = c_str(dr("Wert"))

                        Items.Add(it)
                    Next
                    b = True
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
End Class
''' <summary>
''' Holds the state of one Stdrdwerte row. NoMatch starts False, so a parameterless instance reports
''' a match until a read has actually run.
''' </summary>
Public MustInherit Class Tab_Stdrdwerte_Base
    Public Property DBGrp As String = "DATEN"
    ''' <summary>
    ''' Used by every single-row statement below, while the list class names the table directly in
    ''' its SQL.
    ''' </summary>
    Public Property TableName As String = "Stdrdwerte"
    Public Property NoMatch As Boolean = False
    Public Property feld As String = ""
    Public Property typ As String = ""
    Public Property Wert As String = ""

    ''' <summary>
    ''' Used for new rows before Insert and by the list classes, which set the fields themselves.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    Public Sub New(_feld As String)
        Dim T As String = "Sub Tab_Stdrdwerte.new "
        Try
            DB_Check_Init(DBGrp)
            feld = _feld
            ' The key is embedded as a quoted literal, so SqlText must escape it for the active
            ' engine.
            Dim sFilter As String = "feld = '" & SqlText(feld) & "'"
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            ' Marking the row absent here lets getWert, getBool and setWert treat a failed
            ' construction as a missing key.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Doubles single quotes for both engines and doubles backslashes only for MySQL, whose string
    ''' literals treat backslash as an escape by default. Example: a'b\c becomes a''b\\c on MySQL
    ''' and a''b\c on Access.
    ''' </summary>
    Private Function SqlText(s As String) As String
        Dim r As String = Replace(s, "'", "''")
        If dbDaten.IsMySQL Then r = Replace(r, "\", "\\")
        Return r
    End Function

    ''' <summary>
    ''' Reuses an existing instance for another key; the result mirrors NoMatch after the read.
    ''' </summary>
    Public Function Read(_feld As String) As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Read "
        Try
            feld = _feld
            Dim sFilter As String = "feld = '" & SqlText(feld) & "'"
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Returns Not NoMatch rather than the variant's own result; both give the same value, and the
    ''' outer Catch only sees errors raised before dispatch.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.ReadByFilter " & sFilter
        Try

            If dbDaten.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.ReadByFilterAccess " & sFilter
        Try
            ' Set before anything can fail, so every early exit or exception leaves the row
            ' reported as not found.
            NoMatch = True
            Using conn As System.Data.OleDb.OleDbConnection = dbDaten.getConnOleDB()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    SQL = "SELECT * FROM " + TableName
                    If Len(sFilter) Then
                        ' Every asterisk in the filter becomes %, including asterisks inside
                        ' quoted values; for example feld LIKE 'A*' is sent as feld LIKE 'A%'.
                        sFilter = Replace(sFilter, "*", "%")
                        SQL += " WHERE " + sFilter
                    End If
                    If Len(sOrderBy) Then
                        SQL += " ORDER BY " + sOrderBy
                    End If
                    Using command As New System.Data.OleDb.OleDbCommand(SQL, conn)
                        Try

                            conn.Open()
                            Dim reader As OleDb.OleDbDataReader = command.ExecuteReader()

                            ' Only the first row is taken, so with several matches sOrderBy
                            ' decides which one wins. When nothing matches, feld, typ and Wert
                            ' keep their previous values; after the keyed constructor that means
                            ' the key and two empty strings.
                            While reader.Read()
                                feld = Col_Str(reader, "feld", 0)
                                typ = Col_Str(reader, "typ", 0)
                                Wert = Col_Str(reader, "Wert", 0)

                                NoMatch = False
                                Exit While
                            End While
                            ' Closing happens only on success; after an exception the enclosing
                            ' Using disposes the connection.
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Same steps as ReadByFilterAccess, using the MySQL client types.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Read "
        Try
            NoMatch = True
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    SQL = "SELECT * FROM " + TableName
                    If Len(sFilter) Then
                        sFilter = Replace(sFilter, "*", "%")
                        SQL += " WHERE " + sFilter
                    End If
                    If Len(sOrderBy) Then
                        SQL += " ORDER BY " + sOrderBy
                    End If
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(SQL, conn)
                        Try

                            conn.Open()
                            Dim reader As MySql.Data.MySqlClient.MySqlDataReader = command.ExecuteReader()

                            While reader.Read()
                                feld = Col_Str(reader, "feld", 0)
                                typ = Col_Str(reader, "typ", 0)
                                Wert = Col_Str(reader, "Wert", 0)

                                NoMatch = False
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Writes feld, typ and Wert as a new row; whether a row with that key already exists is left
    ''' to the database.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Insert "
        Dim b As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                b = InsertMySQL()
            Else
                b = InsertAccess()
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function

    Private Function InsertAccess() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.InsertAccess "
        Dim b As Boolean = False
        Try
            Using conn As System.Data.OleDb.OleDbConnection = dbDaten.getConnOleDB()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    ' OleDb binds ? placeholders by position and ignores the parameter names, so
                    ' the order of the Add calls must match the column list.
                    SQL = "INSERT INTO " + TableName + " ([feld], [typ], [Wert]) VALUES (?, ?, ?)"
                    Using command As New System.Data.OleDb.OleDbCommand(SQL, conn)
                        ' The values pass through c_left with lengths 50, 50 and 250 before being
                        ' sent.
                        command.Parameters.Add("@feld", OleDb.OleDbType.VarChar).Value = (c_left(feld, 50))
                        command.Parameters.Add("@typ", OleDb.OleDbType.VarChar).Value = (c_left(typ, 50))
                        command.Parameters.Add("@Wert", OleDb.OleDbType.VarChar).Value = (c_left(Wert, 250))
                        Try
                            conn.Open()
                            ' The statement is run through ExecuteScalar; b becomes True once it
                            ' returns without an exception, with no check of the affected row
                            ' count.
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            ' Closes a connection left open by the failed statement before the
                            ' error is reported.
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function

    Private Function InsertMySQL() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.InsertMySQL "
        Dim b As Boolean = False
        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    ' MySQL uses named parameters here, so the order of AddWithValue calls does
                    ' not need to match the column list.
                    SQL = "INSERT INTO " + TableName + " (`feld`, `typ`, `Wert`) VALUES (@feld, @typ, @Wert)"
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(SQL, conn)
                        command.Parameters.AddWithValue("@feld", c_left(feld, 50))
                        command.Parameters.AddWithValue("@typ", c_left(typ, 50))
                        command.Parameters.AddWithValue("@Wert", c_left(Wert, 250))

                        Try
                            conn.Open()
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Changes typ and Wert on rows whose feld equals the current feld; feld itself is never
    ''' rewritten, so renaming a key takes a delete and an insert. Success means the statement ran,
    ''' even if no row matched.
    ''' </summary>
    Public Function Update() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Update "
        Dim b As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                b = UpdateMySQL()
            Else
                b = UpdateAccess()
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function

    Public Function UpdateAccess() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Update "
        Dim b As Boolean = False
        Try
            Using conn As System.Data.OleDb.OleDbConnection = dbDaten.getConnOleDB()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    ' Placeholder order is typ, Wert, then the key in WHERE, and the parameters
                    ' below are added in exactly that order.
                    SQL = "UPDATE " + TableName + " SET " +
                " [typ] = ?, " +
                " [Wert] = ? " +
                " WHERE feld = ?"
                    Using command As New System.Data.OleDb.OleDbCommand(SQL, conn)
                        command.Parameters.Add("@typ", OleDb.OleDbType.VarChar).Value = (c_left(typ, 50))
                        command.Parameters.Add("@Wert", OleDb.OleDbType.VarChar).Value = (c_left(Wert, 250))
                        ' If(feld, "") turns a Nothing key into an empty string before c_left sees
                        ' it.
                        command.Parameters.Add("@feld", OleDb.OleDbType.VarChar).Value = c_left(If(feld, ""), 50)
                        Try
                            conn.Open()
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Same update as UpdateAccess, using named MySQL parameters and backtick quoting.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.Update "
        Dim b As Boolean = False
        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    SQL = "UPDATE " + TableName + " SET " +
                " `typ`=@typ, " +
                " `Wert`=@Wert " +
                " WHERE feld = @feld"
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(SQL, conn)
                        command.Parameters.AddWithValue("@typ", c_left(typ, 50))
                        command.Parameters.AddWithValue("@Wert", c_left(Wert, 250))
                        command.Parameters.AddWithValue("@feld", c_left(If(feld, ""), 50))

                        Try
                            conn.Open()
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function


    ''' <summary>
    ''' sFilter is used as written after WHERE, with no SqlText escaping and no * to % conversion,
    ''' so callers must pass a complete, escaped condition. An empty filter leaves a bare WHERE, the
    ''' database rejects it, and the result is False.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.DeleteByFilter "
        Dim b As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                b = DeleteByFilterMySQL(sFilter)
            Else
                b = DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.DeleteByFilterMySQL "
        Dim b As Boolean = False
        Try
            Using conn As System.Data.OleDb.OleDbConnection = dbDaten.getConnOleDB()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    ' Every row matching the filter is removed, not just the row whose feld is
                    ' held by this instance.
                    SQL = "Delete from " + TableName + " where " + sFilter
                    Using command As New System.Data.OleDb.OleDbCommand(SQL, conn)
                        Try
                            conn.Open()
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
    ''' <summary>
    ''' Same delete as the OleDb variant, run through the MySQL client; success again means only
    ''' that the statement executed.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim T As String = "Function Tab_Stdrdwerte.DeleteByFilterAccess "
        Dim b As Boolean = False
        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = dbDaten.getConnMySQL()
                If Not IsNothing(conn) Then
                    Dim SQL As String
                    SQL = "Delete  from " + TableName + " where " + sFilter
                    Using command As New MySql.Data.MySqlClient.MySqlCommand(SQL, conn)
                        Try
                            conn.Open()
                            command.ExecuteScalar()
                            conn.Close()
                            b = True
                        Catch ex As Exception
                            If Not conn.State = ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return b
    End Function
End Class
