''' <summary>
''' Maps one row of the LfZahlAuftragSepa table to properties, reading it, inserting it and updating
''' part of it, against either MySQL or an OleDb (Access) connection. ReadByFilter, Insert and
''' Update each check dbBestell.IsMySQL and forward to a back-end twin. Each twin gets a connection
''' from dbBestell, runs one SQL statement and closes and disposes the connection. A read fills
''' every property from the first returned row and reports the result through NoMatch. Insert writes
''' every column except ID, while Update writes only DatAusführung and Begleitzettel_Pfad for the
''' row whose key is in ID. Errors go to msgError and reach callers as a False result rather than as
''' exceptions.
''' </summary>
Public Class Tab_LfZahlAuftragSepa

    ''' <summary>
    ''' Passed to DB_Check_Init by both constructors before any database work.
    ''' </summary>
    Public Property DBGrp As String = "BESTELL"
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT and UPDATE below, so it must be a plain
    ''' table name valid in both MySQL and Access.
    ''' </summary>
    Public Property TableName As String = "LfZahlAuftragSepa"
    ''' <summary>
    ''' Each read back end sets this to True first and back to False only when a row has been read,
    ''' so after a read it reflects that call alone. Insert and Update never touch it.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Key used by Update's WHERE clause. Insert neither writes this column nor changes this
    ''' property afterwards, so Update needs an ID set by a read or assigned by the caller.
    ''' </summary>
    Public Property ID As Integer = 0
    Public Property AG_IBAN As String = ""
    Public Property AG_BIC As String = ""
    Public Property PmtInfId As String = ""
    Public Property LcCode As Integer = 0              'Code: 0 = einzeln ; 1=Sammel;
    Public Property SeqType As Integer = 0             'Art: 0 = FRST ; 1=RCUR;
    Public Property CdtrId As String = ""
    Public Property Art As String = ""                 'Art: "R"=Rg ; "G"= Gs; "P" =Pers
    ''' <summary>
    ''' Datum and DatAusfuehrung have no initializer, so a fresh object holds Date's default (1
    ''' January 0001) until a read or the caller sets them.
    ''' </summary>
    Public Property Datum As Date
    Public Property DatAusfuehrung As Date
    Public Property AG_Name_1 As String = ""
    Public Property AG_Name_2 As String = ""
    Public Property AG_Strasse As String = ""
    Public Property AG_PLZ As String = ""
    Public Property AG_Ort As String = ""
    Public Property AG_Bank As String = ""
    Public Property Waehrung As String = ""
    ''' <summary>
    ''' Double, so Summe_EUR is written as a binary floating-point value (OleDbType.Double on
    ''' Access).
    ''' </summary>
    Public Property Summe_EUR As Double = 0
    Public Property Begleitzettel_Pfad As String = ""


    ''' <summary>
    ''' Creates an empty record for filling and calling Insert. No read happens, so NoMatch stays
    ''' False.
    ''' </summary>
    Public Sub New()

        DB_Check_Init(DBGrp)

    End Sub

    ''' <summary>
    ''' Loads the record with the given key. The Boolean result of Read is dropped, so callers must
    ''' check NoMatch to learn whether a row was found.
    ''' </summary>
    Public Sub New(_ID As Integer)

        Dim sSub As String = "Sub Tab_LfZahlAuftragSepa.new " & _ID

        Try

            DB_Check_Init(DBGrp)

            Me.ID = _ID

            Read(Me.ID)

        Catch ex As Exception
            ' Read and the back ends catch their own exceptions, so this branch runs only when
            ' DB_Check_Init or the setup before Read throws.
            NoMatch = True
            msgError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Builds the filter from the integer key, so no quoting is needed. For example, Read(42) gives
    ''' "ID = 42" and then "SELECT * FROM LfZahlAuftragSepa WHERE ID = 42".
    ''' </summary>
    Public Function Read(_ID As Integer) As Boolean

        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Read " & _ID

        Try

            ' ID is set before the read. If no row matches, ID keeps the requested key while the
            ' other properties keep their earlier values.
            Me.ID = _ID

            Dim sFilter As String = "ID = " & Me.ID & ""

            ReadByFilter(sFilter)

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not Me.NoMatch

    End Function

    ''' <summary>
    ''' sFilter is a raw SQL WHERE condition without the keyword, and an empty string selects the
    ''' whole table. The result is True when a row was read.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String) As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.ReadByFilter " & sFilter

        Try

            ' Both back ends fill the properties the same way. Only the provider classes differ.
            If dbBestell.IsMySQL Then
                ReadByFilterMySQL(sFilter)
            Else
                ReadByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not Me.NoMatch
    End Function

    Private Function ReadByFilterAccess(sFilter As String) As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.ReadByFilterAccess " & sFilter

        Try
            ' Reset first, so an earlier successful read cannot make this call look successful.
            NoMatch = True

            Dim conn As OleDb.OleDbConnection = dbBestell.getConnOleDB
            If Not IsNothing(conn) = True Then
                ' Using disposes the connection returned by getConnOleDB when the block ends, so
                ' that object is not usable after this call.
                Using conn
                    Dim sql As String = "SELECT * FROM " & Me.TableName
                    If Len(sFilter) <> 0 Then
                        ' Turns every "*" in the filter into the SQL LIKE wildcard "%", even
                        ' inside quoted literals. For example, "AG_Name_1 LIKE 'Mei*'" becomes
                        ' "AG_Name_1 LIKE 'Mei%'".
                        sFilter = Replace(sFilter, "*", "%", 1, -1, CompareMethod.Text)
                        sql = sql & " WHERE " & sFilter
                    End If

                    Using cmd As New OleDb.OleDbCommand(sql, conn)
                        Try
                            conn.Open()

                            Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
                            ' The loop body runs at most once because of Exit While, so only the
                            ' first row is used. The query has no ORDER BY, so when several rows
                            ' match, the database decides which row that is.
                            While rdr.Read()

                                Me.ID = Col_int(rdr, "ID")
                                AG_IBAN = Col_Str(rdr, "AG_IBAN", 0)
                                AG_BIC = Col_Str(rdr, "AG_BIC", 0)
                                PmtInfId = Col_Str(rdr, "PmtInfId", 0)
                                LcCode = Col_int(rdr, "LcCode")
                                SeqType = Col_int(rdr, "SeqType")
                                CdtrId = Col_Str(rdr, "CdtrId", 0)
                                Art = Col_Str(rdr, "Art", 0)
                                Datum = Col_date(rdr, "Datum")
                                ' The column names contain umlauts (DatAusführung, Währung), while
                                ' the matching properties use ue and ae spellings.
                                DatAusfuehrung = Col_date(rdr, "DatAusführung")
                                AG_Name_1 = Col_Str(rdr, "AG_Name_1", 0)
                                AG_Name_2 = Col_Str(rdr, "AG_Name_2", 0)
                                AG_Strasse = Col_Str(rdr, "AG_Strasse", 0)
                                AG_PLZ = Col_Str(rdr, "AG_PLZ", 0)
                                AG_Ort = Col_Str(rdr, "AG_Ort", 0)
                                AG_Bank = Col_Str(rdr, "AG_Bank", 0)
                                Waehrung = Col_Str(rdr, "Währung", 0)
                                Summe_EUR = Col_dbl(rdr, "Summe_EUR")
                                Begleitzettel_Pfad = Col_Str(rdr, "Begleitzettel_Pfad", 0)

                                ' Cleared only after every column has been assigned. If a Col_
                                ' helper throws part way, NoMatch stays True, though some
                                ' properties may already hold new values.
                                NoMatch = False
                                Exit While

                            End While

                            conn.Close()
                        Catch ex As Exception
                            ' A failure while opening or reading is reported here, and the method
                            ' returns False because NoMatch is still True.
                            msgError(ex, "")
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Same flow and column mapping as ReadByFilterAccess, using the MySQL client classes. Any
    ''' change to the column list must be made in both.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String) As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Read " & _ID

        Try
            NoMatch = True


            Dim conn = dbBestell.getConnMySQL
            If Not IsNothing(conn) = True Then
                Using conn
                    Dim sql As String = "SELECT * FROM " & Me.TableName
                    If Len(sFilter) <> 0 Then
                        ' Same "*" to "%" wildcard conversion as in the Access path, so one filter
                        ' string works for either back end.
                        sFilter = Replace(sFilter, "*", "%", 1, -1, CompareMethod.Text)
                        sql = sql & " WHERE " & sFilter
                    End If

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        Try
                            conn.Open()

                            Dim rdr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                            ' Only the first row is taken. Without ORDER BY, the row chosen from
                            ' several matches depends on the server.
                            While rdr.Read()

                                Me.ID = Col_int(rdr, "ID")
                                AG_IBAN = Col_Str(rdr, "AG_IBAN", 0)
                                AG_BIC = Col_Str(rdr, "AG_BIC", 0)
                                PmtInfId = Col_Str(rdr, "PmtInfId", 0)
                                LcCode = Col_int(rdr, "LcCode")
                                SeqType = Col_int(rdr, "SeqType")
                                CdtrId = Col_Str(rdr, "CdtrId", 0)
                                Art = Col_Str(rdr, "Art", 0)
                                Datum = Col_date(rdr, "Datum")
                                DatAusfuehrung = Col_date(rdr, "DatAusführung")
                                AG_Name_1 = Col_Str(rdr, "AG_Name_1", 0)
                                AG_Name_2 = Col_Str(rdr, "AG_Name_2", 0)
                                AG_Strasse = Col_Str(rdr, "AG_Strasse", 0)
                                AG_PLZ = Col_Str(rdr, "AG_PLZ", 0)
                                AG_Ort = Col_Str(rdr, "AG_Ort", 0)
                                AG_Bank = Col_Str(rdr, "AG_Bank", 0)
                                Waehrung = Col_Str(rdr, "Währung", 0)
                                Summe_EUR = Col_dbl(rdr, "Summe_EUR")
                                Begleitzettel_Pfad = Col_Str(rdr, "Begleitzettel_Pfad", 0)

                                ' Success is signalled only here, after every property has been
                                ' assigned from the row.
                                NoMatch = False
                                Exit While

                            End While

                            conn.Close()
                        Catch ex As Exception
                            msgError(ex, "")
                        End Try

                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return Not NoMatch

    End Function

    ''' <summary>
    ''' Chooses the back end the same way ReadByFilter does. It returns True only when the INSERT
    ''' ran without an exception.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Insert "
        Dim res As Boolean = False

        Try

            If dbBestell.IsMySQL Then
                res = InsertMySQL()
            Else
                res = InsertAccess()
            End If


        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return res
    End Function

    ''' <summary>
    ''' ID is left out of the column list, so the database must supply the key. The new key is not
    ''' read back into Me.ID.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.InsertAccess "
        Dim bRes As Boolean = False
        Try
            Dim conn As OleDb.OleDbConnection = dbBestell.getConnOleDB
            If Not IsNothing(conn) = True Then
                Using conn
                    ' OleDb binds "?" placeholders by position, not by name, so the order of the
                    ' Parameters.Add calls below must match this column order exactly.
                    Dim sql As String = "INSERT INTO " & Me.TableName & " ([AG_IBAN], [AG_BIC], [PmtInfId], [LcCode], [SeqType], [CdtrId], [Art], [Datum], [DatAusführung], [AG_Name_1], [AG_Name_2], [AG_Strasse], [AG_PLZ], [AG_Ort], [AG_Bank], [Währung], [Summe_EUR], [Begleitzettel_Pfad]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using cmd As New OleDb.OleDbCommand(sql, conn)

                        ' Each string passes through c_left with a length for its column (34 for
                        ' IBAN, 250 for the path), and InsertMySQL uses the same lengths.
                        cmd.Parameters.Add("@AG_IBAN", OleDb.OleDbType.VarChar).Value = c_left(AG_IBAN, 34)
                        cmd.Parameters.Add("@AG_BIC", OleDb.OleDbType.VarChar).Value = c_left(AG_BIC, 15)
                        cmd.Parameters.Add("@PmtInfId", OleDb.OleDbType.VarChar).Value = c_left(PmtInfId, 35)
                        cmd.Parameters.Add("@LcCode", OleDb.OleDbType.Integer).Value = LcCode
                        cmd.Parameters.Add("@SeqType", OleDb.OleDbType.Integer).Value = SeqType
                        cmd.Parameters.Add("@CdtrId", OleDb.OleDbType.VarChar).Value = c_left(CdtrId, 50)
                        cmd.Parameters.Add("@Art", OleDb.OleDbType.VarChar).Value = c_left(Art, 1)
                        ' CmdPars_AddDate is used for both dates in every back end. In the MySQL
                        ' commands, the name it gives must match the @Datum and @DatAusfuehrung
                        ' placeholders.
                        CmdPars_AddDate(cmd, "Datum", Datum)
                        CmdPars_AddDate(cmd, "DatAusfuehrung", DatAusfuehrung)
                        cmd.Parameters.Add("@AG_Name_1", OleDb.OleDbType.VarChar).Value = c_left(AG_Name_1, 70)
                        cmd.Parameters.Add("@AG_Name_2", OleDb.OleDbType.VarChar).Value = c_left(AG_Name_2, 70)
                        cmd.Parameters.Add("@AG_Strasse", OleDb.OleDbType.VarChar).Value = c_left(AG_Strasse, 50)
                        cmd.Parameters.Add("@AG_PLZ", OleDb.OleDbType.VarChar).Value = c_left(AG_PLZ, 8)
                        cmd.Parameters.Add("@AG_Ort", OleDb.OleDbType.VarChar).Value = c_left(AG_Ort, 50)
                        cmd.Parameters.Add("@AG_Bank", OleDb.OleDbType.VarChar).Value = c_left(AG_Bank, 50)
                        cmd.Parameters.Add("@Waehrung", OleDb.OleDbType.VarChar).Value = c_left(Waehrung, 3)
                        cmd.Parameters.Add("@Summe_EUR", OleDb.OleDbType.Double).Value = Summe_EUR
                        cmd.Parameters.Add("@Begleitzettel_Pfad", OleDb.OleDbType.VarChar).Value = c_left(Begleitzettel_Pfad, 250)

                        Try
                            conn.Open()
                            ' ExecuteScalar's return value is discarded. The result depends only
                            ' on whether an exception is thrown, not on how many rows were
                            ' affected.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRes = True
                        Catch ex As Exception
                            ' Closes the connection before reporting, so a failed Open or Execute
                            ' does not leave it open until the Using block disposes it.
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRes
    End Function


    ''' <summary>
    ''' Same columns, order and lengths as InsertAccess, but with named @ placeholders. Here the
    ''' parameter names must match the SQL, while their order does not matter.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.InsertMySQL "
        Dim bRes As Boolean = False
        Try
            Dim conn = dbBestell.getConnMySQL
            If Not IsNothing(conn) = True Then
                Using conn
                    Dim sql As String = "INSERT INTO " & Me.TableName & " (`AG_IBAN`, `AG_BIC`, `PmtInfId`, `LcCode`, `SeqType`, `CdtrId`, `Art`, `Datum`, `DatAusführung`, `AG_Name_1`, `AG_Name_2`, `AG_Strasse`, `AG_PLZ`, `AG_Ort`, `AG_Bank`, `Währung`, `Summe_EUR`, `Begleitzettel_Pfad`) VALUES (@AG_IBAN, @AG_BIC, @PmtInfId, @LcCode, @SeqType, @CdtrId, @Art, @Datum, @DatAusfuehrung, @AG_Name_1, @AG_Name_2, @AG_Strasse, @AG_PLZ, @AG_Ort, @AG_Bank, @Waehrung, @Summe_EUR, @Begleitzettel_Pfad)"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        ' AddWithValue takes its provider type from the .NET value, so String,
                        ' Integer and Double map directly, without the explicit types used on
                        ' Access.
                        cmd.Parameters.AddWithValue("@AG_IBAN", c_left(AG_IBAN, 34))
                        cmd.Parameters.AddWithValue("@AG_BIC", c_left(AG_BIC, 15))
                        cmd.Parameters.AddWithValue("@PmtInfId", c_left(PmtInfId, 35))
                        cmd.Parameters.AddWithValue("@LcCode", LcCode)
                        cmd.Parameters.AddWithValue("@SeqType", SeqType)
                        cmd.Parameters.AddWithValue("@CdtrId", c_left(CdtrId, 50))
                        cmd.Parameters.AddWithValue("@Art", c_left(Art, 1))
                        CmdPars_AddDate(cmd, "Datum", Datum)
                        CmdPars_AddDate(cmd, "DatAusfuehrung", DatAusfuehrung)
                        cmd.Parameters.AddWithValue("@AG_Name_1", c_left(AG_Name_1, 70))
                        cmd.Parameters.AddWithValue("@AG_Name_2", c_left(AG_Name_2, 70))
                        cmd.Parameters.AddWithValue("@AG_Strasse", c_left(AG_Strasse, 50))
                        cmd.Parameters.AddWithValue("@AG_PLZ", c_left(AG_PLZ, 8))
                        cmd.Parameters.AddWithValue("@AG_Ort", c_left(AG_Ort, 50))
                        cmd.Parameters.AddWithValue("@AG_Bank", c_left(AG_Bank, 50))
                        cmd.Parameters.AddWithValue("@Waehrung", c_left(Waehrung, 3))
                        cmd.Parameters.AddWithValue("@Summe_EUR", Summe_EUR)
                        cmd.Parameters.AddWithValue("@Begleitzettel_Pfad", c_left(Begleitzettel_Pfad, 250))


                        Try
                            conn.Open()
                            ' As in the Access path, success means only that no exception
                            ' occurred.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRes = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' Chooses the back end. The result is True when the UPDATE ran, even if no row has the current
    ''' ID, because the affected row count is not checked.
    ''' </summary>
    Public Function Update() As Boolean
        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Update "
        Dim bRes As Boolean = False

        Try
            If dbBestell.IsMySQL Then
                bRes = UpdateMySQL()
            Else
                bRes = UpdateAccess()
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRes
    End Function

    ''' <summary>
    ''' Saves only DatAusführung and Begleitzettel_Pfad for the row keyed by Me.ID. Changes to any
    ''' other property are not stored by Update.
    ''' </summary>
    Public Function UpdateAccess() As Boolean

        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Update "
        Dim bRes As Boolean = False
        Try

            Dim conn As OleDb.OleDbConnection = dbBestell.getConnOleDB
            If Not IsNothing(conn) = True Then
                Using conn
                    ' Positional placeholders again: execution date, then path, then ID. The three
                    ' parameters below are added in that order.
                    Dim sql As String = "UPDATE " & Me.TableName & " SET " &
                                            " [DatAusführung] = ?, [Begleitzettel_Pfad] = ? " &
                                            " WHERE [ID] = ?"

                    Using cmd As New OleDb.OleDbCommand(sql, conn)

                        CmdPars_AddDate(cmd, "DatAusfuehrung", DatAusfuehrung)
                        cmd.Parameters.Add("@Begleitzettel_Pfad", OleDb.OleDbType.VarChar).Value = c_left(Begleitzettel_Pfad, 250)

                        ' Me.ID must hold the key of an existing row, usually set by Read, because
                        ' Insert does not fill it.
                        cmd.Parameters.Add("@ID", OleDb.OleDbType.Integer).Value = Me.ID

                        Try
                            conn.Open()
                            ' The result is ignored, and success means the statement executed
                            ' without an exception.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRes = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bRes

    End Function

    ''' <summary>
    ''' MySQL version of UpdateAccess, with the same two columns and the same length of 250 for the
    ''' path. It matches placeholders by name.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean

        Dim sSub As String = "Function Tab_LfZahlAuftragSepa.Update "
        Dim bRes As Boolean = False
        Try
            Dim conn = dbBestell.getConnMySQL
            If Not IsNothing(conn) = True Then
                Using conn
                    ' The backquoted column names let the umlaut in DatAusführung work as an
                    ' identifier. The placeholder names use ASCII spellings that must match the
                    ' parameters added below.
                    Dim sql As String = "UPDATE " & Me.TableName & " SET " &
                                            " `DatAusführung`=@DatAusfuehrung, `Begleitzettel_Pfad`=@Begleitzettel_Pfad " &
                                            " WHERE ID = @ID"
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        CmdPars_AddDate(cmd, "DatAusfuehrung", DatAusfuehrung)
                        cmd.Parameters.AddWithValue("@Begleitzettel_Pfad", c_left(Begleitzettel_Pfad, 250))
                        ' AddWithValue passes the Integer key, which the WHERE clause compares
                        ' against the ID column.
                        cmd.Parameters.AddWithValue("@ID", Me.ID)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRes = True
                        Catch ex As Exception
                            ' Closes the connection if the failure happened after Open succeeded,
                            ' then reports the error and returns False.
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try


        Return bRes

    End Function


End Class
