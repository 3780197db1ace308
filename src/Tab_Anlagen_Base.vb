' Maps one row of the table named by TableName onto properties, and reads, inserts, updates and
' deletes that row through the backend that dbAdressen.IsMySQL selects at the moment of each call.
' Each public operation (ReadByFilter, Insert, Update, DeleteByFilter) forwards to an OleDb
' variant or a MySQL variant, and the two variants follow the same steps. Each variant takes its
' own connection from dbAdressen, runs one command and lets a Using block dispose the connection.
' Reads end in a ReadData overload that copies one reader row into the properties and sets the
' shared NoMatch flag, which the read methods return as their Boolean result. Insert and Update
' write the current property values, so callers fill or load the properties first. Errors are
' caught at each level and passed to msgError instead of being thrown to the caller.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal


''' <summary>
''' Must be subclassed; derived classes inherit both constructors and all persistence methods.
''' Property initializers run before the body of either constructor, so DBGrp and TableName already
''' hold their defaults when DB_Check_Init and the first read run. The parameterized constructor
''' reads before any derived constructor code runs, so that first read always targets the default
''' TableName.
''' </summary>
Public MustInherit Class Tab_Anlagen_Base
    ''' <summary>
    ''' Passed to DB_Check_Init by both constructors; the read, insert, update and delete methods
    ''' never consult it and go straight to dbAdressen.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"          'Adressendatenbank (Gruppe)
    ''' <summary>
    ''' Concatenated unquoted into every INSERT and UPDATE built here and handed to SQL_getSelectStr
    ''' and SQL_GetDelStr, so it must be a table name both backends accept as written.
    ''' </summary>
    Public Property TableName As String = "Anlagen"       'Tabellenname
    ''' <summary>
    ''' Outcome of the latest read: it becomes False only when ReadData has copied a row. The read
    ''' variants set it to True before connecting, so a missing connection, a failed query and an
    ''' empty result all leave it True. Insert, Update and DeleteByFilter never change it, so after
    ''' those calls it still describes the last read.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Key used by Read to build its filter and by both Update variants in their WHERE clause.
    ''' Neither INSERT lists it, so after Insert this property still holds its previous value and
    ''' not the key of the new row.
    ''' </summary>
    Public Property AnlID As Integer = 0
    ''' <summary>
    ''' ObjID and AnlTypeID are written by Insert but are absent from both UPDATE statements, so
    ''' changing either one on a loaded record and calling Update leaves the stored values
    ''' unchanged.
    ''' </summary>
    Public Property ObjID As Integer = 0
    ''' <summary>
    ''' On every insert and update this value goes through c_left with 36 as the limit argument.
    ''' </summary>
    Public Property GUID As String = ""
    Public Property AnlTypeID As Integer = 0
    Public Property Hinweis As String = ""
    ''' <summary>
    ''' Has no initializer, so a new instance holds the VB Date default (Date.MinValue, 1 January of
    ''' year 1) until a read fills it. Insert and Update pass whatever value it holds to
    ''' CmdPars_AddDate.
    ''' </summary>
    Public Property LetzteWartung As Date
    Public Property Spezielles As String = ""
    ''' <summary>
    ''' Anl01 through Anl60 are sixty string slots handled alike: each is read from the column with
    ''' the same name and written as VarChar through c_left with 50. Adding or removing a slot means
    ''' editing both ReadData overloads, both INSERT column lists and both UPDATE statements,
    ''' together with their parameter lists, in step.
    ''' </summary>
    Public Property Anl01 As String = ""
    Public Property Anl02 As String = ""
    Public Property Anl03 As String = ""
    Public Property Anl04 As String = ""
    Public Property Anl05 As String = ""
    Public Property Anl06 As String = ""
    Public Property Anl07 As String = ""
    Public Property Anl08 As String = ""
    Public Property Anl09 As String = ""
    Public Property Anl10 As String = ""
    Public Property Anl11 As String = ""
    Public Property Anl12 As String = ""
    Public Property Anl13 As String = ""
    Public Property Anl14 As String = ""
    Public Property Anl15 As String = ""
    Public Property Anl16 As String = ""
    Public Property Anl17 As String = ""
    Public Property Anl18 As String = ""
    Public Property Anl19 As String = ""
    Public Property Anl20 As String = ""
    Public Property Anl21 As String = ""
    Public Property Anl22 As String = ""
    Public Property Anl23 As String = ""
    Public Property Anl24 As String = ""
    Public Property Anl25 As String = ""
    Public Property Anl26 As String = ""
    Public Property Anl27 As String = ""
    Public Property Anl28 As String = ""
    Public Property Anl29 As String = ""
    Public Property Anl30 As String = ""
    Public Property Anl31 As String = ""
    Public Property Anl32 As String = ""
    Public Property Anl33 As String = ""
    Public Property Anl34 As String = ""
    Public Property Anl35 As String = ""
    Public Property Anl36 As String = ""
    Public Property Anl37 As String = ""
    Public Property Anl38 As String = ""
    Public Property Anl39 As String = ""
    Public Property Anl40 As String = ""
    Public Property Anl41 As String = ""
    Public Property Anl42 As String = ""
    Public Property Anl43 As String = ""
    Public Property Anl44 As String = ""
    Public Property Anl45 As String = ""
    Public Property Anl46 As String = ""
    Public Property Anl47 As String = ""
    Public Property Anl48 As String = ""
    Public Property Anl49 As String = ""
    Public Property Anl50 As String = ""
    Public Property Anl51 As String = ""
    Public Property Anl52 As String = ""
    Public Property Anl53 As String = ""
    Public Property Anl54 As String = ""
    Public Property Anl55 As String = ""
    Public Property Anl56 As String = ""
    Public Property Anl57 As String = ""
    Public Property Anl58 As String = ""
    Public Property Anl59 As String = ""
    Public Property Anl60 As String = ""

    'New with #no parameters 
    '------------------------
    Public Sub New()
        'Basis-Dummy
        DB_Check_Init(DBGrp)
    End Sub

    'New with #1 parameters 
    '------------------------
    Public Sub New(_AnlID As Integer)
        ' Loads the row whose AnlID equals the argument. Example: New(17) sets AnlID to 17, builds
        ' the filter "AnlID = 17" and reads. If no such row exists, NoMatch becomes True, AnlID
        ' stays 17, and every other property keeps its initializer value. Callers must therefore
        ' test NoMatch and not AnlID to see whether the record was found.
        Dim N As String = "Sub Tab_Anlagen.new "
        Try
            ' Runs before the read, with DBGrp already holding its initialized value, so the read
            ' happens only after DB_Check_Init has been called for that group.
            DB_Check_Init(DBGrp)
            Me.AnlID = _AnlID
            ' The integer is concatenated into the filter text, so the filter is always a plain
            ' numeric comparison. ReadByFilter's Boolean result is not kept here because NoMatch
            ' already records the outcome.
            Dim sFilter As String = "AnlID = " & Me.AnlID
            ReadByFilter(sFilter)
        Catch ex As Exception
            ' ReadByFilter catches its own exceptions, so this branch is reached by failures
            ' outside it, such as in DB_Check_Init; it marks the object as not loaded before
            ' reporting.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub


    '**************************************************************************************************
    'table attributes
    '****************

    '--------------------------------------------
    'Read asset from table by PK
    '--------------------------------------------
    Public Function Read(_AnlID As Integer) As Boolean
        ' Unlike the parameterized constructor, this does not call DB_Check_Init, so it relies on
        ' an earlier constructor having done so. AnlID is overwritten with the argument before the
        ' query. On a miss the other properties keep their earlier values. Example: after record 5
        ' is loaded, Read(6) with no row 6 returns False, AnlID is 6, and every other field still
        ' comes from record 5.
        Dim N As String = "Function Tab_Anlagen.Read "
        Try
            Me.AnlID = _AnlID
            Dim sFilter As String = "AnlID = " & Me.AnlID
            ReadByFilter(sFilter)
        Catch ex As Exception
            ' ReadByFilter already catches its own errors, so this handler covers only failures in
            ' the two lines above it.
            msgError(ex, "")
        End Try

        ' Reports the flag left by the read path: True only if ReadData copied a row during this
        ' call or an earlier one left NoMatch False and nothing reset it.
        Return Not NoMatch
    End Function


    '--------------------------------------------
    'Read asset from table by ParentFilter
    '--------------------------------------------
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        ' Both backends hand sFilter and sOrderBy unchanged to SQL_getSelectStr, so both must be
        ' written in syntax that Access and MySQL both accept, for example "AnlID = 17". Only the
        ' first row of the result is copied, so when the filter can match several rows, sOrderBy
        ' decides which one ends up in the properties.
        Dim N As String = "Function Tab_Anlagen.ReadByFilter " & sFilter
        Try
            ' The backend is checked on every call, so an existing object follows a change of
            ' dbAdressen.IsMySQL between calls.
            If dbAdressen.IsMySQL = True Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ' Any value other than True, including the default False, sends the call to the
                ' OleDb path.
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            ' Both variants catch their own exceptions, so this outer handler rarely fires; if it
            ' does, NoMatch keeps whatever value it had before.
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    '--------------------------------------------
    'Read asset from table by ParentFilter
    '--------------------------------------------
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        ' NoMatch is reset first so that every early exit reports no match: a missing connection,
        ' or an exception from Open or ExecuteReader. Only ReadData can set it back to False.
        Dim N As String = "Function Tab_Anlagen.ReadByFilterAccess " & sFilter
        Try
            NoMatch = True
            ' getConnOleDB may return Nothing; in that case no query runs and the function returns
            ' False without a message.
            Dim dbConn As OleDbConnection = dbAdressen.getConnOleDB()            'Connection to db
            If Not IsNothing(dbConn) Then
                ' Using on the existing variable disposes the connection on every exit path,
                ' including after the inner Catch, which does not close it explicitly.
                Using dbConn                                'close at the end
                    ' The select text is built from TableName, the filter and the ordering; the
                    ' trailing "", 0 and 0 are identical in both read variants, so the same query
                    ' shape is produced for either backend.
                    Dim sSql As String = SQL_getSelectStr(Me.TableName, sFilter, sOrderBy, "", 0, 0)
                    Using dbCmd As OleDbCommand = New OleDbCommand(sSql, dbConn)    'Select-Command
                        Try
                            dbConn.Open()
                            ' The OleDbDataReader type selects the matching ReadData overload,
                            ' which advances the reader once; any further rows stay unread and are
                            ' dropped when the connection goes away.
                            Dim dr As OleDbDataReader = dbCmd.ExecuteReader
                            ReadData(dr)
                            ' Reached only when the read succeeded; after an exception, disposal
                            ' by the Using block closes the connection instead.
                            dbConn.Close()
                        Catch ex As Exception
                            ' Reports and swallows the error. ReadData catches its own exceptions,
                            ' so this handler sees failures from Open, ExecuteReader or Close. A
                            ' failure in Close after a successful ReadData leaves NoMatch False,
                            ' so the row still counts as loaded.
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Catches failures outside the inner block, for example inside getConnOleDB or
            ' SQL_getSelectStr; NoMatch then keeps whatever it held at that moment.
            msgError(ex, "")
        End Try

        ' False on every path that did not reach a successful ReadData during this call.
        Return Not NoMatch
    End Function

    '--------------------------------------------
    'Read asset from table by ParentFilter
    '--------------------------------------------
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        ' Same sequence as the OleDb variant, using MySqlConnection and MySqlCommand: NoMatch
        ' starts True and only ReadData can clear it.
        Dim N As String = "Function Tab_Anlagen.Read "
        Try
            NoMatch = True
            ' A Nothing connection skips the query, and the function returns False without
            ' reporting anything.
            Dim dbConn As MySqlConnection = dbAdressen.getConnMySQL()            'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                'close at the end
                    ' Uses the same SQL_getSelectStr call as the OleDb path, so both backends
                    ' receive the same filter and ordering text.
                    Dim sSql As String = SQL_getSelectStr(Me.TableName, sFilter, sOrderBy, "", 0, 0)
                    Using dbCmd As MySqlCommand = New MySqlCommand(sSql, dbConn)    'Select-Command
                        Try
                            dbConn.Open()
                            ' The static type MySqlDataReader selects the MySQL ReadData overload
                            ' at compile time.
                            Dim dr As MySqlDataReader = dbCmd.ExecuteReader
                            ReadData(dr)
                            dbConn.Close()
                        Catch ex As Exception
                            ' As in the OleDb variant, only Open, ExecuteReader and Close failures
                            ' arrive here, because ReadData catches its own exceptions.
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Covers failures in getConnMySQL or while building the select text.
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    '--------------------------------------------
    'Read NUR asset record from table by Reader
    '--------------------------------------------
    Public Function ReadData(dr As OleDbDataReader) As Boolean
        ' Advances the reader by one row and, if a row exists, copies each column into the
        ' property of the same name. Because it calls dr.Read itself, repeated calls with the same
        ' open reader step through a result set one row per call, returning False and setting
        ' NoMatch once the rows run out. A reader that is Nothing makes dr.Read throw; the error
        ' is reported and NoMatch stays as it was.
        Dim N As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then
                ' Each Col_ helper is called with a column name, so these assignments depend on
                ' the names in the result set, not on their position in the SELECT.
                Me.AnlID = Col_int(dr, "AnlID")
                Me.ObjID = Col_int(dr, "ObjID")
                Me.GUID = Col_Str(dr, "GUID", 0)
                Me.AnlTypeID = Col_int(dr, "AnlTypeID")
                Me.Hinweis = Col_Str(dr, "Hinweis", 0)
                ' If any helper throws partway through, the properties assigned before it keep
                ' their new values and the rest keep their old ones, while NoMatch keeps the value
                ' it had before this call.
                Me.LetzteWartung = Col_date(dr, "LetzteWartung")
                Me.Spezielles = Col_Str(dr, "Spezielles", 0)
                Me.Anl01 = Col_Str(dr, "Anl01", 0)
                Me.Anl02 = Col_Str(dr, "Anl02", 0)
                Me.Anl03 = Col_Str(dr, "Anl03", 0)
                Me.Anl04 = Col_Str(dr, "Anl04", 0)
                Me.Anl05 = Col_Str(dr, "Anl05", 0)
                Me.Anl06 = Col_Str(dr, "Anl06", 0)
                Me.Anl07 = Col_Str(dr, "Anl07", 0)
                Me.Anl08 = Col_Str(dr, "Anl08", 0)
                Me.Anl09 = Col_Str(dr, "Anl09", 0)
                Me.Anl10 = Col_Str(dr, "Anl10", 0)
                Me.Anl11 = Col_Str(dr, "Anl11", 0)
                Me.Anl12 = Col_Str(dr, "Anl12", 0)
                Me.Anl13 = Col_Str(dr, "Anl13", 0)
                Me.Anl14 = Col_Str(dr, "Anl14", 0)
                Me.Anl15 = Col_Str(dr, "Anl15", 0)
                Me.Anl16 = Col_Str(dr, "Anl16", 0)
                Me.Anl17 = Col_Str(dr, "Anl17", 0)
                Me.Anl18 = Col_Str(dr, "Anl18", 0)
                Me.Anl19 = Col_Str(dr, "Anl19", 0)
                Me.Anl20 = Col_Str(dr, "Anl20", 0)
                Me.Anl21 = Col_Str(dr, "Anl21", 0)
                Me.Anl22 = Col_Str(dr, "Anl22", 0)
                Me.Anl23 = Col_Str(dr, "Anl23", 0)
                Me.Anl24 = Col_Str(dr, "Anl24", 0)
                Me.Anl25 = Col_Str(dr, "Anl25", 0)
                Me.Anl26 = Col_Str(dr, "Anl26", 0)
                Me.Anl27 = Col_Str(dr, "Anl27", 0)
                Me.Anl28 = Col_Str(dr, "Anl28", 0)
                Me.Anl29 = Col_Str(dr, "Anl29", 0)
                Me.Anl30 = Col_Str(dr, "Anl30", 0)
                Me.Anl31 = Col_Str(dr, "Anl31", 0)
                Me.Anl32 = Col_Str(dr, "Anl32", 0)
                Me.Anl33 = Col_Str(dr, "Anl33", 0)
                Me.Anl34 = Col_Str(dr, "Anl34", 0)
                Me.Anl35 = Col_Str(dr, "Anl35", 0)
                Me.Anl36 = Col_Str(dr, "Anl36", 0)
                Me.Anl37 = Col_Str(dr, "Anl37", 0)
                Me.Anl38 = Col_Str(dr, "Anl38", 0)
                Me.Anl39 = Col_Str(dr, "Anl39", 0)
                Me.Anl40 = Col_Str(dr, "Anl40", 0)
                Me.Anl41 = Col_Str(dr, "Anl41", 0)
                Me.Anl42 = Col_Str(dr, "Anl42", 0)
                Me.Anl43 = Col_Str(dr, "Anl43", 0)
                Me.Anl44 = Col_Str(dr, "Anl44", 0)
                Me.Anl45 = Col_Str(dr, "Anl45", 0)
                Me.Anl46 = Col_Str(dr, "Anl46", 0)
                Me.Anl47 = Col_Str(dr, "Anl47", 0)
                Me.Anl48 = Col_Str(dr, "Anl48", 0)
                Me.Anl49 = Col_Str(dr, "Anl49", 0)
                Me.Anl50 = Col_Str(dr, "Anl50", 0)
                Me.Anl51 = Col_Str(dr, "Anl51", 0)
                Me.Anl52 = Col_Str(dr, "Anl52", 0)
                Me.Anl53 = Col_Str(dr, "Anl53", 0)
                Me.Anl54 = Col_Str(dr, "Anl54", 0)
                Me.Anl55 = Col_Str(dr, "Anl55", 0)
                Me.Anl56 = Col_Str(dr, "Anl56", 0)
                Me.Anl57 = Col_Str(dr, "Anl57", 0)
                Me.Anl58 = Col_Str(dr, "Anl58", 0)
                Me.Anl59 = Col_Str(dr, "Anl59", 0)
                Me.Anl60 = Col_Str(dr, "Anl60", 0)
                ' Set only after every assignment has completed, so False means the whole row was
                ' copied.
                NoMatch = False
            Else
                ' An empty result changes no property; only the flag records the miss.
                NoMatch = True
            End If
        Catch ex As Exception
            ' Reporting here keeps exceptions from reaching the read variants, whose inner
            ' handlers therefore see only connection and command failures.
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    '--------------------------------------------
    'Read NUR asset record from table by Reader
    '--------------------------------------------
    Public Function ReadData(dr As MySqlDataReader) As Boolean
        ' Counterpart of the OleDb overload for MySqlDataReader. Any column added to or removed
        ' from one overload has to be changed in the other, or records loaded from one backend
        ' would differ in which fields they fill.
        Dim N As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' Same single-row advance as the OleDb overload: each call consumes at most one row of
            ' the reader.
            If dr.Read Then
                Me.AnlID = Col_int(dr, "AnlID")
                Me.ObjID = Col_int(dr, "ObjID")
                Me.GUID = Col_Str(dr, "GUID", 0)
                Me.AnlTypeID = Col_int(dr, "AnlTypeID")
                Me.Hinweis = Col_Str(dr, "Hinweis", 0)
                ' Col_date is called with the MySQL reader here and with the OleDb reader in the
                ' other overload, so it must accept both reader types.
                Me.LetzteWartung = Col_date(dr, "LetzteWartung")
                Me.Spezielles = Col_Str(dr, "Spezielles", 0)
                Me.Anl01 = Col_Str(dr, "Anl01", 0)
                Me.Anl02 = Col_Str(dr, "Anl02", 0)
                Me.Anl03 = Col_Str(dr, "Anl03", 0)
                Me.Anl04 = Col_Str(dr, "Anl04", 0)
                Me.Anl05 = Col_Str(dr, "Anl05", 0)
                Me.Anl06 = Col_Str(dr, "Anl06", 0)
                Me.Anl07 = Col_Str(dr, "Anl07", 0)
                Me.Anl08 = Col_Str(dr, "Anl08", 0)
                Me.Anl09 = Col_Str(dr, "Anl09", 0)
                Me.Anl10 = Col_Str(dr, "Anl10", 0)
                Me.Anl11 = Col_Str(dr, "Anl11", 0)
                Me.Anl12 = Col_Str(dr, "Anl12", 0)
                Me.Anl13 = Col_Str(dr, "Anl13", 0)
                Me.Anl14 = Col_Str(dr, "Anl14", 0)
                Me.Anl15 = Col_Str(dr, "Anl15", 0)
                Me.Anl16 = Col_Str(dr, "Anl16", 0)
                Me.Anl17 = Col_Str(dr, "Anl17", 0)
                Me.Anl18 = Col_Str(dr, "Anl18", 0)
                Me.Anl19 = Col_Str(dr, "Anl19", 0)
                Me.Anl20 = Col_Str(dr, "Anl20", 0)
                Me.Anl21 = Col_Str(dr, "Anl21", 0)
                Me.Anl22 = Col_Str(dr, "Anl22", 0)
                Me.Anl23 = Col_Str(dr, "Anl23", 0)
                Me.Anl24 = Col_Str(dr, "Anl24", 0)
                Me.Anl25 = Col_Str(dr, "Anl25", 0)
                Me.Anl26 = Col_Str(dr, "Anl26", 0)
                Me.Anl27 = Col_Str(dr, "Anl27", 0)
                Me.Anl28 = Col_Str(dr, "Anl28", 0)
                Me.Anl29 = Col_Str(dr, "Anl29", 0)
                Me.Anl30 = Col_Str(dr, "Anl30", 0)
                Me.Anl31 = Col_Str(dr, "Anl31", 0)
                Me.Anl32 = Col_Str(dr, "Anl32", 0)
                Me.Anl33 = Col_Str(dr, "Anl33", 0)
                Me.Anl34 = Col_Str(dr, "Anl34", 0)
                Me.Anl35 = Col_Str(dr, "Anl35", 0)
                Me.Anl36 = Col_Str(dr, "Anl36", 0)
                Me.Anl37 = Col_Str(dr, "Anl37", 0)
                Me.Anl38 = Col_Str(dr, "Anl38", 0)
                Me.Anl39 = Col_Str(dr, "Anl39", 0)
                Me.Anl40 = Col_Str(dr, "Anl40", 0)
                Me.Anl41 = Col_Str(dr, "Anl41", 0)
                Me.Anl42 = Col_Str(dr, "Anl42", 0)
                Me.Anl43 = Col_Str(dr, "Anl43", 0)
                Me.Anl44 = Col_Str(dr, "Anl44", 0)
                Me.Anl45 = Col_Str(dr, "Anl45", 0)
                Me.Anl46 = Col_Str(dr, "Anl46", 0)
                Me.Anl47 = Col_Str(dr, "Anl47", 0)
                Me.Anl48 = Col_Str(dr, "Anl48", 0)
                Me.Anl49 = Col_Str(dr, "Anl49", 0)
                Me.Anl50 = Col_Str(dr, "Anl50", 0)
                Me.Anl51 = Col_Str(dr, "Anl51", 0)
                Me.Anl52 = Col_Str(dr, "Anl52", 0)
                Me.Anl53 = Col_Str(dr, "Anl53", 0)
                Me.Anl54 = Col_Str(dr, "Anl54", 0)
                Me.Anl55 = Col_Str(dr, "Anl55", 0)
                Me.Anl56 = Col_Str(dr, "Anl56", 0)
                Me.Anl57 = Col_Str(dr, "Anl57", 0)
                Me.Anl58 = Col_Str(dr, "Anl58", 0)
                Me.Anl59 = Col_Str(dr, "Anl59", 0)
                Me.Anl60 = Col_Str(dr, "Anl60", 0)
                ' As in the other overload, the flag changes only after all sixty-seven
                ' assignments have succeeded.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            ' Reported and swallowed, so the caller learns of a failure only through the unchanged
            ' NoMatch and the message.
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function


    '--------------------------------------------
    'Insert with Keys
    '--------------------------------------------
    Public Function Insert() As Boolean
        ' Writes the current property values as a new row through the backend chosen by
        ' dbAdressen.IsMySQL. True means the INSERT ran without an exception. The key of the new
        ' row is not fetched, so code that needs the new AnlID has to read the row back
        ' separately.
        Dim N As String = "Function Tab_Anlagen.Insert "
        Dim ret As Boolean = False
        Try
            ' The backend is chosen at call time, in the same way as for reads.
            If dbAdressen.IsMySQL = True Then
                ret = InsertMySQL()
            Else
                ret = InsertAccess()
            End If
        Catch ex As Exception
            ' Both variants catch their own exceptions, so ret stays False here only if the
            ' dispatch itself fails.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Insert with Keys
    '--------------------------------------------
    Private Function InsertAccess() As Boolean
        ' ret starts False and becomes True only after ExecuteScalar has returned; a missing
        ' connection returns False without a message.
        Dim N As String = "Function Tab_Anlagen.InsertAccess "
        Dim ret As Boolean = False
        Try
            Dim dbConn As OleDbConnection = dbAdressen.getConnOleDB()                   'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                    'close at the end
                    ' AnlID is not in the column list, so the database side supplies the key of
                    ' the new row. OleDb ? placeholders are positional: parameter names are
                    ' ignored and values bind in the order they are added. The Parameters.Add
                    ' calls below must therefore follow this column list exactly.
                    Dim sSql As String = "INSERT INTO " & Me.TableName & " ([ObjID], [GUID], [AnlTypeID], [Hinweis], [LetzteWartung], [Spezielles], [Anl01], [Anl02], [Anl03], [Anl04], [Anl05], [Anl06], [Anl07], [Anl08], [Anl09], [Anl10], [Anl11], [Anl12], [Anl13], [Anl14], [Anl15], [Anl16], [Anl17], [Anl18], [Anl19], [Anl20], [Anl21], [Anl22], [Anl23], [Anl24], [Anl25], [Anl26], [Anl27], [Anl28], [Anl29], [Anl30], [Anl31], [Anl32], [Anl33], [Anl34], [Anl35], [Anl36], [Anl37], [Anl38], [Anl39], [Anl40], [Anl41], [Anl42], [Anl43], [Anl44], [Anl45], [Anl46], [Anl47], [Anl48], [Anl49], [Anl50], [Anl51], [Anl52], [Anl53], [Anl54], [Anl55], [Anl56], [Anl57], [Anl58], [Anl59], [Anl60]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    Using dbCmd As OleDbCommand = New OleDbCommand(sSql, dbConn)     'Insert-Command
                        ' Added in column order: ObjID, GUID, AnlTypeID, Hinweis, the date,
                        ' Spezielles, then Anl01 to Anl60. Moving one call moves a value into a
                        ' different column.
                        dbCmd.Parameters.Add("@ObjID", OleDbType.Integer).Value = Me.ObjID
                        ' GUID is sent through c_left with 36, compared with 50 for the Anl slots.
                        dbCmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = c_left(Me.GUID, 36)
                        dbCmd.Parameters.Add("@AnlTypeID", OleDbType.Integer).Value = Me.AnlTypeID
                        ' Hinweis and Spezielles both go through c_left with 0 as the limit
                        ' argument, in every insert and update variant.
                        dbCmd.Parameters.Add("@Hinweis", OleDbType.VarChar).Value = c_left(Me.Hinweis, 0)
                        ' CmdPars_AddDate receives the name without the @ prefix. It is called
                        ' between Hinweis and Spezielles, so whatever it adds lands in the fifth
                        ' position, matching the fifth column, LetzteWartung.
                        CmdPars_AddDate(dbCmd, "LetzteWartung", Me.LetzteWartung)
                        dbCmd.Parameters.Add("@Spezielles", OleDbType.VarChar).Value = c_left(Me.Spezielles, 0)
                        ' Every Anl slot is typed VarChar and passed through c_left with 50.
                        dbCmd.Parameters.Add("@Anl01", OleDbType.VarChar).Value = c_left(Me.Anl01, 50)
                        dbCmd.Parameters.Add("@Anl02", OleDbType.VarChar).Value = c_left(Me.Anl02, 50)
                        dbCmd.Parameters.Add("@Anl03", OleDbType.VarChar).Value = c_left(Me.Anl03, 50)
                        dbCmd.Parameters.Add("@Anl04", OleDbType.VarChar).Value = c_left(Me.Anl04, 50)
                        dbCmd.Parameters.Add("@Anl05", OleDbType.VarChar).Value = c_left(Me.Anl05, 50)
                        dbCmd.Parameters.Add("@Anl06", OleDbType.VarChar).Value = c_left(Me.Anl06, 50)
                        dbCmd.Parameters.Add("@Anl07", OleDbType.VarChar).Value = c_left(Me.Anl07, 50)
                        dbCmd.Parameters.Add("@Anl08", OleDbType.VarChar).Value = c_left(Me.Anl08, 50)
                        dbCmd.Parameters.Add("@Anl09", OleDbType.VarChar).Value = c_left(Me.Anl09, 50)
                        dbCmd.Parameters.Add("@Anl10", OleDbType.VarChar).Value = c_left(Me.Anl10, 50)
                        dbCmd.Parameters.Add("@Anl11", OleDbType.VarChar).Value = c_left(Me.Anl11, 50)
                        dbCmd.Parameters.Add("@Anl12", OleDbType.VarChar).Value = c_left(Me.Anl12, 50)
                        dbCmd.Parameters.Add("@Anl13", OleDbType.VarChar).Value = c_left(Me.Anl13, 50)
                        dbCmd.Parameters.Add("@Anl14", OleDbType.VarChar).Value = c_left(Me.Anl14, 50)
                        dbCmd.Parameters.Add("@Anl15", OleDbType.VarChar).Value = c_left(Me.Anl15, 50)
                        dbCmd.Parameters.Add("@Anl16", OleDbType.VarChar).Value = c_left(Me.Anl16, 50)
                        dbCmd.Parameters.Add("@Anl17", OleDbType.VarChar).Value = c_left(Me.Anl17, 50)
                        dbCmd.Parameters.Add("@Anl18", OleDbType.VarChar).Value = c_left(Me.Anl18, 50)
                        dbCmd.Parameters.Add("@Anl19", OleDbType.VarChar).Value = c_left(Me.Anl19, 50)
                        dbCmd.Parameters.Add("@Anl20", OleDbType.VarChar).Value = c_left(Me.Anl20, 50)
                        dbCmd.Parameters.Add("@Anl21", OleDbType.VarChar).Value = c_left(Me.Anl21, 50)
                        dbCmd.Parameters.Add("@Anl22", OleDbType.VarChar).Value = c_left(Me.Anl22, 50)
                        dbCmd.Parameters.Add("@Anl23", OleDbType.VarChar).Value = c_left(Me.Anl23, 50)
                        dbCmd.Parameters.Add("@Anl24", OleDbType.VarChar).Value = c_left(Me.Anl24, 50)
                        dbCmd.Parameters.Add("@Anl25", OleDbType.VarChar).Value = c_left(Me.Anl25, 50)
                        dbCmd.Parameters.Add("@Anl26", OleDbType.VarChar).Value = c_left(Me.Anl26, 50)
                        dbCmd.Parameters.Add("@Anl27", OleDbType.VarChar).Value = c_left(Me.Anl27, 50)
                        dbCmd.Parameters.Add("@Anl28", OleDbType.VarChar).Value = c_left(Me.Anl28, 50)
                        dbCmd.Parameters.Add("@Anl29", OleDbType.VarChar).Value = c_left(Me.Anl29, 50)
                        dbCmd.Parameters.Add("@Anl30", OleDbType.VarChar).Value = c_left(Me.Anl30, 50)
                        dbCmd.Parameters.Add("@Anl31", OleDbType.VarChar).Value = c_left(Me.Anl31, 50)
                        dbCmd.Parameters.Add("@Anl32", OleDbType.VarChar).Value = c_left(Me.Anl32, 50)
                        dbCmd.Parameters.Add("@Anl33", OleDbType.VarChar).Value = c_left(Me.Anl33, 50)
                        dbCmd.Parameters.Add("@Anl34", OleDbType.VarChar).Value = c_left(Me.Anl34, 50)
                        dbCmd.Parameters.Add("@Anl35", OleDbType.VarChar).Value = c_left(Me.Anl35, 50)
                        dbCmd.Parameters.Add("@Anl36", OleDbType.VarChar).Value = c_left(Me.Anl36, 50)
                        dbCmd.Parameters.Add("@Anl37", OleDbType.VarChar).Value = c_left(Me.Anl37, 50)
                        dbCmd.Parameters.Add("@Anl38", OleDbType.VarChar).Value = c_left(Me.Anl38, 50)
                        dbCmd.Parameters.Add("@Anl39", OleDbType.VarChar).Value = c_left(Me.Anl39, 50)
                        dbCmd.Parameters.Add("@Anl40", OleDbType.VarChar).Value = c_left(Me.Anl40, 50)
                        dbCmd.Parameters.Add("@Anl41", OleDbType.VarChar).Value = c_left(Me.Anl41, 50)
                        dbCmd.Parameters.Add("@Anl42", OleDbType.VarChar).Value = c_left(Me.Anl42, 50)
                        dbCmd.Parameters.Add("@Anl43", OleDbType.VarChar).Value = c_left(Me.Anl43, 50)
                        dbCmd.Parameters.Add("@Anl44", OleDbType.VarChar).Value = c_left(Me.Anl44, 50)
                        dbCmd.Parameters.Add("@Anl45", OleDbType.VarChar).Value = c_left(Me.Anl45, 50)
                        dbCmd.Parameters.Add("@Anl46", OleDbType.VarChar).Value = c_left(Me.Anl46, 50)
                        dbCmd.Parameters.Add("@Anl47", OleDbType.VarChar).Value = c_left(Me.Anl47, 50)
                        dbCmd.Parameters.Add("@Anl48", OleDbType.VarChar).Value = c_left(Me.Anl48, 50)
                        dbCmd.Parameters.Add("@Anl49", OleDbType.VarChar).Value = c_left(Me.Anl49, 50)
                        dbCmd.Parameters.Add("@Anl50", OleDbType.VarChar).Value = c_left(Me.Anl50, 50)
                        dbCmd.Parameters.Add("@Anl51", OleDbType.VarChar).Value = c_left(Me.Anl51, 50)
                        dbCmd.Parameters.Add("@Anl52", OleDbType.VarChar).Value = c_left(Me.Anl52, 50)
                        dbCmd.Parameters.Add("@Anl53", OleDbType.VarChar).Value = c_left(Me.Anl53, 50)
                        dbCmd.Parameters.Add("@Anl54", OleDbType.VarChar).Value = c_left(Me.Anl54, 50)
                        dbCmd.Parameters.Add("@Anl55", OleDbType.VarChar).Value = c_left(Me.Anl55, 50)
                        dbCmd.Parameters.Add("@Anl56", OleDbType.VarChar).Value = c_left(Me.Anl56, 50)
                        dbCmd.Parameters.Add("@Anl57", OleDbType.VarChar).Value = c_left(Me.Anl57, 50)
                        dbCmd.Parameters.Add("@Anl58", OleDbType.VarChar).Value = c_left(Me.Anl58, 50)
                        dbCmd.Parameters.Add("@Anl59", OleDbType.VarChar).Value = c_left(Me.Anl59, 50)
                        dbCmd.Parameters.Add("@Anl60", OleDbType.VarChar).Value = c_left(Me.Anl60, 50)
                        Try
                            ' The connection is opened only after all parameters are built, so a
                            ' failure while building them never leaves an open connection.
                            dbConn.Open()
                            ' ExecuteScalar runs the INSERT and its return value is discarded, so
                            ' success is judged only by the absence of an exception.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ' Set last, after Close, so a failure while closing also yields False
                            ' even though the row may already be written.
                            ret = True
                        Catch ex As Exception
                            ' Closes before reporting; the surrounding Using would dispose the
                            ' connection anyway.
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Catches failures outside the inner block, such as in getConnOleDB, c_left or
            ' CmdPars_AddDate while parameters are built.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Insert with Keys
    '--------------------------------------------
    Private Function InsertMySQL() As Boolean
        ' Same flow as InsertAccess but with named @ placeholders. The MySQL provider binds
        ' parameters by name, so the order of the AddWithValue calls is not tied to the column
        ' order. Each @name in the VALUES list still needs a parameter with exactly that name.
        Dim N As String = "Function Tab_Anlagen.InsertMySQL "
        Dim ret As Boolean = False
        Try
            Dim dbConn As MySqlConnection = dbAdressen.getConnMySQL()                   'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                    'close at the end
                    ' Backticks quote the column names for MySQL, where the OleDb text uses square
                    ' brackets; the column lists of both inserts must stay identical.
                    Dim sSql As String = "INSERT INTO " & Me.TableName & " (`ObjID`, `GUID`, `AnlTypeID`, `Hinweis`, `LetzteWartung`, `Spezielles`, `Anl01`, `Anl02`, `Anl03`, `Anl04`, `Anl05`, `Anl06`, `Anl07`, `Anl08`, `Anl09`, `Anl10`, `Anl11`, `Anl12`, `Anl13`, `Anl14`, `Anl15`, `Anl16`, `Anl17`, `Anl18`, `Anl19`, `Anl20`, `Anl21`, `Anl22`, `Anl23`, `Anl24`, `Anl25`, `Anl26`, `Anl27`, `Anl28`, `Anl29`, `Anl30`, `Anl31`, `Anl32`, `Anl33`, `Anl34`, `Anl35`, `Anl36`, `Anl37`, `Anl38`, `Anl39`, `Anl40`, `Anl41`, `Anl42`, `Anl43`, `Anl44`, `Anl45`, `Anl46`, `Anl47`, `Anl48`, `Anl49`, `Anl50`, `Anl51`, `Anl52`, `Anl53`, `Anl54`, `Anl55`, `Anl56`, `Anl57`, `Anl58`, `Anl59`, `Anl60`) VALUES (@ObjID, @GUID, @AnlTypeID, @Hinweis, @LetzteWartung, @Spezielles, @Anl01, @Anl02, @Anl03, @Anl04, @Anl05, @Anl06, @Anl07, @Anl08, @Anl09, @Anl10, @Anl11, @Anl12, @Anl13, @Anl14, @Anl15, @Anl16, @Anl17, @Anl18, @Anl19, @Anl20, @Anl21, @Anl22, @Anl23, @Anl24, @Anl25, @Anl26, @Anl27, @Anl28, @Anl29, @Anl30, @Anl31, @Anl32, @Anl33, @Anl34, @Anl35, @Anl36, @Anl37, @Anl38, @Anl39, @Anl40, @Anl41, @Anl42, @Anl43, @Anl44, @Anl45, @Anl46, @Anl47, @Anl48, @Anl49, @Anl50, @Anl51, @Anl52, @Anl53, @Anl54, @Anl55, @Anl56, @Anl57, @Anl58, @Anl59, @Anl60)"
                    Using dbCmd As MySqlCommand = New MySqlCommand(sSql, dbConn)     'Insert-Command
                        ' AddWithValue takes the parameter type from the .NET value, Integer for
                        ' the IDs and String for the text fields, whereas the OleDb variant
                        ' declares the types explicitly.
                        dbCmd.Parameters.AddWithValue("@ObjID", Me.ObjID)
                        dbCmd.Parameters.AddWithValue("@GUID", c_left(Me.GUID, 36))
                        dbCmd.Parameters.AddWithValue("@AnlTypeID", Me.AnlTypeID)
                        dbCmd.Parameters.AddWithValue("@Hinweis", c_left(Me.Hinweis, 0))
                        ' The same helper accepts the MySqlCommand here and the OleDbCommand in
                        ' InsertAccess; it gets the name without @, while the statement refers to
                        ' @LetzteWartung.
                        CmdPars_AddDate(dbCmd, "LetzteWartung", Me.LetzteWartung)
                        dbCmd.Parameters.AddWithValue("@Spezielles", c_left(Me.Spezielles, 0))
                        ' Uses the same 50 limit per Anl slot as the OleDb path, so both backends
                        ' store the same values.
                        dbCmd.Parameters.AddWithValue("@Anl01", c_left(Me.Anl01, 50))
                        dbCmd.Parameters.AddWithValue("@Anl02", c_left(Me.Anl02, 50))
                        dbCmd.Parameters.AddWithValue("@Anl03", c_left(Me.Anl03, 50))
                        dbCmd.Parameters.AddWithValue("@Anl04", c_left(Me.Anl04, 50))
                        dbCmd.Parameters.AddWithValue("@Anl05", c_left(Me.Anl05, 50))
                        dbCmd.Parameters.AddWithValue("@Anl06", c_left(Me.Anl06, 50))
                        dbCmd.Parameters.AddWithValue("@Anl07", c_left(Me.Anl07, 50))
                        dbCmd.Parameters.AddWithValue("@Anl08", c_left(Me.Anl08, 50))
                        dbCmd.Parameters.AddWithValue("@Anl09", c_left(Me.Anl09, 50))
                        dbCmd.Parameters.AddWithValue("@Anl10", c_left(Me.Anl10, 50))
                        dbCmd.Parameters.AddWithValue("@Anl11", c_left(Me.Anl11, 50))
                        dbCmd.Parameters.AddWithValue("@Anl12", c_left(Me.Anl12, 50))
                        dbCmd.Parameters.AddWithValue("@Anl13", c_left(Me.Anl13, 50))
                        dbCmd.Parameters.AddWithValue("@Anl14", c_left(Me.Anl14, 50))
                        dbCmd.Parameters.AddWithValue("@Anl15", c_left(Me.Anl15, 50))
                        dbCmd.Parameters.AddWithValue("@Anl16", c_left(Me.Anl16, 50))
                        dbCmd.Parameters.AddWithValue("@Anl17", c_left(Me.Anl17, 50))
                        dbCmd.Parameters.AddWithValue("@Anl18", c_left(Me.Anl18, 50))
                        dbCmd.Parameters.AddWithValue("@Anl19", c_left(Me.Anl19, 50))
                        dbCmd.Parameters.AddWithValue("@Anl20", c_left(Me.Anl20, 50))
                        dbCmd.Parameters.AddWithValue("@Anl21", c_left(Me.Anl21, 50))
                        dbCmd.Parameters.AddWithValue("@Anl22", c_left(Me.Anl22, 50))
                        dbCmd.Parameters.AddWithValue("@Anl23", c_left(Me.Anl23, 50))
                        dbCmd.Parameters.AddWithValue("@Anl24", c_left(Me.Anl24, 50))
                        dbCmd.Parameters.AddWithValue("@Anl25", c_left(Me.Anl25, 50))
                        dbCmd.Parameters.AddWithValue("@Anl26", c_left(Me.Anl26, 50))
                        dbCmd.Parameters.AddWithValue("@Anl27", c_left(Me.Anl27, 50))
                        dbCmd.Parameters.AddWithValue("@Anl28", c_left(Me.Anl28, 50))
                        dbCmd.Parameters.AddWithValue("@Anl29", c_left(Me.Anl29, 50))
                        dbCmd.Parameters.AddWithValue("@Anl30", c_left(Me.Anl30, 50))
                        dbCmd.Parameters.AddWithValue("@Anl31", c_left(Me.Anl31, 50))
                        dbCmd.Parameters.AddWithValue("@Anl32", c_left(Me.Anl32, 50))
                        dbCmd.Parameters.AddWithValue("@Anl33", c_left(Me.Anl33, 50))
                        dbCmd.Parameters.AddWithValue("@Anl34", c_left(Me.Anl34, 50))
                        dbCmd.Parameters.AddWithValue("@Anl35", c_left(Me.Anl35, 50))
                        dbCmd.Parameters.AddWithValue("@Anl36", c_left(Me.Anl36, 50))
                        dbCmd.Parameters.AddWithValue("@Anl37", c_left(Me.Anl37, 50))
                        dbCmd.Parameters.AddWithValue("@Anl38", c_left(Me.Anl38, 50))
                        dbCmd.Parameters.AddWithValue("@Anl39", c_left(Me.Anl39, 50))
                        dbCmd.Parameters.AddWithValue("@Anl40", c_left(Me.Anl40, 50))
                        dbCmd.Parameters.AddWithValue("@Anl41", c_left(Me.Anl41, 50))
                        dbCmd.Parameters.AddWithValue("@Anl42", c_left(Me.Anl42, 50))
                        dbCmd.Parameters.AddWithValue("@Anl43", c_left(Me.Anl43, 50))
                        dbCmd.Parameters.AddWithValue("@Anl44", c_left(Me.Anl44, 50))
                        dbCmd.Parameters.AddWithValue("@Anl45", c_left(Me.Anl45, 50))
                        dbCmd.Parameters.AddWithValue("@Anl46", c_left(Me.Anl46, 50))
                        dbCmd.Parameters.AddWithValue("@Anl47", c_left(Me.Anl47, 50))
                        dbCmd.Parameters.AddWithValue("@Anl48", c_left(Me.Anl48, 50))
                        dbCmd.Parameters.AddWithValue("@Anl49", c_left(Me.Anl49, 50))
                        dbCmd.Parameters.AddWithValue("@Anl50", c_left(Me.Anl50, 50))
                        dbCmd.Parameters.AddWithValue("@Anl51", c_left(Me.Anl51, 50))
                        dbCmd.Parameters.AddWithValue("@Anl52", c_left(Me.Anl52, 50))
                        dbCmd.Parameters.AddWithValue("@Anl53", c_left(Me.Anl53, 50))
                        dbCmd.Parameters.AddWithValue("@Anl54", c_left(Me.Anl54, 50))
                        dbCmd.Parameters.AddWithValue("@Anl55", c_left(Me.Anl55, 50))
                        dbCmd.Parameters.AddWithValue("@Anl56", c_left(Me.Anl56, 50))
                        dbCmd.Parameters.AddWithValue("@Anl57", c_left(Me.Anl57, 50))
                        dbCmd.Parameters.AddWithValue("@Anl58", c_left(Me.Anl58, 50))
                        dbCmd.Parameters.AddWithValue("@Anl59", c_left(Me.Anl59, 50))
                        dbCmd.Parameters.AddWithValue("@Anl60", c_left(Me.Anl60, 50))
                        Try
                            dbConn.Open()
                            ' As in the OleDb variant, success means only that no exception was
                            ' raised; the returned value is ignored.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ret = True
                        Catch ex As Exception
                            ' Closes before reporting; disposal by the outer Using covers the
                            ' connection in any case.
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Reached by failures in getConnMySQL or while building parameters; ret stays False.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Update with Keys
    '--------------------------------------------
    Public Function Update() As Boolean
        ' Writes the current properties to the row whose key equals AnlID. True means the UPDATE
        ' ran without an exception. When no row has that AnlID, nothing changes and the result is
        ' still True.
        Dim N As String = "Function Tab_Anlagen.Update "
        Dim ret As Boolean = False
        Try
            ' Dispatches like Insert; only the MySQL variant is private, so the OleDb one can also
            ' be reached without this check.
            If dbAdressen.IsMySQL = True Then
                ret = UpdateMySQL()
            Else
                ret = UpdateAccess()
            End If
        Catch ex As Exception
            ' Both variants report their own errors, so this handler covers only the dispatch.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Update with Keys
    '--------------------------------------------
    Public Function UpdateAccess() As Boolean
        ' Public, unlike the other backend variants, so it can be called directly; it then uses
        ' OleDb regardless of dbAdressen.IsMySQL.
        Dim N As String = "Function Tab_Anlagen.Update "
        Dim ret As Boolean = False
        Try
            ' A Nothing connection returns False without a message, the same as in the other write
            ' methods.
            Dim dbConn As OleDbConnection = dbAdressen.getConnOleDB()                   'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                    'close at the end
                    ' The key is concatenated as an integer into the WHERE clause, so only the SET
                    ' values need placeholders. ObjID and AnlTypeID have none, which is why the
                    ' parameter list below starts with GUID. Example: AnlID 42 ends the statement
                    ' with "WHERE AnlID = 42".
                    Dim sSql As String = "UPDATE " & Me.TableName & " SET " &
                            " [GUID] = ?, [Hinweis] = ?, [LetzteWartung] = ?, [Spezielles] = ?, [Anl01] = ?, [Anl02] = ?, [Anl03] = ?, [Anl04] = ?, [Anl05] = ?, [Anl06] = ?, [Anl07] = ?, [Anl08] = ?, [Anl09] = ?, [Anl10] = ?, [Anl11] = ?, [Anl12] = ?, [Anl13] = ?, [Anl14] = ?, [Anl15] = ?, [Anl16] = ?, [Anl17] = ?, [Anl18] = ?, [Anl19] = ?, [Anl20] = ?, [Anl21] = ?, [Anl22] = ?, [Anl23] = ?, [Anl24] = ?, [Anl25] = ?, [Anl26] = ?, [Anl27] = ?, [Anl28] = ?, [Anl29] = ?, [Anl30] = ?, [Anl31] = ?, [Anl32] = ?, [Anl33] = ?, [Anl34] = ?, [Anl35] = ?, [Anl36] = ?, [Anl37] = ?, [Anl38] = ?, [Anl39] = ?, [Anl40] = ?, [Anl41] = ?, [Anl42] = ?, [Anl43] = ?, [Anl44] = ?, [Anl45] = ?, [Anl46] = ?, [Anl47] = ?, [Anl48] = ?, [Anl49] = ?, [Anl50] = ?, [Anl51] = ?, [Anl52] = ?, [Anl53] = ?, [Anl54] = ?, [Anl55] = ?, [Anl56] = ?, [Anl57] = ?, [Anl58] = ?, [Anl59] = ?, [Anl60] = ? " &
                            " WHERE AnlID = " & Me.AnlID
                    Using dbCmd As OleDbCommand = New OleDbCommand(sSql, dbConn)     'Update-Command
                        ' Bound by position again: GUID, Hinweis, the date, Spezielles, then Anl01
                        ' to Anl60, matching the SET order. A new SET column needs its Add call at
                        ' the same position.
                        dbCmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = c_left(Me.GUID, 36)
                        dbCmd.Parameters.Add("@Hinweis", OleDbType.VarChar).Value = c_left(Me.Hinweis, 0)
                        ' Called between Hinweis and Spezielles so that its parameter fills the
                        ' third placeholder, [LetzteWartung].
                        CmdPars_AddDate(dbCmd, "LetzteWartung", Me.LetzteWartung)
                        dbCmd.Parameters.Add("@Spezielles", OleDbType.VarChar).Value = c_left(Me.Spezielles, 0)
                        ' The Anl slots use the same c_left limit of 50 as the inserts, so an
                        ' updated row matches one inserted with the same values.
                        dbCmd.Parameters.Add("@Anl01", OleDbType.VarChar).Value = c_left(Me.Anl01, 50)
                        dbCmd.Parameters.Add("@Anl02", OleDbType.VarChar).Value = c_left(Me.Anl02, 50)
                        dbCmd.Parameters.Add("@Anl03", OleDbType.VarChar).Value = c_left(Me.Anl03, 50)
                        dbCmd.Parameters.Add("@Anl04", OleDbType.VarChar).Value = c_left(Me.Anl04, 50)
                        dbCmd.Parameters.Add("@Anl05", OleDbType.VarChar).Value = c_left(Me.Anl05, 50)
                        dbCmd.Parameters.Add("@Anl06", OleDbType.VarChar).Value = c_left(Me.Anl06, 50)
                        dbCmd.Parameters.Add("@Anl07", OleDbType.VarChar).Value = c_left(Me.Anl07, 50)
                        dbCmd.Parameters.Add("@Anl08", OleDbType.VarChar).Value = c_left(Me.Anl08, 50)
                        dbCmd.Parameters.Add("@Anl09", OleDbType.VarChar).Value = c_left(Me.Anl09, 50)
                        dbCmd.Parameters.Add("@Anl10", OleDbType.VarChar).Value = c_left(Me.Anl10, 50)
                        dbCmd.Parameters.Add("@Anl11", OleDbType.VarChar).Value = c_left(Me.Anl11, 50)
                        dbCmd.Parameters.Add("@Anl12", OleDbType.VarChar).Value = c_left(Me.Anl12, 50)
                        dbCmd.Parameters.Add("@Anl13", OleDbType.VarChar).Value = c_left(Me.Anl13, 50)
                        dbCmd.Parameters.Add("@Anl14", OleDbType.VarChar).Value = c_left(Me.Anl14, 50)
                        dbCmd.Parameters.Add("@Anl15", OleDbType.VarChar).Value = c_left(Me.Anl15, 50)
                        dbCmd.Parameters.Add("@Anl16", OleDbType.VarChar).Value = c_left(Me.Anl16, 50)
                        dbCmd.Parameters.Add("@Anl17", OleDbType.VarChar).Value = c_left(Me.Anl17, 50)
                        dbCmd.Parameters.Add("@Anl18", OleDbType.VarChar).Value = c_left(Me.Anl18, 50)
                        dbCmd.Parameters.Add("@Anl19", OleDbType.VarChar).Value = c_left(Me.Anl19, 50)
                        dbCmd.Parameters.Add("@Anl20", OleDbType.VarChar).Value = c_left(Me.Anl20, 50)
                        dbCmd.Parameters.Add("@Anl21", OleDbType.VarChar).Value = c_left(Me.Anl21, 50)
                        dbCmd.Parameters.Add("@Anl22", OleDbType.VarChar).Value = c_left(Me.Anl22, 50)
                        dbCmd.Parameters.Add("@Anl23", OleDbType.VarChar).Value = c_left(Me.Anl23, 50)
                        dbCmd.Parameters.Add("@Anl24", OleDbType.VarChar).Value = c_left(Me.Anl24, 50)
                        dbCmd.Parameters.Add("@Anl25", OleDbType.VarChar).Value = c_left(Me.Anl25, 50)
                        dbCmd.Parameters.Add("@Anl26", OleDbType.VarChar).Value = c_left(Me.Anl26, 50)
                        dbCmd.Parameters.Add("@Anl27", OleDbType.VarChar).Value = c_left(Me.Anl27, 50)
                        dbCmd.Parameters.Add("@Anl28", OleDbType.VarChar).Value = c_left(Me.Anl28, 50)
                        dbCmd.Parameters.Add("@Anl29", OleDbType.VarChar).Value = c_left(Me.Anl29, 50)
                        dbCmd.Parameters.Add("@Anl30", OleDbType.VarChar).Value = c_left(Me.Anl30, 50)
                        dbCmd.Parameters.Add("@Anl31", OleDbType.VarChar).Value = c_left(Me.Anl31, 50)
                        dbCmd.Parameters.Add("@Anl32", OleDbType.VarChar).Value = c_left(Me.Anl32, 50)
                        dbCmd.Parameters.Add("@Anl33", OleDbType.VarChar).Value = c_left(Me.Anl33, 50)
                        dbCmd.Parameters.Add("@Anl34", OleDbType.VarChar).Value = c_left(Me.Anl34, 50)
                        dbCmd.Parameters.Add("@Anl35", OleDbType.VarChar).Value = c_left(Me.Anl35, 50)
                        dbCmd.Parameters.Add("@Anl36", OleDbType.VarChar).Value = c_left(Me.Anl36, 50)
                        dbCmd.Parameters.Add("@Anl37", OleDbType.VarChar).Value = c_left(Me.Anl37, 50)
                        dbCmd.Parameters.Add("@Anl38", OleDbType.VarChar).Value = c_left(Me.Anl38, 50)
                        dbCmd.Parameters.Add("@Anl39", OleDbType.VarChar).Value = c_left(Me.Anl39, 50)
                        dbCmd.Parameters.Add("@Anl40", OleDbType.VarChar).Value = c_left(Me.Anl40, 50)
                        dbCmd.Parameters.Add("@Anl41", OleDbType.VarChar).Value = c_left(Me.Anl41, 50)
                        dbCmd.Parameters.Add("@Anl42", OleDbType.VarChar).Value = c_left(Me.Anl42, 50)
                        dbCmd.Parameters.Add("@Anl43", OleDbType.VarChar).Value = c_left(Me.Anl43, 50)
                        dbCmd.Parameters.Add("@Anl44", OleDbType.VarChar).Value = c_left(Me.Anl44, 50)
                        dbCmd.Parameters.Add("@Anl45", OleDbType.VarChar).Value = c_left(Me.Anl45, 50)
                        dbCmd.Parameters.Add("@Anl46", OleDbType.VarChar).Value = c_left(Me.Anl46, 50)
                        dbCmd.Parameters.Add("@Anl47", OleDbType.VarChar).Value = c_left(Me.Anl47, 50)
                        dbCmd.Parameters.Add("@Anl48", OleDbType.VarChar).Value = c_left(Me.Anl48, 50)
                        dbCmd.Parameters.Add("@Anl49", OleDbType.VarChar).Value = c_left(Me.Anl49, 50)
                        dbCmd.Parameters.Add("@Anl50", OleDbType.VarChar).Value = c_left(Me.Anl50, 50)
                        dbCmd.Parameters.Add("@Anl51", OleDbType.VarChar).Value = c_left(Me.Anl51, 50)
                        dbCmd.Parameters.Add("@Anl52", OleDbType.VarChar).Value = c_left(Me.Anl52, 50)
                        dbCmd.Parameters.Add("@Anl53", OleDbType.VarChar).Value = c_left(Me.Anl53, 50)
                        dbCmd.Parameters.Add("@Anl54", OleDbType.VarChar).Value = c_left(Me.Anl54, 50)
                        dbCmd.Parameters.Add("@Anl55", OleDbType.VarChar).Value = c_left(Me.Anl55, 50)
                        dbCmd.Parameters.Add("@Anl56", OleDbType.VarChar).Value = c_left(Me.Anl56, 50)
                        dbCmd.Parameters.Add("@Anl57", OleDbType.VarChar).Value = c_left(Me.Anl57, 50)
                        dbCmd.Parameters.Add("@Anl58", OleDbType.VarChar).Value = c_left(Me.Anl58, 50)
                        dbCmd.Parameters.Add("@Anl59", OleDbType.VarChar).Value = c_left(Me.Anl59, 50)
                        dbCmd.Parameters.Add("@Anl60", OleDbType.VarChar).Value = c_left(Me.Anl60, 50)
                        Try
                            dbConn.Open()
                            ' The UPDATE runs through ExecuteScalar and the affected-row count is
                            ' not read, so an AnlID that matches no row goes undetected.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ' Set only after Close has succeeded.
                            ret = True
                        Catch ex As Exception
                            ' Closes before reporting; the Using block would otherwise dispose the
                            ' connection on exit.
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Covers failures before the inner block, for example while building parameters.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Update with Keys
    '--------------------------------------------
    Private Function UpdateMySQL() As Boolean
        ' MySQL counterpart of UpdateAccess. Its @names bind by name, so the names must match
        ' between the SET list and the AddWithValue calls, while their order does not matter. With
        ' AnlID at its default 0, the statement ends in "WHERE AnlID = 0".
        Dim N As String = "Function Tab_Anlagen.Update "
        Dim ret As Boolean = False
        Try
            ' A Nothing connection returns False without running anything.
            Dim dbConn As MySqlConnection = dbAdressen.getConnMySQL()                   'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                    'close at the end
                    ' As in the OleDb text, ObjID and AnlTypeID are absent from the SET list and
                    ' the key is concatenated rather than bound.
                    Dim sSql As String = "UPDATE " & Me.TableName & " SET " &
                            " `GUID`=@GUID, `Hinweis`=@Hinweis, `LetzteWartung`=@LetzteWartung, `Spezielles`=@Spezielles, `Anl01`=@Anl01, `Anl02`=@Anl02, `Anl03`=@Anl03, `Anl04`=@Anl04, `Anl05`=@Anl05, `Anl06`=@Anl06, `Anl07`=@Anl07, `Anl08`=@Anl08, `Anl09`=@Anl09, `Anl10`=@Anl10, `Anl11`=@Anl11, `Anl12`=@Anl12, `Anl13`=@Anl13, `Anl14`=@Anl14, `Anl15`=@Anl15, `Anl16`=@Anl16, `Anl17`=@Anl17, `Anl18`=@Anl18, `Anl19`=@Anl19, `Anl20`=@Anl20, `Anl21`=@Anl21, `Anl22`=@Anl22, `Anl23`=@Anl23, `Anl24`=@Anl24, `Anl25`=@Anl25, `Anl26`=@Anl26, `Anl27`=@Anl27, `Anl28`=@Anl28, `Anl29`=@Anl29, `Anl30`=@Anl30, `Anl31`=@Anl31, `Anl32`=@Anl32, `Anl33`=@Anl33, `Anl34`=@Anl34, `Anl35`=@Anl35, `Anl36`=@Anl36, `Anl37`=@Anl37, `Anl38`=@Anl38, `Anl39`=@Anl39, `Anl40`=@Anl40, `Anl41`=@Anl41, `Anl42`=@Anl42, `Anl43`=@Anl43, `Anl44`=@Anl44, `Anl45`=@Anl45, `Anl46`=@Anl46, `Anl47`=@Anl47, `Anl48`=@Anl48, `Anl49`=@Anl49, `Anl50`=@Anl50, `Anl51`=@Anl51, `Anl52`=@Anl52, `Anl53`=@Anl53, `Anl54`=@Anl54, `Anl55`=@Anl55, `Anl56`=@Anl56, `Anl57`=@Anl57, `Anl58`=@Anl58, `Anl59`=@Anl59, `Anl60`=@Anl60 " &
                            " WHERE AnlID = " & Me.AnlID
                    Using dbCmd As MySqlCommand = New MySqlCommand(sSql, dbConn)     'Update-Command
                        ' GUID keeps the 36 limit used by every write path.
                        dbCmd.Parameters.AddWithValue("@GUID", c_left(Me.GUID, 36))
                        dbCmd.Parameters.AddWithValue("@Hinweis", c_left(Me.Hinweis, 0))
                        ' Adds the date parameter through the shared helper; the SET list expects
                        ' it as @LetzteWartung.
                        CmdPars_AddDate(dbCmd, "LetzteWartung", Me.LetzteWartung)
                        dbCmd.Parameters.AddWithValue("@Spezielles", c_left(Me.Spezielles, 0))
                        ' Each of the sixty slots maps to the @AnlNN of the same number in the SET
                        ' list.
                        dbCmd.Parameters.AddWithValue("@Anl01", c_left(Me.Anl01, 50))
                        dbCmd.Parameters.AddWithValue("@Anl02", c_left(Me.Anl02, 50))
                        dbCmd.Parameters.AddWithValue("@Anl03", c_left(Me.Anl03, 50))
                        dbCmd.Parameters.AddWithValue("@Anl04", c_left(Me.Anl04, 50))
                        dbCmd.Parameters.AddWithValue("@Anl05", c_left(Me.Anl05, 50))
                        dbCmd.Parameters.AddWithValue("@Anl06", c_left(Me.Anl06, 50))
                        dbCmd.Parameters.AddWithValue("@Anl07", c_left(Me.Anl07, 50))
                        dbCmd.Parameters.AddWithValue("@Anl08", c_left(Me.Anl08, 50))
                        dbCmd.Parameters.AddWithValue("@Anl09", c_left(Me.Anl09, 50))
                        dbCmd.Parameters.AddWithValue("@Anl10", c_left(Me.Anl10, 50))
                        dbCmd.Parameters.AddWithValue("@Anl11", c_left(Me.Anl11, 50))
                        dbCmd.Parameters.AddWithValue("@Anl12", c_left(Me.Anl12, 50))
                        dbCmd.Parameters.AddWithValue("@Anl13", c_left(Me.Anl13, 50))
                        dbCmd.Parameters.AddWithValue("@Anl14", c_left(Me.Anl14, 50))
                        dbCmd.Parameters.AddWithValue("@Anl15", c_left(Me.Anl15, 50))
                        dbCmd.Parameters.AddWithValue("@Anl16", c_left(Me.Anl16, 50))
                        dbCmd.Parameters.AddWithValue("@Anl17", c_left(Me.Anl17, 50))
                        dbCmd.Parameters.AddWithValue("@Anl18", c_left(Me.Anl18, 50))
                        dbCmd.Parameters.AddWithValue("@Anl19", c_left(Me.Anl19, 50))
                        dbCmd.Parameters.AddWithValue("@Anl20", c_left(Me.Anl20, 50))
                        dbCmd.Parameters.AddWithValue("@Anl21", c_left(Me.Anl21, 50))
                        dbCmd.Parameters.AddWithValue("@Anl22", c_left(Me.Anl22, 50))
                        dbCmd.Parameters.AddWithValue("@Anl23", c_left(Me.Anl23, 50))
                        dbCmd.Parameters.AddWithValue("@Anl24", c_left(Me.Anl24, 50))
                        dbCmd.Parameters.AddWithValue("@Anl25", c_left(Me.Anl25, 50))
                        dbCmd.Parameters.AddWithValue("@Anl26", c_left(Me.Anl26, 50))
                        dbCmd.Parameters.AddWithValue("@Anl27", c_left(Me.Anl27, 50))
                        dbCmd.Parameters.AddWithValue("@Anl28", c_left(Me.Anl28, 50))
                        dbCmd.Parameters.AddWithValue("@Anl29", c_left(Me.Anl29, 50))
                        dbCmd.Parameters.AddWithValue("@Anl30", c_left(Me.Anl30, 50))
                        dbCmd.Parameters.AddWithValue("@Anl31", c_left(Me.Anl31, 50))
                        dbCmd.Parameters.AddWithValue("@Anl32", c_left(Me.Anl32, 50))
                        dbCmd.Parameters.AddWithValue("@Anl33", c_left(Me.Anl33, 50))
                        dbCmd.Parameters.AddWithValue("@Anl34", c_left(Me.Anl34, 50))
                        dbCmd.Parameters.AddWithValue("@Anl35", c_left(Me.Anl35, 50))
                        dbCmd.Parameters.AddWithValue("@Anl36", c_left(Me.Anl36, 50))
                        dbCmd.Parameters.AddWithValue("@Anl37", c_left(Me.Anl37, 50))
                        dbCmd.Parameters.AddWithValue("@Anl38", c_left(Me.Anl38, 50))
                        dbCmd.Parameters.AddWithValue("@Anl39", c_left(Me.Anl39, 50))
                        dbCmd.Parameters.AddWithValue("@Anl40", c_left(Me.Anl40, 50))
                        dbCmd.Parameters.AddWithValue("@Anl41", c_left(Me.Anl41, 50))
                        dbCmd.Parameters.AddWithValue("@Anl42", c_left(Me.Anl42, 50))
                        dbCmd.Parameters.AddWithValue("@Anl43", c_left(Me.Anl43, 50))
                        dbCmd.Parameters.AddWithValue("@Anl44", c_left(Me.Anl44, 50))
                        dbCmd.Parameters.AddWithValue("@Anl45", c_left(Me.Anl45, 50))
                        dbCmd.Parameters.AddWithValue("@Anl46", c_left(Me.Anl46, 50))
                        dbCmd.Parameters.AddWithValue("@Anl47", c_left(Me.Anl47, 50))
                        dbCmd.Parameters.AddWithValue("@Anl48", c_left(Me.Anl48, 50))
                        dbCmd.Parameters.AddWithValue("@Anl49", c_left(Me.Anl49, 50))
                        dbCmd.Parameters.AddWithValue("@Anl50", c_left(Me.Anl50, 50))
                        dbCmd.Parameters.AddWithValue("@Anl51", c_left(Me.Anl51, 50))
                        dbCmd.Parameters.AddWithValue("@Anl52", c_left(Me.Anl52, 50))
                        dbCmd.Parameters.AddWithValue("@Anl53", c_left(Me.Anl53, 50))
                        dbCmd.Parameters.AddWithValue("@Anl54", c_left(Me.Anl54, 50))
                        dbCmd.Parameters.AddWithValue("@Anl55", c_left(Me.Anl55, 50))
                        dbCmd.Parameters.AddWithValue("@Anl56", c_left(Me.Anl56, 50))
                        dbCmd.Parameters.AddWithValue("@Anl57", c_left(Me.Anl57, 50))
                        dbCmd.Parameters.AddWithValue("@Anl58", c_left(Me.Anl58, 50))
                        dbCmd.Parameters.AddWithValue("@Anl59", c_left(Me.Anl59, 50))
                        dbCmd.Parameters.AddWithValue("@Anl60", c_left(Me.Anl60, 50))
                        Try
                            dbConn.Open()
                            ' The result of ExecuteScalar is ignored; only an exception marks
                            ' failure.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ret = True
                        Catch ex As Exception
                            ' Closes before reporting, as in the other write variants.
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Catches failures in getConnMySQL or in building parameters; ret stays False.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Delete by filter
    '--------------------------------------------
    Public Function DeleteByFilter(sFilter As String) As Boolean
        ' Runs the statement built by SQL_GetDelStr from TableName and sFilter once; a filter that
        ' matches several rows is not narrowed here. True means the command ran without an
        ' exception, including when nothing matched. The loaded properties and NoMatch are left as
        ' they are, so the object still holds the data of a deleted record.
        Dim N As String = "Function Tab_Anlagen.DeleteByFilter "
        Dim ret As Boolean = False
        Try
            ' Chooses the backend at call time, like the other public operations.
            If dbAdressen.IsMySQL = True Then
                ret = DeleteByFilterMySQL(sFilter)
            Else
                ret = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            ' Both variants catch their own exceptions, so ret reaches the caller as False mostly
            ' through their own failure paths.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Delete by filter
    '--------------------------------------------
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        ' Takes its own connection like the other variants; if getConnOleDB returns Nothing, the
        ' function returns False without a message.
        Dim N As String = "Function Tab_Anlagen.DeleteByFilterMySQL "
        Dim ret As Boolean = False
        Try
            Dim dbConn As OleDbConnection = dbAdressen.getConnOleDB()            'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                'close at the end
                    ' The delete text is built by the same helper on both backends, so the filter
                    ' must be valid for Access and MySQL alike.
                    Dim sSql As String = SQL_GetDelStr(Me.TableName, sFilter)
                    Using dbCmd As OleDbCommand = New OleDbCommand(sSql, dbConn)    'Delete-Command
                        Try
                            dbConn.Open()
                            ' ExecuteScalar runs the DELETE; the number of removed rows is not
                            ' read.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ret = True
                        Catch ex2 As Exception
                            ' Closes before reporting the error, so the connection is not left
                            ' open while the message is shown.
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            msgError(ex2, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Covers failures in getConnOleDB or SQL_GetDelStr; ret stays False.
            msgError(ex, "")
        End Try
        Return ret
    End Function

    '--------------------------------------------
    'Delete by filter
    '--------------------------------------------
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        ' Same steps as the OleDb variant, using MySqlConnection and MySqlCommand; both share
        ' SQL_GetDelStr, so the filter text must suit both backends.
        Dim N As String = "Function Tab_Anlagen.DeleteByFilterAccess "
        Dim ret As Boolean = False
        Try
            ' A Nothing connection skips the delete and returns False.
            Dim dbConn As MySqlConnection = dbAdressen.getConnMySQL()            'Connection to db
            If Not IsNothing(dbConn) Then
                Using dbConn                                'close at the end
                    Dim sSql As String = SQL_GetDelStr(Me.TableName, sFilter)
                    Using dbCmd As MySqlCommand = New MySqlCommand(sSql, dbConn)    'Delete-Command
                        Try
                            dbConn.Open()
                            ' As on the OleDb path, success means only that no exception occurred;
                            ' zero deleted rows still yields True.
                            dbCmd.ExecuteScalar()
                            dbConn.Close()
                            ret = True
                        Catch ex2 As Exception
                            If dbConn.State <> ConnectionState.Closed Then dbConn.Close()
                            ' Reports and swallows the error; the caller sees only the False
                            ' result.
                            msgError(ex2, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Reached by failures before the command runs, such as in getConnMySQL or
            ' SQL_GetDelStr.
            msgError(ex, "")
        End Try
        Return ret
    End Function

End Class
