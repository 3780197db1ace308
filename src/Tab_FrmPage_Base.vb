' Maps one FrmPage row to properties and offers read, insert, update and delete against either
' MySQL or an Access OleDb source. Each public operation checks dbBriefe.IsMySQL on every call and
' forwards to a provider-specific private method. That method takes a connection from dbBriefe,
' wraps it in Using, opens it, runs one command and closes it again. Reads share the ReadData
' overloads, which copy the first row of a reader into the properties and set NoMatch. Writes take
' their values from the current properties. Exceptions are caught and sent to msgError, so
' outcomes come back as Booleans and NoMatch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_FrmPage_Base
    Public Property DBGrp As String
    Public Property TableName As String
    ''' <summary>
    ''' True after a read that found no row or failed before reading; Read and ReadByFilter return
    ''' its negation.
    ''' </summary>
    Public Property NoMatch As Boolean
    ''' <summary>
    ''' Key of the loaded row. Update selects the row by it in its WHERE clause, while Insert leaves
    ''' it out.
    ''' </summary>
    Public Property ID As Integer
    Public Property FrmID As Integer
    Public Property Page As Integer
    Public Property BerichtEinstID As Integer
    Public Property UpdateKey As String

    ''' <summary>
    ''' Sets defaults and runs no query; DB_Check_Init is still called with the BRIEFE group.
    ''' </summary>
    Public Sub New()
        DBGrp = "BRIEFE"
        TableName = "FrmPage"
        NoMatch = False
        ID = 0
        FrmID = 0
        Page = 0
        BerichtEinstID = 0
        UpdateKey = ""
        DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the row with this ID. If none matches, ID keeps _ID, the other fields keep the
    ''' defaults set just above, and NoMatch is True.
    ''' </summary>
    Public Sub New(_ID As Integer)
        DBGrp = "BRIEFE"
        TableName = "FrmPage"
        NoMatch = False
        ID = 0
        FrmID = 0
        Page = 0
        BerichtEinstID = 0
        UpdateKey = ""

        Dim sFilter As String
        Const sFuncName As String = "Sub Tab_FrmPage.new "

        Try
            DB_Check_Init(DBGrp)
            Me.ID = _ID
            ' For _ID 5 the filter text is ID = 5.
            sFilter = "ID = " & ID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Reloads into this same object. On no match, ID is left at _ID while the other fields keep
    ''' whatever they held before, because ReadData assigns only when a row is read.
    ''' </summary>
    Public Function Read(_ID As Integer) As Boolean
        Dim sFilter As String
        Const sFuncName As String = "Function Tab_FrmPage.Read "

        Try
            Me.ID = _ID
            sFilter = "ID = " & ID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Returns Not NoMatch after dispatch and ignores the private methods' return values, so
    ''' NoMatch alone carries the outcome.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sFuncName As String = "Function Tab_FrmPage.ReadByFilter " & sFilter

        Try
            If (dbBriefe.IsMySQL) Then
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

        Dim sSQL As String
        Dim sFuncName As String = "Function Tab_FrmPage.ReadByFilterAccess " & sFilter

        Try
            ' NoMatch is set to True before any step that can fail, so a Nothing connection or a
            ' failing Open or ExecuteReader leaves the object marked as not found.
            NoMatch = True
            Dim dbConn As OleDbConnection = dbBriefe.getConnOleDB
            If (IsNothing(dbConn)) Then Return False
            ' The Using block disposes the connection obtained from getConnOleDB when it ends,
            ' even after an error, and the next operation asks dbBriefe again.
            Using dbConn
                ' SQL_getSelectStr builds the statement from the table name, the filter and the
                ' order; the remaining arguments are passed as an empty string and two zeros.
                sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
                    Try
                        dbConn.Open()
                        Dim dataReader As OleDbDataReader = cmd.ExecuteReader()
                        ' Only the first row of the reader is copied; when the filter matches
                        ' several rows, the rest are ignored.
                        ReadData(dataReader)
                        dbConn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using

            End Using
        Catch ex As System.Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim sSQL As String
        Const sFuncName As String = "Function Tab_FrmPage.Read "

        Try
            ' Same sequence as ReadByFilterAccess, using the MySQL connection, command and reader
            ' types.
            NoMatch = True
            Dim dbConn As MySqlConnection = dbBriefe.getConnMySQL
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                Using cmd As MySqlCommand = New MySqlCommand(sSQL, dbConn)
                    Try
                        dbConn.Open()
                        Dim dataReader As MySqlDataReader = cmd.ExecuteReader()
                        ReadData(dataReader)
                        dbConn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using

            End Using

        Catch ex As System.Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    Public Overloads Function ReadData(dr As OleDbDataReader) As Boolean

        Const sFuncName As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' dr.Read moves to the first row. False means an empty result, which sets NoMatch to
            ' True and leaves all properties unchanged.
            If (dr.Read()) Then
                ID = Col_int(dr, "ID")
                FrmID = Col_int(dr, "FrmID")
                Page = Col_int(dr, "Page")
                BerichtEinstID = Col_int(dr, "BerichtEinstID")
                UpdateKey = Col_Str(dr, "UpdateKey", 0)

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Same column mapping as the OleDb overload; a column added to the table has to be added in
    ''' both overloads.
    ''' </summary>
    Public Overloads Function ReadData(dr As MySqlDataReader) As Boolean

        Const sFuncName As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If (dr.Read()) Then
                ID = Col_int(dr, "ID")
                FrmID = Col_int(dr, "FrmID")
                Page = Col_int(dr, "Page")
                BerichtEinstID = Col_int(dr, "BerichtEinstID")
                UpdateKey = Col_Str(dr, "UpdateKey", 0)

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

