' Loads, inserts and updates single rows of the LfZahlAuftragSepaPos table in the BESTELL database
' group, with one property per column. Each public operation checks dbBestell.IsMySQL and hands
' off to a MySQL or an OleDb (Access) twin that runs the same SQL in that provider's syntax. Reads
' copy the first matching row into the properties and record the outcome in NoMatch. Insert writes
' every column except PosID, while Update writes back only Success and StatusInfo for the row
' whose PosID is held. Errors are passed to msgError and come back as a False result instead of
' being thrown.
Option Compare Text

Public Class Tab_LfZahlAuftragSepaPos
    Public Property DBGrp As String = "BESTELL"
    Public Property TableName As String = "LfZahlAuftragSepaPos"

    ''' <summary>
    ''' Set True at the start of every read and False only once a row has been copied in, so Read
    ''' and ReadByFilter both return Not NoMatch.
    ''' </summary>
    Public Property NoMatch() As Boolean = False
    ''' <summary>
    ''' Key used by Update's WHERE clause. Insert never writes it and never refreshes it, so after
    ''' an insert this still holds whatever it held before.
    ''' </summary>
    Public Property PosID As Integer = 0
    Public Property ParentID As Integer = 0
    Public Property PosNr As Integer = 0
    Public Property PmtId As String = ""
    Public Property PmtAmt As Double = 0
    Public Property Name As String = ""
    Public Property PmtIBAN As String = ""
    Public Property PmtBIC As String = ""
    Public Property MndtId As String = ""
    ''' <summary>
    ''' No default is given, so until a read assigns it this holds Date's default value, and that
    ''' value is what Insert passes to CmdPars_AddDate.
    ''' </summary>
    Public Property MndtDt As Date
    Public Property Success As Integer = 0
    Public Property Betrag_EUR As Double = 0
    Public Property VZ As String = ""
    ''' <summary>
    ''' Stored in the column named Währung. The property name spells the umlaut out.
    ''' </summary>
    Public Property Waehrung As String = ""
    Public Property StatusInfo As String = ""

    ''' <summary>
    ''' Empty record for filling in and inserting. DB_Check_Init is called with the BESTELL group
    ''' before any query runs.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(Me.DBGrp)
    End Sub

    ''' <summary>
    ''' Loads the row with this PosID straight away. Read catches its own errors, so the Catch here
    ''' mainly sees failures from DB_Check_Init, and it marks the object as unmatched.
    ''' </summary>
    Public Sub New(ByVal _PosID As Integer)
        Dim mOrt As String = "Sub Tab_LfZahlAuftragSepaPos.new " & _PosID
        Try
            DB_Check_Init(Me.DBGrp)
            PosID = _PosID
            Call Read(PosID)
        Catch ex As Exception
            NoMatch = True
            Call msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Example: _PosID 42 gives the filter "PosID = 42". PosID is assigned before the query, so it
    ''' keeps the requested value even when no row exists. If nothing matches, the other properties
    ''' keep their earlier values.
    ''' </summary>
    Public Function Read(ByVal _PosID As Integer) As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Read " & _PosID
        Try
            PosID = _PosID
            Dim sFilter = "PosID = " & PosID & ""
            Call ReadByFilter(sFilter)
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Not NoMatch()
    End Function

    ''' <summary>
    ''' sFilter is raw SQL that is appended after WHERE, so callers must write it in the syntax of
    ''' the active backend. An empty string adds no WHERE clause, and the first row of the whole
    ''' table is loaded.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String) As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.ReadByFilter " & sFilter
        Try
            If dbBestell.IsMySQL Then
                Call ReadByFilterMySQL(sFilter)
            Else
                Call ReadByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Not NoMatch()
    End Function

    ''' <summary>
    ''' NoMatch is set first so that a missing connection, a failed open or an empty result all
    ''' return False.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String) As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.ReadByFilterAccess " & sFilter
        Try
            Me.NoMatch = True
            Using ConDb As OleDb.OleDbConnection = dbBestell.getConnOleDB()
                If IsNothing(ConDb) Then
                Else
                    Dim sql As String = "SELECT * FROM " & Me.TableName
                    ' Len returns the length, and any non-zero length counts as True. Every
                    ' asterisk becomes %, so a filter such as "Name LIKE 'Mül*'" is sent as "Name
                    ' LIKE 'Mül%'". Asterisks inside literal values are replaced as well.
                    If Len(sFilter) Then
                        sFilter = Replace(sFilter, "*", "%")
                        sql = sql & " WHERE " & sFilter
                    End If
                    Using CmdDb = New OleDb.OleDbCommand(sql, ConDb)
                        Try
                            ConDb.Open()
                            Dim RsDb As OleDb.OleDbDataReader
                            RsDb = CmdDb.ExecuteReader()
                            ' Only the first row is copied, then Exit While stops the loop. The
                            ' query has no ORDER BY, so when several rows match, the database
                            ' decides which one is taken.
                            While RsDb.Read
                                PosID = Col_int(RsDb, "PosID")
                                ParentID = Col_int(RsDb, "ParentID")
                                PosNr = Col_int(RsDb, "PosNr")
                                PmtId = Col_Str(RsDb, "PmtId", 0)
                                PmtAmt = Col_dbl(RsDb, "PmtAmt")
                                Name = Col_Str(RsDb, "Name", 0)
                                PmtIBAN = Col_Str(RsDb, "PmtIBAN", 0)
                                PmtBIC = Col_Str(RsDb, "PmtBIC", 0)
                                MndtId = Col_Str(RsDb, "MndtId", 0)
                                MndtDt = Col_date(RsDb, "MndtDt")
                                Success = Col_int(RsDb, "Success")
                                Betrag_EUR = Col_dbl(RsDb, "Betrag_EUR")
                                VZ = Col_Str(RsDb, "VZ", 0)
                                ' The column name keeps its umlaut and must match the table
                                ' exactly.
                                Waehrung = Col_Str(RsDb, "Währung", 0)
                                StatusInfo = Col_Str(RsDb, "StatusInfo", 0)
                                ' Cleared only after every column has been assigned. If a column
                                ' read throws part way through, the row counts as not found, but
                                ' the fields assigned up to that point are already overwritten.
                                NoMatch = False
                                Exit While
                            End While
                            ConDb.Close()
                        Catch ex As Exception
                            Call msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Same flow as ReadByFilterAccess: preset NoMatch, replace * with % in the filter, copy the
    ''' first row, then clear NoMatch.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Read " & _PosID
        Try
            Me.NoMatch = True
            Using ConDb As MySql.Data.MySqlClient.MySqlConnection = dbBestell.getConnMySQL()
                If IsNothing(ConDb) Then
                Else
                    Dim sql As String = "SELECT * FROM " & Me.TableName
                    If Len(sFilter) Then
                        sFilter = Replace(sFilter, "*", "%")
                        sql = sql & " WHERE " & sFilter
                    End If
                    Using CmdDb = New MySql.Data.MySqlClient.MySqlCommand(sql, ConDb)
                        Try
                            ConDb.Open()
                            Dim RsDb As MySql.Data.MySqlClient.MySqlDataReader
                            RsDb = CmdDb.ExecuteReader()
                            While RsDb.Read
                                PosID = Col_int(RsDb, "PosID")
                                ParentID = Col_int(RsDb, "ParentID")
                                PosNr = Col_int(RsDb, "PosNr")
                                PmtId = Col_Str(RsDb, "PmtId", 0)
                                PmtAmt = Col_dbl(RsDb, "PmtAmt")
                                Name = Col_Str(RsDb, "Name", 0)
                                PmtIBAN = Col_Str(RsDb, "PmtIBAN", 0)
                                PmtBIC = Col_Str(RsDb, "PmtBIC", 0)
                                MndtId = Col_Str(RsDb, "MndtId", 0)
                                MndtDt = Col_date(RsDb, "MndtDt")
                                Success = Col_int(RsDb, "Success")
                                Betrag_EUR = Col_dbl(RsDb, "Betrag_EUR")
                                VZ = Col_Str(RsDb, "VZ", 0)
                                Waehrung = Col_Str(RsDb, "Währung", 0)
                                StatusInfo = Col_Str(RsDb, "StatusInfo", 0)
                                NoMatch = False
                                Exit While
                            End While
                            ConDb.Close()
                        Catch ex As Exception
                            Call msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Returns True only when the chosen backend ran the INSERT without an exception.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Insert "
        Dim Erg As Boolean = False
        Try
            If dbBestell.IsMySQL Then
                Erg = InsertMySQL()
            Else
                Erg = InsertAccess()
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Builds a 14-column INSERT that leaves out PosID. OleDb binds each ? by position, so the
    ''' order of the Parameters.Add calls below must match the column list exactly. The @ names are
    ''' for reading only.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.InsertAccess "
        Dim Erg As Boolean = False
        Dim sql As String = ""
        Try
            Dim ConDb As OleDb.OleDbConnection = dbBestell.getConnOleDB()
            ' A missing connection returns False before anything is built.
            If IsNothing(ConDb) Then Return Erg
            Using ConDb
                sql = "INSERT INTO " & Me.TableName & " ([ParentID], [PosNr], [PmtId], [PmtAmt], [Name], [PmtIBAN], [PmtBIC], [MndtId], [MndtDt], [Success], [Betrag_EUR], [VZ], [Währung], [StatusInfo])"
                sql = sql & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                Using CmdDb As New OleDb.OleDbCommand(sql, ConDb)
                    CmdDb.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                    CmdDb.Parameters.Add("@PosNr", OleDb.OleDbType.Integer).Value = PosNr
                    ' Each text value goes through c_left with a per-column length. The same
                    ' lengths are used in InsertMySQL and the Update methods, and they must stay
                    ' in step.
                    CmdDb.Parameters.Add("@PmtId", OleDb.OleDbType.VarChar).Value = c_left(PmtId, 35)
                    CmdDb.Parameters.Add("@PmtAmt", OleDb.OleDbType.Double).Value = PmtAmt
                    CmdDb.Parameters.Add("@Name", OleDb.OleDbType.VarChar).Value = c_left(Name, 70)
                    CmdDb.Parameters.Add("@PmtIBAN", OleDb.OleDbType.VarChar).Value = c_left(PmtIBAN, 34)
                    CmdDb.Parameters.Add("@PmtBIC", OleDb.OleDbType.VarChar).Value = c_left(PmtBIC, 15)
                    CmdDb.Parameters.Add("@MndtId", OleDb.OleDbType.VarChar).Value = c_left(MndtId, 35)
                    ' Supplies the ninth placeholder, MndtDt. It has to stay between MndtId and
                    ' Success to keep the positional binding correct.
                    CmdPars_AddDate(CmdDb, "MndtDt", MndtDt)
                    CmdDb.Parameters.Add("@Success", OleDb.OleDbType.Integer).Value = Success
                    CmdDb.Parameters.Add("@Betrag_EUR", OleDb.OleDbType.Double).Value = Betrag_EUR
                    CmdDb.Parameters.Add("@VZ", OleDb.OleDbType.VarChar).Value = c_left(VZ, 140)
                    CmdDb.Parameters.Add("@Waehrung", OleDb.OleDbType.VarChar).Value = c_left(Waehrung, 3)
                    CmdDb.Parameters.Add("@StatusInfo", OleDb.OleDbType.VarChar).Value = c_left(StatusInfo, 120)
                    Try
                        ConDb.Open()
                        ' The INSERT returns no result set, so the return value of ExecuteScalar
                        ' is discarded. Success is judged only by the absence of an exception.
                        CmdDb.ExecuteScalar()
                        ConDb.Close()
                        Erg = True
                    Catch ex As Exception
                        ' Closes the connection before reporting, since the error may have
                        ' happened after Open. The Using block then disposes it.
                        If ConDb.State <> ConnectionState.Closed Then
                            ConDb.Close()
                        End If
                        Call msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

    Private Function InsertMySQL() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.InsertMySQL "
        Dim Erg As Boolean = False
        Dim sql As String = ""
        Try
            Dim ConDb As MySql.Data.MySqlClient.MySqlConnection = dbBestell.getConnMySQL()
            If IsNothing(ConDb) Then Return Erg
            Using ConDb
                ' Backticks quote the column names, which is needed for the umlaut in Währung.
                sql = "INSERT INTO " & Me.TableName & " (`ParentID`, `PosNr`, `PmtId`, `PmtAmt`, `Name`, `PmtIBAN`, `PmtBIC`, `MndtId`, `MndtDt`, `Success`, `Betrag_EUR`, `VZ`, `Währung`, `StatusInfo`)"
                ' The @Waehrung placeholder fills the Währung column. Placeholder names do not
                ' have to match the column names.
                sql = sql & " VALUES (@ParentID, @PosNr, @PmtId, @PmtAmt, @Name, @PmtIBAN, @PmtBIC, @MndtId, @MndtDt, @Success, @Betrag_EUR, @VZ, @Waehrung, @StatusInfo)"
                Using CmdDb As New MySql.Data.MySqlClient.MySqlCommand(sql, ConDb)
                    CmdDb.Parameters.AddWithValue("@ParentID", ParentID)
                    CmdDb.Parameters.AddWithValue("@PosNr", PosNr)
                    CmdDb.Parameters.AddWithValue("@PmtId", c_left(PmtId, 35))
                    CmdDb.Parameters.AddWithValue("@PmtAmt", PmtAmt)
                    CmdDb.Parameters.AddWithValue("@Name", c_left(Name, 70))
                    CmdDb.Parameters.AddWithValue("@PmtIBAN", c_left(PmtIBAN, 34))
                    CmdDb.Parameters.AddWithValue("@PmtBIC", c_left(PmtBIC, 15))
                    CmdDb.Parameters.AddWithValue("@MndtId", c_left(MndtId, 35))
                    CmdPars_AddDate(CmdDb, "MndtDt", MndtDt)
                    CmdDb.Parameters.AddWithValue("@Success", Success)
                    CmdDb.Parameters.AddWithValue("@Betrag_EUR", Betrag_EUR)
                    CmdDb.Parameters.AddWithValue("@VZ", c_left(VZ, 140))
                    CmdDb.Parameters.AddWithValue("@Waehrung", c_left(Waehrung, 3))
                    CmdDb.Parameters.AddWithValue("@StatusInfo", c_left(StatusInfo, 120))
                    Try
                        ConDb.Open()
                        CmdDb.ExecuteScalar()
                        ConDb.Close()
                        Erg = True
                    Catch ex As Exception
                        If ConDb.State <> ConnectionState.Closed Then
                            ConDb.Close()
                        End If
                        Call msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Dispatches like Insert. Only Success and StatusInfo reach the database, so changes to any
    ''' other property are not saved here.
    ''' </summary>
    Public Function Update() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Update "
        Dim Erg As Boolean = False
        Try
            If dbBestell.IsMySQL Then
                Erg = UpdateMySQL()
            Else
                Erg = UpdateAccess()
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Public, unlike the other backend methods, so a direct call skips the IsMySQL check and
    ''' always uses the OleDb connection.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Update "
        Dim Erg As Boolean = False
        Dim sql As String = ""
        Try
            Dim ConDb As OleDb.OleDbConnection = dbBestell.getConnOleDB()
            If IsNothing(ConDb) Then Return Erg
            Using ConDb
                sql = "UPDATE " & Me.TableName & " SET "
                sql = sql & " [Success] = ?, [StatusInfo] = ? "
                ' Rows are matched only by PosID, so the object needs a PosID from Read or from
                ' the constructor. The number of affected rows is not checked, so a PosID with no
                ' row still returns True.
                sql = sql & " WHERE [PosID] = ?"
                Using CmdDb As New OleDb.OleDbCommand(sql, ConDb)
                    ' Added in the same order as the ? placeholders: Success, then StatusInfo,
                    ' then PosID.
                    CmdDb.Parameters.Add("@Success", OleDb.OleDbType.Integer).Value = Success
                    CmdDb.Parameters.Add("@StatusInfo", OleDb.OleDbType.VarChar).Value = c_left(StatusInfo, 120)
                    CmdDb.Parameters.Add("@PosID", OleDb.OleDbType.Integer).Value = PosID
                    Try
                        ConDb.Open()
                        CmdDb.ExecuteScalar()
                        ConDb.Close()
                        Erg = True
                    Catch ex As Exception
                        If ConDb.State <> ConnectionState.Closed Then
                            ConDb.Close()
                        End If
                        Call msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

    ''' <summary>
    ''' Same statement as UpdateAccess using named MySQL parameters. It also returns True whenever
    ''' no exception occurs, even if no row had that PosID.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim mOrt As String = "Function Tab_LfZahlAuftragSepaPos.Update "
        Dim Erg As Boolean = False
        Dim sql As String = ""
        Try
            Dim ConDb As MySql.Data.MySqlClient.MySqlConnection = dbBestell.getConnMySQL()
            If IsNothing(ConDb) Then Return Erg
            Using ConDb
                sql = "UPDATE " & Me.TableName & " SET "
                sql = sql & " `Success`=@Success, `StatusInfo`=@StatusInfo "
                sql = sql & " WHERE PosID = @PosID"
                Using CmdDb As New MySql.Data.MySqlClient.MySqlCommand(sql, ConDb)
                    CmdDb.Parameters.AddWithValue("@Success", Success)
                    ' StatusInfo uses the same 120 length as on insert, so reads and writes see
                    ' values of the same size.
                    CmdDb.Parameters.AddWithValue("@StatusInfo", c_left(StatusInfo, 120))
                    CmdDb.Parameters.AddWithValue("@PosID", PosID)
                    Try
                        ConDb.Open()
                        CmdDb.ExecuteScalar()
                        ConDb.Close()
                        Erg = True
                    Catch ex As Exception
                        If ConDb.State <> ConnectionState.Closed Then
                            ConDb.Close()
                        End If
                        Call msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
        Return Erg
    End Function

End Class
