' Maps one record of the table named by TableName to properties and moves it between those
' properties and either a MySQL or an Access (OleDb) database. Each public operation (read,
' insert, update, delete) checks dbAdressen.IsMySQL and hands off to a provider-specific twin.
' That twin gets a connection from dbAdressen, runs one statement and disposes the connection. The
' properties are the shared state: reads fill them from the first matching row and set NoMatch,
' while Insert and Update write all of them back. Errors go to modSonst.msgError and are not
' rethrown, so callers learn the outcome only from the Boolean results and NoMatch.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
''' <summary>
''' Abstract base: it can only be used through a derived class, which inherits the record properties
''' and the database methods as they are, since none of them is Overridable.
''' </summary>
Public MustInherit Class Tab_Kdn_Base

    ''' <summary>
    ''' Passed to modDB.DB_Check_Init by both constructors; the initializer runs before either
    ''' constructor body, so at construction time the value used there is this default.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Every SQL statement of the class is built with this name, so setting it after construction
    ''' redirects all later reads and writes. The read done by New(_Nr) still uses "Kdn", because it
    ''' runs before a caller or a derived constructor can change the name.
    ''' </summary>
    Public Property TableName As String = "Kdn"

    ''' <summary>
    ''' Result flag of the last read: True when no row was found, no connection was available or the
    ''' read failed; False only after ReadData has copied a row. Insert, Update and DeleteByFilter
    ''' never touch it.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Record key. Read and New(_Nr) set it before querying, and both update methods use it as a
    ''' SET value and in the WHERE clause.
    ''' </summary>
    Public Property Nr As Integer = 0
    Public Property Matchcode As String = ""
    Public Property Anrede As String = ""
    Public Property Name1 As String = ""
    Public Property Name2 As String = ""
    Public Property Name3 As String = ""
    Public Property Strasse As String = ""
    Public Property SPLZ As String = ""
    Public Property SOrt As String = ""
    Public Property Ansprechpartner As String = ""
    Public Property Briefanrede As String = ""
    Public Property Tel1 As String = ""
    Public Property Tel2 As String = ""
    Public Property Tel3 As String = ""
    Public Property Tel4 As String = ""
    Public Property Fax As String = ""
    Public Property Bemerkungen As String = ""
    Public Property Hinweis As String = ""
    ''' <summary>
    ''' MwSt and KzMwStAnwenden are read with Col_dbl and Col_bool rather than Col_Str, and written
    ''' back without modAf.c_left.
    ''' </summary>
    Public Property MwSt As Double = 0
    Public Property KzMwStAnwenden As Boolean = False
    Public Property ArtikelTreeID As Integer = 0

    ''' <summary>
    ''' Prepares the database group without reading anything; all properties keep their defaults
    ''' until Read or ReadByFilter is called.
    ''' </summary>
    Public Sub New()
        modDB.DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Prepares the database group and loads the record with number _Nr. The outcome is visible
    ''' only through NoMatch, because a constructor cannot return the Boolean that ReadByFilter
    ''' gives.
    ''' </summary>
    Public Sub New(_Nr As Integer)
        Dim bSub As String = "Sub Tab_Kdn.new "
        Dim sFilter As String
        Try
            modDB.DB_Check_Init(DBGrp)
            ' Nr is set before the query, so it holds _Nr even when no row exists, while the other
            ' properties stay at their defaults.
            Nr = _Nr
            sFilter = "Nr = " & Nr
            Call ReadByFilter(sFilter, "")
        Catch ex As Exception
            ' ReadByFilter reports its own exceptions, so in practice only DB_Check_Init can land
            ' here; setting NoMatch keeps the object marked as not loaded.
            NoMatch = True
            Call modSonst.msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads this object from the row with number _Nr; for example, Read(42) builds the filter
    ''' "Nr = 42". The result is Not NoMatch, so it is False both when no row exists and when the
    ''' read failed.
    ''' </summary>
    Public Function Read(_Nr As Integer) As Boolean
        Dim bSub As String = "Function Tab_Kdn.Read "
        Dim sFilter As String
        Try
            ' Assigned before the read. On a miss, Nr keeps the requested number while the other
            ' properties keep the values of the previously loaded record, so the object can mix
            ' two records; check the result before using them.
            Nr = _Nr
            sFilter = "Nr = " & Nr
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Loads the first row the filter selects into the properties; when several rows match,
    ''' sOrderBy decides which one comes first. sFilter is condition text handed to
    ''' modDB.SQL_getSelectStr, and an empty sOrderBy is passed on as is.
    ''' </summary>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim bSub As String = "Function Tab_Kdn.ReadByFilter " & sFilter
        Try
            ' The provider is chosen on every call from the current value of dbAdressen.IsMySQL,
            ' not once per object.
            If dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Access variant of ReadByFilter. ReadByFilter ignores the Boolean returned here and reads
    ''' NoMatch instead, so NoMatch is the real output.
    ''' </summary>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim bSub As String = "Function Tab_Kdn.ReadByFilterAccess " & sFilter
        Dim cn As OleDbConnection
        Dim sSQL As String
        Try
            ' Treated as not found until ReadData proves otherwise; a missing connection, a
            ' failing Open or ExecuteReader, or an error inside ReadData all leave it True.
            NoMatch = True
            cn = dbAdressen.getConnOleDB
            ' When getConnOleDB returns Nothing, the read is skipped without any message and the
            ' method returns False.
            If Not IsNothing(cn) Then
                ' The Using block disposes the connection when the read ends, also on exceptions,
                ' so the connection cannot be used after this method.
                Using cn
                    ' Built by modDB.SQL_getSelectStr from table, filter and order; the remaining
                    ' arguments are passed as "", 0 and 0.
                    sSQL = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmd = New OleDbCommand(sSQL, cn)
                        Try
                            cn.Open()
                            ' ReadData consumes only the first row; any further rows the filter
                            ' matches are ignored.
                            Dim dr As OleDbDataReader = cmd.ExecuteReader()
                            ReadData(dr)
                            cn.Close()
                        Catch odbc_Exception As Exception
                            Call modSonst.msgError(odbc_Exception, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' MySQL twin of ReadByFilterAccess with the same flow. NoMatch is reset to True, the
    ''' connection comes from getConnMySQL, the text comes from the same modDB.SQL_getSelectStr
    ''' call, and the first row goes to the MySqlDataReader overload of ReadData.
    ''' </summary>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim bSub As String = "Function Tab_Kdn.Read "
        Dim cn As MySqlConnection
        Dim sSQL As String
        Try
            NoMatch = True
            cn = dbAdressen.getConnMySQL
            If Not IsNothing(cn) Then
                Using cn
                    sSQL = modDB.SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using cmd = New MySqlCommand(sSQL, cn)
                        Try
                            cn.Open()
                            Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader()
                            ReadData(dr)
                            cn.Close()
                        Catch odbc_Exception As Exception
                            Call modSonst.msgError(odbc_Exception, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Copies the reader's next row into the properties by column name, converting with Col_int,
    ''' Col_Str, Col_dbl and Col_bool. The reader must be positioned before the wanted row, because
    ''' this method advances it with dr.Read().
    ''' </summary>
    Public Function ReadData(dr As OleDbDataReader) As Boolean
        Dim bSub As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' With no row, only NoMatch changes, so the properties keep whatever values they had.
            If dr.Read() Then
                Nr = Col_int(dr, "Nr")
                Matchcode = Col_Str(dr, "Matchcode", 0)
                Anrede = Col_Str(dr, "Anrede", 0)
                Name1 = Col_Str(dr, "Name1", 0)
                Name2 = Col_Str(dr, "Name2", 0)
                Name3 = Col_Str(dr, "Name3", 0)
                ' Column and property names differ here and for S-PLZ and S-Ort (Strasse, SPLZ,
                ' SOrt); these three mappings must match the column lists of the insert and update
                ' statements.
                Strasse = Col_Str(dr, "Straße", 0)
                SPLZ = Col_Str(dr, "S-PLZ", 0)
                SOrt = Col_Str(dr, "S-Ort", 0)
                Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                Briefanrede = Col_Str(dr, "Briefanrede", 0)
                Tel1 = Col_Str(dr, "Tel1", 0)
                Tel2 = Col_Str(dr, "Tel2", 0)
                Tel3 = Col_Str(dr, "Tel3", 0)
                Tel4 = Col_Str(dr, "Tel4", 0)
                Fax = Col_Str(dr, "Fax", 0)
                Bemerkungen = Col_Str(dr, "Bemerkungen", 0)
                Hinweis = Col_Str(dr, "Hinweis", 0)
                MwSt = Col_dbl(dr, "MwSt")
                KzMwStAnwenden = Col_bool(dr, "KzMwStAnwenden")
                ArtikelTreeID = Col_int(dr, "ArtikelTreeID")
                ' Set last: if any column read throws, NoMatch keeps its earlier value, and the
                ' properties assigned before the failing column are already overwritten.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' MySQL overload with the same column mapping as the OleDb one. A column added to the table
    ''' must go into both overloads, both inserts and both updates.
    ''' </summary>
    Public Function ReadData(dr As MySqlDataReader) As Boolean
        Dim bSub As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read() Then
                Nr = Col_int(dr, "Nr")
                Matchcode = Col_Str(dr, "Matchcode", 0)
                Anrede = Col_Str(dr, "Anrede", 0)
                Name1 = Col_Str(dr, "Name1", 0)
                Name2 = Col_Str(dr, "Name2", 0)
                Name3 = Col_Str(dr, "Name3", 0)
                Strasse = Col_Str(dr, "Straße", 0)
                SPLZ = Col_Str(dr, "S-PLZ", 0)
                SOrt = Col_Str(dr, "S-Ort", 0)
                Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                Briefanrede = Col_Str(dr, "Briefanrede", 0)
                Tel1 = Col_Str(dr, "Tel1", 0)
                Tel2 = Col_Str(dr, "Tel2", 0)
                Tel3 = Col_Str(dr, "Tel3", 0)
                Tel4 = Col_Str(dr, "Tel4", 0)
                Fax = Col_Str(dr, "Fax", 0)
                Bemerkungen = Col_Str(dr, "Bemerkungen", 0)
                Hinweis = Col_Str(dr, "Hinweis", 0)
                MwSt = Col_dbl(dr, "MwSt")
                KzMwStAnwenden = Col_bool(dr, "KzMwStAnwenden")
                ArtikelTreeID = Col_int(dr, "ArtikelTreeID")
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (Not NoMatch)
    End Function

    ''' <summary>
    ''' Writes all properties as a new row, with the current Nr as key. Returns True only when the
    ''' statement ran without an exception; a missing connection or any error gives False.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim bSub As String = "Function Tab_Kdn.Insert "
        Dim bRC As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRC = InsertMySQL()
            Else
                bRC = InsertAccess()
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function


    ''' <summary>
    ''' Access insert. OleDb binds the ? placeholders by position, not by the @ names, so the
    ''' Parameters.Add calls must stay in exactly the order of the column list.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim bSub As String = "Function Tab_Kdn.InsertAccess "
        Dim bRC As Boolean = False
        Dim cn As OleDbConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnOleDB
            If Not IsNothing(cn) Then
                Using cn
                    ' Column names are bracketed because Straße contains ß and S-PLZ and S-Ort
                    ' contain hyphens; the 21 columns match the 21 placeholders.
                    sSQL = "INSERT INTO " & TableName & " ([Nr], [Matchcode], [Anrede], [Name1], [Name2], [Name3], [Straße], [S-PLZ], [S-Ort], [Ansprechpartner], [Briefanrede], [Tel1], [Tel2], [Tel3], [Tel4], [Fax], [Bemerkungen], [Hinweis], [MwSt], [KzMwStAnwenden], [ArtikelTreeID]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using sCmd = New OleDbCommand(sSQL, cn)
                        sCmd.Parameters.Add("@Nr", OleDbType.Integer).Value = Nr
                        ' Short text values pass through modAf.c_left with a per-column length: 30
                        ' for Matchcode, 10 for S-PLZ, 80 for Briefanrede, 50 for the phone and
                        ' fax fields and 40 for the rest. The MySQL methods and both updates use
                        ' the same numbers.
                        sCmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = modAf.c_left(Matchcode, 30)
                        sCmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = modAf.c_left(Anrede, 40)
                        sCmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = modAf.c_left(Name1, 40)
                        sCmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = modAf.c_left(Name2, 40)
                        sCmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = modAf.c_left(Name3, 40)
                        sCmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = modAf.c_left(Strasse, 40)
                        sCmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = modAf.c_left(SPLZ, 10)
                        sCmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = modAf.c_left(SOrt, 40)
                        sCmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = modAf.c_left(Ansprechpartner, 40)
                        sCmd.Parameters.Add("@Briefanrede", OleDbType.VarChar).Value = modAf.c_left(Briefanrede, 80)
                        sCmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = modAf.c_left(Tel1, 50)
                        sCmd.Parameters.Add("@Tel2", OleDbType.VarChar).Value = modAf.c_left(Tel2, 50)
                        sCmd.Parameters.Add("@Tel3", OleDbType.VarChar).Value = modAf.c_left(Tel3, 50)
                        sCmd.Parameters.Add("@Tel4", OleDbType.VarChar).Value = modAf.c_left(Tel4, 50)
                        sCmd.Parameters.Add("@Fax", OleDbType.VarChar).Value = modAf.c_left(Fax, 50)
                        ' Bemerkungen and Hinweis are sent whole as LongVarChar, without
                        ' modAf.c_left.
                        sCmd.Parameters.Add("@Bemerkungen", OleDbType.LongVarChar).Value = Bemerkungen
                        sCmd.Parameters.Add("@Hinweis", OleDbType.LongVarChar).Value = Hinweis
                        sCmd.Parameters.Add("@MwSt", OleDbType.Double).Value = MwSt
                        sCmd.Parameters.Add("@KzMwStAnwenden", OleDbType.Boolean).Value = KzMwStAnwenden
                        sCmd.Parameters.Add("@ArtikelTreeID", OleDbType.Integer).Value = ArtikelTreeID
                        Try
                            cn.Open()
                            ' ExecuteScalar only runs the statement; its return value is
                            ' discarded, so nothing here shows how many rows were written.
                            sCmd.ExecuteScalar()
                            cn.Close()
                            ' Reached only after Open, execution and Close all succeeded.
                            bRC = True
                        Catch ex As Exception
                            ' If the failure came after Open, the connection is closed before the
                            ' error is reported; the Using block disposes it either way.
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function


    ''' <summary>
    ''' MySQL insert. MySqlCommand binds parameters by name, so here the @ names in the SQL must
    ''' match the names given to AddWithValue, while their order does not matter.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim bSub As String = "Function Tab_Kdn.InsertMySQL "
        Dim bRC As Boolean = False
        Dim cn As MySqlConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnMySQL
            If Not IsNothing(cn) Then
                Using cn
                    ' Backticks quote the column names; @Strasse, @SPLZ and @SOrt bind to the
                    ' columns Straße, S-PLZ and S-Ort.
                    sSQL = "INSERT INTO " & TableName & " (`Nr`, `Matchcode`, `Anrede`, `Name1`, `Name2`, `Name3`, `Straße`, `S-PLZ`, `S-Ort`, `Ansprechpartner`, `Briefanrede`, `Tel1`, `Tel2`, `Tel3`, `Tel4`, `Fax`, `Bemerkungen`, `Hinweis`, `MwSt`, `KzMwStAnwenden`, `ArtikelTreeID`) VALUES (@Nr, @Matchcode, @Anrede, @Name1, @Name2, @Name3, @Strasse, @SPLZ, @SOrt, @Ansprechpartner, @Briefanrede, @Tel1, @Tel2, @Tel3, @Tel4, @Fax, @Bemerkungen, @Hinweis, @MwSt, @KzMwStAnwenden, @ArtikelTreeID)"
                    Using sCmd = New MySqlCommand(sSQL, cn)
                        ' AddWithValue derives each parameter type from the .NET value (Integer,
                        ' String, Double, Boolean) instead of naming it as the OleDb version does.
                        sCmd.Parameters.AddWithValue("@Nr", Nr)
                        sCmd.Parameters.AddWithValue("@Matchcode", modAf.c_left(Matchcode, 30))
                        sCmd.Parameters.AddWithValue("@Anrede", modAf.c_left(Anrede, 40))
                        sCmd.Parameters.AddWithValue("@Name1", modAf.c_left(Name1, 40))
                        sCmd.Parameters.AddWithValue("@Name2", modAf.c_left(Name2, 40))
                        sCmd.Parameters.AddWithValue("@Name3", modAf.c_left(Name3, 40))
                        sCmd.Parameters.AddWithValue("@Strasse", modAf.c_left(Strasse, 40))
                        sCmd.Parameters.AddWithValue("@SPLZ", modAf.c_left(SPLZ, 10))
                        sCmd.Parameters.AddWithValue("@SOrt", modAf.c_left(SOrt, 40))
                        sCmd.Parameters.AddWithValue("@Ansprechpartner", modAf.c_left(Ansprechpartner, 40))
                        sCmd.Parameters.AddWithValue("@Briefanrede", modAf.c_left(Briefanrede, 80))
                        sCmd.Parameters.AddWithValue("@Tel1", modAf.c_left(Tel1, 50))
                        sCmd.Parameters.AddWithValue("@Tel2", modAf.c_left(Tel2, 50))
                        sCmd.Parameters.AddWithValue("@Tel3", modAf.c_left(Tel3, 50))
                        sCmd.Parameters.AddWithValue("@Tel4", modAf.c_left(Tel4, 50))
                        sCmd.Parameters.AddWithValue("@Fax", modAf.c_left(Fax, 50))
                        sCmd.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                        sCmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        sCmd.Parameters.AddWithValue("@MwSt", MwSt)
                        sCmd.Parameters.AddWithValue("@KzMwStAnwenden", KzMwStAnwenden)
                        sCmd.Parameters.AddWithValue("@ArtikelTreeID", ArtikelTreeID)
                        Try
                            cn.Open()
                            sCmd.ExecuteScalar()
                            cn.Close()
                            bRC = True
                        Catch ex As Exception
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function


    ''' <summary>
    ''' Writes all properties to the row whose Nr equals the current Nr. As with Insert, True means
    ''' no exception occurred, so an update that matches no row also returns True.
    ''' </summary>
    Public Function Update() As Boolean
        Dim bSub As String = "Function Tab_Kdn.Update "
        Dim bRC As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRC = UpdateMySQL()
            Else
                bRC = UpdateAccess()
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function


    ''' <summary>
    ''' Access update with positional ? placeholders; the 21 Parameters.Add calls below must follow
    ''' the order of the SET list.
    ''' </summary>
    Function UpdateAccess() As Boolean
        Dim bSub As String = "Function Tab_Kdn.Update "
        Dim bRC As Boolean = False
        Dim cn As OleDbConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnOleDB
            If Not IsNothing(cn) Then
                Using cn
                    ' Nr appears twice: as the first SET value and, concatenated as a number, in
                    ' the WHERE clause. Both use the current property, so the record number itself
                    ' cannot be changed this way. Setting Nr to 7 and calling Update writes to the
                    ' row with Nr 7, not to the one originally loaded.
                    sSQL = "UPDATE " & TableName & " SET " &
                        " [Nr] = ?," &
                        " [Matchcode] = ?," &
                        " [Anrede] = ?," &
                        " [Name1] = ?," &
                        " [Name2] = ?," &
                        " [Name3] = ?," &
                        " [Straße] = ?," &
                        " [S-PLZ] = ?," &
                        " [S-Ort] = ?," &
                        " [Ansprechpartner] = ?," &
                        " [Briefanrede] = ?," &
                        " [Tel1] = ?," &
                        " [Tel2] = ?," &
                        " [Tel3] = ?," &
                        " [Tel4] = ?," &
                        " [Fax] = ?," &
                        " [Bemerkungen] = ?," &
                        " [Hinweis] = ?," &
                        " [MwSt] = ?," &
                        " [KzMwStAnwenden] = ?," &
                        " [ArtikelTreeID] = ?  " &
                        "WHERE Nr = " & Nr
                    Using sCmd = New OleDbCommand(sSQL, cn)
                        ' First positional parameter, matching [Nr] = ?; the WHERE value is part
                        ' of the SQL text and needs no parameter.
                        sCmd.Parameters.Add("@Nr", OleDbType.Integer).Value = Nr
                        sCmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = modAf.c_left(Matchcode, 30)
                        sCmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = modAf.c_left(Anrede, 40)
                        sCmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = modAf.c_left(Name1, 40)
                        sCmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = modAf.c_left(Name2, 40)
                        sCmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = modAf.c_left(Name3, 40)
                        sCmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = modAf.c_left(Strasse, 40)
                        sCmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = modAf.c_left(SPLZ, 10)
                        sCmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = modAf.c_left(SOrt, 40)
                        sCmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = modAf.c_left(Ansprechpartner, 40)
                        sCmd.Parameters.Add("@Briefanrede", OleDbType.VarChar).Value = modAf.c_left(Briefanrede, 80)
                        sCmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = modAf.c_left(Tel1, 50)
                        sCmd.Parameters.Add("@Tel2", OleDbType.VarChar).Value = modAf.c_left(Tel2, 50)
                        sCmd.Parameters.Add("@Tel3", OleDbType.VarChar).Value = modAf.c_left(Tel3, 50)
                        sCmd.Parameters.Add("@Tel4", OleDbType.VarChar).Value = modAf.c_left(Tel4, 50)
                        sCmd.Parameters.Add("@Fax", OleDbType.VarChar).Value = modAf.c_left(Fax, 50)
                        sCmd.Parameters.Add("@Bemerkungen", OleDbType.LongVarChar).Value = Bemerkungen
                        sCmd.Parameters.Add("@Hinweis", OleDbType.LongVarChar).Value = Hinweis
                        sCmd.Parameters.Add("@MwSt", OleDbType.Double).Value = MwSt
                        sCmd.Parameters.Add("@KzMwStAnwenden", OleDbType.Boolean).Value = KzMwStAnwenden
                        sCmd.Parameters.Add("@ArtikelTreeID", OleDbType.Integer).Value = ArtikelTreeID

                        Try
                            cn.Open()
                            ' A statement that matches no rows raises no exception, so bRC becomes
                            ' True even if no row has this Nr.
                            sCmd.ExecuteScalar()
                            cn.Close()
                            bRC = True
                        Catch ex As Exception
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function


    ''' <summary>
    ''' MySQL update with named @ parameters; its SET list and WHERE clause follow the same rules as
    ''' UpdateAccess.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim bSub As String = "Function Tab_Kdn.Update "
        Dim bRC As Boolean = False
        Dim cn As MySqlConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnMySQL
            If Not IsNothing(cn) Then
                Using cn
                    ' Each concatenated piece begins with a space, and the last one ends with
                    ' spaces before WHERE, so the keywords stay separated in the joined text.
                    sSQL = "UPDATE " & TableName & " SET " &
                        " `Nr`=@Nr," &
                        " `Matchcode`=@Matchcode," &
                        " `Anrede`=@Anrede," &
                        " `Name1`=@Name1," &
                        " `Name2`=@Name2," &
                        " `Name3`=@Name3," &
                        " `Straße`=@Strasse," &
                        " `S-PLZ`=@SPLZ," &
                        " `S-Ort`=@SOrt," &
                        " `Ansprechpartner`=@Ansprechpartner," &
                        " `Briefanrede`=@Briefanrede," &
                        " `Tel1`=@Tel1," &
                        " `Tel2`=@Tel2," &
                        " `Tel3`=@Tel3," &
                        " `Tel4`=@Tel4," &
                        " `Fax`=@Fax," &
                        " `Bemerkungen`=@Bemerkungen," &
                        " `Hinweis`=@Hinweis," &
                        " `MwSt`=@MwSt," &
                        " `KzMwStAnwenden`=@KzMwStAnwenden," &
                        " `ArtikelTreeID`=@ArtikelTreeID  " &
                        "WHERE Nr = " & Nr
                    Using sCmd = New MySqlCommand(sSQL, cn)
                        sCmd.Parameters.AddWithValue("@Nr", Nr)
                        sCmd.Parameters.AddWithValue("@Matchcode", modAf.c_left(Matchcode, 30))
                        sCmd.Parameters.AddWithValue("@Anrede", modAf.c_left(Anrede, 40))
                        sCmd.Parameters.AddWithValue("@Name1", modAf.c_left(Name1, 40))
                        sCmd.Parameters.AddWithValue("@Name2", modAf.c_left(Name2, 40))
                        sCmd.Parameters.AddWithValue("@Name3", modAf.c_left(Name3, 40))
                        sCmd.Parameters.AddWithValue("@Strasse", modAf.c_left(Strasse, 40))
                        sCmd.Parameters.AddWithValue("@SPLZ", modAf.c_left(SPLZ, 10))
                        sCmd.Parameters.AddWithValue("@SOrt", modAf.c_left(SOrt, 40))
                        sCmd.Parameters.AddWithValue("@Ansprechpartner", modAf.c_left(Ansprechpartner, 40))
                        sCmd.Parameters.AddWithValue("@Briefanrede", modAf.c_left(Briefanrede, 80))
                        sCmd.Parameters.AddWithValue("@Tel1", modAf.c_left(Tel1, 50))
                        sCmd.Parameters.AddWithValue("@Tel2", modAf.c_left(Tel2, 50))
                        sCmd.Parameters.AddWithValue("@Tel3", modAf.c_left(Tel3, 50))
                        sCmd.Parameters.AddWithValue("@Tel4", modAf.c_left(Tel4, 50))
                        sCmd.Parameters.AddWithValue("@Fax", modAf.c_left(Fax, 50))
                        sCmd.Parameters.AddWithValue("@Bemerkungen", Bemerkungen)
                        sCmd.Parameters.AddWithValue("@Hinweis", Hinweis)
                        sCmd.Parameters.AddWithValue("@MwSt", MwSt)
                        sCmd.Parameters.AddWithValue("@KzMwStAnwenden", KzMwStAnwenden)
                        sCmd.Parameters.AddWithValue("@ArtikelTreeID", ArtikelTreeID)
                        Try
                            cn.Open()
                            sCmd.ExecuteScalar()
                            cn.Close()
                            bRC = True
                        Catch ex As Exception
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function

    ''' <summary>
    ''' Deletes every row that sFilter selects, through modDB.SQL_GetDelStr, in the active provider.
    ''' True means the statement ran without an exception and says nothing about how many rows were
    ''' removed, including none. Properties and NoMatch are left unchanged, so the object still
    ''' holds the deleted record's values.
    ''' </summary>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim bSub As String = "Function Tab_Kdn.DeleteByFilter "
        Dim bRC As Boolean = False
        Try
            If dbAdressen.IsMySQL Then
                bRC = DeleteByFilterMySQL(sFilter)
            Else
                bRC = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    ''' <summary>
    ''' Access delete. The SQL comes entirely from modDB.SQL_GetDelStr, so no parameters are added
    ''' and TableName and sFilter are the only inputs.
    ''' </summary>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim bSub As String = "Function Tab_Kdn.DeleteByFilterMySQL "
        Dim bRC As Boolean = False
        Dim cn As OleDbConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnOleDB
            If Not IsNothing(cn) Then
                Using cn
                    sSQL = modDB.SQL_GetDelStr(TableName, sFilter)
                    Using sCmd = New OleDbCommand(sSQL, cn)
                        Try
                            cn.Open()
                            ' Run for its effect only; the scalar result is discarded.
                            sCmd.ExecuteScalar()
                            cn.Close()
                            bRC = True
                        Catch ex As Exception
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function

    ''' <summary>
    ''' MySQL delete, the same in flow as the Access one except for the connection and command
    ''' types.
    ''' </summary>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim bSub As String = "Function Tab_Kdn.DeleteByFilterAccess "
        Dim bRC As Boolean = False
        Dim cn As MySqlConnection
        Dim sSQL As String
        Try
            cn = dbAdressen.getConnMySQL
            If Not IsNothing(cn) Then
                Using cn
                    sSQL = modDB.SQL_GetDelStr(TableName, sFilter)
                    Using sCmd = New MySqlCommand(sSQL, cn)
                        Try
                            cn.Open()
                            sCmd.ExecuteScalar()
                            cn.Close()
                            bRC = True
                        Catch ex As Exception
                            If Not cn.State = ConnectionState.Closed Then cn.Close()
                            Call modSonst.msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            Call modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function

End Class
