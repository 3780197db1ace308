''' <summary>
''' Holds one row of the ArtikelTree table in its properties and moves it between those properties
''' and the database, through either OleDb or the MySQL client depending on dbMaterial.IsMySQL.
''' ReadByFilter, Insert, Update and DeleteByFilter each check that flag and hand off to an Access
''' or MySQL variant that follows the same steps. Both read variants pass their reader to a ReadData
''' overload, which copies the first row into the properties and sets NoMatch. Writes take their
''' values from the current properties, so a row is normally read or filled in before Update or
''' Insert is called. Errors are caught at each level and passed to msgError instead of being
''' rethrown, so callers see failure only through the Boolean results or NoMatch.
''' </summary>
Public MustInherit Class Tab_ArtikelTree_Base
    'hier werden alle Properties festgelegt die auch in der Datenbanktabelle
    ' enthalten sind.

    Public Property DBGrp As String = "MATERIAL"
    ''' <summary>
    ''' TableName is concatenated into the SELECT, INSERT, UPDATE and DELETE statements below, so
    ''' changing it redirects all of them.
    ''' </summary>
    Public Property TableName As String = "ArtikelTree"
    ''' <summary>
    ''' NoMatch is the outcome of the last read: True when no row was found or the read failed
    ''' before ReadData, and False once a row was copied in. Read and ReadByFilter return its
    ''' negation.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' ID is the key in the WHERE clause of Update. Insert neither writes it nor sets it from the
    ''' database, so after an Insert it keeps its earlier value.
    ''' </summary>
    Public Property ID As Integer = 0
    Public Property Nr As String = ""
    ''' <summary>
    ''' ParentID and ParentNr are both stored and written as given, and nothing here keeps them in
    ''' step with each other.
    ''' </summary>
    Public Property ParentID As Integer = 0
    Public Property Text As String = ""
    Public Property BildName As String = ""
    Public Property ParentNr As String = ""


    ''' <summary>
    ''' Property initializers have already run before this body, so DBGrp holds MATERIAL when
    ''' DB_Check_Init receives it.
    ''' </summary>
    Public Sub New()
        'muss mindestens am Anfang aller Klassen, die mit den Datenbanken 
        'verbunden sind, aufgerufen werden.
        modDB.DB_Check_Init(DBGrp)
    End Sub
    Public Sub New(_ID As Integer)
        ' MyBase.New calls the base type's constructor, not the parameterless New of this class,
        ' so DB_Check_Init has to be repeated below.
        MyBase.New()
        Dim sFunc As String = "Sub Tab_ArtikelTree.new "
        Try
            modDB.DB_Check_Init(DBGrp)
            ID = _ID
            ' The integer is concatenated into the filter, e.g. _ID = 42 gives the filter ID = 42.
            Dim sFilter As String = "ID = " & ID
            ReadByFilter(sFilter)
        Catch ex As Exception
            ' An exception reaching this point, for example from DB_Check_Init, means no row was
            ' loaded, so NoMatch is set here to mark the object as not found.
            NoMatch = True
            msgError(ex)
        End Try
    End Sub


    Public Function Read(_ID As Integer) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Read "
        Try
            ' ID is set before the query. If no row matches, ID holds the requested value while
            ' the other properties keep what the object held before, and only NoMatch tells the
            ' two cases apart.
            ID = _ID
            Dim sFilter As String = "ID = " & ID
            ReadByFilter(sFilter)
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' sFilter is a raw WHERE fragment and sOrderBy a sort expression, both handed unchanged to
    ''' SQL_getSelectStr. The result is the negation of NoMatch as the read left it.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadByFilter " & sFilter
        Try
            ' IsMySQL is checked on every call rather than stored, so the object follows whichever
            ' database dbMaterial reports at that moment.
            If (dbMaterial.IsMySQL) Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex)
        End Try


        Return Not NoMatch
    End Function

    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadByFilterAccess " & sFilter
        Try
            ' NoMatch is set up front so that a missing connection, or a failure before ReadData,
            ' leaves the object marked as not found.
            NoMatch = True
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB()
            If (Not IsNothing(conn)) Then
                ' Using disposes the connection when the block ends, so each call uses up the
                ' connection that getConnOleDB returns.
                Using conn
                    Dim strSql As String = SQL_getSelectStr(TableName, sFilter, sOrderBy)
                    Using cmd As New OleDb.OleDbCommand(strSql, conn)
                        Try
                            conn.Open()
                            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader()
                            ' Only one row is taken from the reader. When the filter matches
                            ' several rows, the one loaded depends on the order the query returns,
                            ' which sOrderBy can set.
                            ReadData(dr)
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex)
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
    ''' Follows the same steps as ReadByFilterAccess with the MySQL client types. The ReadData
    ''' overload is chosen by the reader's type.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Read "
        Try
            NoMatch = True
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL()
            If (Not IsNothing(conn)) Then
                Using conn
                    Dim strSql As String = SQL_getSelectStr(TableName, sFilter, sOrderBy)
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(strSql, conn)
                        Try
                            conn.Open()
                            Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                            ReadData(dr)
                            conn.Close()
                        Catch ex As Exception
                            msgError(ex)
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
    ''' Copies the current row's columns into the properties by name through Col_int and Col_Str.
    ''' When there is no row it only sets NoMatch and leaves the properties unchanged.
    ''' </summary>
    Private Function ReadData(ByVal dr As OleDb.OleDbDataReader) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' dr.Read advances to the first row, and any further row is never read.
            If dr.Read Then
                ID = Col_int(dr, "ID")
                Nr = Col_Str(dr, "Nr")
                ParentID = Col_int(dr, "ParentID")
                Text = Col_Str(dr, "Text")
                BildName = Col_Str(dr, "BildName")
                ParentNr = Col_Str(dr, "ParentNr")
                ' NoMatch is cleared only after every column has been read, so an exception from
                ' Col_int or Col_Str leaves it at the True set by the caller.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Uses the same column mapping as the OleDb overload. VB picks this overload at compile time
    ''' because the argument is a MySqlDataReader.
    ''' </summary>
    Private Function ReadData(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then
                ID = Col_int(dr, "ID")
                Nr = Col_Str(dr, "Nr")
                ParentID = Col_int(dr, "ParentID")
                Text = Col_Str(dr, "Text")
                BildName = Col_Str(dr, "BildName")
                ParentNr = Col_Str(dr, "ParentNr")
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex)
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Adds the current properties as a new row. True means the statement ran without an exception.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Insert "
        Dim bReturn As Boolean = False
        Try
            If (dbMaterial.IsMySQL) Then
                bReturn = InsertMySQL()
            Else
                bReturn = InsertAccess()
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' OleDb variant of Insert. A missing connection skips the statement and returns False.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.InsertAccess "
        Dim bReturn As Boolean = False
        Try
            ' Create Connection
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB()
            If (Not IsNothing(conn)) Then
                Using conn
                    ' OleDb binds the ? placeholders by position, so the Parameters.Add calls
                    ' below must stay in the same order as the column list, and their names are
                    ' not used for matching. ID is left out of the list.
                    Dim sql As String = "INSERT INTO " & TableName & " ([Nr], [ParentID], [Text], [BildName], [ParentNr]) VALUES (?, ?, ?, ?, ?)"

                    Using cmd As New OleDb.OleDbCommand(sql, conn)


                        ' Text values pass through c_left with the lengths 50, 50, 40 and 50 for
                        ' Nr, Text, BildName and ParentNr. Every write method uses the same
                        ' lengths.
                        cmd.Parameters.Add("@Nr", OleDb.OleDbType.VarChar).Value = c_left(Nr, 50)
                        cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                        cmd.Parameters.Add("@Text", OleDb.OleDbType.VarChar).Value = c_left(Text, 50)
                        cmd.Parameters.Add("@BildName", OleDb.OleDbType.VarChar).Value = c_left(BildName, 40)
                        cmd.Parameters.Add("@ParentNr", OleDb.OleDbType.VarChar).Value = c_left(ParentNr, 50)

                        Try
                            conn.Open()
                            ' The return value of ExecuteScalar is ignored, so no new ID is read
                            ' back.
                            cmd.ExecuteScalar()
                            conn.Close()
                            ' bReturn becomes True only when Open, ExecuteScalar and Close all
                            ' succeed.
                            bReturn = True
                        Catch ex As Exception
                            ' State 0 is ConnectionState.Closed, so Close is called only when the
                            ' connection is not already closed, for example after ExecuteScalar
                            ' failed on an open connection.
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' MySQL counterpart of InsertAccess. It writes the same values with the same lengths; only the
    ''' quoting and parameter style differ.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.InsertMySQL "
        Dim bReturn As Boolean = False
        Try
            ' Create Connection
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL()
            If (Not IsNothing(conn)) Then
                Using conn
                    ' MySQL binds the @-named parameters by name, and the column names are
                    ' backtick-quoted. AddWithValue takes each parameter type from its .NET value.
                    Dim sql As String = "INSERT INTO " & TableName & " (`Nr`, `ParentID`, `Text`, `BildName`, `ParentNr`) " &
                                        "VALUES (@Nr, @ParentID, @Text, @BildName, @ParentNr)"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        cmd.Parameters.AddWithValue("@Nr", c_left(Nr, 50))
                        cmd.Parameters.AddWithValue("@ParentID", ParentID)
                        cmd.Parameters.AddWithValue("@Text", c_left(Text, 50))
                        cmd.Parameters.AddWithValue("@BildName", c_left(BildName, 40))
                        cmd.Parameters.AddWithValue("@ParentNr", c_left(ParentNr, 50))

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Writes every property except ID over the row whose ID equals the ID property. True means no
    ''' exception occurred, not that a row changed; for example, ID = 0 with no such row still
    ''' returns True.
    ''' </summary>
    Public Function Update() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Update "
        Dim bReturn As Boolean = False
        Try
            If (dbMaterial.IsMySQL) Then
                bReturn = UpdateMySQL()
            Else
                bReturn = UpdateAccess()
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' OleDb variant of Update. It opens its own connection and closes it on both success and
    ''' failure.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Update "
        Dim bReturn As Boolean = False
        Try
            ' Create Connection
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB()
            If (Not IsNothing(conn)) Then
                Using conn
                    ' ID is an Integer concatenated into the WHERE clause, while the five SET
                    ' values are positional parameters in the order they are added below.
                    Dim sql As String = "UPDATE " & TableName & " SET  [Nr] = ?, [ParentID] = ?, [Text] = ?, [BildName] = ?, [ParentNr] = ? " &
                        " WHERE ID = " & ID

                    Using cmd As New OleDb.OleDbCommand(sql, conn)


                        cmd.Parameters.Add("@Nr", OleDb.OleDbType.VarChar).Value = c_left(Nr, 50)
                        cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                        cmd.Parameters.Add("@Text", OleDb.OleDbType.VarChar).Value = c_left(Text, 50)
                        cmd.Parameters.Add("@BildName", OleDb.OleDbType.VarChar).Value = c_left(BildName, 40)
                        cmd.Parameters.Add("@ParentNr", OleDb.OleDbType.VarChar).Value = c_left(ParentNr, 50)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' MySQL counterpart of UpdateAccess, with the same column lengths and the same ID-based WHERE
    ''' clause.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.Update "
        Dim bReturn As Boolean = False
        Try
            ' Create Connection
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL()
            If (Not IsNothing(conn)) Then
                Using conn
                    ' Uses the same SET list as UpdateAccess, but the parameters are named, so the
                    ' order of the AddWithValue calls is not tied to their position here.
                    Dim sql As String = "UPDATE " & TableName & " SET  `Nr`=@Nr, `ParentID`=@ParentID, `Text`=@Text, `BildName`=@BildName," &
                            " `ParentNr`=@ParentNr " &
                        " WHERE ID = " & ID

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        cmd.Parameters.AddWithValue("@Nr", c_left(Nr, 50))
                        cmd.Parameters.AddWithValue("@ParentID", ParentID)
                        cmd.Parameters.AddWithValue("@Text", c_left(Text, 50))
                        cmd.Parameters.AddWithValue("@BildName", c_left(BildName, 40))
                        cmd.Parameters.AddWithValue("@ParentNr", c_left(ParentNr, 50))
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Deletes the rows matching sFilter through the statement built by SQL_GetDelStr. The
    ''' properties of this object are not touched, so they may still describe a deleted row. The
    ''' result is True when the statement ran without an exception, even if nothing matched.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.DeleteByFilter "
        Dim bReturn As Boolean = False
        Try
            If (dbMaterial.IsMySQL) Then
                bReturn = DeleteByFilterMySQL(sFilter)
            Else
                bReturn = DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            msgError(ex)
        End Try


        Return bReturn
    End Function
    ''' <summary>
    ''' If getConnOleDB returns no connection, nothing is deleted and False is returned.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.DeleteByFilterAccess "
        Dim bReturn As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    Dim strSql As String = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As New OleDb.OleDbCommand(strSql, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Mirrors DeleteByFilterAccess with the MySQL client classes and the same close-on-error
    ''' handling.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.DeleteByFilterMySQL "
        Dim bReturn As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbMaterial.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    Dim strSql As String = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(strSql, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bReturn = True
                        Catch ex As Exception
                            If (Not (conn.State = 0)) Then
                                conn.Close()
                            End If
                            msgError(ex)
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex)
        End Try
        Return bReturn
    End Function
End Class
