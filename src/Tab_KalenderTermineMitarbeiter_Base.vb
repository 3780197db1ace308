''' <summary>
''' Holds one KalenderTermineMitarbeiter row keyed by the pair KalID and MitarbeiterNr, and reads,
''' inserts, updates or deletes it in MySQL or Access, chosen on each call by dbAdressen.IsMySQL.
''' Every public operation hands off to a backend variant. That variant takes a connection from
''' dbAdressen, disposes it through Using, passes any error to msgError and returns False instead of
''' throwing. Reads fill the properties from the first row that matches and set NoMatch.
''' mStoredMitarbeiterNr keeps the MitarbeiterNr that was last read, inserted or updated, and Update
''' uses it as the old key. An object should therefore be read or inserted before MitarbeiterNr is
''' changed and saved.
''' </summary>
Public MustInherit Class Tab_KalenderTermineMitarbeiter_Base


#Region "Public Properties"


    Public Property DBGrp As String = "ADRESSEN"
    Public Property TableName As String = "KalenderTermineMitarbeiter"
    ''' <summary>
    ''' Starts False, so before any read it does not report a missing row. Each read sets it True
    ''' first and back to False only when a row is loaded.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property KalID As Integer = 0
    Public Property MitarbeiterNr As Integer = 0
    ''' <summary>
    ''' Old key for the WHERE clause of Update. It stays 0 until a read, insert or update succeeds,
    ''' so an Update before that targets MitarbeiterNr = 0.
    ''' </summary>
    Private mStoredMitarbeiterNr As Integer = 0




#End Region

#Region "New"


    Public Sub New()

        DB_Check_Init(DBGrp)

    End Sub

    ''' <summary>
    ''' If no row matches, NoMatch becomes True but KalID and MitarbeiterNr keep the values passed
    ''' in, because ReadData assigns only when it finds a row. E.g. New(5, 7) with no row in the
    ''' table leaves 5 and 7 set, so a following Insert creates exactly that pair.
    ''' </summary>
    Public Sub New(_KalID As Integer, _MitarbeiterNr As Integer)

        Dim cSubName As String = "Sub Tab_KalenderTermineMitarbeiter.new "

        Try


            DB_Check_Init(DBGrp)
            KalID = _KalID
            MitarbeiterNr = _MitarbeiterNr


            ' The numbers are concatenated, e.g. 12 and 3 give "KalID = 12 and MitarbeiterNr = 3".
            Dim sFilter As String = "KalID = " & KalID & " and MitarbeiterNr = " & MitarbeiterNr

            ReadByFilter(sFilter, "")

        Catch ex As Exception
            ' Only exceptions that reach this level set NoMatch here. Read errors caught further
            ' down have already left NoMatch True.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub

#End Region

