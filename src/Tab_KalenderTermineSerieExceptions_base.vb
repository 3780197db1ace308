' Maps one row of the KalenderTermineSerieExceptions table onto the public properties, and reads,
' inserts, updates and deletes that row on either a MySQL or an OleDb backend. Each public entry
' point checks dbAdressen.IsMySQL and hands off to a backend-specific variant. ReadByFilter,
' Insert, Update and DeleteByFilter have private variants, while UpdateAccess is public. Both
' variants of a pair build the same statement shape, take a connection from dbAdressen, run the
' command and dispose the connection through Using. Reads copy the first returned row into the
' properties and record the outcome in NoMatch, and writes take every value from the current
' properties, so callers set or load the properties before calling Insert or Update. Errors go to
' msgError and come back as a False result rather than an exception.
Imports IxneLia.modDB
Imports IxneLia.modSonst

''' <summary>
''' MustInherit, so it is only used through a derived class; the properties are both the in-memory
''' record and the source of every written value.
''' </summary>
Public MustInherit Class Tab_KalenderTermineSerieExceptions_Base
    ''' <summary>
    ''' Database group handed to DB_Check_Init by both constructors before any query runs.
    ''' </summary>
    Property DBGrp As String = "ADRESSEN"

    ''' <summary>
    ''' Concatenated unquoted into every INSERT and UPDATE and passed to the select and delete
    ''' string builders.
    ''' </summary>
    Property TableName As String = "KalenderTermineSerieExceptions"

    ''' <summary>
    ''' Set True at the start of every backend read and switched to False only when ReadData
    ''' actually gets a row; Read and ReadByFilter return its negation.
    ''' </summary>
    Property NoMatch As Boolean = False
    ''' <summary>
    ''' Key for Read's filter and for the WHERE clause of both updates. Insert neither writes nor
    ''' fetches it, so after Insert this property keeps whatever value it had before.
    ''' </summary>
    Property ExID As Integer = 0
    ''' <summary>
    ''' Cut to 36 characters by c_left on every insert and update.
    ''' </summary>
    Property KalGUID As String = ""
    Property StartTime As Date
    Property EndTime As Date
    Property StartDate As Date
    Property EndDate As Date
    Property LastUpdated As Date
    Property Deleted As Integer = 0
    ''' <summary>
    ''' Cut to 100 characters on every write.
    ''' </summary>
    Property GoogleInstanceID As String = ""
    Property OldStartDateTime As Date
    Property OldEndDateTime As Date
    ''' <summary>
    ''' EntryID and GUID are each cut to 255 characters on every write.
    ''' </summary>
    Property EntryID As String = ""
    Public Property GUID As String = ""


    ''' <summary>
    ''' Only prepares the database group; no row is loaded and all properties keep their defaults.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub


    ''' <summary>
    ''' Loads the row with the given key at construction; for example _ExID = 42 produces the filter
    ''' "ExID = 42". Callers check NoMatch afterwards to know whether the row existed.
    ''' </summary>
    Public Sub New(_ExID As Integer)
        Dim subname As String = "Sub Tab_KalenderTermineSerieExceptions.new "

        Try
            DB_Check_Init(DBGrp)

            ExID = _ExID
            Dim sFilter As String = "ExID = " & ExID
            ReadByFilter(sFilter)

        Catch ex As Exception
            ' Reached only for errors that ReadByFilter does not catch itself, such as one raised
            ' by DB_Check_Init, so the object still reports that no row was loaded.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub


    ''' <summary>
    ''' Unlike the constructor it does not call DB_Check_Init, so it relies on a constructor having
    ''' done so. It overwrites ExID before reading, even when no row is found.
    ''' </summary>
    Function Read(_ExID As Integer) As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Read "

        Try
            ExID = _ExID
            Dim sFilter As String = "ExID = " & ExID
            ReadByFilter(sFilter)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' NoMatch is the single source of the result; after a failed lookup the other properties
        ' still hold values from any earlier read.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' sFilter is passed unchanged to SQL_getSelectStr, so it must already be a valid condition for
    ''' the active backend; sOrderBy matters because only the first returned row is loaded.
    ''' </summary>
    Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.ReadByFilter " & sFilter

        Try
            ' The backend is chosen on every call, not once per object, so the same instance
            ' follows the current state of dbAdressen.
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


    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.ReadByFilterAccess " & sFilter

        Try
            ' Set before anything can fail, so a missing connection or a failed query leaves the
            ' object reporting no match.
            NoMatch = True
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            ' Without a connection the method skips the query and returns False.
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comstr As String
                ' The trailing "" and the two zeros are passed to SQL_getSelectStr as they stand.
                comstr = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                Using com As New OleDb.OleDbCommand(comstr, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDb.OleDbDataReader = com.ExecuteReader()
                        ' ReadData advances the reader once, so at most one row is copied into the
                        ' properties.
                        ReadData(dr)
                        ' Reached only on success; if Open or the query throws, the inner Catch
                        ' reports it and the Using block disposes the connection.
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

    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Read "

        Try
            ' Same protocol as the OleDb variant: assume no match until ReadData finds a row.
            NoMatch = True
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            ' With no MySQL connection available the result is False and the properties are
            ' untouched.
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comstr As String
                comstr = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                Using com As New MySql.Data.MySqlClient.MySqlCommand(comstr, conn)
                    Try
                        conn.Open()
                        Dim dr As MySql.Data.MySqlClient.MySqlDataReader = com.ExecuteReader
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
    ''' Copies the first row of an OleDb reader into the properties. If the filter matched several
    ''' rows, for example three rows for one KalGUID, only the first in the query's order is loaded
    ''' and the rest are ignored.
    ''' </summary>
    Function ReadData(ByVal dr As OleDb.OleDbDataReader) As Boolean
        Dim subname As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' Read() returns False on an empty result, which is the only way NoMatch becomes True
            ' here.
            If dr.Read() Then
                ExID = Col_int(dr, "ExID")
                KalGUID = Col_Str(dr, "KalGUID", 0)
                StartTime = Col_date(dr, "StartTime")
                EndTime = Col_date(dr, "EndTime")
                StartDate = Col_date(dr, "StartDate")
                EndDate = Col_date(dr, "EndDate")
                LastUpdated = Col_date(dr, "LastUpdated")
                Deleted = Col_int(dr, "Deleted")
                GoogleInstanceID = Col_Str(dr, "GoogleInstanceID", 0)
                OldStartDateTime = Col_date(dr, "OldStartDateTime")
                OldEndDateTime = Col_date(dr, "OldEndDateTime")
                EntryID = Col_Str(dr, "EntryID", 0)
                GUID = Col_Str(dr, "GUID", 0)

                NoMatch = False
            Else
                ' No row: the properties are left as they were, so callers should rely on NoMatch
                ' and not on the property values.
                NoMatch = True
            End If
        Catch ex As Exception
            ' If a column conversion throws, the properties assigned before it already hold new
            ' values while NoMatch keeps its previous state.
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MySQL twin of the OleDb overload with the same column-to-property mapping; a column change
    ''' has to be made in both overloads to keep the backends in step.
    ''' </summary>
    Function ReadData(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Dim subname As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If dr.Read() Then
                ExID = Col_int(dr, "ExID")
                KalGUID = Col_Str(dr, "KalGUID", 0)
                StartTime = Col_date(dr, "StartTime")
                EndTime = Col_date(dr, "EndTime")
                StartDate = Col_date(dr, "StartDate")
                EndDate = Col_date(dr, "EndDate")
                LastUpdated = Col_date(dr, "LastUpdated")
                Deleted = Col_int(dr, "Deleted")
                GoogleInstanceID = Col_Str(dr, "GoogleInstanceID", 0)
                OldStartDateTime = Col_date(dr, "OldStartDateTime")
                OldEndDateTime = Col_date(dr, "OldEndDateTime")
                EntryID = Col_Str(dr, "EntryID", 0)
                GUID = Col_Str(dr, "GUID", 0)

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
    ''' Adds a new row built from the current properties; True means the statement ran, and the new
    ''' ExID is not read back.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Insert "
        Dim bOK As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bOK = InsertMySQL()
            Else
                bOK = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    Private Function InsertAccess() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.InsertAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                ' OleDb binds "?" placeholders by position and ignores parameter names, so the Add
                ' calls below must follow this exact column order.
                comStr = "INSERT INTO " & TableName &
                " ([KalGUID], [StartTime], [EndTime], [StartDate], [EndDate], [LastUpdated], [Deleted], [GoogleInstanceID], [OldStartDateTime], [OldEndDateTime], [EntryID], [GUID])" &
                " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                Using com As New OleDb.OleDbCommand(comStr, conn)
                    ' c_left keeps the value within the length the column accepts; for example a
                    ' 40-character KalGUID is stored as its first 36 characters.
                    com.Parameters.Add("@KalGUID", OleDb.OleDbType.VarChar).Value = c_left(KalGUID, 36)
                    ' The date helper is called with the same name and order pattern as the other
                    ' parameters, so it also fills the next positional slot.
                    CmdPars_AddDate(com, "StartTime", StartTime)
                    CmdPars_AddDate(com, "EndTime", EndTime)
                    CmdPars_AddDate(com, "StartDate", StartDate)
                    CmdPars_AddDate(com, "EndDate", EndDate)
                    CmdPars_AddDate(com, "LastUpdated", LastUpdated)
                    com.Parameters.Add("@Deleted", OleDb.OleDbType.Integer).Value = Deleted
                    com.Parameters.Add("@GoogleInstanceID", OleDb.OleDbType.VarChar).Value = c_left(GoogleInstanceID, 100)
                    CmdPars_AddDate(com, "OldStartDateTime", OldStartDateTime)
                    CmdPars_AddDate(com, "OldEndDateTime", OldEndDateTime)
                    com.Parameters.Add("@EntryID", OleDb.OleDbType.VarChar).Value = c_left(EntryID, 255)
                    com.Parameters.Add("@GUID", OleDb.OleDbType.VarChar).Value = c_left(GUID, 255)

                    Try
                        conn.Open()
                        ' ExecuteScalar is used for a statement that returns no result set; its
                        ' return value is discarded.
                        com.ExecuteScalar()
                        conn.Close()
                        ' Set only after the statement completed, so any failure above leaves the
                        ' result False.
                        bOK = True
                    Catch ex As Exception
                        ' State 0 is ConnectionState.Closed; the connection is closed only if Open
                        ' got far enough to change it.
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    Private Function InsertMySQL() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.InsertMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                ' MySQL parameters are matched by name here, so each @name below must match its
                ' placeholder exactly.
                comStr = "INSERT INTO " & TableName &
                " (`KalGUID`, `StartTime`, `EndTime`, `StartDate`, `EndDate`, `LastUpdated`, `Deleted`, `GoogleInstanceID`, `OldStartDateTime`, `OldEndDateTime`, `EntryID`, `GUID`)" &
                " VALUES (@KalGUID, @StartTime, @EndTime, @StartDate, @EndDate, @LastUpdated, @Deleted, @GoogleInstanceID, @OldStartDateTime, @OldEndDateTime, @EntryID, @GUID)"
                Using com As New MySql.Data.MySqlClient.MySqlCommand(comStr, conn)
                    com.Parameters.AddWithValue("@KalGUID", c_left(KalGUID, 36))
                    CmdPars_AddDate(com, "StartTime", StartTime)
                    CmdPars_AddDate(com, "EndTime", EndTime)
                    CmdPars_AddDate(com, "StartDate", StartDate)
                    CmdPars_AddDate(com, "EndDate", EndDate)
                    CmdPars_AddDate(com, "LastUpdated", LastUpdated)
                    com.Parameters.AddWithValue("@Deleted", Deleted)
                    com.Parameters.AddWithValue("@GoogleInstanceID", c_left(GoogleInstanceID, 100))
                    CmdPars_AddDate(com, "OldStartDateTime", OldStartDateTime)
                    CmdPars_AddDate(com, "OldEndDateTime", OldEndDateTime)
                    com.Parameters.AddWithValue("@EntryID", c_left(EntryID, 255))
                    com.Parameters.AddWithValue("@GUID", c_left(GUID, 255))

                    Try
                        conn.Open()
                        com.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' Writes every column from the current properties onto the row whose key equals ExID, so a
    ''' partially filled object overwrites the stored values with defaults.
    ''' </summary>
    Function Update() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Update "
        Dim bOK As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bOK = UpdateMySQL()
            Else
                bOK = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    ''' <summary>
    ''' The key is concatenated into the WHERE clause, not bound as a parameter, so only the twelve
    ''' column values occupy "?" slots.
    ''' </summary>
    Function UpdateAccess() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                ' Parameter order below must match this SET list; swapping two Add calls silently
                ' writes values into the wrong columns.
                comStr = "UPDATE " & TableName &
                    " SET " &
                    "  [KalGUID] = ?, [StartTime] = ?, [EndTime] = ?, [StartDate] = ?, [EndDate] = ?, [LastUpdated] = ?, [Deleted] = ?, [GoogleInstanceID] = ?, [OldStartDateTime] = ?, [OldEndDateTime] = ?, [EntryID] = ?, [GUID] = ? " &
                    " WHERE ExID = " & ExID
                Using com As New OleDb.OleDbCommand(comStr, conn)
                    com.Parameters.Add("@KalGUID", OleDb.OleDbType.VarChar).Value = c_left(KalGUID, 36)

                    CmdPars_AddDate(com, "StartTime", StartTime)
                    CmdPars_AddDate(com, "EndTime", EndTime)
                    CmdPars_AddDate(com, "StartDate", StartDate)
                    CmdPars_AddDate(com, "EndDate", EndDate)
                    CmdPars_AddDate(com, "LastUpdated", LastUpdated)
                    com.Parameters.Add("@Deleted", OleDb.OleDbType.Integer).Value = Deleted
                    com.Parameters.Add("@GoogleInstanceID", OleDb.OleDbType.VarChar).Value = c_left(GoogleInstanceID, 100)

                    CmdPars_AddDate(com, "OldStartDateTime", OldStartDateTime)
                    CmdPars_AddDate(com, "OldEndDateTime", OldEndDateTime)
                    com.Parameters.Add("@EntryID", OleDb.OleDbType.VarChar).Value = c_left(EntryID, 255)
                    com.Parameters.Add("@GUID", OleDb.OleDbType.VarChar).Value = c_left(GUID, 255)

                    Try
                        conn.Open()
                        ' The number of affected rows is not checked: with ExID = 0, for example,
                        ' the statement typically matches nothing and the method still returns
                        ' True.
                        com.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    ''' <summary>
    ''' MySQL form of the update, with named parameters and the same literal ExID in the WHERE
    ''' clause.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                comStr = "UPDATE " & TableName &
                    " SET " &
                    "  `KalGUID`=@KalGUID, `StartTime`=@StartTime, `EndTime`=@EndTime, `StartDate`=@StartDate, `EndDate`=@EndDate, `LastUpdated`=@LastUpdated, `Deleted`=@Deleted, `GoogleInstanceID`=@GoogleInstanceID, `OldStartDateTime`=@OldStartDateTime, `OldEndDateTime`=@OldEndDateTime, `EntryID`=@EntryID, `GUID`=@GUID " &
                    " WHERE ExID = " & ExID
                Using com As New MySql.Data.MySqlClient.MySqlCommand(comStr, conn)
                    com.Parameters.AddWithValue("@KalGUID", c_left(KalGUID, 36))

                    CmdPars_AddDate(com, "StartTime", StartTime)
                    CmdPars_AddDate(com, "EndTime", EndTime)
                    CmdPars_AddDate(com, "StartDate", StartDate)
                    CmdPars_AddDate(com, "EndDate", EndDate)
                    CmdPars_AddDate(com, "LastUpdated", LastUpdated)
                    com.Parameters.AddWithValue("@Deleted", Deleted)
                    com.Parameters.AddWithValue("@GoogleInstanceID", c_left(GoogleInstanceID, 100))

                    CmdPars_AddDate(com, "OldStartDateTime", OldStartDateTime)
                    CmdPars_AddDate(com, "OldEndDateTime", OldEndDateTime)
                    com.Parameters.AddWithValue("@EntryID", c_left(EntryID, 255))
                    com.Parameters.AddWithValue("@GUID", c_left(GUID, 255))

                    Try
                        conn.Open()
                        com.ExecuteScalar()
                        conn.Close()
                        ' True reports that the command executed, not that a row changed.
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    ''' <summary>
    ''' Removes every row matching the raw filter; the properties are not touched, and True is
    ''' returned even when nothing matched.
    ''' </summary>
    Function DeleteByFilter(sFilter As String) As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.DeleteByFilter "
        Dim bOK As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bOK = DeleteByFilterMySQL(sFilter)
            Else
                bOK = DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function


    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.DeleteByFilterMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                ' SQL_GetDelStr builds the statement from the table name and the caller's filter
                ' as given.
                comStr = SQL_GetDelStr(TableName, sFilter)
                Using com As New OleDb.OleDbCommand(comStr, conn)
                    Try
                        conn.Open()
                        com.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function

    ''' <summary>
    ''' MySQL twin of the OleDb delete, following the same open, execute and close pattern.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim subname As String = "Function Tab_KalenderTermineSerieExceptions.DeleteByFilterAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL
            If IsNothing(conn) Then Exit Try

            Using conn
                Dim comStr As String
                ' The same delete string is used for both backends, so the filter must work under
                ' MySQL as well as OleDb.
                comStr = SQL_GetDelStr(TableName, sFilter)
                Using com As New MySql.Data.MySqlClient.MySqlCommand(comStr, conn)
                    Try
                        conn.Open()
                        com.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> 0 Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bOK
    End Function

End Class
