' Maps one row of the Projekt table onto public properties and reads, inserts, updates and deletes
' that row through either a MySQL or an OleDb connection. Each public operation checks
' dbProjekt.IsMySQL and hands off to a private method for that dialect. That method gets a
' connection from dbProjekt, runs one command and closes the connection again. Reads go from
' ReadByFilter to one of the two ReadData overloads, which copy the first returned row into the
' properties; the NoMatch flag carries the outcome between these steps, and the read methods
' return its negation. Insert and Update write the properties back, passing text through c_left
' with a length chosen per column. Errors are reported through msgError and never rethrown, so
' callers learn of failure only from the Boolean results and NoMatch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Declared MustInherit, so it is used only through a derived class. TableName and DBGrp are
''' settable properties, so a derived class or a caller can point every statement built here at
''' another table name.
''' </summary>
Public MustInherit Class Tab_Projekt_Base
  ''' <summary>
  ''' Passed to DB_Check_Init by both constructors before any database work.
  ''' </summary>
  Public Property DBGrp As String = "Projekt"
  Public Property TableName As String = "Projekt"
  ''' <summary>
  ''' Outcome flag of the last read. ReadByFilterAccess and ReadByFilterMySQL set it True before
  ''' querying, and a ReadData overload sets it False only when a row was found. Read and
  ''' ReadByFilter return its negation, so a connection that is Nothing or a failed query also reads
  ''' as no match.
  ''' </summary>
  Public Property NoMatch As Boolean = False
  ''' <summary>
  ''' Key used by Read and by the WHERE clause of both Update variants. Insert neither writes it nor
  ''' reads it back, so after Insert it keeps its earlier value.
  ''' </summary>
  Public Property ProjektID As Integer = 0
  Public Property Bez As String = ""
  Public Property Suchwort As String = ""
  Public Property Beschreibung As String = ""
  ''' <summary>
  ''' Has no initializer, so until a read or an assignment it holds Date's default value, which
  ''' Insert and Update then pass to CmdPars_AddDate.
  ''' </summary>
  Public Property Datum As Date
  Public Property KundenNr As Integer = 0
  Public Property Matchcode As String = ""
  Public Property Name1 As String = ""
  Public Property Name2 As String = ""
  Public Property Name3 As String = ""
  ''' <summary>
  ''' Some columns contain ß or a hyphen (Straße, S-PLZ, S-Ort), so their properties use ASCII
  ''' spellings. The SQL in this class quotes the real column names and maps them onto these
  ''' properties.
  ''' </summary>
  Public Property Strasse As String = ""
  Public Property SPLZ As String = ""
  Public Property SOrt As String = ""
  Public Property Ansprechpartner As String = ""
  Public Property ObjID As Integer = 0
  Public Property Objekt As String = ""
  Public Property ObjMatchcode As String = ""
  Public Property ObjName1 As String = ""
  Public Property ObjName2 As String = ""
  Public Property ObjName3 As String = ""
  Public Property ObjStrasse As String = ""
  Public Property ObjSPLZ As String = ""
  Public Property ObjSOrt As String = ""
  Public Property ObjAnsprechpartner As String = ""
  Public Property Sachbearbeiter As String = ""
  Public Property MontageStelle As String = ""
  Public Property Status As String = ""
  Public Property Tel1 As String = ""
  Public Property ObjTel1 As String = ""
  Public Property Anrede As String = ""
  Public Property ObjAnrede As String = ""

  ''' <summary>
  ''' Only prepares the database group. All properties keep their initial values and NoMatch stays
  ''' False, so a caller building a new record can fill in the fields and call Insert.
  ''' </summary>
  Public Sub New()
    DB_Check_Init(DBGrp)
  End Sub

  ''' <summary>
  ''' Loads the project with the given ID at construction. Check NoMatch afterwards: it is True when
  ''' no row matched, when the connection was Nothing, or when anything in this constructor threw.
  ''' </summary>
  Public Sub New(_ProjektID As Integer)
    Dim sFilter As String
    Dim MyFunc As String = "Sub Tab_Projekt.new "
    Try
      DB_Check_Init(DBGrp)
      Me.ProjektID = _ProjektID
      ' Example: _ProjektID = 42 yields the filter text "ProjektID = 42". The integer is
      ' concatenated directly, so it needs no quoting.
      sFilter = "ProjektID = " & Me.ProjektID
      Me.ReadByFilter(sFilter)
    Catch ex As Exception
      NoMatch = True
      msgError(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Reloads this object from the row with the given ID. Me.ProjektID is set first, so after a miss
  ''' it holds the requested ID while every other property keeps its previous value, because
  ''' ReadData assigns nothing when no row comes back. Example: Read(42) fills all fields and
  ''' returns True when a row matches; with no match it returns False.
  ''' </summary>
  Public Function Read(_ProjektID As Integer) As Boolean
    Dim sFilter As String
    Dim MyFunc As String = "Function Tab_Projekt.Read "
    Try
      Me.ProjektID = _ProjektID
      sFilter = "ProjektID = " & Me.ProjektID
      Me.ReadByFilter(sFilter)

    Catch ex As Exception
      msgError(ex)
    End Try
    ' Reads the result from NoMatch rather than from ReadByFilter's return value; both reflect the
    ' same flag.
    Return Not NoMatch
  End Function

  ''' <summary>
  ''' sFilter and sOrderBy go as SQL text to SQL_getSelectStr, so they must be valid in whichever
  ''' dialect dbProjekt.IsMySQL selects, including its column quoting. The inner method's return
  ''' value is ignored; the result comes from NoMatch, which that method sets.
  ''' </summary>
  Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.ReadByFilter " & sFilter
    Try
      If dbProjekt.IsMySQL Then
        ReadByFilterMySQL(sFilter, sOrderBy)
      Else
        ReadByFilterAccess(sFilter, sOrderBy)
      End If
    Catch ex As Exception
      ' Catches only what the dialect switch itself throws; the inner methods already catch their
      ' own errors.
      msgError(ex)
    End Try
    Return Not NoMatch
  End Function

  Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Dim sSQL As String
    Dim MyFunc As String = "Function Tab_Projekt.ReadByFilterAccess " & sFilter
    Try
      ' Reset first, so that every early exit leaves the object reporting no match: no connection,
      ' an exception in Open or ExecuteReader, or an empty result.
      NoMatch = True

      Dim MyConn As OleDbConnection = dbProjekt.getConnOleDB()
      If Not IsNothing(MyConn) Then
        ' The Using block disposes the connection from getConnOleDB when it ends, so that
        ' connection cannot be used again afterwards.
        Using MyConn
          sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy)
          Using cmd As New OleDbCommand(sSQL, MyConn)
            Try
              MyConn.Open()
              ' The reader is handed to ReadData, which consumes only the first row. Any further
              ' rows the filter matches are ignored, so sOrderBy decides which row is loaded when
              ' several match.
              Dim DR As OleDbDataReader = cmd.ExecuteReader()
              Me.ReadData(DR)
              ' Reached only on success; if Open or the read throws, the enclosing Using blocks
              ' still dispose the command and the connection.
              MyConn.Close()
            Catch ex As Exception
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      ' The outer handler covers getConnOleDB and SQL_getSelectStr, which run outside the inner
      ' Try.
      msgError(ex)
    End Try
    Return Not NoMatch
  End Function

  Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
    Dim sSQL As String
    Dim MyFunc As String = "Function Tab_Projekt.Read "
    Try
      ' Same reset as in the OleDb branch: NoMatch stays True unless ReadData finds a row.
      NoMatch = True

      ' If getConnMySQL returns Nothing, no query runs and the method returns False.
      Dim MyConn As MySqlConnection = dbProjekt.getConnMySQL()
      If Not IsNothing(MyConn) Then
        Using MyConn
          sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy)
          Using cmd As New MySqlCommand(sSQL, MyConn)
            Try
              MyConn.Open()
              ' As with OleDb, only the first returned row is loaded into the properties.
              Dim DR As MySqlDataReader = cmd.ExecuteReader()
              Me.ReadData(DR)
              MyConn.Close()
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
  ''' Copies the reader's first row into the properties, using the Col_int, Col_Str and Col_date
  ''' helpers keyed by database column name. The MySQL overload below performs the same mapping
  ''' field for field. A column added or renamed here must also be changed there, and in all four
  ''' insert and update statements.
  ''' </summary>
  Public Function ReadData(dr As OleDbDataReader) As Boolean
    Dim MyFunc As String = "Function Tab_ArtikelTree.ReadData "
    Try
      ' dr.Read advances to the first row. False means the query returned nothing, and the
      ' properties are left untouched.
      If dr.Read Then
        Me.ProjektID = Col_int(dr, "ProjektID")
        Me.Bez = Col_Str(dr, "Bez")
        Me.Suchwort = Col_Str(dr, "Suchwort")
        Me.Beschreibung = Col_Str(dr, "Beschreibung")
        Me.Datum = Col_date(dr, "Datum")
        Me.KundenNr = Col_int(dr, "KundenNr")
        Me.Matchcode = Col_Str(dr, "Matchcode")
        Me.Name1 = Col_Str(dr, "Name1")
        Me.Name2 = Col_Str(dr, "Name2")
        Me.Name3 = Col_Str(dr, "Name3")
        Me.Strasse = Col_Str(dr, "Straße")
        Me.SPLZ = Col_Str(dr, "S-PLZ")
        Me.SOrt = Col_Str(dr, "S-Ort")
        Me.Ansprechpartner = Col_Str(dr, "Ansprechpartner")
        Me.ObjID = Col_int(dr, "ObjID")
        Me.Objekt = Col_Str(dr, "Objekt")
        Me.ObjMatchcode = Col_Str(dr, "ObjMatchcode")
        Me.ObjName1 = Col_Str(dr, "ObjName1")
        Me.ObjName2 = Col_Str(dr, "ObjName2")
        Me.ObjName3 = Col_Str(dr, "ObjName3")
        Me.ObjStrasse = Col_Str(dr, "ObjStraße")
        Me.ObjSPLZ = Col_Str(dr, "ObjS-PLZ")
        Me.ObjSOrt = Col_Str(dr, "ObjS-Ort")
        Me.ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner")
        Me.Sachbearbeiter = Col_Str(dr, "Sachbearbeiter")
        Me.MontageStelle = Col_Str(dr, "MontageStelle")
        Me.Status = Col_Str(dr, "Status")
        Me.Tel1 = Col_Str(dr, "Tel1")
        Me.ObjTel1 = Col_Str(dr, "ObjTel1")
        Me.Anrede = Col_Str(dr, "Anrede")
        Me.ObjAnrede = Col_Str(dr, "ObjAnrede")
        ' Cleared only after every column has been copied. If a helper throws partway, some
        ' properties hold new values while NoMatch keeps its earlier value. That value is True
        ' when ReadData is called through ReadByFilterAccess or ReadByFilterMySQL.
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
  ''' MySQL counterpart of the OleDb overload, with the same columns, the same order and the same
  ''' NoMatch handling.
  ''' </summary>
  Public Function ReadData(dr As MySqlDataReader) As Boolean
    Dim MyFunc As String = "Function Tab_ArtikelTree.ReadData "
    Try
      If dr.Read Then
        Me.ProjektID = Col_int(dr, "ProjektID")
        Me.Bez = Col_Str(dr, "Bez")
        Me.Suchwort = Col_Str(dr, "Suchwort")
        Me.Beschreibung = Col_Str(dr, "Beschreibung")
        Me.Datum = Col_date(dr, "Datum")
        Me.KundenNr = Col_int(dr, "KundenNr")
        Me.Matchcode = Col_Str(dr, "Matchcode")
        Me.Name1 = Col_Str(dr, "Name1")
        Me.Name2 = Col_Str(dr, "Name2")
        Me.Name3 = Col_Str(dr, "Name3")
        Me.Strasse = Col_Str(dr, "Straße")
        Me.SPLZ = Col_Str(dr, "S-PLZ")
        Me.SOrt = Col_Str(dr, "S-Ort")
        Me.Ansprechpartner = Col_Str(dr, "Ansprechpartner")
        Me.ObjID = Col_int(dr, "ObjID")
        Me.Objekt = Col_Str(dr, "Objekt")
        Me.ObjMatchcode = Col_Str(dr, "ObjMatchcode")
        Me.ObjName1 = Col_Str(dr, "ObjName1")
        Me.ObjName2 = Col_Str(dr, "ObjName2")
        Me.ObjName3 = Col_Str(dr, "ObjName3")
        Me.ObjStrasse = Col_Str(dr, "ObjStraße")
        Me.ObjSPLZ = Col_Str(dr, "ObjS-PLZ")
        Me.ObjSOrt = Col_Str(dr, "ObjS-Ort")
        Me.ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner")
        Me.Sachbearbeiter = Col_Str(dr, "Sachbearbeiter")
        Me.MontageStelle = Col_Str(dr, "MontageStelle")
        Me.Status = Col_Str(dr, "Status")
        Me.Tel1 = Col_Str(dr, "Tel1")
        Me.ObjTel1 = Col_Str(dr, "ObjTel1")
        Me.Anrede = Col_Str(dr, "Anrede")
        Me.ObjAnrede = Col_Str(dr, "ObjAnrede")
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
  ''' Writes the current properties as a new row in the active dialect. Returns True when the
  ''' statement ran without an exception; it reports neither whether a row was added nor which ID it
  ''' received.
  ''' </summary>
  Public Function Insert() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.Insert "
    Dim bRC As Boolean = False
    Try
      If dbProjekt.IsMySQL Then
        bRC = InsertMySQL()
      Else
        bRC = InsertAccess()
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  Private Function InsertAccess() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.InsertAccess "
    Dim bRC As Boolean = False
    Try
      ' If getConnOleDB returns Nothing, no statement is built and the method returns False.
      Dim MyConn As OleDbConnection = dbProjekt.getConnOleDB()
      If Not IsNothing(MyConn) Then
        Using MyConn
          ' ProjektID is absent from the column list. OleDb binds the ? placeholders by position,
          ' not by name, so the Parameters.Add calls below must follow exactly this column order;
          ' the @ names on them are only labels.
          Dim sSQL As String = "INSERT INTO " & TableName & " ([Bez], [Suchwort], [Beschreibung], [Datum], " &
                               "[KundenNr], [Matchcode], [Name1], [Name2], [Name3], [Straße], [S-PLZ], [S-Ort], " &
                               "[Ansprechpartner], [ObjID], [Objekt], [ObjMatchcode], [ObjName1], [ObjName2], " &
                               "[ObjName3], [ObjStraße], [ObjS-PLZ], [ObjS-Ort], [ObjAnsprechpartner], [Sachbearbeiter], " &
                               "[MontageStelle], [Status], [Tel1], [ObjTel1], [Anrede], [ObjAnrede]) VALUES (" &
                               "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
                               "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
                               "?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
          Using cmd As New OleDbCommand(sSQL, MyConn)
            ' Each text value passes through c_left with a length set per column, for example 50
            ' for Bez, 10 for S-PLZ and 20 for Sachbearbeiter. Keep these numbers in step with the
            ' other three write methods.
            cmd.Parameters.Add("@Bez", OleDbType.VarChar).Value = c_left(Me.Bez, 50)
            cmd.Parameters.Add("@Suchwort", OleDbType.VarChar).Value = c_left(Me.Suchwort, 40)
            ' Beschreibung is sent as LongVarChar and without a c_left length, unlike the other
            ' text columns.
            cmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Me.Beschreibung
            ' Fills the fourth slot, which matches [Datum]. Because binding is positional, this
            ' helper has to add exactly one parameter here.
            CmdPars_AddDate(cmd, "Datum", Me.Datum)
            cmd.Parameters.Add("@KundenNr", OleDbType.Integer).Value = Me.KundenNr
            cmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Me.Matchcode, 30)
            cmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Me.Name1, 40)
            cmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = c_left(Me.Name2, 40)
            cmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = c_left(Me.Name3, 40)
            cmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Me.Strasse, 40)
            cmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(Me.SPLZ, 10)
            cmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(Me.SOrt, 40)
            cmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = c_left(Me.Ansprechpartner, 50)
            cmd.Parameters.Add("@ObjID", OleDbType.Integer).Value = Me.ObjID
            cmd.Parameters.Add("@Objekt", OleDbType.VarChar).Value = c_left(Me.Objekt, 50)
            cmd.Parameters.Add("@ObjMatchcode", OleDbType.VarChar).Value = c_left(Me.ObjMatchcode, 30)
            cmd.Parameters.Add("@ObjName1", OleDbType.VarChar).Value = c_left(Me.ObjName1, 40)
            cmd.Parameters.Add("@ObjName2", OleDbType.VarChar).Value = c_left(Me.ObjName2, 40)
            cmd.Parameters.Add("@ObjName3", OleDbType.VarChar).Value = c_left(Me.ObjName3, 40)
            cmd.Parameters.Add("@ObjStrasse", OleDbType.VarChar).Value = c_left(Me.ObjStrasse, 40)
            cmd.Parameters.Add("@ObjSPLZ", OleDbType.VarChar).Value = c_left(Me.ObjSPLZ, 10)
            cmd.Parameters.Add("@ObjSOrt", OleDbType.VarChar).Value = c_left(Me.ObjSOrt, 40)
            cmd.Parameters.Add("@ObjAnsprechpartner", OleDbType.VarChar).Value = c_left(Me.ObjAnsprechpartner, 50)
            cmd.Parameters.Add("@Sachbearbeiter", OleDbType.VarChar).Value = c_left(Me.Sachbearbeiter, 20)
            cmd.Parameters.Add("@MontageStelle", OleDbType.VarChar).Value = c_left(Me.MontageStelle, 50)
            cmd.Parameters.Add("@Status", OleDbType.VarChar).Value = c_left(Me.Status, 50)
            cmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Me.Tel1, 50)
            cmd.Parameters.Add("@ObjTel1", OleDbType.VarChar).Value = c_left(Me.ObjTel1, 50)
            cmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = c_left(Me.Anrede, 40)
            cmd.Parameters.Add("@ObjAnrede", OleDbType.VarChar).Value = c_left(Me.ObjAnrede, 40)
            Try
              MyConn.Open()
              ' ExecuteScalar runs the statement and its result is discarded, so success is judged
              ' only by the absence of an exception.
              cmd.ExecuteScalar()
              MyConn.Close()
              bRC = True
            Catch ex As Exception
              ' State 0 is ConnectionState.Closed, so the connection is closed only if Open
              ' succeeded, and this happens before the error is reported.
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      ' Covers getConnOleDB and building the command and parameters, which run outside the inner
      ' Try.
      msgError(ex)
    End Try
    Return bRC
  End Function

  Private Function InsertMySQL() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.InsertMySQL "
    Dim bRC As Boolean = False
    Try
      Dim MyConn As MySqlConnection = dbProjekt.getConnMySQL()
      If Not IsNothing(MyConn) Then
        Using MyConn
          ' Uses named @ placeholders, so unlike the OleDb version the order of the AddWithValue
          ' calls need not match the column list, but every placeholder needs a parameter of the
          ' same name. Column names are backtick-quoted because some contain ß or a hyphen. The
          ' parameter names use the ASCII property spellings instead.
          Dim sSQL As String = "INSERT INTO " & TableName & " (`Bez`, `Suchwort`, `Beschreibung`, `Datum`, " &
                               "`KundenNr`, `Matchcode`, `Name1`, `Name2`, `Name3`, `Straße`, `S-PLZ`, `S-Ort`, " &
                               "`Ansprechpartner`, `ObjID`, `Objekt`, `ObjMatchcode`, `ObjName1`, `ObjName2`, " &
                               "`ObjName3`, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, `ObjAnsprechpartner`, `Sachbearbeiter`, " &
                               "`MontageStelle`, `Status`, `Tel1`, `ObjTel1`, `Anrede`, `ObjAnrede`) VALUES (" &
                               "@Bez, @Suchwort, @Beschreibung, @Datum, @KundenNr, @Matchcode, @Name1, @Name2, " &
                               "@Name3, @Strasse, @SPLZ, @SOrt, @Ansprechpartner, @ObjID, @Objekt, @ObjMatchcode, " &
                               "@ObjName1, @ObjName2, @ObjName3, @ObjStrasse, @ObjSPLZ, @ObjSOrt, @ObjAnsprechpartner, " &
                               "@Sachbearbeiter, @MontageStelle, @Status, @Tel1, @ObjTel1, @Anrede, @ObjAnrede)"
          Using cmd As New MySqlCommand(sSQL, MyConn)
            ' AddWithValue infers each parameter type from the .NET value: KundenNr and ObjID go
            ' as integers, and the c_left results go as strings.
            cmd.Parameters.AddWithValue("@Bez", c_left(Me.Bez, 50))
            cmd.Parameters.AddWithValue("@Suchwort", c_left(Me.Suchwort, 40))
            cmd.Parameters.AddWithValue("@Beschreibung", Me.Beschreibung)
            CmdPars_AddDate(cmd, "Datum", Me.Datum)
            cmd.Parameters.AddWithValue("@KundenNr", Me.KundenNr)
            cmd.Parameters.AddWithValue("@Matchcode", c_left(Me.Matchcode, 30))
            cmd.Parameters.AddWithValue("@Name1", c_left(Me.Name1, 40))
            cmd.Parameters.AddWithValue("@Name2", c_left(Me.Name2, 40))
            cmd.Parameters.AddWithValue("@Name3", c_left(Me.Name3, 40))
            cmd.Parameters.AddWithValue("@Strasse", c_left(Me.Strasse, 40))
            cmd.Parameters.AddWithValue("@SPLZ", c_left(Me.SPLZ, 10))
            cmd.Parameters.AddWithValue("@SOrt", c_left(Me.SOrt, 40))
            cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Me.Ansprechpartner, 50))
            cmd.Parameters.AddWithValue("@ObjID", Me.ObjID)
            cmd.Parameters.AddWithValue("@Objekt", c_left(Me.Objekt, 50))
            cmd.Parameters.AddWithValue("@ObjMatchcode", c_left(Me.ObjMatchcode, 30))
            cmd.Parameters.AddWithValue("@ObjName1", c_left(Me.ObjName1, 40))
            cmd.Parameters.AddWithValue("@ObjName2", c_left(Me.ObjName2, 40))
            cmd.Parameters.AddWithValue("@ObjName3", c_left(Me.ObjName3, 40))
            cmd.Parameters.AddWithValue("@ObjStrasse", c_left(Me.ObjStrasse, 40))
            cmd.Parameters.AddWithValue("@ObjSPLZ", c_left(Me.ObjSPLZ, 10))
            cmd.Parameters.AddWithValue("@ObjSOrt", c_left(Me.ObjSOrt, 40))
            cmd.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(Me.ObjAnsprechpartner, 50))
            cmd.Parameters.AddWithValue("@Sachbearbeiter", c_left(Me.Sachbearbeiter, 20))
            cmd.Parameters.AddWithValue("@MontageStelle", c_left(Me.MontageStelle, 50))
            cmd.Parameters.AddWithValue("@Status", c_left(Me.Status, 50))
            cmd.Parameters.AddWithValue("@Tel1", c_left(Me.Tel1, 50))
            cmd.Parameters.AddWithValue("@ObjTel1", c_left(Me.ObjTel1, 50))
            cmd.Parameters.AddWithValue("@Anrede", c_left(Me.Anrede, 40))
            cmd.Parameters.AddWithValue("@ObjAnrede", c_left(Me.ObjAnrede, 40))
            Try
              MyConn.Open()
              cmd.ExecuteScalar()
              MyConn.Close()
              ' True means only that no exception occurred.
              bRC = True
            Catch ex As Exception
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  ''' <summary>
  ''' Overwrites every listed column of the row whose ProjektID equals Me.ProjektID with the current
  ''' property values.
  ''' </summary>
  Public Function Update() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.Update "
    Dim bRC As Boolean = False
    Try
      If dbProjekt.IsMySQL Then
        bRC = UpdateMySQL()
      Else
        bRC = UpdateAccess()
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  Public Function UpdateAccess() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.Update "
    Dim bRC As Boolean = False
    Try
      Dim MyConn As OleDbConnection = dbProjekt.getConnOleDB()
      If Not IsNothing(MyConn) Then
        Using MyConn
          ' The WHERE clause appends Me.ProjektID as a number, for example " WHERE ProjektID =
          ' 42". All ? placeholders come before it, so the positional parameters map onto the SET
          ' list in order. With the default ProjektID of 0, the statement targets rows whose
          ' ProjektID is 0.
          Dim sSQL As String = "UPDATE " & TableName & " SET  [Bez] = ?, [Suchwort] = ?, [Beschreibung] = ?, [Datum] = ?, " &
                               "[KundenNr] = ?, [Matchcode] = ?, [Name1] = ?, [Name2] = ?, [Name3] = ?, [Straße] = ?, " &
                               "[S-PLZ] = ?, [S-Ort] = ?, [Ansprechpartner] = ?, [ObjID] = ?, [Objekt] = ?, [ObjMatchcode] = ?, " &
                               "[ObjName1] = ?, [ObjName2] = ?, [ObjName3] = ?, [ObjStraße] = ?, [ObjS-PLZ] = ?, [ObjS-Ort] = ?, " &
                               "[ObjAnsprechpartner] = ?, [Sachbearbeiter] = ?, [MontageStelle] = ?, [Status] = ?, [Tel1] = ?, " &
                               "[ObjTel1] = ?, [Anrede] = ?, [ObjAnrede] = ? " &
                               " WHERE ProjektID = " & Me.ProjektID
          Using cmd As New OleDbCommand(sSQL, MyConn)
            cmd.Parameters.Add("@Bez", OleDbType.VarChar).Value = c_left(Me.Bez, 50)
            cmd.Parameters.Add("@Suchwort", OleDbType.VarChar).Value = c_left(Me.Suchwort, 40)
            cmd.Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Me.Beschreibung
            CmdPars_AddDate(cmd, "Datum", Me.Datum)
            cmd.Parameters.Add("@KundenNr", OleDbType.Integer).Value = Me.KundenNr
            cmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Me.Matchcode, 30)
            cmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Me.Name1, 40)
            cmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = c_left(Me.Name2, 40)
            cmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = c_left(Me.Name3, 40)
            cmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Me.Strasse, 40)
            cmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(Me.SPLZ, 10)
            cmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(Me.SOrt, 40)
            cmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = c_left(Me.Ansprechpartner, 50)
            cmd.Parameters.Add("@ObjID", OleDbType.Integer).Value = Me.ObjID
            cmd.Parameters.Add("@Objekt", OleDbType.VarChar).Value = c_left(Me.Objekt, 50)
            cmd.Parameters.Add("@ObjMatchcode", OleDbType.VarChar).Value = c_left(Me.ObjMatchcode, 30)
            cmd.Parameters.Add("@ObjName1", OleDbType.VarChar).Value = c_left(Me.ObjName1, 40)
            cmd.Parameters.Add("@ObjName2", OleDbType.VarChar).Value = c_left(Me.ObjName2, 40)
            cmd.Parameters.Add("@ObjName3", OleDbType.VarChar).Value = c_left(Me.ObjName3, 40)
            cmd.Parameters.Add("@ObjStrasse", OleDbType.VarChar).Value = c_left(Me.ObjStrasse, 40)
            cmd.Parameters.Add("@ObjSPLZ", OleDbType.VarChar).Value = c_left(Me.ObjSPLZ, 10)
            cmd.Parameters.Add("@ObjSOrt", OleDbType.VarChar).Value = c_left(Me.ObjSOrt, 40)
            cmd.Parameters.Add("@ObjAnsprechpartner", OleDbType.VarChar).Value = c_left(Me.ObjAnsprechpartner, 50)
            cmd.Parameters.Add("@Sachbearbeiter", OleDbType.VarChar).Value = c_left(Me.Sachbearbeiter, 20)
            cmd.Parameters.Add("@MontageStelle", OleDbType.VarChar).Value = c_left(Me.MontageStelle, 50)
            cmd.Parameters.Add("@Status", OleDbType.VarChar).Value = c_left(Me.Status, 50)
            cmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Me.Tel1, 50)
            cmd.Parameters.Add("@ObjTel1", OleDbType.VarChar).Value = c_left(Me.ObjTel1, 50)
            cmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = c_left(Me.Anrede, 40)
            cmd.Parameters.Add("@ObjAnrede", OleDbType.VarChar).Value = c_left(Me.ObjAnrede, 40)
            Try
              MyConn.Open()
              cmd.ExecuteScalar()
              MyConn.Close()
              ' Set even when the WHERE clause matched no row, since the count of affected rows is
              ' never checked.
              bRC = True
            Catch ex As Exception
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  Private Function UpdateMySQL() As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.Update "
    Dim bRC As Boolean = False
    Try
      Dim MyConn As MySqlConnection = dbProjekt.getConnMySQL()
      If Not IsNothing(MyConn) Then
        Using MyConn
          ' Same SET list as the OleDb version but with named placeholders; only the key is
          ' concatenated into the text.
          Dim sSQL As String = "UPDATE " & TableName & " SET  `Bez`=@Bez, `Suchwort`=@Suchwort, " &
                               "`Beschreibung`=@Beschreibung, `Datum`=@Datum, `KundenNr`=@KundenNr, " &
                               "`Matchcode`=@Matchcode, `Name1`=@Name1, `Name2`=@Name2, `Name3`=@Name3, " &
                               "`Straße`=@Strasse, `S-PLZ`=@SPLZ, `S-Ort`=@SOrt, `Ansprechpartner`=@Ansprechpartner, " &
                               "`ObjID`=@ObjID, `Objekt`=@Objekt, `ObjMatchcode`=@ObjMatchcode, `ObjName1`=@ObjName1, " &
                               "`ObjName2`=@ObjName2, `ObjName3`=@ObjName3, `ObjStraße`=@ObjStrasse, `ObjS-PLZ`=@ObjSPLZ, " &
                               "`ObjS-Ort`=@ObjSOrt, `ObjAnsprechpartner`=@ObjAnsprechpartner, `Sachbearbeiter`=@Sachbearbeiter, " &
                               "`MontageStelle`=@MontageStelle, `Status`=@Status, `Tel1`=@Tel1, `ObjTel1`=@ObjTel1, " &
                               "`Anrede`=@Anrede, `ObjAnrede`=@ObjAnrede " &
                               " WHERE ProjektID = " & Me.ProjektID
          Using cmd As New MySqlCommand(sSQL, MyConn)
            cmd.Parameters.AddWithValue("@Bez", c_left(Me.Bez, 50))
            cmd.Parameters.AddWithValue("@Suchwort", c_left(Me.Suchwort, 40))
            cmd.Parameters.AddWithValue("@Beschreibung", Me.Beschreibung)
            CmdPars_AddDate(cmd, "Datum", Me.Datum)
            cmd.Parameters.AddWithValue("@KundenNr", Me.KundenNr)
            cmd.Parameters.AddWithValue("@Matchcode", c_left(Me.Matchcode, 30))
            cmd.Parameters.AddWithValue("@Name1", c_left(Me.Name1, 40))
            cmd.Parameters.AddWithValue("@Name2", c_left(Me.Name2, 40))
            cmd.Parameters.AddWithValue("@Name3", c_left(Me.Name3, 40))
            cmd.Parameters.AddWithValue("@Strasse", c_left(Me.Strasse, 40))
            cmd.Parameters.AddWithValue("@SPLZ", c_left(Me.SPLZ, 10))
            cmd.Parameters.AddWithValue("@SOrt", c_left(Me.SOrt, 40))
            cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Me.Ansprechpartner, 50))
            cmd.Parameters.AddWithValue("@ObjID", Me.ObjID)
            cmd.Parameters.AddWithValue("@Objekt", c_left(Me.Objekt, 50))
            cmd.Parameters.AddWithValue("@ObjMatchcode", c_left(Me.ObjMatchcode, 30))
            cmd.Parameters.AddWithValue("@ObjName1", c_left(Me.ObjName1, 40))
            cmd.Parameters.AddWithValue("@ObjName2", c_left(Me.ObjName2, 40))
            cmd.Parameters.AddWithValue("@ObjName3", c_left(Me.ObjName3, 40))
            cmd.Parameters.AddWithValue("@ObjStrasse", c_left(Me.ObjStrasse, 40))
            cmd.Parameters.AddWithValue("@ObjSPLZ", c_left(Me.ObjSPLZ, 10))
            cmd.Parameters.AddWithValue("@ObjSOrt", c_left(Me.ObjSOrt, 40))
            cmd.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(Me.ObjAnsprechpartner, 50))
            cmd.Parameters.AddWithValue("@Sachbearbeiter", c_left(Me.Sachbearbeiter, 20))
            cmd.Parameters.AddWithValue("@MontageStelle", c_left(Me.MontageStelle, 50))
            cmd.Parameters.AddWithValue("@Status", c_left(Me.Status, 50))
            cmd.Parameters.AddWithValue("@Tel1", c_left(Me.Tel1, 50))
            cmd.Parameters.AddWithValue("@ObjTel1", c_left(Me.ObjTel1, 50))
            cmd.Parameters.AddWithValue("@Anrede", c_left(Me.Anrede, 40))
            cmd.Parameters.AddWithValue("@ObjAnrede", c_left(Me.ObjAnrede, 40))
            Try
              MyConn.Open()
              cmd.ExecuteScalar()
              MyConn.Close()
              bRC = True
            Catch ex As Exception
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function


  ''' <summary>
  ''' Removes every row that sFilter matches; the filter goes as SQL text to SQL_GetDelStr together
  ''' with TableName. It need not refer to this object's ProjektID, and this object's properties are
  ''' left unchanged.
  ''' </summary>
  Public Function DeleteByFilter(sFilter As String) As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.DeleteByFilter "
    Dim bRC As Boolean = False
    Try
      If dbProjekt.IsMySQL Then
        bRC = DeleteByFilterMySQL(sFilter)
      Else
        bRC = DeleteByFilterAccess(sFilter)
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  Private Function DeleteByFilterAccess(sFilter As String) As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.DeleteByFilterMySQL "
    Dim bRC As Boolean = False
    Try
      Dim MyConn As OleDbConnection = dbProjekt.getConnOleDB()
      If Not IsNothing(MyConn) Then
        Using MyConn
          Dim sSQL As String = SQL_GetDelStr(Me.TableName, sFilter)
          Using cmd As New OleDbCommand(sSQL, MyConn)
            Try
              MyConn.Open()
              cmd.ExecuteScalar()
              MyConn.Close()
              ' True whenever the statement ran, including when nothing matched the filter.
              bRC = True
            Catch ex As Exception
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

  Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
    Dim MyFunc As String = "Function Tab_Projekt.DeleteByFilterAccess "
    Dim bRC As Boolean = False
    Try
      Dim MyConn As MySqlConnection = dbProjekt.getConnMySQL()
      If Not IsNothing(MyConn) Then
        Using MyConn
          Dim sSQL As String = SQL_GetDelStr(Me.TableName, sFilter)
          Using cmd As New MySqlCommand(sSQL, MyConn)
            Try
              MyConn.Open()
              ' Same pattern as the OleDb delete: the result is discarded, and the connection is
              ' closed on both the success path and the error path.
              cmd.ExecuteScalar()
              MyConn.Close()
              bRC = True
            Catch ex As Exception
              If MyConn.State <> 0 Then
                MyConn.Close()
              End If
              msgError(ex)
            End Try
          End Using
        End Using
      End If
    Catch ex As Exception
      msgError(ex)
    End Try
    Return bRC
  End Function

End Class