#Region "Lesen"

    ''' <summary>
    ''' Same lookup as the two-argument constructor, but it reports through the return value whether
    ''' the row exists.
    ''' </summary>
    Public Overloads Function Read(_KalID As Integer, _MitarbeiterNr As Integer) As Boolean

        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.Read "

        Try

            KalID = _KalID
            MitarbeiterNr = _MitarbeiterNr

            Dim sFilter As String = "KalID = " & KalID & " and MitarbeiterNr = " & MitarbeiterNr

            ReadByFilter(sFilter, "")


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    Public Overloads Function ReadByFilter(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cSubName As String = "Function Tab_KalenderTermineMitarbeiter.ReadByFilter " & sFilter

        Try

            ' The result of the backend function is discarded, and the NoMatch it set becomes the
            ' return value below.
            If dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cSubName As String = "Function Tab_KalenderTermineMitarbeiter.ReadByFilterAccess " & sFilter

        Try

            ' Set before anything can fail, so a missing connection or a query error leaves the
            ' object marked as not found.
            NoMatch = True

            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try
            ' The connection is disposed when this block ends, even after the explicit Close.
            Using (conn)
                Dim cmdStr = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using cmd As New OleDb.OleDbCommand(cmdStr, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
                        ' Only the first row of the result is taken. With a filter that matches
                        ' several rows, sOrderBy decides which one is loaded.
                        ReadData(dr)
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean

        Dim cSubName As String = "Function Tab_KalenderTermineMitarbeiter.Read "

        Try

            NoMatch = True

            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try
            Using (conn)
                Dim cmdStr = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand(cmdStr, conn)
                    Try
                        conn.Open()
                        Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader
                        ReadData(dr)
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Advances the reader by one row only. With no row it changes no property except NoMatch.
    ''' </summary>
    Public Overloads Function ReadData(ByVal dr As OleDb.OleDbDataReader) As Boolean

        Dim cSubName As String = "Function Tab_ArtikelTree.ReadData "

        Try

            If dr.Read Then

                KalID = Col_int(dr, "KalID")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                ' Makes the loaded MitarbeiterNr the key that a later Update looks for, even if
                ' the caller then changes MitarbeiterNr.
                mStoredMitarbeiterNr = MitarbeiterNr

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
    ''' MySQL twin of the OleDb overload, with the same assignments and the same NoMatch rule.
    ''' </summary>
    Public Overloads Function ReadData(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean

        Dim cSubName As String = "Function Tab_ArtikelTree.ReadData "

        Try

            If dr.Read Then

                KalID = Col_int(dr, "KalID")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                mStoredMitarbeiterNr = MitarbeiterNr

                NoMatch = False

            Else

                NoMatch = True

            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

#End Region

#Region "Anfügen"

    ''' <summary>
    ''' Writes the current KalID and MitarbeiterNr as a new row. It does not check whether the pair
    ''' already exists.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.Insert "
        Dim bRet As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRet = InsertMySQL()
            Else
                bRet = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Overloads Function InsertAccess() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.InsertAccess "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try
            Using (conn)
                ' OleDb binds "?" placeholders by position, not by name, so the two Parameters.Add
                ' calls must keep the column order.
                Dim cmdStr = "INSERT INTO " & TableName & " ([KalID], [MitarbeiterNr]) VALUES (?, ?)"
                Using cmd As New OleDb.OleDbCommand(cmdStr, conn)
                    cmd.Parameters.Add("@KalID", OleDb.OleDbType.Integer).Value = KalID
                    cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                    Try
                        conn.Open()
                        ' Used only to run the statement; the returned value is ignored.
                        cmd.ExecuteScalar()
                        conn.Close()
                        bRet = True
                        ' From now on Update looks for the pair that was just written.
                        mStoredMitarbeiterNr = MitarbeiterNr
                    Catch ex As Exception
                        ' Closes the connection after a failure inside Open or Execute before
                        ' Using disposes it.
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Overloads Function InsertMySQL() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.InsertMySQL "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try
            Using (conn)
                ' The named parameters bind by name here, so their order does not matter.
                Dim cmdStr = "INSERT INTO " & TableName & " (`KalID`, `MitarbeiterNr`) VALUES (@KalID, @MitarbeiterNr)"
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand(cmdStr, conn)
                    cmd.Parameters.AddWithValue("@KalID", KalID)
                    cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                    Try
                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        bRet = True
                        mStoredMitarbeiterNr = MitarbeiterNr
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

#End Region

#Region "Updaten"

    ''' <summary>
    ''' Changes only MitarbeiterNr. KalID is never written and serves only as part of the WHERE key.
    ''' </summary>
    Public Function Update() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.Update "
        Dim bRet As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRet = UpdateMySQL()
            Else
                bRet = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' E.g. after reading (12, 3) and setting MitarbeiterNr = 8, the statement becomes "... SET
    ''' [MitarbeiterNr] = ? WHERE KalID = 12 and MitarbeiterNr = 3" with 8 as the parameter. The
    ''' stored key then becomes 8. If KalID was changed in memory, the new KalID ends up in the
    ''' WHERE clause.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.Update "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try
            Using (conn)
                ' The WHERE key is concatenated from the current KalID and the last read or written
                ' MitarbeiterNr. Only the SET value goes through a parameter.
                Dim cmdStr = "UPDATE " & TableName & " SET " & " [MitarbeiterNr] = ? " & " WHERE KalID = " & KalID & " and MitarbeiterNr = " & mStoredMitarbeiterNr
                Using cmd As New OleDb.OleDbCommand(cmdStr, conn)
                    cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                    Try
                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        ' True once the statement ran, even if no row matched the key.
                        bRet = True
                        ' Keeps the stored key in step with the database, so a second Update finds
                        ' the row under its new number.
                        mStoredMitarbeiterNr = MitarbeiterNr
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL twin of UpdateAccess. The new value goes through a named parameter, and the key is
    ''' concatenated in the same way.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.Update "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try
            Using (conn)
                ' Same key rule as the Access variant: the WHERE part is built from the current
                ' KalID and the last read or written MitarbeiterNr.
                Dim cmdStr = "UPDATE " & TableName & " SET " & " `MitarbeiterNr`=@MitarbeiterNr " & " WHERE KalID = " & KalID & " and MitarbeiterNr = " & mStoredMitarbeiterNr
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand(cmdStr, conn)
                    cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                    Try
                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        bRet = True
                        ' After a failure the old key is kept, so a retry still looks for the
                        ' unchanged row.
                        mStoredMitarbeiterNr = MitarbeiterNr
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function


#End Region

#Region "Löschen"

    ''' <summary>
    ''' Backend and connection come from dbAdressen, as for reading, inserting and updating.
    ''' Returns True whenever the statement ran, even if no row was deleted.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.DeleteByFilter "
        Dim bRet As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRet = DeleteByFilterMySQL(sFilter)
            Else
                bRet = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.DeleteByFilterMySQL "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try
            Using (conn)
                ' Deleting leaves KalID, MitarbeiterNr and mStoredMitarbeiterNr as they were.
                Dim cmdStr = SQL_GetDelStr(TableName, sFilter)
                Using cmd As New OleDb.OleDbCommand(cmdStr, conn)
                    Try
                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        ' The number of affected rows is not read, so a filter that matches
                        ' nothing still returns True.
                        bRet = True
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Same flow as the Access variant, on the MySQL connection from dbAdressen.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim cFctName As String = "Function Tab_KalenderTermineMitarbeiter.DeleteByFilterAccess "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try
            Using (conn)
                Dim cmdStr = SQL_GetDelStr(TableName, sFilter)
                Using cmd As New MySql.Data.MySqlClient.MySqlCommand(cmdStr, conn)
                    Try
                        conn.Open()
                        cmd.ExecuteScalar()
                        conn.Close()
                        bRet = True
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function


#End Region

End Class
