' Generated data access for the INI table, on MySQL or Access, picked on each call by
' dbHWINI.IsMySQL. Tab_INIList_Base runs a SELECT with an optional raw WHERE and ORDER BY, turning
' each row into a Tab_INI in Items. Tab_INI_Base reads, inserts, updates and deletes one row held
' in Grp, Var and Wert. Each public entry point dispatches to a backend twin that builds
' near-identical SQL, differing only in identifier quoting and parameter style. Errors go to
' msgError instead of being thrown, so callers learn of failure only through the Boolean result,
' OK or NoMatch.
Option Compare Text
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

'****BEGIN CODEGEN***
Public MustInherit Class Tab_INIList_Base

    ''' <summary>
    ''' Key handed to DB_Check_Init before the query runs; the connections themselves come from
    ''' dbHWINI.
    ''' </summary>
    Property DBGrp As String = "HWINI"
    ''' <summary>
    ''' Set False at the start of each Fill and to the query result at its end, so it reflects only
    ''' the latest Fill.
    ''' </summary>
    Property OK As Boolean = False
    ''' <summary>
    ''' Fill clears this list before loading, but the public *_U methods only append to it.
    ''' </summary>
    Property Items As New List(Of Tab_INI)


    ''' <summary>
    ''' Queries at once. If DB_Check_Init or the fill fails, msgError is called and OK stays False.
    ''' </summary>
    Sub New(sFilter As String, Optional sOrderBy As String = "")
        Dim P As String = "Sub Tab_INIList.new " & sFilter
        Try
            DB_Check_Init(Me.DBGrp)


            Me.Fill(sFilter, sOrderBy)
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Success is decided by DT_FromSQL_MySQL or DT_FromSQL_Access, not by how many rows were
    ''' loaded.
    ''' </summary>
    Public Function Fill(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INIList.Fill "
        Dim rc As Boolean = False

        Try

            If dbHWINI.IsMySQL Then
                rc = Fill_MySQL(sFilter, sOrderBy)
            Else
                rc = Fill_Access(sFilter, sOrderBy)
            End If


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    Private Function Fill_MySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INIList.Fill " & sFilter
        Dim rc As Boolean = False
        Try
            Me.OK = False
            Me.Items.Clear()
            ' sFilter and sOrderBy are spliced in verbatim and get no * to % conversion, so any
            ' values in them must already be escaped. Example: "Grp = 'Optionen'" with order "Var"
            ' gives SELECT `Grp`, `Var`, `Wert` FROM INI WHERE Grp = 'Optionen' ORDER BY Var.
            Dim SQL As String = "SELECT `Grp`, `Var`, `Wert`  FROM INI "
            If c_len(sFilter) Then SQL = SQL & " WHERE " & sFilter

            If Len(sOrderBy) Then SQL = SQL & " ORDER BY " & sOrderBy
            rc = Fill_MySQL_U(SQL)
            Me.OK = rc

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    ''' <summary>
    ''' Public so a caller can run its own SELECT, which must return columns named Grp, Var and
    ''' Wert. It appends to Items without clearing it and leaves OK alone. A missing connection
    ''' exits with False.
    ''' </summary>
    Public Function Fill_MySQL_U(SQL As String) As Boolean
        Dim P As String = "Function Tab_INIList.Fill_U "
        Dim Rc As Boolean = False

        Try
            Dim dt As New Data.DataTable
            Dim DBCon = dbHWINI.getConnMySQL
            If IsNothing(DBCon) Then Exit Function
            If DT_FromSQL_MySQL(DBCon, dt, SQL, "INI", "INI") Then

                For Each dr In dt.Rows

                    ' Each row object comes from the parameterless constructor, which calls
                    ' DB_Check_Init once per row. Its NoMatch stays at the default False.
                    Dim X As New Tab_INI

                    X.Grp = c_str(dr("Grp"))
                    X.Var = c_str(dr("Var"))
                    X.Wert = c_str(dr("Wert"))
                    Me.Items.Add(X)

                Next
                Rc = True
            End If


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Rc
    End Function
    ''' <summary>
    ''' Same steps as Fill_MySQL, but with bracket-quoted columns and the OleDb path.
    ''' </summary>
    Private Function Fill_Access(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INIList.Fill_Access " & sFilter
        Dim rc As Boolean = False
        Try
            Me.OK = False
            Me.Items.Clear()
            Dim SQL As String = "SELECT [Grp], [Var], [Wert]  FROM INI "
            If c_len(sFilter) Then SQL = SQL & " WHERE " & sFilter

            If Len(sOrderBy) Then SQL = SQL & " ORDER BY " & sOrderBy
            rc = Fill_Access_U(SQL)
            Me.OK = rc

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    ''' <summary>
    ''' OleDb twin of Fill_MySQL_U, with the same append-only behaviour and the same early False
    ''' when no connection is returned.
    ''' </summary>
    Public Function Fill_Access_U(SQL As String) As Boolean
        Dim P As String = "Function Tab_INIList.Fill_Access_U "
        Dim Rc As Boolean = False

        Try
            Dim dt As New Data.DataTable

            Dim DBCon = dbHWINI.getConnOleDB
            If IsNothing(DBCon) Then Exit Function

            If DT_FromSQL_Access(DBCon, dt, SQL, "INI", "INI") Then

                For Each dr In dt.Rows

                    Dim X As New Tab_INI

                    X.Grp = c_str(dr("Grp"))
                    X.Var = c_str(dr("Var"))
                    X.Wert = c_str(dr("Wert"))
                    Me.Items.Add(X)

                Next
                Rc = True
            End If


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Rc
    End Function
End Class

Public MustInherit Class Tab_INI_Base

    ''' <summary>
    ''' Passed to DB_Check_Init by both constructors.
    ''' </summary>
    Property DBGrp As String = "HWINI"


    ''' <summary>
    ''' Used by the single-row SQL in this class; the list class writes INI directly into its
    ''' SELECT.
    ''' </summary>
    Property TableName As String = "INI"
    ''' <summary>
    ''' Starts False, so an object that has not yet been read reports a match. Each ReadByFilter
    ''' twin sets it True before querying and False only after a row is read.
    ''' </summary>
    Property NoMatch As Boolean = False
    Property Grp As String = ""
    Property Var As String = ""
    Property Wert As String = ""

    Sub New()
        DB_Check_Init(Me.DBGrp)

    End Sub

    ''' <summary>
    ''' Builds the same escaped Grp/Var filter as Tab_INI and reads the first matching row. An
    ''' exception sets NoMatch True.
    ''' </summary>
    Sub New(_Grp As String, _Var As String)
        Dim P As String = "Sub Tab_INI.new "
        Try
            DB_Check_Init(Me.DBGrp)
            Grp = _Grp
            Var = _Var
            Dim sFilter As String = "Grp = '" & SqlText(Grp) & "' and Var = '" & SqlText(Var) & "'"
            Me.ReadByFilter(sFilter)
        Catch ex As Exception
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Grp and Var are set before the read. If nothing matches, they keep the requested key while
    ''' Wert keeps its earlier value.
    ''' </summary>
    Function Read(_Grp As String, _Var As String) As Boolean
        Dim P As String = "Function Tab_INI.Read "
        Try
            Grp = _Grp
            Var = _Var

            Dim sFilter As String = "Grp = '" & SqlText(Grp) & "' and Var = '" & SqlText(Var) & "'"
            Me.ReadByFilter(sFilter)


        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (Not Me.NoMatch)
    End Function

    ''' <summary>
    ''' Escapes a value for use inside single quotes. Quotes are doubled on both backends; on MySQL
    ''' backslashes are doubled too, since MySQL treats backslash as an escape in string literals by
    ''' default. Example: O'K\1 becomes O''K\\1 on MySQL and O''K\1 on Access.
    ''' </summary>
    Protected Shared Function SqlText(Value As String) As String
        If dbHWINI.IsMySQL Then Return Replace(Replace(Value, "\", "\\"), "'", "''")
        Return Replace(Value, "'", "''")
    End Function


    ''' <summary>
    ''' The result is recomputed from NoMatch, so it is True only when the chosen reader loaded a
    ''' row.
    ''' </summary>
    Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INI.ReadByFilter " & sFilter
        Try
            If dbHWINI.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (Not Me.NoMatch)
    End Function
    ''' <summary>
    ''' Loads at most one row into Grp, Var and Wert. Using disposes the connection taken from
    ''' getConnOleDB, so each call depends on dbHWINI handing out a usable connection object.
    ''' </summary>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INI.ReadByFilterAccess " & sFilter
        Try
            ' Set before any early exit, so a missing connection or a failed query leaves the
            ' object marked as not found.
            Me.NoMatch = True
            Dim DBCon = dbHWINI.getConnOleDB
            If IsNothing(DBCon) Then Exit Function
            Using DBCon
                Dim SQL As String = "SELECT * FROM " & TableName

                If Len(sFilter) Then
                    ' Every * in the filter becomes %, including inside quoted values. For
                    ' example, Var LIKE 'abc*' becomes Var LIKE 'abc%'.
                    sFilter = Replace(sFilter, "*", "%", , , vbTextCompare)
                    SQL = SQL & " WHERE " & sFilter
                End If
                If Len(sOrderBy) Then SQL = SQL & " ORDER BY " & sOrderBy
                Using cmd As New OleDbCommand(SQL, DBCon)
                    Try
                        DBCon.Open()
                        Dim dr = cmd.ExecuteReader()

                        While dr.Read()


                            ' The first row wins and the loop exits straight after, so when
                            ' several rows match, sOrderBy decides which one is kept.
                            Grp = Col_Str(dr, "Grp", 0)


                            Var = Col_Str(dr, "Var", 0)


                            Wert = Col_Str(dr, "Wert", 0)


                            Me.NoMatch = False
                            Exit While
                        End While


                        ' Close runs only on the success path. After an error, disposal by the
                        ' outer Using releases the connection.
                        DBCon.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (Not Me.NoMatch)
    End Function
    ''' <summary>
    ''' MySQL twin of ReadByFilterAccess, with the same one-row rule and the same * to % conversion.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim P As String = "Function Tab_INI.Read "
        Try
            Me.NoMatch = True
            Dim DBCon = dbHWINI.getConnMySQL
            If IsNothing(DBCon) Then Exit Function
            Using DBCon
                Dim SQL As String = "SELECT * FROM " & TableName

                If Len(sFilter) Then
                    sFilter = Replace(sFilter, "*", "%", , , vbTextCompare)
                    SQL = SQL & " WHERE " & sFilter
                End If
                If Len(sOrderBy) Then SQL = SQL & " ORDER BY " & sOrderBy
                Using cmd As New MySqlCommand(SQL, DBCon)
                    Try
                        DBCon.Open()
                        Dim dr = cmd.ExecuteReader()

                        While dr.Read()


                            Grp = Col_Str(dr, "Grp", 0)


                            Var = Col_Str(dr, "Var", 0)


                            Wert = Col_Str(dr, "Wert", 0)


                            Me.NoMatch = False
                            Exit While
                        End While


                        DBCon.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return (Not Me.NoMatch)
    End Function
    ''' <summary>
    ''' Adds a row from the current Grp, Var and Wert. Nothing here checks for an existing Grp/Var
    ''' pair, so duplicates are left to the database.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim P As String = "Function Tab_INI.Insert "
        Dim rc As Boolean = False
        Try
            If dbHWINI.IsMySQL Then
                rc = InsertMySQL()
            Else
                rc = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return rc
    End Function
    Private Function InsertAccess() As Boolean

        Dim P As String = "Function Tab_INI.InsertAccess "
        Dim rc As Boolean = False
        Try

            Dim DBCon = dbHWINI.getConnOleDB
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                ' OleDb binds ? placeholders by position and ignores parameter names, so the Add
                ' order below must follow the column list. Grp and Var pass through c_left with 20
                ' and 50; Wert is sent whole.
                Dim SQL As String = "INSERT INTO " & TableName & " ([Grp], [Var], [Wert]) VALUES (?, ?, ?)"

                Using cmd As New OleDbCommand(SQL, DBCon)


                    cmd.Parameters.Add("@Grp", OleDbType.VarChar).Value = c_left(Grp, 20)
                    cmd.Parameters.Add("@Var", OleDbType.VarChar).Value = c_left(Var, 50)
                    cmd.Parameters.Add("@Wert", OleDbType.LongVarChar).Value = Wert

                    Try

                        ' rc turns True only if both open and execute succeed. The catch closes a
                        ' still-open connection before reporting.
                        DBCon.Open()
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")

                    End Try

                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")

        End Try

        Return rc
    End Function
    Private Function InsertMySQL() As Boolean

        Dim P As String = "Function Tab_INI.InsertMySQL "
        Dim rc As Boolean = False
        Try

            Dim DBCon = dbHWINI.getConnMySQL
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                ' Named @ parameters bind by name here, so their Add order is not tied to the
                ' column list.
                Dim SQL As String = "INSERT INTO " & TableName & " (`Grp`, `Var`, `Wert`) VALUES (@Grp, @Var, @Wert)"

                Using cmd As New MySqlCommand(SQL, DBCon)


                    cmd.Parameters.AddWithValue("@Grp", c_left(Grp, 20))
                    cmd.Parameters.AddWithValue("@Var", c_left(Var, 50))
                    cmd.Parameters.AddWithValue("@Wert", Wert)

                    Try

                        DBCon.Open()
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")

                    End Try

                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")

        End Try

        Return rc
    End Function
    ''' <summary>
    ''' Rewrites Var and Wert on the row whose Grp and Var equal the current properties. Because the
    ''' same Var feeds both SET and WHERE, the row is found by its present key.
    ''' </summary>
    Public Function Update() As Boolean

        Dim P As String = "Function Tab_INI.Update "
        Dim rc As Boolean = False
        Try
            If dbHWINI.IsMySQL Then
                rc = UpdateMySQL()

            Else
                rc = UpdateAccess()

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return rc
    End Function
    Public Function UpdateAccess() As Boolean

        Dim P As String = "Function Tab_INI.Update "
        Dim rc As Boolean = False
        Try

            Dim DBCon = dbHWINI.getConnOleDB
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                ' The four ? placeholders take, in order, the new Var, Wert, and then the WHERE
                ' Grp and Var; the Add calls below must keep that order.
                Dim SQL As String = "UPDATE " & TableName & " SET " & " [Var] = ?, [Wert] = ? " & " WHERE Grp = ? and Var = ?"


                Using cmd As New OleDbCommand(SQL, DBCon)

                    cmd.Parameters.Add("@Var", OleDbType.VarChar).Value = c_left(Var, 50)
                    cmd.Parameters.Add("@Wert", OleDbType.LongVarChar).Value = Wert
                    ' If(x, "") turns a Nothing Grp or Var into an empty string, so the WHERE
                    ' comparison always receives a value.
                    cmd.Parameters.Add("@WGrp", OleDbType.VarChar).Value = If(Grp, "")
                    cmd.Parameters.Add("@WVar", OleDbType.VarChar).Value = If(Var, "")

                    Try

                        DBCon.Open()
                        ' The result of ExecuteScalar is discarded and no affected-row count is
                        ' checked, so rc is True even when no row matched.
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")

                    End Try

                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")

        End Try

        Return rc
    End Function
    Private Function UpdateMySQL() As Boolean

        Dim P As String = "Function Tab_INI.Update "
        Dim rc As Boolean = False
        Try


            Dim DBCon = dbHWINI.getConnMySQL
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                ' Same statement as the Access version, with named parameters and the same key
                ' rule.
                Dim SQL As String = "UPDATE " & TableName & " SET " & " `Var`=@Var, `Wert`=@Wert " & " WHERE Grp = @WGrp and Var = @WVar"


                Using cmd As New MySqlCommand(SQL, DBCon)

                    cmd.Parameters.AddWithValue("@Var", c_left(Var, 50))
                    cmd.Parameters.AddWithValue("@Wert", Wert)
                    cmd.Parameters.AddWithValue("@WGrp", If(Grp, ""))
                    cmd.Parameters.AddWithValue("@WVar", If(Var, ""))

                    Try

                        DBCon.Open()
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")

                    End Try

                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")

        End Try

        Return rc
    End Function

    ''' <summary>
    ''' Backend and connection come from dbHWINI, as for reads and writes. sFilter is raw SQL after
    ''' WHERE, with no * to % conversion.
    ''' </summary>
    Function DeleteByFilter(sFilter As String) As Boolean
        Dim P As String = "Function Tab_INI.DeleteByFilter "
        Dim rc As Boolean = False

        Try
            If dbHWINI.IsMySQL Then
                rc = DeleteByFilterMySQL(sFilter)

            Else
                rc = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    ''' <summary>
    ''' Runs a DELETE with sFilter appended verbatim. An empty filter leaves nothing after WHERE, so
    ''' the statement fails, msgError is called and False comes back.
    ''' </summary>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim P As String = "Function Tab_INI.DeleteByFilterMySQL "
        Dim rc As Boolean = False
        Try

            Dim DBCon = dbHWINI.getConnOleDB
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                Dim SQL As String = "Delete from " & TableName & " where " & sFilter


                Using cmd As New OleDbCommand(SQL, DBCon)
                    Try
                        DBCon.Open()
                        ' rc is True whenever execution succeeds, whether or not any row was
                        ' removed.
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")
                    End Try
                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
    ''' <summary>
    ''' MySQL twin of DeleteByFilterAccess; an empty filter likewise fails and returns False.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim P As String = "Function Tab_INI.DeleteByFilterAccess "
        Dim rc As Boolean = False
        Try

            Dim DBCon = dbHWINI.getConnMySQL
            If IsNothing(DBCon) Then Exit Function

            Using DBCon

                Dim SQL As String = "Delete  from " & TableName & " where " & sFilter


                Using cmd As New MySqlCommand(SQL, DBCon)
                    Try
                        DBCon.Open()
                        cmd.ExecuteScalar()
                        DBCon.Close()
                        rc = True
                    Catch ex As Exception
                        If DBCon.State <> Data.ConnectionState.Closed Then DBCon.Close()
                        msgError(ex, "")
                    End Try
                End Using


            End Using


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return rc
    End Function
End Class
'****END CODEGEN***
