' Maps one row of the KalenderTermineSerie table, keyed by KalID, onto public properties and
' writes it back, against either an Access database through OleDb or a MySQL server. The choice is
' made per call by dbAdressen.IsMySQL. ReadByFilter, Insert, Update and DeleteByFilter each check
' that flag and forward to a provider-specific twin, which gets a connection from dbAdressen,
' opens it, runs one statement and disposes it. Reads fill the properties through the ReadData
' overloads and record the outcome in NoMatch, while writes take their values from the same
' properties. Errors are caught and handed to msgError rather than thrown, so callers see failure
' only through the Boolean results and NoMatch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' One instance is both the target of a read and the source of a write, so a record can be read,
''' edited through its properties and written back with Update on the same object.
''' </summary>
Public MustInherit Class Tab_KalenderTermineSerie_Base
    ''' <summary>
    ''' Property initializers run before a constructor body, so DB_Check_Init always receives
    ''' "ADRESSEN" here; changing DBGrp afterwards does not repeat that check.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE built in this class, for
    ''' both providers.
    ''' </summary>
    Public Property TableName As String = "KalenderTermineSerie"
    ''' <summary>
    ''' True means the last read copied no row. The read paths set it True before querying and only
    ''' ReadData clears it. It starts False, so an object built with New() does not report a failed
    ''' read.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    ''' <summary>
    ''' Insert writes this value as given and Update uses it only in the WHERE clause, so nothing in
    ''' this class generates or changes the key on the database side.
    ''' </summary>
    Public Property KalID As Integer = 0
    Public Property RecurrenceType As Integer = 0
    ''' <summary>
    ''' DateTime properties without an initializer hold DateTime.MinValue until a read or the caller
    ''' sets them, and that value is what CmdPars_AddDate receives on Insert or Update if they are
    ''' never assigned.
    ''' </summary>
    Public Property StartTime As DateTime
    Public Property EndTime As DateTime
    Public Property Duration As Integer = 0
    Public Property DayOfMonth As Integer = 0
    Public Property DayOfWeekMask As Integer = 0
    Public Property ExceptionsCount As Integer = 0
    Public Property Instance As Integer = 0
    Public Property Interval As Integer = 0
    Public Property MonthOfYear As Integer = 0
    ''' <summary>
    ''' NoEndDate, EndOnOccurences and EndOnDate are stored and read independently; nothing in this
    ''' class keeps them consistent with each other or with Occurrences and PatternEndDate.
    ''' </summary>
    Public Property NoEndDate As Boolean = False
    Public Property Occurrences As Integer = 0
    Public Property PatternEndDate As DateTime
    Public Property PatternStartDate As DateTime
    Public Property SerienText As String = ""
    Public Property EndOnOccurences As Boolean = False
    Public Property EndOnDate As Boolean = False

    ''' <summary>
    ''' Only ensures the table; every property keeps its default and NoMatch stays False.
    ''' </summary>
    Public Sub New()
        ' TABELLE in Datenbank checken und ggfs anlegen
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Ensures the table, then loads the row whose KalID matches the argument into this instance.
    ''' </summary>
    Public Sub New(ByVal _KalID As Integer)
        Const ProcName As String = "Sub Tab_KalenderTermineSerie.new "
        Try
            ' TABELLE in Datenbank checken und ggfs anlegen
            DB_Check_Init(DBGrp)
            KalID = _KalID

            ' The integer is concatenated into filter text, for example KalID 42 gives "KalID =
            ' 42", which ReadByFilter passes on to SQL_getSelectStr.
            Dim Filter As String = "KalID = " & KalID
            ReadByFilter(Filter, "")
        Catch ex As Exception
            ' ReadByFilter catches its own errors, so this handler mainly sees failures from
            ' DB_Check_Init. Setting NoMatch keeps callers from treating the default values as a
            ' loaded record.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' KalID is assigned before the query, so when no row matches, KalID holds the requested value
    ''' while every other property keeps whatever it held before the call.
    ''' </summary>
    Public Function Read(ByVal _KalID As Integer) As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Read "
        Try
            KalID = _KalID
            Dim Filter As String = "KalID = " & KalID
            ReadByFilter(Filter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try
        ' True only when ReadData copied a row during this call.
        Return NoMatch = False
    End Function

    ''' <summary>
    ''' sFilter and sOrderBy go unchanged to the provider-specific reader. Only the first returned
    ''' row is copied, so when several rows match, sOrderBy decides which one ends up in the
    ''' properties.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim ProcName As String = "Function Tab_KalenderTermineSerie.ReadByFilter " & sFilter

        Try
            If dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Reflects NoMatch as left by the provider-specific reader and ReadData.
        Return NoMatch = False
    End Function

    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim ProcName As String = "Function Tab_KalenderTermineSerie.ReadByFilterAccess " & sFilter

        Try
            ' Set before anything else so that a missing connection, a failed Open or a failed
            ' query all leave NoMatch True; only a row copied by ReadData clears it.
            NoMatch = True

            ' Daten aus Tabelle Tab_KalenderTermineSerie lesen
            Dim OleDbConn As OleDbConnection = dbAdressen.getConnOleDB
            ' With no connection the method skips the query without reporting anything and returns
            ' False.
            If Not IsNothing(OleDbConn) Then
                ' Using on an existing variable disposes that connection at End Using, even when
                ' an exception leaves the block, so the object returned by getConnOleDB must not
                ' be used after this method.
                Using (OleDbConn)
                    Dim SQLStr As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As OleDbCommand = New OleDbCommand(SQLStr, OleDbConn)
                        Try
                            OleDbConn.Open()

                            Dim dr As OleDbDataReader
                            dr = cmd.ExecuteReader()

                            ' The OleDbDataReader overload of ReadData is chosen by the reader's
                            ' static type.
                            ReadData(dr)

                            ' Reached only when reading succeeded; on an exception the connection
                            ' is closed by the disposal at End Using.
                            OleDbConn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return NoMatch = False
    End Function

    ''' <summary>
    ''' MySQL twin of ReadByFilterAccess with the same NoMatch handling, connection ownership and
    ''' single-row result.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Read "

        Try
            NoMatch = True

            ' Daten aus Tabelle Tab_KalenderTermineSerie lesen
            Dim MySQLConn As MySqlConnection = dbAdressen.getConnMySQL
            ' A missing MySQL connection leaves NoMatch True and the properties unchanged.
            If Not IsNothing(MySQLConn) Then
                Using (MySQLConn)
                    Dim SQLStr As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As MySqlCommand = New MySqlCommand(SQLStr, MySQLConn)
                        Try
                            MySQLConn.Open()

                            Dim dr As MySqlDataReader
                            dr = cmd.ExecuteReader()

                            ' The MySqlDataReader overload of ReadData is selected here.
                            ReadData(dr)

                            MySQLConn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return NoMatch = False
    End Function

    ''' <summary>
    ''' Advances the reader once and copies that row into all eighteen properties; later rows are
    ''' ignored. Because it is public, a caller can pass a reader from its own query, as long as the
    ''' result contains every column named below.
    ''' </summary>
    Public Function ReadData(ByVal dr As OleDbDataReader) As Boolean
        Const ProcName As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' An empty result sets NoMatch True and leaves every property untouched.
            If (dr.Read()) Then
                ' If a Col_ call throws partway through, the properties already assigned stay
                ' overwritten and NoMatch keeps its earlier value, which is True when called
                ' through ReadByFilter, so the caller sees "not found" on a partly changed object.
                KalID = Col_int(dr, "KalID")
                RecurrenceType = Col_int(dr, "RecurrenceType")
                StartTime = Col_date(dr, "StartTime")
                EndTime = Col_date(dr, "EndTime")
                Duration = Col_int(dr, "Duration")
                DayOfMonth = Col_int(dr, "DayOfMonth")
                DayOfWeekMask = Col_int(dr, "DayOfWeekMask")
                ExceptionsCount = Col_int(dr, "ExceptionsCount")
                Instance = Col_int(dr, "Instance")
                Interval = Col_int(dr, "Interval")
                MonthOfYear = Col_int(dr, "MonthOfYear")
                NoEndDate = Col_bool(dr, "NoEndDate")
                Occurrences = Col_int(dr, "Occurrences")
                PatternEndDate = Col_date(dr, "PatternEndDate")
                PatternStartDate = Col_date(dr, "PatternStartDate")
                SerienText = Col_Str(dr, "SerienText", 0)
                EndOnOccurences = Col_bool(dr, "EndOnOccurences")
                EndOnDate = Col_bool(dr, "EndOnDate")

                ' Cleared only after every column has been copied, so False guarantees a complete
                ' row was read.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return NoMatch = False
    End Function

    ''' <summary>
    ''' Same mapping as the OleDb overload; a column added or renamed must be changed here, there,
    ''' and in both INSERT and UPDATE statements.
    ''' </summary>
    Public Function ReadData(ByVal dr As MySqlDataReader) As Boolean
        Const ProcName As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If (dr.Read()) Then
                KalID = Col_int(dr, "KalID")
                RecurrenceType = Col_int(dr, "RecurrenceType")
                StartTime = Col_date(dr, "StartTime")
                EndTime = Col_date(dr, "EndTime")
                Duration = Col_int(dr, "Duration")
                DayOfMonth = Col_int(dr, "DayOfMonth")
                DayOfWeekMask = Col_int(dr, "DayOfWeekMask")
                ExceptionsCount = Col_int(dr, "ExceptionsCount")
                Instance = Col_int(dr, "Instance")
                Interval = Col_int(dr, "Interval")
                MonthOfYear = Col_int(dr, "MonthOfYear")
                NoEndDate = Col_bool(dr, "NoEndDate")
                Occurrences = Col_int(dr, "Occurrences")
                PatternEndDate = Col_date(dr, "PatternEndDate")
                PatternStartDate = Col_date(dr, "PatternStartDate")
                SerienText = Col_Str(dr, "SerienText", 0)
                EndOnOccurences = Col_bool(dr, "EndOnOccurences")
                EndOnDate = Col_bool(dr, "EndOnDate")

                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return NoMatch = False
    End Function

    ''' <summary>
    ''' True means the INSERT statement ran without an exception on the selected provider.
    ''' </summary>
    Public Function Insert() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Insert "

        Dim Erg As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                Erg = InsertMySQL()
            Else
                Erg = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    ''' <summary>
    ''' The column list and the placeholder list both have eighteen entries, KalID included, so the
    ''' key must be set by the caller before inserting.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.InsertAccess "

        Dim Erg As Boolean = False
        Try
            Dim OleDbConn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(OleDbConn) Then
                Using (OleDbConn)

                    ' Datensatz einfügen
                    Dim SQLStr As String = "INSERT INTO " & TableName & " ([KalID], [RecurrenceType], [StartTime], [EndTime], [Duration], [DayOfMonth], [DayOfWeekMask], [ExceptionsCount], [Instance], [Interval], [MonthOfYear], [NoEndDate], [Occurrences], [PatternEndDate], [PatternStartDate], [SerienText], [EndOnOccurences], [EndOnDate]) " &
                            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                    ' OleDb binds ? placeholders by position and ignores parameter names, so the
                    ' order of the Add and CmdPars_AddDate calls below must match the column list
                    ' exactly. Each CmdPars_AddDate call must add exactly one parameter at its own
                    ' slot.
                    Using cmd As System.Data.OleDb.OleDbCommand = New OleDbCommand(SQLStr, OleDbConn)
                        ' Daten einsetzen
                        cmd.Parameters.Add("@KalID", OleDbType.Integer).Value = KalID
                        cmd.Parameters.Add("@RecurrenceType", OleDbType.Integer).Value = RecurrenceType
                        CmdPars_AddDate(cmd, "StartTime", StartTime)
                        CmdPars_AddDate(cmd, "EndTime", EndTime)
                        cmd.Parameters.Add("@Duration", OleDbType.Integer).Value = Duration
                        cmd.Parameters.Add("@DayOfMonth", OleDbType.Integer).Value = DayOfMonth
                        cmd.Parameters.Add("@DayOfWeekMask", OleDbType.Integer).Value = DayOfWeekMask
                        cmd.Parameters.Add("@ExceptionsCount", OleDbType.Integer).Value = ExceptionsCount
                        cmd.Parameters.Add("@Instance", OleDbType.Integer).Value = Instance
                        cmd.Parameters.Add("@Interval", OleDbType.Integer).Value = Interval
                        cmd.Parameters.Add("@MonthOfYear", OleDbType.Integer).Value = MonthOfYear
                        cmd.Parameters.Add("@NoEndDate", OleDbType.Boolean).Value = NoEndDate
                        cmd.Parameters.Add("@Occurrences", OleDbType.Integer).Value = Occurrences
                        CmdPars_AddDate(cmd, "PatternEndDate", PatternEndDate)
                        CmdPars_AddDate(cmd, "PatternStartDate", PatternStartDate)
                        ' LongVarChar is used for SerienText so long text is bound as a long
                        ' character value rather than a short fixed-size string.
                        cmd.Parameters.Add("@SerienText", OleDbType.LongVarChar).Value = SerienText
                        cmd.Parameters.Add("@EndOnOccurences", OleDbType.Boolean).Value = EndOnOccurences
                        cmd.Parameters.Add("@EndOnDate", OleDbType.Boolean).Value = EndOnDate

                        ' Datensatz einfügen
                        Try
                            OleDbConn.Open()
                            ' The scalar result of an INSERT is discarded; success is judged only
                            ' by the absence of an exception.
                            cmd.ExecuteScalar()
                            OleDbConn.Close()

                            ' Only reached once the statement has executed, so a rejected row, for
                            ' example through a table constraint on KalID, returns False after
                            ' msgError.
                            Erg = True
                        Catch ex As Exception
                            ' State 0 is ConnectionState.Closed, so Close is called only when Open
                            ' succeeded before the failure.
                            If OleDbConn.State <> 0 Then OleDbConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    Private Function InsertMySQL() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.InsertMySQL "

        Dim Erg As Boolean = False
        Try
            Dim MySQLConn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(MySQLConn) Then
                Using (MySQLConn)
                    ' Datensatz einfügen
                    Dim SQLStr As String = "INSERT INTO " & TableName & " (`KalID`, `RecurrenceType`, `StartTime`, `EndTime`, `Duration`, `DayOfMonth`, `DayOfWeekMask`, `ExceptionsCount`, `Instance`, `Interval`, `MonthOfYear`, `NoEndDate`, `Occurrences`, `PatternEndDate`, `PatternStartDate`, `SerienText`, `EndOnOccurences`, `EndOnDate`) " &
                            "VALUES (@KalID, @RecurrenceType, @StartTime, @EndTime, @Duration, @DayOfMonth, @DayOfWeekMask, @ExceptionsCount, @Instance, @Interval, @MonthOfYear, @NoEndDate, @Occurrences, @PatternEndDate, @PatternStartDate, @SerienText, @EndOnOccurences, @EndOnDate)"

                    Using cmd As MySqlCommand = New MySqlCommand(SQLStr, MySQLConn)
                        ' Daten einsetzen
                        cmd.Parameters.AddWithValue("@KalID", KalID)
                        cmd.Parameters.AddWithValue("@RecurrenceType", RecurrenceType)
                        ' The name is passed without the @ prefix; whatever parameter
                        ' CmdPars_AddDate adds must match @StartTime in the statement.
                        CmdPars_AddDate(cmd, "StartTime", StartTime)
                        CmdPars_AddDate(cmd, "EndTime", EndTime)
                        cmd.Parameters.AddWithValue("@Duration", Duration)
                        cmd.Parameters.AddWithValue("@DayOfMonth", DayOfMonth)
                        cmd.Parameters.AddWithValue("@DayOfWeekMask", DayOfWeekMask)
                        cmd.Parameters.AddWithValue("@ExceptionsCount", ExceptionsCount)
                        cmd.Parameters.AddWithValue("@Instance", Instance)
                        cmd.Parameters.AddWithValue("@Interval", Interval)
                        cmd.Parameters.AddWithValue("@MonthOfYear", MonthOfYear)
                        cmd.Parameters.AddWithValue("@NoEndDate", NoEndDate)
                        cmd.Parameters.AddWithValue("@Occurrences", Occurrences)
                        CmdPars_AddDate(cmd, "PatternEndDate", PatternEndDate)
                        CmdPars_AddDate(cmd, "PatternStartDate", PatternStartDate)
                        ' AddWithValue infers the provider type from the .NET value, here String,
                        ' just as Integer and Boolean are inferred on the surrounding lines.
                        cmd.Parameters.AddWithValue("@SerienText", SerienText)
                        cmd.Parameters.AddWithValue("@EndOnOccurences", EndOnOccurences)
                        cmd.Parameters.AddWithValue("@EndOnDate", EndOnDate)

                        ' Datensatz einfügen
                        Try
                            MySQLConn.Open()
                            cmd.ExecuteScalar()
                            MySQLConn.Close()

                            Erg = True
                        Catch ex As Exception
                            If MySQLConn.State <> 0 Then MySQLConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    ''' <summary>
    ''' True means the UPDATE ran without an exception; it does not confirm that a row was changed.
    ''' </summary>
    Public Function Update() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Update "

        Dim Erg As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                Erg = UpdateMySQL()
            Else
                Erg = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    ''' <summary>
    ''' Public, unlike the other provider twins, so a caller can run the Access path directly
    ''' without checking IsMySQL.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Update "

        Dim Erg As Boolean = False
        Try
            Dim OleDbConn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(OleDbConn) Then
                Using (OleDbConn)
                    ' KalID is not among the SET columns. It is concatenated as a number into the
                    ' WHERE clause, for example "WHERE KalID = 42", which leaves seventeen
                    ' placeholders instead of the eighteen used by Insert.
                    Dim SQLStr As String = "UPDATE " & TableName & " SET  " &
                               "[RecurrenceType] = ?, [StartTime] = ?, [EndTime] = ?, [Duration] = ?, " &
                               "[DayOfMonth] = ?, [DayOfWeekMask] = ?, [ExceptionsCount] = ?, [Instance] = ?, [Interval] = ?, [MonthOfYear] = ?, [NoEndDate] = ?, [Occurrences] = ?, " &
                               "[PatternEndDate] = ?, [PatternStartDate] = ?, [SerienText] = ?, [EndOnOccurences] = ?, [EndOnDate] = ? " &
                           " WHERE KalID = " & KalID

                    ' Positional binding again: the first parameter is RecurrenceType because
                    ' KalID is not a parameter here, and the order must follow the SET list.
                    Using cmd As System.Data.OleDb.OleDbCommand = New OleDbCommand(SQLStr, OleDbConn)
                        ' Daten einsetzen
                        cmd.Parameters.Add("@RecurrenceType", OleDbType.Integer).Value = RecurrenceType
                        CmdPars_AddDate(cmd, "StartTime", StartTime)
                        CmdPars_AddDate(cmd, "EndTime", EndTime)
                        cmd.Parameters.Add("@Duration", OleDbType.Integer).Value = Duration
                        cmd.Parameters.Add("@DayOfMonth", OleDbType.Integer).Value = DayOfMonth
                        cmd.Parameters.Add("@DayOfWeekMask", OleDbType.Integer).Value = DayOfWeekMask
                        cmd.Parameters.Add("@ExceptionsCount", OleDbType.Integer).Value = ExceptionsCount
                        cmd.Parameters.Add("@Instance", OleDbType.Integer).Value = Instance
                        cmd.Parameters.Add("@Interval", OleDbType.Integer).Value = Interval
                        cmd.Parameters.Add("@MonthOfYear", OleDbType.Integer).Value = MonthOfYear
                        cmd.Parameters.Add("@NoEndDate", OleDbType.Boolean).Value = NoEndDate
                        cmd.Parameters.Add("@Occurrences", OleDbType.Integer).Value = Occurrences
                        CmdPars_AddDate(cmd, "PatternEndDate", PatternEndDate)
                        CmdPars_AddDate(cmd, "PatternStartDate", PatternStartDate)
                        cmd.Parameters.Add("@SerienText", OleDbType.LongVarChar).Value = SerienText
                        cmd.Parameters.Add("@EndOnOccurences", OleDbType.Boolean).Value = EndOnOccurences
                        cmd.Parameters.Add("@EndOnDate", OleDbType.Boolean).Value = EndOnDate

                        ' Datensatz aktualisieren
                        Try
                            OleDbConn.Open()
                            ' ExecuteScalar reports no affected-row count, so Erg becomes True
                            ' even when no row has this KalID; Read can be used beforehand to
                            ' check that the row exists.
                            cmd.ExecuteScalar()
                            OleDbConn.Close()

                            Erg = True
                        Catch ex As Exception
                            ' Closes only a connection that actually opened before the failure.
                            If OleDbConn.State <> 0 Then OleDbConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    ''' <summary>
    ''' MySQL twin of UpdateAccess; every row whose KalID equals the property receives all seventeen
    ''' values.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.Update "

        Dim Erg As Boolean = False
        Try
            Dim MySQLConn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(MySQLConn) Then
                Using (MySQLConn)
                    Dim SQLStr As String = "UPDATE " & TableName & " SET  " &
                               "`RecurrenceType`=@RecurrenceType, `StartTime`=@StartTime, `EndTime`=@EndTime, `Duration`=@Duration, " &
                               "`DayOfMonth`=@DayOfMonth, `DayOfWeekMask`=@DayOfWeekMask, `ExceptionsCount`=@ExceptionsCount, `Instance`=@Instance, `Interval`=@Interval, `MonthOfYear`=@MonthOfYear, `NoEndDate`=@NoEndDate, `Occurrences`=@Occurrences, " &
                               "`PatternEndDate`=@PatternEndDate, `PatternStartDate`=@PatternStartDate, `SerienText`=@SerienText, `EndOnOccurences`=@EndOnOccurences, `EndOnDate`=@EndOnDate " &
                           " WHERE KalID = " & KalID

                    ' Parameters are matched by their @ names, so the order of the calls below is
                    ' free, but every name used in the SET list must be added.
                    Using cmd As MySqlCommand = New MySqlCommand(SQLStr, MySQLConn)
                        ' Daten einsetzen
                        cmd.Parameters.AddWithValue("@RecurrenceType", RecurrenceType)
                        CmdPars_AddDate(cmd, "StartTime", StartTime)
                        CmdPars_AddDate(cmd, "EndTime", EndTime)
                        cmd.Parameters.AddWithValue("@Duration", Duration)
                        cmd.Parameters.AddWithValue("@DayOfMonth", DayOfMonth)
                        cmd.Parameters.AddWithValue("@DayOfWeekMask", DayOfWeekMask)
                        cmd.Parameters.AddWithValue("@ExceptionsCount", ExceptionsCount)
                        cmd.Parameters.AddWithValue("@Instance", Instance)
                        cmd.Parameters.AddWithValue("@Interval", Interval)
                        cmd.Parameters.AddWithValue("@MonthOfYear", MonthOfYear)
                        cmd.Parameters.AddWithValue("@NoEndDate", NoEndDate)
                        cmd.Parameters.AddWithValue("@Occurrences", Occurrences)
                        CmdPars_AddDate(cmd, "PatternEndDate", PatternEndDate)
                        CmdPars_AddDate(cmd, "PatternStartDate", PatternStartDate)
                        cmd.Parameters.AddWithValue("@SerienText", SerienText)
                        cmd.Parameters.AddWithValue("@EndOnOccurences", EndOnOccurences)
                        cmd.Parameters.AddWithValue("@EndOnDate", EndOnDate)

                        ' Datensatz aktualisieren
                        Try
                            MySQLConn.Open()
                            ' As with Access, True below means only that the statement executed,
                            ' not that a row matched.
                            cmd.ExecuteScalar()
                            MySQLConn.Close()

                            Erg = True
                        Catch ex As Exception
                            If MySQLConn.State <> 0 Then MySQLConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    ''' <summary>
    ''' Every row matching sFilter is removed. The properties of this instance and NoMatch are left
    ''' unchanged, so the object still holds the deleted values afterwards.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.DeleteByFilter "

        Dim Erg As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                Erg = DeleteByFilterMySQL(sFilter)
            Else
                Erg = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.DeleteByFilterMySQL "

        Dim Erg As Boolean = False
        Try
            Dim OleDbConn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(OleDbConn) Then
                Using (OleDbConn)
                    ' The filter text goes unchanged to SQL_GetDelStr, which builds the complete
                    ' DELETE statement for this table.
                    Dim SQLStr As String = SQL_GetDelStr(TableName, sFilter)

                    Using cmd As OleDbCommand = New OleDbCommand(SQLStr, OleDbConn)
                        ' Datensatz löschen
                        Try
                            OleDbConn.Open()
                            ' The result of ExecuteScalar is discarded, so True after this point
                            ' does not mean any row was deleted.
                            cmd.ExecuteScalar()
                            OleDbConn.Close()

                            Erg = True
                        Catch ex As Exception
                            ' Closes the connection only if Open had succeeded, then reports the
                            ' error and returns False.
                            If OleDbConn.State <> 0 Then OleDbConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using

                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Const ProcName As String = "Function Tab_KalenderTermineSerie.DeleteByFilterAccess "

        Dim Erg As Boolean = False
        Try
            Dim MySQLConn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(MySQLConn) Then
                Using (MySQLConn)
                    ' Same statement builder as the Access path, so one filter string must suit
                    ' both providers' SQL.
                    Dim SQLStr As String = SQL_GetDelStr(TableName, sFilter)

                    Using cmd As MySqlCommand = New MySqlCommand(SQLStr, MySQLConn)
                        ' Datensatz löschen
                        Try
                            MySQLConn.Open()
                            ' As with Access, the result is discarded and deleting zero rows still
                            ' counts as success.
                            cmd.ExecuteScalar()
                            MySQLConn.Close()

                            Erg = True
                        Catch ex As Exception
                            ' Closes only an opened connection; the Using block then disposes it
                            ' in every case.
                            If MySQLConn.State <> 0 Then MySQLConn.Close()

                            msgError(ex, "")
                        End Try
                    End Using

                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Erg
    End Function

End Class
