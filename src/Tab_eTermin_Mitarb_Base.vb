' Loads, inserts, updates and deletes rows of the eTermin_Mitarb table, holding one row in the
' MitarbNr, CalendarID, CalendarName and SyncAktiv properties. Each public operation checks
' dbAdressen.IsMySQL and hands off to a MySQL or an OleDb (Access) variant. Each variant gets a
' fresh connection from dbAdressen, runs one command and closes the connection again. Reads copy
' the first returned row into the properties through ReadData and record the outcome in NoMatch;
' writes send the current property values. Errors go to msgError and come back as a False result
' instead of being thrown.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_eTermin_Mitarb_Base

    ''' <summary>
    ''' Both constructors pass DBGrp to DB_Check_Init. Property initializers run before a
    ''' constructor body, so it already holds "ADRESSEN" at that point.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    Public Property TableName As String = "eTermin_Mitarb"

    ''' <summary>
    ''' Each read attempt sets this to True first, and only ReadData resets it to False when it gets
    ''' a row. A missing connection or a swallowed exception therefore also reads as no match.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Acts as the row key: Read and the constructor filter on it, and both Update variants build
    ''' their WHERE clause from it.
    ''' </summary>
    Public Property MitarbNr As Integer = 0
    Public Property CalendarID As Integer = 0
    Public Property CalendarName As String = ""
    Public Property SyncAktiv As Boolean = False

    Public Sub New()
        Call DB_Check_Init(DBGrp)
    End Sub

    #Region "constructors"

    ''' <summary>
    ''' If no row matches, the other properties keep their defaults (0, "" and False). The catch
    ''' marks NoMatch so that a failure in DB_Check_Init also leaves the object flagged as not
    ''' loaded.
    ''' </summary>
    Public Sub New(_MitarbNr As Integer)
        Dim msg As String = "Sub Tab_eTermin_Mitarb.new "

        Try
            Call DB_Check_Init(DBGrp)

            MitarbNr = _MitarbNr

            ' For example, _MitarbNr 42 gives the filter text "MitarbNr = 42".
            Dim sFilter As String = "MitarbNr = " & MitarbNr
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            NoMatch = True
            Call msgError(ex, "")
        End Try

    End Sub

    #End Region

    #Region "Read*"

    ''' <summary>
    ''' MitarbNr is assigned before the lookup. After a miss the object therefore carries the new
    ''' number together with the other field values from its previous state.
    ''' </summary>
    Public Function Read(_MitarbNr As Integer) As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Read "

        Try

            MitarbNr = _MitarbNr

            Dim sFilter As String = "MitarbNr = " & MitarbNr

            ReadByFilter(sFilter, "")

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' The filter and order text are passed on unchanged. Only the first row of the result is
    ''' copied, even when the filter matches several rows.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.ReadByFilter " & sFilter

        Try

            If dbAdressen.IsMySQL Then
                Call ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                Call ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.ReadByFilterAccess " & sFilter

        Try

            ' Resetting here means an early exit or an exception reports no match rather than the
            ' result of an earlier read.
            NoMatch = True

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB()

            ' Exit Try jumps to the Return, and because NoMatch is already True the function
            ' returns False.
            If IsNothing(conn) Then Exit Try

            ' The Using disposes the connection on every path, including when the inner catch has
            ' swallowed an exception.
            Using (conn)

                ' The empty string and the two zeros are passed to SQL_getSelectStr as they stand,
                ' the same as in the MySQL variant.
                Dim sql As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                Using command As New OleDbCommand(sql, conn)

                    Try

                        conn.Open()

                        ' ReadData advances the reader only once, so any further rows in the
                        ' result are ignored.
                        Dim dr As OleDbDataReader = command.ExecuteReader()

                        ReadData(dr)

                        conn.Close()

                    Catch ex As Exception
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Read "

        Try

            ' Same reset as in the Access variant, so a failed MySQL read also returns False.
            NoMatch = True

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()

            If IsNothing(conn) Then Exit Try

            Using (conn)

                Dim sql As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                Using command As New MySqlCommand(sql, conn)

                    Try

                        conn.Open()

                        Dim dr As MySqlDataReader = command.ExecuteReader()

                        ReadData(dr)

                        conn.Close()

                    Catch ex As Exception
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Each call moves dr forward by one row, so repeated calls on the same reader walk through the
    ''' result set. When no row is left it sets NoMatch and leaves the properties as they are.
    ''' </summary>
    Public Function ReadData(ByVal dr As OleDbDataReader) As Boolean
        Dim msg As String = "Function Tab_ArtikelTree.ReadData "
        Try

            If dr.Read Then

                MitarbNr = Col_int(dr, "MitarbNr")
                CalendarID = Col_int(dr, "CalendarID")
                CalendarName = Col_Str(dr, "CalendarName", 0)
                SyncAktiv = Col_bool(dr, "SyncAktiv")

                NoMatch = False

            Else

                NoMatch = True


            End If


        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Mirrors the OleDb overload field for field. A new column must be added to both overloads and
    ''' to every Insert and Update variant.
    ''' </summary>
    Public Function ReadData(ByVal dr As MySqlDataReader) As Boolean
        Dim msg As String = "Function Tab_ArtikelTree.ReadData "
        Try

            If dr.Read Then

                MitarbNr = Col_int(dr, "MitarbNr")
                CalendarID = Col_int(dr, "CalendarID")
                CalendarName = Col_Str(dr, "CalendarName", 0)
                SyncAktiv = Col_bool(dr, "SyncAktiv")

                NoMatch = False

            Else

                NoMatch = True

            End If

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    #End Region

    #Region "Insert*"

    ''' <summary>
    ''' Stores the current properties as a new row. Success means the command ran without an
    ''' exception; it does not check what the table already contains.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Insert "

        Dim success As Boolean = False

        Try

            If dbAdressen.IsMySQL Then
                success = InsertMySQL()
            Else
                success = InsertAccess()
            End If

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    Private Function InsertAccess() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.InsertAccess "

        Dim success As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB()

            If IsNothing(conn) Then Exit Try

            Using conn

                ' OleDb matches parameters by position, not by name. The four Parameters.Add calls
                ' must stay in the same order as the column list.
                Dim sql As String = "INSERT INTO " & TableName & " ([MitarbNr], [CalendarID], [CalendarName], [SyncAktiv]) VALUES (?, ?, ?, ?)"

                Using command As New OleDbCommand(sql, conn)

                    command.Parameters.Add("@MitarbNr", OleDbType.Integer).Value = MitarbNr
                    command.Parameters.Add("@CalendarID", OleDbType.Integer).Value = CalendarID
                    ' CalendarName goes through c_left with 50 here, in the MySQL insert and in
                    ' both Update variants, so every write path stores the same value for a given
                    ' name.
                    command.Parameters.Add("@CalendarName", OleDbType.VarChar).Value = c_left(CalendarName, 50)
                    command.Parameters.Add("@SyncAktiv", OleDbType.Boolean).Value = SyncAktiv

                    Try

                        conn.Open()

                        ' The statement is run with ExecuteScalar and its return value is
                        ' discarded. Only the absence of an exception counts as success.
                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        ' The connection is closed before the error is reported. The surrounding
                        ' Using would dispose it in any case.
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    Private Function InsertMySQL() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.InsertMySQL "

        Dim success As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()

            If IsNothing(conn) Then Exit Try

            Using conn

                ' MySQL named parameters are matched by name, so their order does not matter here;
                ' backticks quote the column names.
                Dim sql As String = "INSERT INTO " & TableName & " (`MitarbNr`, `CalendarID`, `CalendarName`, `SyncAktiv`) VALUES (@MitarbNr, @CalendarID, @CalendarName, @SyncAktiv)"

                Using command As New MySqlCommand(sql, conn)

                    command.Parameters.AddWithValue("@MitarbNr", MitarbNr)
                    command.Parameters.AddWithValue("@CalendarID", CalendarID)
                    command.Parameters.AddWithValue("@CalendarName", c_left(CalendarName, 50))
                    command.Parameters.AddWithValue("@SyncAktiv", SyncAktiv)

                    Try

                        conn.Open()

                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    #End Region

    #Region "Update*"

    ''' <summary>
    ''' Returns True only when the chosen backend ran the UPDATE without an exception.
    ''' </summary>
    Public Function Update() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Update "

        Dim success As Boolean = False

        Try

            If dbAdressen.IsMySQL Then
                success = UpdateMySQL()
            Else
                success = UpdateAccess()
            End If

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    Public Function UpdateAccess() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Update "

        Dim success As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB()

            If IsNothing(conn) Then Exit Try

            Using conn

                ' The WHERE clause takes the current MitarbNr, and SET writes that same value
                ' back. Update therefore cannot change a row's key; to move to another key, delete
                ' the row and insert a new one.
                Dim sql As String = "UPDATE " & TableName & " SET " _
                                        & " [MitarbNr] = ?" _
                                        & ", [CalendarID] = ?" _
                                        & ", [CalendarName] = ?" _
                                        & ", [SyncAktiv] = ? " _
                                        & " WHERE MitarbNr = " & MitarbNr

                Using command As New OleDbCommand(sql, conn)

                    ' There are four placeholders, all in the SET clause, because the WHERE value
                    ' is written into the SQL text. The order of these calls must match the order
                    ' of the ? marks.
                    command.Parameters.Add("@MitarbNr", OleDbType.Integer).Value = MitarbNr
                    command.Parameters.Add("@CalendarID", OleDbType.Integer).Value = CalendarID
                    command.Parameters.Add("@CalendarName", OleDbType.VarChar).Value = c_left(CalendarName, 50)
                    command.Parameters.Add("@SyncAktiv", OleDbType.Boolean).Value = SyncAktiv

                    Try

                        conn.Open()

                        ' Reports success even when no row has the given MitarbNr and nothing is
                        ' changed.
                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    Private Function UpdateMySQL() As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.Update "

        Dim success As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()

            If IsNothing(conn) Then Exit Try

            Using conn

                ' Same statement shape as the Access variant: the key goes into the text and the
                ' four values go in as named parameters.
                Dim sql As String = "UPDATE " & TableName & " SET " _
                                        & " `MitarbNr`=@MitarbNr" _
                                        & ", `CalendarID`=@CalendarID" _
                                        & ", `CalendarName`=@CalendarName" _
                                        & ", `SyncAktiv`=@SyncAktiv " _
                                        & " WHERE MitarbNr = " & MitarbNr

                Using command As New MySqlCommand(sql, conn)

                    command.Parameters.AddWithValue("@MitarbNr", MitarbNr)
                    command.Parameters.AddWithValue("@CalendarID", CalendarID)
                    command.Parameters.AddWithValue("@CalendarName", c_left(CalendarName, 50))
                    command.Parameters.AddWithValue("@SyncAktiv", SyncAktiv)

                    Try

                        conn.Open()

                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    #End Region

    #Region "Delete*"

    ''' <summary>
    ''' Removes every row the filter matches. It does not change the properties or NoMatch of this
    ''' object.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.DeleteByFilter "

        Dim success As Boolean = False

        Try

            If dbAdressen.IsMySQL Then

                success = DeleteByFilterMySQL(sFilter)

            Else

                success = DeleteByFilterAccess(sFilter)

            End If

        Catch ex As Exception

            Call msgError(ex, "")

        End Try

        Return success

    End Function

    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.DeleteByFilterMySQL "

        Dim success As Boolean = False

        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB()

            If IsNothing(conn) Then Exit Try

            Using (conn)

                ' SQL_GetDelStr builds the statement from the table name and the filter text
                ' alone.
                Dim sql As String = SQL_GetDelStr(TableName, sFilter)

                Using command As New OleDbCommand(sql, conn)

                    Try

                        conn.Open()

                        ' success becomes True even when the filter matched no rows.
                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim msg As String = "Function Tab_eTermin_Mitarb.DeleteByFilterAccess "

        Dim success As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL()

            If IsNothing(conn) Then Exit Try

            Using (conn)

                ' Same statement as the Access variant, run on the MySQL connection.
                Dim sql As String = SQL_GetDelStr(TableName, sFilter)

                Using command As New MySqlCommand(sql, conn)

                    Try

                        conn.Open()

                        command.ExecuteScalar()

                        conn.Close()

                        success = True

                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        Call msgError(ex, "")
                    End Try

                End Using

            End Using

        Catch ex As Exception
            Call msgError(ex, "")
        End Try

        Return success

    End Function

    #End Region


End Class
