' Maps one row of the AnlagenMesswerte table onto properties: a set of header columns plus sixty
' text columns, Messw01 to Messw60. It reads, inserts, updates and deletes that row on either a
' MySQL or an OleDb backend. Each public operation asks dbAdressen.IsMySQL which backend is active
' and forwards to a matching private pair of methods. The two methods of a pair build nearly the
' same SQL and differ only in identifier quoting, parameter style and ADO.NET types. Reads copy a
' row through the ReadData overloads and report success through the shared NoMatch flag. Writes
' send the current property values as parameters and return a Boolean, and every error goes to
' msgError and is swallowed, so callers only ever see False or NoMatch, never an exception.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

''' <summary>
''' MustInherit, so only a derived class can be instantiated; a derived constructor that names no
''' base constructor runs New() implicitly. One instance holds exactly one row at a time, and every
''' read or write works on whatever the properties hold at that moment, so the order in which a
''' caller sets properties, reads and writes decides which row is touched.
''' </summary>
Public MustInherit Class Tab_AnlagenMesswerte_Base

    ''' <summary>
    ''' Group name handed to DB_Check_Init by both constructors and read nowhere else, so changing
    ''' it after construction has no effect on this object. Base constructors run before a derived
    ''' class's own field initializers, so a derived initializer cannot change the value the
    ''' constructor sees.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE built here. Any other
    ''' value must therefore name a table with the same columns, written in a form both backends
    ''' accept without quoting.
    ''' </summary>
    Public Property TableName As String = "AnlagenMesswerte"

    ''' <summary>
    ''' Result flag of the read path. Each backend read sets it True before querying, and only
    ''' ReadData sets it False, after a row has been copied. It therefore stays True on a missing
    ''' connection, an empty result or an error before the copy completes. Insert, Update and Delete
    ''' never touch it, so after a write it still reflects the last read.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Primärschlüssel
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MessID As Int32 = 0

    ''' <summary>
    ''' The header fields from here to Bemerkung are copied from and to columns of the same name.
    ''' MessID is filled by ReadData but appears in no INSERT or UPDATE column list, so writes never
    ''' change it and Insert never puts a new key back into it.
    ''' </summary>
    Property AnlID As Int32 = 0

    ''' <summary>
    ''' Serves as the row's key for Read, the GUID constructor and the WHERE clause of both update
    ''' methods. It must hold the stored row's value before Update is called.
    ''' </summary>
    Property GUID As String = ""

    Property BerichtNr As Int32 = 0

    Property Belegart As String = ""

    ''' <summary>
    ''' Has no initializer, so a fresh object holds the default Date value (1 January of year 1)
    ''' until a read or the caller sets it. Insert and Update pass whatever it holds to
    ''' CmdPars_AddDate.
    ''' </summary>
    Property Datum As Date

    Property MitarbeiterNr As Int32 = 0

    Property KurzBemerkung As String = ""

    Property Bemerkung As String = ""

    ''' <summary>
    ''' Messw01 to Messw60 are plain strings. Every write path passes each of them through c_left
    ''' with a limit of 50, and both ReadData overloads fill each from the column of the same name.
    ''' </summary>
    Property Messw01 As String = ""

    Property Messw02 As String = ""

    Property Messw03 As String = ""

    Property Messw04 As String = ""

    Property Messw05 As String = ""

    Property Messw06 As String = ""

    Property Messw07 As String = ""

    Property Messw08 As String = ""

    Property Messw09 As String = ""

    Property Messw10 As String = ""

    Property Messw11 As String = ""

    Property Messw12 As String = ""

    Property Messw13 As String = ""

    Property Messw14 As String = ""

    Property Messw15 As String = ""

    Property Messw16 As String = ""

    Property Messw17 As String = ""

    Property Messw18 As String = ""

    Property Messw19 As String = ""

    Property Messw20 As String = ""

    Property Messw21 As String = ""

    Property Messw22 As String = ""

    Property Messw23 As String = ""

    Property Messw24 As String = ""

    Property Messw25 As String = ""

    Property Messw26 As String = ""

    Property Messw27 As String = ""

    Property Messw28 As String = ""

    Property Messw29 As String = ""

    Property Messw30 As String = ""

    Property Messw31 As String = ""

    Property Messw32 As String = ""

    Property Messw33 As String = ""

    Property Messw34 As String = ""

    Property Messw35 As String = ""

    Property Messw36 As String = ""

    Property Messw37 As String = ""

    Property Messw38 As String = ""

    Property Messw39 As String = ""

    Property Messw40 As String = ""

    Property Messw41 As String = ""

    Property Messw42 As String = ""

    Property Messw43 As String = ""

    Property Messw44 As String = ""

    Property Messw45 As String = ""

    Property Messw46 As String = ""

    Property Messw47 As String = ""

    Property Messw48 As String = ""

    Property Messw49 As String = ""

    Property Messw50 As String = ""

    Property Messw51 As String = ""

    Property Messw52 As String = ""

    Property Messw53 As String = ""

    Property Messw54 As String = ""

    Property Messw55 As String = ""

    Property Messw56 As String = ""

    Property Messw57 As String = ""

    Property Messw58 As String = ""

    Property Messw59 As String = ""

    Property Messw60 As String = ""

    ''' <summary>
    ''' Only prepares the database group. All properties keep their initial values and NoMatch stays
    ''' False until a read runs, so a False NoMatch on a fresh object does not mean a row was
    ''' loaded.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)

    End Sub

    ''' <summary>
    ''' Prepares the group and then loads the row whose GUID equals _GUID; because a constructor
    ''' cannot return a value, the outcome is left in NoMatch. An exception escaping to this level
    ''' forces NoMatch to True. Failures inside ReadByFilter are already caught there and leave
    ''' NoMatch as the backend method set it.
    ''' </summary>
    Public Sub New(ByVal _GUID As String)
        Dim Methode As String = "Sub Tab_AnlagenMesswerte.new "
        Try
            DB_Check_Init(DBGrp)

            GUID = _GUID
            ' Single quotes are doubled so the value stays inside the SQL string literal. For
            ' example, _GUID = a'b yields the filter GUID = 'a''b'.
            Dim sFilter As String = "GUID = '" & Replace(GUID, "'", "''") & "'"
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            ' Guarantees that callers checking NoMatch after construction see "not found" when
            ' preparation or the lookup threw here.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as the GUID constructor but without DB_Check_Init, so it relies on a constructor
    ''' having run that call on this instance, which both constructors do. Returns True only when a
    ''' row was found and every column was copied.
    ''' </summary>
    Public Function Read(ByVal _GUID As String) As Boolean
        Dim Methode As String = "Function Tab_AnlagenMesswerte.Read "

        Try
            ' GUID is overwritten before the query runs. After a miss, the object therefore holds
            ' the requested GUID together with whatever the other properties held before, and a
            ' following Update would target that requested GUID.
            GUID = _GUID

            ' Same quote doubling as in the constructor, so a GUID containing an apostrophe cannot
            ' end the literal early.
            Dim sFilter As String = "GUID = '" & Replace(GUID, "'", "''") & "'"
            ReadByFilter(sFilter, "")

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Returns whatever NoMatch holds after ReadByFilter; any error was already reported there.
        Return Not NoMatch
    End Function


    ''' <summary>
    ''' Loads the first row matching a raw SQL condition into the properties. sFilter and sOrderBy
    ''' are passed unchanged to SQL_getSelectStr, so the caller must quote and escape literal values
    ''' itself, as Read does. The result comes from NoMatch rather than from the backend method's
    ''' return value, which always mirrors the same flag.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.ReadByFilter " & sFilter
        Try
            ' The backend is decided anew on every call, so if dbAdressen changes backend between
            ' calls, this object follows it.
            If dbAdressen.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            ' A failure caught here leaves NoMatch exactly as the backend method had set it.
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' OleDb read path. It builds the SELECT, runs it and hands the reader to the OleDb overload of
    ''' ReadData, which alone decides whether a match was found.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim FncNam As String = "Function Tab_AnlagenMesswerte.ReadByFilterAccess " & sFilter
        Try
            ' Reset first so that a False left from an earlier successful read cannot report
            ' success when this query never reaches ReadData.
            NoMatch = True

            ' When no connection is returned, the whole block is skipped and the method reports no
            ' match, because NoMatch is already True.
            Dim conn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                ' Using disposes the connection when the block ends, so each call needs its own
                ' connection from getConnOleDB, one this method is free to dispose.
                Using conn

                    'Anlegen des OleDBCommand Objekts
                    Dim sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    ' The SELECT comes entirely from SQL_getSelectStr with the given filter and
                    ' order; the two numeric arguments are passed as zero on both backends.
                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        Try
                            ' Open, execute and read share an inner Try, so a failed open or query
                            ' is reported without ever reaching ReadData, and NoMatch then stays
                            ' True.
                            conn.Open()

                            'Abholen der Daten
                            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
                            ' dr is declared as OleDbDataReader, so this call binds at compile
                            ' time to the OleDb overload of ReadData.
                            ReadData(dr)

                            ' If an exception skips this line, the Using blocks still dispose the
                            ' command and the connection.
                            conn.Close()

                        Catch ex As Exception
                            ' Reported here instead of rethrown, so ReadByFilter and Read only
                            ' learn of the failure through NoMatch.
                            msgError(ex, "")
                        End Try

                    End Using

                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' Mirrors NoMatch; ReadByFilter ignores this value and reads NoMatch directly.
        Return Not NoMatch
    End Function

    ''' <summary>
    ''' MySQL counterpart of ReadByFilterAccess with the same steps and the same NoMatch handling.
    ''' Only the connection, command and reader types differ, so any change to one of the two should
    ''' be made to both.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        Dim FncNam As String = "Function Tab_AnlagenMesswerte.Read "
        Try
            ' Same reset as on the OleDb path, so a missing connection or an early failure reports
            ' no match.
            NoMatch = True

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                ' Disposed at the end of the block, so getConnMySQL must also supply a separate,
                ' disposable connection on each call.
                Using conn

                    'Anlegen des MySqlCommand Objekts
                    Dim sSQL = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As New MySqlCommand(sSQL, conn)

                        Try
                            conn.Open()

                            'Abholen der Daten
                            Dim dr As MySqlDataReader = cmd.ExecuteReader
                            ' dr is a MySqlDataReader, so this call binds to the MySQL overload of
                            ' ReadData.
                            ReadData(dr)

                            conn.Close()

                        Catch ex As Exception
                            ' Reported and swallowed; the caller sees only NoMatch.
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
    ''' Befüllt die Eigenschaften mit den Daten aus dem DataReader-Objekt
    ''' </summary>
    ''' <param name="dr">Das DataReader-Objekt (verbunden mit der Datenbank)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadData(ByVal dr As OleDbDataReader) As Boolean
        ' Copies one row from the reader into the properties and sets NoMatch. dr.Read is called
        ' exactly once, so only the first row of a multi-row result is used, and which row comes
        ' first depends on the ORDER BY built from sOrderBy. A caller holding its own reader can
        ' call ReadData repeatedly to step through rows, one per call, and gets False once the
        ' rows run out.
        Dim FncNam As String = "Function Tab_ArtikelTree.ReadData "

        Try
            If dr.Read Then
                ' Assignments run in column order. If a column helper throws partway through, the
                ' earlier properties already hold the new row's values, the later ones keep their
                ' old values, and NoMatch stays as it was before this call.
                MessID = Col_int(dr, "MessID")
                AnlID = Col_int(dr, "AnlID")
                GUID = Col_Str(dr, "GUID", 0)
                BerichtNr = Col_int(dr, "BerichtNr")
                Belegart = Col_Str(dr, "Belegart", 0)
                Datum = Col_date(dr, "Datum")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                KurzBemerkung = Col_Str(dr, "KurzBemerkung", 0)
                Bemerkung = Col_Str(dr, "Bemerkung", 0)
                Messw01 = Col_Str(dr, "Messw01", 0)
                Messw02 = Col_Str(dr, "Messw02", 0)
                Messw03 = Col_Str(dr, "Messw03", 0)
                Messw04 = Col_Str(dr, "Messw04", 0)
                Messw05 = Col_Str(dr, "Messw05", 0)
                Messw06 = Col_Str(dr, "Messw06", 0)
                Messw07 = Col_Str(dr, "Messw07", 0)
                Messw08 = Col_Str(dr, "Messw08", 0)
                Messw09 = Col_Str(dr, "Messw09", 0)
                Messw10 = Col_Str(dr, "Messw10", 0)
                Messw11 = Col_Str(dr, "Messw11", 0)
                Messw12 = Col_Str(dr, "Messw12", 0)
                Messw13 = Col_Str(dr, "Messw13", 0)
                Messw14 = Col_Str(dr, "Messw14", 0)
                Messw15 = Col_Str(dr, "Messw15", 0)
                Messw16 = Col_Str(dr, "Messw16", 0)
                Messw17 = Col_Str(dr, "Messw17", 0)
                Messw18 = Col_Str(dr, "Messw18", 0)
                Messw19 = Col_Str(dr, "Messw19", 0)
                Messw20 = Col_Str(dr, "Messw20", 0)
                Messw21 = Col_Str(dr, "Messw21", 0)
                Messw22 = Col_Str(dr, "Messw22", 0)
                Messw23 = Col_Str(dr, "Messw23", 0)
                Messw24 = Col_Str(dr, "Messw24", 0)
                Messw25 = Col_Str(dr, "Messw25", 0)
                Messw26 = Col_Str(dr, "Messw26", 0)
                Messw27 = Col_Str(dr, "Messw27", 0)
                Messw28 = Col_Str(dr, "Messw28", 0)
                Messw29 = Col_Str(dr, "Messw29", 0)
                Messw30 = Col_Str(dr, "Messw30", 0)
                Messw31 = Col_Str(dr, "Messw31", 0)
                Messw32 = Col_Str(dr, "Messw32", 0)
                Messw33 = Col_Str(dr, "Messw33", 0)
                Messw34 = Col_Str(dr, "Messw34", 0)
                Messw35 = Col_Str(dr, "Messw35", 0)
                Messw36 = Col_Str(dr, "Messw36", 0)
                Messw37 = Col_Str(dr, "Messw37", 0)
                Messw38 = Col_Str(dr, "Messw38", 0)
                Messw39 = Col_Str(dr, "Messw39", 0)
                Messw40 = Col_Str(dr, "Messw40", 0)
                Messw41 = Col_Str(dr, "Messw41", 0)
                Messw42 = Col_Str(dr, "Messw42", 0)
                Messw43 = Col_Str(dr, "Messw43", 0)
                Messw44 = Col_Str(dr, "Messw44", 0)
                Messw45 = Col_Str(dr, "Messw45", 0)
                Messw46 = Col_Str(dr, "Messw46", 0)
                Messw47 = Col_Str(dr, "Messw47", 0)
                Messw48 = Col_Str(dr, "Messw48", 0)
                Messw49 = Col_Str(dr, "Messw49", 0)
                Messw50 = Col_Str(dr, "Messw50", 0)
                Messw51 = Col_Str(dr, "Messw51", 0)
                Messw52 = Col_Str(dr, "Messw52", 0)
                Messw53 = Col_Str(dr, "Messw53", 0)
                Messw54 = Col_Str(dr, "Messw54", 0)
                Messw55 = Col_Str(dr, "Messw55", 0)
                Messw56 = Col_Str(dr, "Messw56", 0)
                Messw57 = Col_Str(dr, "Messw57", 0)
                Messw58 = Col_Str(dr, "Messw58", 0)
                Messw59 = Col_Str(dr, "Messw59", 0)
                Messw60 = Col_Str(dr, "Messw60", 0)
                ' Set only after all 69 columns have been copied, so a True result always means a
                ' complete row.
                NoMatch = False
            Else
                ' An empty result leaves every property untouched and changes only the flag.
                NoMatch = True
            End If

        Catch ex As Exception
            ' Errors are reported and swallowed, and the return value mirrors NoMatch as it stood
            ' when the exception occurred.
            msgError(ex, "")
        End Try

        Return Not NoMatch
    End Function

    ''' <summary>
    ''' Befüllt die Eigenschaften mit den Daten aus dem DataReader-Objekt
    ''' </summary>
    ''' <param name="dr">Das DataReader-Objekt (verbunden mit der Datenbank)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadData(ByVal dr As MySqlDataReader) As Boolean
        ' Same 69-column mapping for a MySQL reader. A column added to the table has to be added
        ' to both overloads and to all four write statements to keep reads and writes in step.
        Dim FncNam As String = "Function Tab_ArtikelTree.ReadData "

        Try
            ' Same single-row rule as the OleDb overload: one dr.Read per call.
            If dr.Read Then
                MessID = Col_int(dr, "MessID")
                AnlID = Col_int(dr, "AnlID")
                GUID = Col_Str(dr, "GUID", 0)
                BerichtNr = Col_int(dr, "BerichtNr")
                Belegart = Col_Str(dr, "Belegart", 0)
                Datum = Col_date(dr, "Datum")
                MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
                KurzBemerkung = Col_Str(dr, "KurzBemerkung", 0)
                Bemerkung = Col_Str(dr, "Bemerkung", 0)
                Messw01 = Col_Str(dr, "Messw01", 0)
                Messw02 = Col_Str(dr, "Messw02", 0)
                Messw03 = Col_Str(dr, "Messw03", 0)
                Messw04 = Col_Str(dr, "Messw04", 0)
                Messw05 = Col_Str(dr, "Messw05", 0)
                Messw06 = Col_Str(dr, "Messw06", 0)
                Messw07 = Col_Str(dr, "Messw07", 0)
                Messw08 = Col_Str(dr, "Messw08", 0)
                Messw09 = Col_Str(dr, "Messw09", 0)
                Messw10 = Col_Str(dr, "Messw10", 0)
                Messw11 = Col_Str(dr, "Messw11", 0)
                Messw12 = Col_Str(dr, "Messw12", 0)
                Messw13 = Col_Str(dr, "Messw13", 0)
                Messw14 = Col_Str(dr, "Messw14", 0)
                Messw15 = Col_Str(dr, "Messw15", 0)
                Messw16 = Col_Str(dr, "Messw16", 0)
                Messw17 = Col_Str(dr, "Messw17", 0)
                Messw18 = Col_Str(dr, "Messw18", 0)
                Messw19 = Col_Str(dr, "Messw19", 0)
                Messw20 = Col_Str(dr, "Messw20", 0)
                Messw21 = Col_Str(dr, "Messw21", 0)
                Messw22 = Col_Str(dr, "Messw22", 0)
                Messw23 = Col_Str(dr, "Messw23", 0)
                Messw24 = Col_Str(dr, "Messw24", 0)
                Messw25 = Col_Str(dr, "Messw25", 0)
                Messw26 = Col_Str(dr, "Messw26", 0)
                Messw27 = Col_Str(dr, "Messw27", 0)
                Messw28 = Col_Str(dr, "Messw28", 0)
                Messw29 = Col_Str(dr, "Messw29", 0)
                Messw30 = Col_Str(dr, "Messw30", 0)
                Messw31 = Col_Str(dr, "Messw31", 0)
                Messw32 = Col_Str(dr, "Messw32", 0)
                Messw33 = Col_Str(dr, "Messw33", 0)
                Messw34 = Col_Str(dr, "Messw34", 0)
                Messw35 = Col_Str(dr, "Messw35", 0)
                Messw36 = Col_Str(dr, "Messw36", 0)
                Messw37 = Col_Str(dr, "Messw37", 0)
                Messw38 = Col_Str(dr, "Messw38", 0)
                Messw39 = Col_Str(dr, "Messw39", 0)
                Messw40 = Col_Str(dr, "Messw40", 0)
                Messw41 = Col_Str(dr, "Messw41", 0)
                Messw42 = Col_Str(dr, "Messw42", 0)
                Messw43 = Col_Str(dr, "Messw43", 0)
                Messw44 = Col_Str(dr, "Messw44", 0)
                Messw45 = Col_Str(dr, "Messw45", 0)
                Messw46 = Col_Str(dr, "Messw46", 0)
                Messw47 = Col_Str(dr, "Messw47", 0)
                Messw48 = Col_Str(dr, "Messw48", 0)
                Messw49 = Col_Str(dr, "Messw49", 0)
                Messw50 = Col_Str(dr, "Messw50", 0)
                Messw51 = Col_Str(dr, "Messw51", 0)
                Messw52 = Col_Str(dr, "Messw52", 0)
                Messw53 = Col_Str(dr, "Messw53", 0)
                Messw54 = Col_Str(dr, "Messw54", 0)
                Messw55 = Col_Str(dr, "Messw55", 0)
                Messw56 = Col_Str(dr, "Messw56", 0)
                Messw57 = Col_Str(dr, "Messw57", 0)
                Messw58 = Col_Str(dr, "Messw58", 0)
                Messw59 = Col_Str(dr, "Messw59", 0)
                Messw60 = Col_Str(dr, "Messw60", 0)
                ' Cleared last here too, so a partial copy never reports success.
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
    ''' Adds the current property values as a new row on the active backend. Returns True when the
    ''' statement ran without an exception. MessID is neither sent nor read back, so it keeps its
    ''' previous value (0 on a fresh object), and a later Update still locates the row through GUID.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.Insert "

        Dim bErfolg As Boolean = False
        Try

            ' Both backends get the same columns and the same value limits, so the stored row does
            ' not depend on the backend.
            If dbAdressen.IsMySQL Then
                bErfolg = InsertMySQL()
            Else
                bErfolg = InsertAccess()
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg

    End Function

    ''' <summary>
    ''' OleDb insert. Every column except MessID is written from the properties through positional ?
    ''' placeholders.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.InsertAccess "

        Dim bErfolg As Boolean = False
        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using conn

                    ' The column list names 68 columns: eight header columns plus Messw01 to
                    ' Messw60. The VALUES list needs one ? for each, in the same order as the
                    ' parameters added below.
                    Dim sSQL As String = "INSERT INTO " & TableName & " ([AnlID], [GUID], [BerichtNr], [Belegart], [Datum], [MitarbeiterNr], [KurzBemerkung], [Bemerkung], [Messw01], [Messw02], [Messw03], [Messw04], [Messw05], [Messw06], [Messw07], [Messw08], [Messw09], [Messw10], [Messw11], [Messw12], [Messw13], [Messw14], [Messw15], [Messw16], [Messw17], [Messw18], [Messw19], [Messw20], [Messw21], [Messw22], [Messw23], [Messw24], [Messw25], [Messw26], [Messw27], [Messw28], [Messw29], [Messw30], [Messw31], [Messw32], [Messw33], [Messw34], [Messw35], [Messw36], [Messw37], [Messw38], [Messw39], [Messw40], [Messw41], [Messw42], [Messw43], [Messw44], [Messw45], [Messw46], [Messw47], [Messw48], [Messw49], [Messw50], [Messw51], [Messw52], [Messw53], [Messw54], [Messw55], [Messw56], [Messw57], [Messw58], [Messw59], [Messw60]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    'ExecuteScalar gibt die erste Zelle des ersten Datensatzes aus dem ausgeführten SELECT-Befehl zurück.
                    'Zuweisen des Objekts das die anzufügenden Datensätze enthält
                    Using cmd As New OleDbCommand(sSQL, conn)
                        ' OleDb binds ? placeholders by position and ignores the @ names. The Add
                        ' calls must therefore follow the INSERT's column order exactly, and
                        ' inserting or moving a single line shifts every later value into the
                        ' wrong column.
                        With cmd.Parameters

                            .Add("@AnlID", OleDbType.Integer).Value = AnlID
                            ' The c_left limits are 36 for GUID, 50 for Belegart and each Messw
                            ' column, and 40 for KurzBemerkung. They are repeated in all four
                            ' write methods and have to be changed together.
                            .Add("@GUID", OleDbType.VarChar).Value = c_left(GUID, 36)
                            .Add("@BerichtNr", OleDbType.Integer).Value = BerichtNr
                            .Add("@Belegart", OleDbType.VarChar).Value = c_left(Belegart, 50)
                            ' Datum is added through CmdPars_AddDate instead of Add. Because
                            ' binding is positional, its parameter must land between Belegart and
                            ' MitarbeiterNr, which holds only if the helper appends exactly one
                            ' parameter at this point.
                            CmdPars_AddDate(cmd, "Datum", Datum)
                            .Add("@MitarbeiterNr", OleDbType.Integer).Value = MitarbeiterNr
                            .Add("@KurzBemerkung", OleDbType.VarChar).Value = c_left(KurzBemerkung, 40)
                            .Add("@Bemerkung", OleDbType.VarChar).Value = c_left(Bemerkung, 0)
                            .Add("@Messw01", OleDbType.VarChar).Value = c_left(Messw01, 50)
                            .Add("@Messw02", OleDbType.VarChar).Value = c_left(Messw02, 50)
                            .Add("@Messw03", OleDbType.VarChar).Value = c_left(Messw03, 50)
                            .Add("@Messw04", OleDbType.VarChar).Value = c_left(Messw04, 50)
                            .Add("@Messw05", OleDbType.VarChar).Value = c_left(Messw05, 50)
                            .Add("@Messw06", OleDbType.VarChar).Value = c_left(Messw06, 50)
                            .Add("@Messw07", OleDbType.VarChar).Value = c_left(Messw07, 50)
                            .Add("@Messw08", OleDbType.VarChar).Value = c_left(Messw08, 50)
                            .Add("@Messw09", OleDbType.VarChar).Value = c_left(Messw09, 50)
                            .Add("@Messw10", OleDbType.VarChar).Value = c_left(Messw10, 50)
                            .Add("@Messw11", OleDbType.VarChar).Value = c_left(Messw11, 50)
                            .Add("@Messw12", OleDbType.VarChar).Value = c_left(Messw12, 50)
                            .Add("@Messw13", OleDbType.VarChar).Value = c_left(Messw13, 50)
                            .Add("@Messw14", OleDbType.VarChar).Value = c_left(Messw14, 50)
                            .Add("@Messw15", OleDbType.VarChar).Value = c_left(Messw15, 50)
                            .Add("@Messw16", OleDbType.VarChar).Value = c_left(Messw16, 50)
                            .Add("@Messw17", OleDbType.VarChar).Value = c_left(Messw17, 50)
                            .Add("@Messw18", OleDbType.VarChar).Value = c_left(Messw18, 50)
                            .Add("@Messw19", OleDbType.VarChar).Value = c_left(Messw19, 50)
                            .Add("@Messw20", OleDbType.VarChar).Value = c_left(Messw20, 50)
                            .Add("@Messw21", OleDbType.VarChar).Value = c_left(Messw21, 50)
                            .Add("@Messw22", OleDbType.VarChar).Value = c_left(Messw22, 50)
                            .Add("@Messw23", OleDbType.VarChar).Value = c_left(Messw23, 50)
                            .Add("@Messw24", OleDbType.VarChar).Value = c_left(Messw24, 50)
                            .Add("@Messw25", OleDbType.VarChar).Value = c_left(Messw25, 50)
                            .Add("@Messw26", OleDbType.VarChar).Value = c_left(Messw26, 50)
                            .Add("@Messw27", OleDbType.VarChar).Value = c_left(Messw27, 50)
                            .Add("@Messw28", OleDbType.VarChar).Value = c_left(Messw28, 50)
                            .Add("@Messw29", OleDbType.VarChar).Value = c_left(Messw29, 50)
                            .Add("@Messw30", OleDbType.VarChar).Value = c_left(Messw30, 50)
                            .Add("@Messw31", OleDbType.VarChar).Value = c_left(Messw31, 50)
                            .Add("@Messw32", OleDbType.VarChar).Value = c_left(Messw32, 50)
                            .Add("@Messw33", OleDbType.VarChar).Value = c_left(Messw33, 50)
                            .Add("@Messw34", OleDbType.VarChar).Value = c_left(Messw34, 50)
                            .Add("@Messw35", OleDbType.VarChar).Value = c_left(Messw35, 50)
                            .Add("@Messw36", OleDbType.VarChar).Value = c_left(Messw36, 50)
                            .Add("@Messw37", OleDbType.VarChar).Value = c_left(Messw37, 50)
                            .Add("@Messw38", OleDbType.VarChar).Value = c_left(Messw38, 50)
                            .Add("@Messw39", OleDbType.VarChar).Value = c_left(Messw39, 50)
                            .Add("@Messw40", OleDbType.VarChar).Value = c_left(Messw40, 50)
                            .Add("@Messw41", OleDbType.VarChar).Value = c_left(Messw41, 50)
                            .Add("@Messw42", OleDbType.VarChar).Value = c_left(Messw42, 50)
                            .Add("@Messw43", OleDbType.VarChar).Value = c_left(Messw43, 50)
                            .Add("@Messw44", OleDbType.VarChar).Value = c_left(Messw44, 50)
                            .Add("@Messw45", OleDbType.VarChar).Value = c_left(Messw45, 50)
                            .Add("@Messw46", OleDbType.VarChar).Value = c_left(Messw46, 50)
                            .Add("@Messw47", OleDbType.VarChar).Value = c_left(Messw47, 50)
                            .Add("@Messw48", OleDbType.VarChar).Value = c_left(Messw48, 50)
                            .Add("@Messw49", OleDbType.VarChar).Value = c_left(Messw49, 50)
                            .Add("@Messw50", OleDbType.VarChar).Value = c_left(Messw50, 50)
                            .Add("@Messw51", OleDbType.VarChar).Value = c_left(Messw51, 50)
                            .Add("@Messw52", OleDbType.VarChar).Value = c_left(Messw52, 50)
                            .Add("@Messw53", OleDbType.VarChar).Value = c_left(Messw53, 50)
                            .Add("@Messw54", OleDbType.VarChar).Value = c_left(Messw54, 50)
                            .Add("@Messw55", OleDbType.VarChar).Value = c_left(Messw55, 50)
                            .Add("@Messw56", OleDbType.VarChar).Value = c_left(Messw56, 50)
                            .Add("@Messw57", OleDbType.VarChar).Value = c_left(Messw57, 50)
                            .Add("@Messw58", OleDbType.VarChar).Value = c_left(Messw58, 50)
                            .Add("@Messw59", OleDbType.VarChar).Value = c_left(Messw59, 50)
                            .Add("@Messw60", OleDbType.VarChar).Value = c_left(Messw60, 50)

                        End With

                        ' Open, execute and close have their own Try, so a failure can still close
                        ' the connection before it is reported.
                        Try

                            'Verbindung zur Datenbank öffnen
                            conn.Open()

                            'Anfügebefehl ausführen
                            cmd.ExecuteScalar()

                            'Verbindung wieder schließen
                            conn.Close()

                            ' Reached only when the INSERT ran without an exception.
                            bErfolg = True

                        Catch ex As Exception
                            ' If the failure came after Open, the connection is still open and is
                            ' closed here before the error is reported. bErfolg stays False.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' False when no connection was returned, when building parameters threw, or when the
        ' command failed.
        Return bErfolg

    End Function

    ''' <summary>
    ''' MySQL insert with the same 68 columns and c_left limits as InsertAccess, but using named @
    ''' placeholders.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.InsertMySQL "

        Dim bErfolg As Boolean = False

        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using conn

                    ' Placeholders are named here, so each @ name in VALUES must match a name
                    ' added below. Unlike the OleDb version, binding does not depend on the order
                    ' of the parameter lines.
                    Dim sSQL As String = "INSERT INTO " & TableName & " (`AnlID`, `GUID`, `BerichtNr`, `Belegart`, `Datum`, `MitarbeiterNr`, `KurzBemerkung`, `Bemerkung`, `Messw01`, `Messw02`, `Messw03`, `Messw04`, `Messw05`, `Messw06`, `Messw07`, `Messw08`, `Messw09`, `Messw10`, `Messw11`, `Messw12`, `Messw13`, `Messw14`, `Messw15`, `Messw16`, `Messw17`, `Messw18`, `Messw19`, `Messw20`, `Messw21`, `Messw22`, `Messw23`, `Messw24`, `Messw25`, `Messw26`, `Messw27`, `Messw28`, `Messw29`, `Messw30`, `Messw31`, `Messw32`, `Messw33`, `Messw34`, `Messw35`, `Messw36`, `Messw37`, `Messw38`, `Messw39`, `Messw40`, `Messw41`, `Messw42`, `Messw43`, `Messw44`, `Messw45`, `Messw46`, `Messw47`, `Messw48`, `Messw49`, `Messw50`, `Messw51`, `Messw52`, `Messw53`, `Messw54`, `Messw55`, `Messw56`, `Messw57`, `Messw58`, `Messw59`, `Messw60`) VALUES (@AnlID, @GUID, @BerichtNr, @Belegart, @Datum, @MitarbeiterNr, @KurzBemerkung, @Bemerkung, @Messw01, @Messw02, @Messw03, @Messw04, @Messw05, @Messw06, @Messw07, @Messw08, @Messw09, @Messw10, @Messw11, @Messw12, @Messw13, @Messw14, @Messw15, @Messw16, @Messw17, @Messw18, @Messw19, @Messw20, @Messw21, @Messw22, @Messw23, @Messw24, @Messw25, @Messw26, @Messw27, @Messw28, @Messw29, @Messw30, @Messw31, @Messw32, @Messw33, @Messw34, @Messw35, @Messw36, @Messw37, @Messw38, @Messw39, @Messw40, @Messw41, @Messw42, @Messw43, @Messw44, @Messw45, @Messw46, @Messw47, @Messw48, @Messw49, @Messw50, @Messw51, @Messw52, @Messw53, @Messw54, @Messw55, @Messw56, @Messw57, @Messw58, @Messw59, @Messw60)"
                    'ExecuteScalar gibt die erste Zelle des ersten Datensatzes aus dem ausgeführten SELECT-Befehl zurück.
                    'Zuweisen des Objekts das die anzufügenden Datensätze enthält
                    Using cmd As New MySqlCommand(sSQL, conn)
                        With cmd.Parameters
                            ' AddWithValue takes the parameter type from the .NET value, so the
                            ' Int32 properties are sent as integers and the c_left results as
                            ' strings.
                            .AddWithValue("@AnlID", AnlID)
                            .AddWithValue("@GUID", c_left(GUID, 36))
                            .AddWithValue("@BerichtNr", BerichtNr)
                            .AddWithValue("@Belegart", c_left(Belegart, 50))
                            ' The statement refers to @Datum, and only CmdPars_AddDate supplies
                            ' it. It receives the name without the @ prefix that the other lines
                            ' use.
                            CmdPars_AddDate(cmd, "Datum", Datum)
                            .AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                            .AddWithValue("@KurzBemerkung", c_left(KurzBemerkung, 40))
                            .AddWithValue("@Bemerkung", c_left(Bemerkung, 0))
                            .AddWithValue("@Messw01", c_left(Messw01, 50))
                            .AddWithValue("@Messw02", c_left(Messw02, 50))
                            .AddWithValue("@Messw03", c_left(Messw03, 50))
                            .AddWithValue("@Messw04", c_left(Messw04, 50))
                            .AddWithValue("@Messw05", c_left(Messw05, 50))
                            .AddWithValue("@Messw06", c_left(Messw06, 50))
                            .AddWithValue("@Messw07", c_left(Messw07, 50))
                            .AddWithValue("@Messw08", c_left(Messw08, 50))
                            .AddWithValue("@Messw09", c_left(Messw09, 50))
                            .AddWithValue("@Messw10", c_left(Messw10, 50))
                            .AddWithValue("@Messw11", c_left(Messw11, 50))
                            .AddWithValue("@Messw12", c_left(Messw12, 50))
                            .AddWithValue("@Messw13", c_left(Messw13, 50))
                            .AddWithValue("@Messw14", c_left(Messw14, 50))
                            .AddWithValue("@Messw15", c_left(Messw15, 50))
                            .AddWithValue("@Messw16", c_left(Messw16, 50))
                            .AddWithValue("@Messw17", c_left(Messw17, 50))
                            .AddWithValue("@Messw18", c_left(Messw18, 50))
                            .AddWithValue("@Messw19", c_left(Messw19, 50))
                            .AddWithValue("@Messw20", c_left(Messw20, 50))
                            .AddWithValue("@Messw21", c_left(Messw21, 50))
                            .AddWithValue("@Messw22", c_left(Messw22, 50))
                            .AddWithValue("@Messw23", c_left(Messw23, 50))
                            .AddWithValue("@Messw24", c_left(Messw24, 50))
                            .AddWithValue("@Messw25", c_left(Messw25, 50))
                            .AddWithValue("@Messw26", c_left(Messw26, 50))
                            .AddWithValue("@Messw27", c_left(Messw27, 50))
                            .AddWithValue("@Messw28", c_left(Messw28, 50))
                            .AddWithValue("@Messw29", c_left(Messw29, 50))
                            .AddWithValue("@Messw30", c_left(Messw30, 50))
                            .AddWithValue("@Messw31", c_left(Messw31, 50))
                            .AddWithValue("@Messw32", c_left(Messw32, 50))
                            .AddWithValue("@Messw33", c_left(Messw33, 50))
                            .AddWithValue("@Messw34", c_left(Messw34, 50))
                            .AddWithValue("@Messw35", c_left(Messw35, 50))
                            .AddWithValue("@Messw36", c_left(Messw36, 50))
                            .AddWithValue("@Messw37", c_left(Messw37, 50))
                            .AddWithValue("@Messw38", c_left(Messw38, 50))
                            .AddWithValue("@Messw39", c_left(Messw39, 50))
                            .AddWithValue("@Messw40", c_left(Messw40, 50))
                            .AddWithValue("@Messw41", c_left(Messw41, 50))
                            .AddWithValue("@Messw42", c_left(Messw42, 50))
                            .AddWithValue("@Messw43", c_left(Messw43, 50))
                            .AddWithValue("@Messw44", c_left(Messw44, 50))
                            .AddWithValue("@Messw45", c_left(Messw45, 50))
                            .AddWithValue("@Messw46", c_left(Messw46, 50))
                            .AddWithValue("@Messw47", c_left(Messw47, 50))
                            .AddWithValue("@Messw48", c_left(Messw48, 50))
                            .AddWithValue("@Messw49", c_left(Messw49, 50))
                            .AddWithValue("@Messw50", c_left(Messw50, 50))
                            .AddWithValue("@Messw51", c_left(Messw51, 50))
                            .AddWithValue("@Messw52", c_left(Messw52, 50))
                            .AddWithValue("@Messw53", c_left(Messw53, 50))
                            .AddWithValue("@Messw54", c_left(Messw54, 50))
                            .AddWithValue("@Messw55", c_left(Messw55, 50))
                            .AddWithValue("@Messw56", c_left(Messw56, 50))
                            .AddWithValue("@Messw57", c_left(Messw57, 50))
                            .AddWithValue("@Messw58", c_left(Messw58, 50))
                            .AddWithValue("@Messw59", c_left(Messw59, 50))
                            .AddWithValue("@Messw60", c_left(Messw60, 50))
                        End With

                        Try

                            'Verbindung zur Datenbank öffnen
                            conn.Open()

                            'Anfügebefehl ausführen
                            cmd.ExecuteScalar()

                            'Verbindung wieder schließen
                            conn.Close()

                            ' Reached only when the INSERT ran without an exception.
                            bErfolg = True

                        Catch ex As Exception
                            ' Closes the connection if it got as far as opening, then reports the
                            ' error and leaves bErfolg False.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try

                    End Using
                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg

    End Function

    ''' <summary>
    ''' Rewrites the stored row identified by GUID with the current property values. GUID feeds both
    ''' the SET list and the WHERE key, so Update cannot give a row a new GUID; changing the
    ''' property simply targets a different row. True means the statement ran without an exception,
    ''' not that a row was changed.
    ''' </summary>
    Public Function Update() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.Update "

        Dim bErfolg As Boolean = False
        Try

            If dbAdressen.IsMySQL Then
                bErfolg = UpdateMySQL()
            Else
                bErfolg = UpdateAccess()
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg
    End Function

    ''' <summary>
    ''' Unlike the other backend methods, this one is Public, so a caller can run the OleDb update
    ''' directly, without the IsMySQL check that Update performs.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.Update "

        Dim bErfolg As Boolean = False
        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using conn

                    ' The SET list has 68 ? placeholders and the WHERE clause one more, so the
                    ' command needs 69 parameters in exactly this order.
                    Dim sSQL As String = "UPDATE " & TableName & " SET " _
                        & " [AnlID] = ?," _
                        & " [GUID] = ?," _
                        & " [BerichtNr] = ?," _
                        & " [Belegart] = ?," _
                        & " [Datum] = ?," _
                        & " [MitarbeiterNr] = ?," _
                        & " [KurzBemerkung] = ?," _
                        & " [Bemerkung] = ?," _
                        & " [Messw01] = ?," _
                        & " [Messw02] = ?," _
                        & " [Messw03] = ?," _
                        & " [Messw04] = ?," _
                        & " [Messw05] = ?," _
                        & " [Messw06] = ?," _
                        & " [Messw07] = ?," _
                        & " [Messw08] = ?," _
                        & " [Messw09] = ?," _
                        & " [Messw10] = ?," _
                        & " [Messw11] = ?," _
                        & " [Messw12] = ?," _
                        & " [Messw13] = ?," _
                        & " [Messw14] = ?," _
                        & " [Messw15] = ?," _
                        & " [Messw16] = ?," _
                        & " [Messw17] = ?," _
                        & " [Messw18] = ?," _
                        & " [Messw19] = ?," _
                        & " [Messw20] = ?," _
                        & " [Messw21] = ?," _
                        & " [Messw22] = ?," _
                        & " [Messw23] = ?," _
                        & " [Messw24] = ?," _
                        & " [Messw25] = ?," _
                        & " [Messw26] = ?," _
                        & " [Messw27] = ?," _
                        & " [Messw28] = ?," _
                        & " [Messw29] = ?," _
                        & " [Messw30] = ?," _
                        & " [Messw31] = ?," _
                        & " [Messw32] = ?," _
                        & " [Messw33] = ?," _
                        & " [Messw34] = ?," _
                        & " [Messw35] = ?," _
                        & " [Messw36] = ?," _
                        & " [Messw37] = ?," _
                        & " [Messw38] = ?," _
                        & " [Messw39] = ?," _
                        & " [Messw40] = ?," _
                        & " [Messw41] = ?," _
                        & " [Messw42] = ?," _
                        & " [Messw43] = ?," _
                        & " [Messw44] = ?," _
                        & " [Messw45] = ?," _
                        & " [Messw46] = ?," _
                        & " [Messw47] = ?," _
                        & " [Messw48] = ?," _
                        & " [Messw49] = ?," _
                        & " [Messw50] = ?," _
                        & " [Messw51] = ?," _
                        & " [Messw52] = ?," _
                        & " [Messw53] = ?," _
                        & " [Messw54] = ?," _
                        & " [Messw55] = ?," _
                        & " [Messw56] = ?," _
                        & " [Messw57] = ?," _
                        & " [Messw58] = ?," _
                        & " [Messw59] = ?," _
                        & " [Messw60] = ? " _
                        & " WHERE GUID = ?"

                    'Zuweisen des Objekts das die anzufügenden Datensätze enthält
                    Using cmd As New OleDbCommand(sSQL, conn)
                        ' Same positional rule as InsertAccess. The SET values come first, in SET
                        ' order, and the WHERE value must be added last.
                        With cmd.Parameters

                            .Add("@AnlID", OleDbType.Integer).Value = AnlID
                            ' The SET value passes GUID through c_left with 36, while the WHERE
                            ' value at the end uses GUID without that call.
                            .Add("@GUID", OleDbType.VarChar).Value = c_left(GUID, 36)
                            .Add("@BerichtNr", OleDbType.Integer).Value = BerichtNr
                            .Add("@Belegart", OleDbType.VarChar).Value = c_left(Belegart, 50)
                            CmdPars_AddDate(cmd, "Datum", Datum)
                            .Add("@MitarbeiterNr", OleDbType.Integer).Value = MitarbeiterNr
                            .Add("@KurzBemerkung", OleDbType.VarChar).Value = c_left(KurzBemerkung, 40)
                            .Add("@Bemerkung", OleDbType.VarChar).Value = c_left(Bemerkung, 0)
                            .Add("@Messw01", OleDbType.VarChar).Value = c_left(Messw01, 50)
                            .Add("@Messw02", OleDbType.VarChar).Value = c_left(Messw02, 50)
                            .Add("@Messw03", OleDbType.VarChar).Value = c_left(Messw03, 50)
                            .Add("@Messw04", OleDbType.VarChar).Value = c_left(Messw04, 50)
                            .Add("@Messw05", OleDbType.VarChar).Value = c_left(Messw05, 50)
                            .Add("@Messw06", OleDbType.VarChar).Value = c_left(Messw06, 50)
                            .Add("@Messw07", OleDbType.VarChar).Value = c_left(Messw07, 50)
                            .Add("@Messw08", OleDbType.VarChar).Value = c_left(Messw08, 50)
                            .Add("@Messw09", OleDbType.VarChar).Value = c_left(Messw09, 50)
                            .Add("@Messw10", OleDbType.VarChar).Value = c_left(Messw10, 50)
                            .Add("@Messw11", OleDbType.VarChar).Value = c_left(Messw11, 50)
                            .Add("@Messw12", OleDbType.VarChar).Value = c_left(Messw12, 50)
                            .Add("@Messw13", OleDbType.VarChar).Value = c_left(Messw13, 50)
                            .Add("@Messw14", OleDbType.VarChar).Value = c_left(Messw14, 50)
                            .Add("@Messw15", OleDbType.VarChar).Value = c_left(Messw15, 50)
                            .Add("@Messw16", OleDbType.VarChar).Value = c_left(Messw16, 50)
                            .Add("@Messw17", OleDbType.VarChar).Value = c_left(Messw17, 50)
                            .Add("@Messw18", OleDbType.VarChar).Value = c_left(Messw18, 50)
                            .Add("@Messw19", OleDbType.VarChar).Value = c_left(Messw19, 50)
                            .Add("@Messw20", OleDbType.VarChar).Value = c_left(Messw20, 50)
                            .Add("@Messw21", OleDbType.VarChar).Value = c_left(Messw21, 50)
                            .Add("@Messw22", OleDbType.VarChar).Value = c_left(Messw22, 50)
                            .Add("@Messw23", OleDbType.VarChar).Value = c_left(Messw23, 50)
                            .Add("@Messw24", OleDbType.VarChar).Value = c_left(Messw24, 50)
                            .Add("@Messw25", OleDbType.VarChar).Value = c_left(Messw25, 50)
                            .Add("@Messw26", OleDbType.VarChar).Value = c_left(Messw26, 50)
                            .Add("@Messw27", OleDbType.VarChar).Value = c_left(Messw27, 50)
                            .Add("@Messw28", OleDbType.VarChar).Value = c_left(Messw28, 50)
                            .Add("@Messw29", OleDbType.VarChar).Value = c_left(Messw29, 50)
                            .Add("@Messw30", OleDbType.VarChar).Value = c_left(Messw30, 50)
                            .Add("@Messw31", OleDbType.VarChar).Value = c_left(Messw31, 50)
                            .Add("@Messw32", OleDbType.VarChar).Value = c_left(Messw32, 50)
                            .Add("@Messw33", OleDbType.VarChar).Value = c_left(Messw33, 50)
                            .Add("@Messw34", OleDbType.VarChar).Value = c_left(Messw34, 50)
                            .Add("@Messw35", OleDbType.VarChar).Value = c_left(Messw35, 50)
                            .Add("@Messw36", OleDbType.VarChar).Value = c_left(Messw36, 50)
                            .Add("@Messw37", OleDbType.VarChar).Value = c_left(Messw37, 50)
                            .Add("@Messw38", OleDbType.VarChar).Value = c_left(Messw38, 50)
                            .Add("@Messw39", OleDbType.VarChar).Value = c_left(Messw39, 50)
                            .Add("@Messw40", OleDbType.VarChar).Value = c_left(Messw40, 50)
                            .Add("@Messw41", OleDbType.VarChar).Value = c_left(Messw41, 50)
                            .Add("@Messw42", OleDbType.VarChar).Value = c_left(Messw42, 50)
                            .Add("@Messw43", OleDbType.VarChar).Value = c_left(Messw43, 50)
                            .Add("@Messw44", OleDbType.VarChar).Value = c_left(Messw44, 50)
                            .Add("@Messw45", OleDbType.VarChar).Value = c_left(Messw45, 50)
                            .Add("@Messw46", OleDbType.VarChar).Value = c_left(Messw46, 50)
                            .Add("@Messw47", OleDbType.VarChar).Value = c_left(Messw47, 50)
                            .Add("@Messw48", OleDbType.VarChar).Value = c_left(Messw48, 50)
                            .Add("@Messw49", OleDbType.VarChar).Value = c_left(Messw49, 50)
                            .Add("@Messw50", OleDbType.VarChar).Value = c_left(Messw50, 50)
                            .Add("@Messw51", OleDbType.VarChar).Value = c_left(Messw51, 50)
                            .Add("@Messw52", OleDbType.VarChar).Value = c_left(Messw52, 50)
                            .Add("@Messw53", OleDbType.VarChar).Value = c_left(Messw53, 50)
                            .Add("@Messw54", OleDbType.VarChar).Value = c_left(Messw54, 50)
                            .Add("@Messw55", OleDbType.VarChar).Value = c_left(Messw55, 50)
                            .Add("@Messw56", OleDbType.VarChar).Value = c_left(Messw56, 50)
                            .Add("@Messw57", OleDbType.VarChar).Value = c_left(Messw57, 50)
                            .Add("@Messw58", OleDbType.VarChar).Value = c_left(Messw58, 50)
                            .Add("@Messw59", OleDbType.VarChar).Value = c_left(Messw59, 50)
                            .Add("@Messw60", OleDbType.VarChar).Value = c_left(Messw60, 50)
                            ' Last parameter, bound to the WHERE placeholder. If(GUID, "")
                            ' substitutes an empty string when GUID is Nothing, so the parameter
                            ' always carries a string.
                            .Add("@WhereGUID", OleDbType.VarChar).Value = If(GUID, "")

                        End With

                        Try

                            'Verbindung zur Datenbank öffnen
                            conn.Open()

                            'Anfügebefehl ausführen
                            cmd.ExecuteScalar()

                            'Verbindung wieder schließen
                            conn.Close()

                            ' Set even when no row carries this GUID, because the number of
                            ' affected rows is never checked.
                            bErfolg = True
                        Catch ex As Exception
                            ' Closes an opened connection before reporting the error; bErfolg
                            ' stays False.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using

                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg
    End Function

    ''' <summary>
    ''' MySQL update with the same SET columns, limits and WHERE key as UpdateAccess. Its
    ''' placeholders are named, so the order of the parameter lines does not affect binding.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.Update "

        Dim bErfolg As Boolean = False
        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using conn

                    ' Binding is by name here, so @GUID in the SET list and @WhereGUID in the
                    ' WHERE clause are separate parameters, even though both take their value from
                    ' the GUID property.
                    Dim sSQL As String = "UPDATE " & TableName & " SET " _
                        & " `AnlID`=@AnlID," _
                        & " `GUID`=@GUID," _
                        & " `BerichtNr`=@BerichtNr," _
                        & " `Belegart`=@Belegart," _
                        & " `Datum`=@Datum," _
                        & " `MitarbeiterNr`=@MitarbeiterNr," _
                        & " `KurzBemerkung`=@KurzBemerkung," _
                        & " `Bemerkung`=@Bemerkung," _
                        & " `Messw01`=@Messw01," _
                        & " `Messw02`=@Messw02," _
                        & " `Messw03`=@Messw03," _
                        & " `Messw04`=@Messw04," _
                        & " `Messw05`=@Messw05," _
                        & " `Messw06`=@Messw06," _
                        & " `Messw07`=@Messw07," _
                        & " `Messw08`=@Messw08," _
                        & " `Messw09`=@Messw09," _
                        & " `Messw10`=@Messw10," _
                        & " `Messw11`=@Messw11," _
                        & " `Messw12`=@Messw12," _
                        & " `Messw13`=@Messw13," _
                        & " `Messw14`=@Messw14," _
                        & " `Messw15`=@Messw15," _
                        & " `Messw16`=@Messw16," _
                        & " `Messw17`=@Messw17," _
                        & " `Messw18`=@Messw18," _
                        & " `Messw19`=@Messw19," _
                        & " `Messw20`=@Messw20," _
                        & " `Messw21`=@Messw21," _
                        & " `Messw22`=@Messw22," _
                        & " `Messw23`=@Messw23," _
                        & " `Messw24`=@Messw24," _
                        & " `Messw25`=@Messw25," _
                        & " `Messw26`=@Messw26," _
                        & " `Messw27`=@Messw27," _
                        & " `Messw28`=@Messw28," _
                        & " `Messw29`=@Messw29," _
                        & " `Messw30`=@Messw30," _
                        & " `Messw31`=@Messw31," _
                        & " `Messw32`=@Messw32," _
                        & " `Messw33`=@Messw33," _
                        & " `Messw34`=@Messw34," _
                        & " `Messw35`=@Messw35," _
                        & " `Messw36`=@Messw36," _
                        & " `Messw37`=@Messw37," _
                        & " `Messw38`=@Messw38," _
                        & " `Messw39`=@Messw39," _
                        & " `Messw40`=@Messw40," _
                        & " `Messw41`=@Messw41," _
                        & " `Messw42`=@Messw42," _
                        & " `Messw43`=@Messw43," _
                        & " `Messw44`=@Messw44," _
                        & " `Messw45`=@Messw45," _
                        & " `Messw46`=@Messw46," _
                        & " `Messw47`=@Messw47," _
                        & " `Messw48`=@Messw48," _
                        & " `Messw49`=@Messw49," _
                        & " `Messw50`=@Messw50," _
                        & " `Messw51`=@Messw51," _
                        & " `Messw52`=@Messw52," _
                        & " `Messw53`=@Messw53," _
                        & " `Messw54`=@Messw54," _
                        & " `Messw55`=@Messw55," _
                        & " `Messw56`=@Messw56," _
                        & " `Messw57`=@Messw57," _
                        & " `Messw58`=@Messw58," _
                        & " `Messw59`=@Messw59," _
                        & " `Messw60`=@Messw60 " _
                        & " WHERE GUID = @WhereGUID"

                    'Zuweisen des Objekts das die anzufügenden Datensätze enthält
                    Using cmd As New MySqlCommand(sSQL, conn)
                        With cmd.Parameters
                            .AddWithValue("@AnlID", AnlID)
                            .AddWithValue("@GUID", c_left(GUID, 36))
                            .AddWithValue("@BerichtNr", BerichtNr)
                            .AddWithValue("@Belegart", c_left(Belegart, 50))
                            CmdPars_AddDate(cmd, "Datum", Datum)
                            .AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                            .AddWithValue("@KurzBemerkung", c_left(KurzBemerkung, 40))
                            .AddWithValue("@Bemerkung", c_left(Bemerkung, 0))
                            .AddWithValue("@Messw01", c_left(Messw01, 50))
                            .AddWithValue("@Messw02", c_left(Messw02, 50))
                            .AddWithValue("@Messw03", c_left(Messw03, 50))
                            .AddWithValue("@Messw04", c_left(Messw04, 50))
                            .AddWithValue("@Messw05", c_left(Messw05, 50))
                            .AddWithValue("@Messw06", c_left(Messw06, 50))
                            .AddWithValue("@Messw07", c_left(Messw07, 50))
                            .AddWithValue("@Messw08", c_left(Messw08, 50))
                            .AddWithValue("@Messw09", c_left(Messw09, 50))
                            .AddWithValue("@Messw10", c_left(Messw10, 50))
                            .AddWithValue("@Messw11", c_left(Messw11, 50))
                            .AddWithValue("@Messw12", c_left(Messw12, 50))
                            .AddWithValue("@Messw13", c_left(Messw13, 50))
                            .AddWithValue("@Messw14", c_left(Messw14, 50))
                            .AddWithValue("@Messw15", c_left(Messw15, 50))
                            .AddWithValue("@Messw16", c_left(Messw16, 50))
                            .AddWithValue("@Messw17", c_left(Messw17, 50))
                            .AddWithValue("@Messw18", c_left(Messw18, 50))
                            .AddWithValue("@Messw19", c_left(Messw19, 50))
                            .AddWithValue("@Messw20", c_left(Messw20, 50))
                            .AddWithValue("@Messw21", c_left(Messw21, 50))
                            .AddWithValue("@Messw22", c_left(Messw22, 50))
                            .AddWithValue("@Messw23", c_left(Messw23, 50))
                            .AddWithValue("@Messw24", c_left(Messw24, 50))
                            .AddWithValue("@Messw25", c_left(Messw25, 50))
                            .AddWithValue("@Messw26", c_left(Messw26, 50))
                            .AddWithValue("@Messw27", c_left(Messw27, 50))
                            .AddWithValue("@Messw28", c_left(Messw28, 50))
                            .AddWithValue("@Messw29", c_left(Messw29, 50))
                            .AddWithValue("@Messw30", c_left(Messw30, 50))
                            .AddWithValue("@Messw31", c_left(Messw31, 50))
                            .AddWithValue("@Messw32", c_left(Messw32, 50))
                            .AddWithValue("@Messw33", c_left(Messw33, 50))
                            .AddWithValue("@Messw34", c_left(Messw34, 50))
                            .AddWithValue("@Messw35", c_left(Messw35, 50))
                            .AddWithValue("@Messw36", c_left(Messw36, 50))
                            .AddWithValue("@Messw37", c_left(Messw37, 50))
                            .AddWithValue("@Messw38", c_left(Messw38, 50))
                            .AddWithValue("@Messw39", c_left(Messw39, 50))
                            .AddWithValue("@Messw40", c_left(Messw40, 50))
                            .AddWithValue("@Messw41", c_left(Messw41, 50))
                            .AddWithValue("@Messw42", c_left(Messw42, 50))
                            .AddWithValue("@Messw43", c_left(Messw43, 50))
                            .AddWithValue("@Messw44", c_left(Messw44, 50))
                            .AddWithValue("@Messw45", c_left(Messw45, 50))
                            .AddWithValue("@Messw46", c_left(Messw46, 50))
                            .AddWithValue("@Messw47", c_left(Messw47, 50))
                            .AddWithValue("@Messw48", c_left(Messw48, 50))
                            .AddWithValue("@Messw49", c_left(Messw49, 50))
                            .AddWithValue("@Messw50", c_left(Messw50, 50))
                            .AddWithValue("@Messw51", c_left(Messw51, 50))
                            .AddWithValue("@Messw52", c_left(Messw52, 50))
                            .AddWithValue("@Messw53", c_left(Messw53, 50))
                            .AddWithValue("@Messw54", c_left(Messw54, 50))
                            .AddWithValue("@Messw55", c_left(Messw55, 50))
                            .AddWithValue("@Messw56", c_left(Messw56, 50))
                            .AddWithValue("@Messw57", c_left(Messw57, 50))
                            .AddWithValue("@Messw58", c_left(Messw58, 50))
                            .AddWithValue("@Messw59", c_left(Messw59, 50))
                            .AddWithValue("@Messw60", c_left(Messw60, 50))
                            ' Supplies the WHERE key, with Nothing replaced by an empty string
                            ' just as on the OleDb path.
                            .AddWithValue("@WhereGUID", If(GUID, ""))
                        End With

                        Try

                            'Verbindung zur Datenbank öffnen
                            conn.Open()

                            'Anfügebefehl ausführen
                            cmd.ExecuteScalar()

                            'Verbindung wieder schließen
                            conn.Close()

                            ' As on the OleDb path, success does not depend on whether any row
                            ' matched.
                            bErfolg = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using

                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg
    End Function

    ''' <summary>
    ''' Deletes every row matching sFilter, a raw SQL condition that SQL_GetDelStr turns into the
    ''' statement; as with ReadByFilter, the caller must escape literal values. Properties and
    ''' NoMatch are not touched, so the object still holds the values of a row it may just have
    ''' deleted.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.DeleteByFilter "

        Dim bErfolg As Boolean = False
        Try

            ' Like the other operations, delete takes both the backend choice and the connection
            ' from dbAdressen.
            If dbAdressen.IsMySQL Then
                bErfolg = DeleteByFilterMySQL(sFilter)
            Else
                bErfolg = DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg
    End Function

    ''' <summary>
    ''' OleDb delete. Success is reported once the statement runs, however many rows it removed.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.DeleteByFilterMySQL "

        Dim bErfolg As Boolean = False
        Try

            Dim conn As OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using conn

                    'Anlegen des OleDBCommand Objekts
                    Dim sSQL = SQL_GetDelStr(TableName, sFilter)

                    ' The statement text comes entirely from SQL_GetDelStr; nothing is bound as a
                    ' parameter, so all values must already be inside sFilter.
                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)

                        Try
                            conn.Open()
                            ' The result of ExecuteScalar is discarded; success is judged only by
                            ' the absence of an exception.
                            cmd.ExecuteScalar()
                            conn.Close()

                            bErfolg = True
                        Catch ex As Exception
                            ' Closes an opened connection before reporting; bErfolg stays False.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try

                    End Using

                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        Return bErfolg
    End Function

    ''' <summary>
    ''' MySQL counterpart of DeleteByFilterAccess with identical control flow and the same success
    ''' rule.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim FncNam As String = "Function Tab_AnlagenMesswerte.DeleteByFilterAccess "

        Dim bErfolg As Boolean = False
        Try

            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using conn

                    'Anlegen des MySqlCommand Objekts
                    Dim sSQL = SQL_GetDelStr(TableName, sFilter)

                    ' As on the OleDb path, the filter text goes straight into the statement built
                    ' by SQL_GetDelStr.
                    Using cmd As New MySqlCommand(sSQL, conn)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()

                            ' Reached only when the DELETE ran without an exception, even if it
                            ' matched no rows.
                            bErfolg = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try

                    End Using

                End Using
            End If

        Catch ex As Exception
            msgError(ex, "")
        End Try

        ' False when no connection was returned or the statement failed; the error has already
        ' been reported through msgError.
        Return bErfolg
    End Function

End Class