#Region "Insert/Update/Delete"
    Public Function Insert() As Boolean

        Const sFuncName As String = "Function Tab_FrmPage.Insert "

        ' Starts as False, so an exception during dispatch yields False.
        Insert = False
        Try
            If (dbBriefe.IsMySQL) Then
                Insert = InsertMySQL()
            Else
                Insert = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Function

    Private Function InsertAccess() As Boolean

        Const sFuncName As String = "Function Tab_FrmPage.InsertAccess "

        InsertAccess = False
        Try
            Dim dbConn As OleDbConnection = dbBriefe.getConnOleDB
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                ' ID is not in the column list, so the new row's ID comes from the table; Me.ID is
                ' neither sent nor updated afterwards.
                Dim sSQL As String = "INSERT INTO " & Me.TableName & " ([FrmID], [Page], [BerichtEinstID], [UpdateKey]) VALUES (?, ?, ?, ?)"

                Using cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
                    ' OleDb binds ? placeholders by position, not by name, so these Add calls must
                    ' follow the column order FrmID, Page, BerichtEinstID, UpdateKey; the @ names
                    ' serve only as labels.
                    cmd.Parameters.Add("@FrmID", OleDbType.Integer).Value = Me.FrmID
                    cmd.Parameters.Add("@Page", OleDbType.Integer).Value = Me.Page
                    cmd.Parameters.Add("@BerichtEinstID", OleDbType.Integer).Value = Me.BerichtEinstID
                    cmd.Parameters.Add("@UpdateKey", OleDbType.VarChar).Value = c_left(Me.UpdateKey, 50)

                    Try
                        dbConn.Open()
                        ' The value returned by ExecuteScalar is discarded; success is set only
                        ' when Open and execution both finish without an exception.
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        InsertAccess = True
                    Catch ex As Exception
                        ' ConnectionState.Closed is 0, so this closes the connection only when the
                        ' error came after Open succeeded.
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function
    Private Function InsertMySQL() As Boolean

        Const sFuncName As String = "Function Tab_FrmPage.InsertMySQL "

        InsertMySQL = False
        Try
            Dim dbConn As MySqlConnection = dbBriefe.getConnMySQL
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                ' MySqlCommand binds these parameters by name, so the AddWithValue order need not
                ' match the statement; each parameter's type is taken from the .NET value.
                Dim sSQL As String = "INSERT INTO " & Me.TableName & " (`FrmID`, `Page`, `BerichtEinstID`, `UpdateKey`) VALUES (@FrmID, @Page, @BerichtEinstID, @UpdateKey)"

                Using cmd As MySqlCommand = New MySqlCommand(sSQL, dbConn)
                    cmd.Parameters.AddWithValue("@FrmID", Me.FrmID)
                    cmd.Parameters.AddWithValue("@Page", Me.Page)
                    cmd.Parameters.AddWithValue("@BerichtEinstID", Me.BerichtEinstID)
                    ' UpdateKey goes through c_left with 50 in both inserts and both updates, so
                    ' the providers store the same form of the key.
                    cmd.Parameters.AddWithValue("@UpdateKey", c_left(Me.UpdateKey, 50))

                    Try
                        dbConn.Open()
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        InsertMySQL = True
                    Catch ex As Exception
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function
    Public Function Update() As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.Update "

        Update = False
        Try
            ' As with reads and inserts, the provider is chosen at call time through
            ' dbBriefe.IsMySQL.
            If (dbBriefe.IsMySQL) Then
                Update = UpdateMySQL()
            Else
                Update = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
    End Function

    Public Function UpdateAccess() As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.Update "

        UpdateAccess = False

        Try
            Dim dbConn As OleDbConnection = dbBriefe.getConnOleDB
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                ' ID is written with a parameter holding Me.ID, and the WHERE clause uses the same
                ' Me.ID as text. With Me.ID 7, the row with ID 7 gets ID 7 again plus the four
                ' other columns from the properties.
                Dim sSQL As String = "UPDATE " & Me.TableName & " SET " &
                        " [ID] = ?," &
                        " [FrmID] = ?," &
                        " [Page] = ?," &
                        " [BerichtEinstID] = ?," &
                        " [UpdateKey] = ? " &
                    " WHERE ID = " & Me.ID

                Using cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
                    ' Five positional parameters in SET order: ID, FrmID, Page, BerichtEinstID,
                    ' UpdateKey. The WHERE value is part of the SQL text and needs no parameter.
                    cmd.Parameters.Add("@ID", OleDbType.Integer).Value = Me.ID
                    cmd.Parameters.Add("@FrmID", OleDbType.Integer).Value = Me.FrmID
                    cmd.Parameters.Add("@Page", OleDbType.Integer).Value = Me.Page
                    cmd.Parameters.Add("@BerichtEinstID", OleDbType.Integer).Value = Me.BerichtEinstID
                    cmd.Parameters.Add("@UpdateKey", OleDbType.VarChar).Value = c_left(Me.UpdateKey, 50)

                    Try
                        dbConn.Open()
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        ' True means the statement ran without an exception, also when no row had
                        ' this ID.
                        UpdateAccess = True
                    Catch ex As Exception
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function

    Private Function UpdateMySQL() As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.Update "

        UpdateMySQL = False

        Try
            Dim dbConn As MySqlConnection = dbBriefe.getConnMySQL
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                ' Same statement as UpdateAccess with named parameters; the WHERE value is again
                ' concatenated from Me.ID.
                Dim sSQL As String = "UPDATE " & Me.TableName & " SET " &
                        " `ID`=@ID," &
                        " `FrmID`=@FrmID," &
                        " `Page`=@Page," &
                        " `BerichtEinstID`=@BerichtEinstID," &
                        " `UpdateKey`=@UpdateKey " &
                    " WHERE ID = " & Me.ID

                Using cmd As MySqlCommand = New MySqlCommand(sSQL, dbConn)
                    cmd.Parameters.AddWithValue("@ID", Me.ID)
                    cmd.Parameters.AddWithValue("@FrmID", Me.FrmID)
                    cmd.Parameters.AddWithValue("@Page", Me.Page)
                    cmd.Parameters.AddWithValue("@BerichtEinstID", Me.BerichtEinstID)
                    cmd.Parameters.AddWithValue("@UpdateKey", c_left(Me.UpdateKey, 50))

                    Try
                        dbConn.Open()
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        ' As with Access, True reports only that execution raised no exception,
                        ' not that a row was changed.
                        UpdateMySQL = True
                    Catch ex As Exception
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function

    ''' <summary>
    ''' sFilter is passed unchanged to SQL_GetDelStr as the condition for the rows to remove, so a
    ''' broad condition can delete many rows; the loaded properties play no part.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.DeleteByFilter "

        DeleteByFilter = False
        Try
            If (dbBriefe.IsMySQL) Then
                DeleteByFilter = DeleteByFilterMySQL(sFilter)
            Else
                DeleteByFilter = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

    End Function
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.DeleteByFilterMySQL "
        DeleteByFilterAccess = False
        Try
            Dim dbConn As OleDbConnection = dbBriefe.getConnOleDB
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                ' The statement comes entirely from SQL_GetDelStr; this method only opens the
                ' connection, executes and closes it.
                Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
                Using cmd As OleDbCommand = New OleDbCommand(sSQL, dbConn)
                    Try
                        dbConn.Open()
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        DeleteByFilterAccess = True
                    Catch ex As Exception
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function

    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Const sFuncName As String = "Function Tab_FrmPage.DeleteByFilterAccess "
        DeleteByFilterMySQL = False
        Try
            Dim dbConn As MySqlConnection = dbBriefe.getConnMySQL
            If (IsNothing(dbConn)) Then Return False
            Using dbConn
                Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
                Using cmd As MySqlCommand = New MySqlCommand(sSQL, dbConn)
                    Try
                        dbConn.Open()
                        cmd.ExecuteScalar()
                        dbConn.Close()
                        ' True after execution without an exception, whether or not any row
                        ' matched the filter.
                        DeleteByFilterMySQL = True
                    Catch ex As Exception
                        If (dbConn.State <> 0) Then dbConn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As System.Exception
            msgError(ex, "")
        End Try

    End Function

#End Region

End Class
