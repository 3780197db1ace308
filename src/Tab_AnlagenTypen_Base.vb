''' <summary>
''' Base class for one record of the AnlagenTypen table: an ID, a name and 120 text fields. Each
''' data column appears in eight places: the property, both ReadData overloads, and the SQL text
''' plus parameter list of InsertAccess, InsertMySQL, UpdateAccess and UpdateMySQL. Adding or
''' renaming a column means changing all of them the same way, and in the OLE DB methods the order
''' of placeholders and parameters must also match. No method lets an exception escape. Each passes
''' it to msgError and signals failure through its Boolean result or through NoMatch.
''' </summary>
Public MustInherit Class Tab_AnlagenTypen_Base

#Region "Members"
    ''' <summary>
    ''' Both constructors pass DBGrp to DB_Check_Init. The read, insert and update methods get their
    ''' connection and their backend choice from dbAdressen, whatever DBGrp holds.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' TableName is concatenated into every statement without brackets or backticks. It must
    ''' therefore be a plain identifier that is valid in both Access and MySQL.
    ''' </summary>
    Public Property TableName As String = "AnlagenTypen"
    ''' <summary>
    ''' NoMatch starts as False, so a freshly created empty object reports a match even though
    ''' nothing was read. It only carries meaning after Read, ReadByFilter or ReadData has run.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ''' <summary>
    ''' Defaults to 0. Update uses this value directly in its WHERE clause, so an object that was
    ''' never read or given an ID targets rows whose AnlTypeID is 0.
    ''' </summary>
    Public Property AnlTypeID As Integer = 0
    ''' <summary>
    ''' AnlTypeBez is the only data column outside the two numbered groups, and every write
    ''' statement binds it first. In the OLE DB INSERT and UPDATE it is therefore placeholder 1,
    ''' AnlFld01 is placeholder 2, and AnlFldNN in general lands on placeholder NN + 1. For example,
    ''' AnlFld30 is the 31st question mark.
    ''' </summary>
    Public Property AnlTypeBez As String = ""
    ''' <summary>
    ''' All sixty AnlFld and sixty MesswFld properties start as empty strings rather than Nothing,
    ''' so a new object can be inserted without setting them. Every write method passes each of
    ''' them, and AnlTypeBez, through c_left with a length of 50.
    ''' </summary>
    Public Property AnlFld01 As String = ""
    Public Property AnlFld02 As String = ""
    Public Property AnlFld03 As String = ""
    Public Property AnlFld04 As String = ""
    Public Property AnlFld05 As String = ""
    Public Property AnlFld06 As String = ""
    Public Property AnlFld07 As String = ""
    Public Property AnlFld08 As String = ""
    Public Property AnlFld09 As String = ""
    Public Property AnlFld10 As String = ""
    Public Property AnlFld11 As String = ""
    Public Property AnlFld12 As String = ""
    Public Property AnlFld13 As String = ""
    Public Property AnlFld14 As String = ""
    Public Property AnlFld15 As String = ""
    Public Property AnlFld16 As String = ""
    Public Property AnlFld17 As String = ""
    Public Property AnlFld18 As String = ""
    Public Property AnlFld19 As String = ""
    Public Property AnlFld20 As String = ""
    Public Property AnlFld21 As String = ""
    Public Property AnlFld22 As String = ""
    Public Property AnlFld23 As String = ""
    Public Property AnlFld24 As String = ""
    Public Property AnlFld25 As String = ""
    Public Property AnlFld26 As String = ""
    Public Property AnlFld27 As String = ""
    Public Property AnlFld28 As String = ""
    Public Property AnlFld29 As String = ""
    Public Property AnlFld30 As String = ""
    Public Property AnlFld31 As String = ""
    Public Property AnlFld32 As String = ""
    Public Property AnlFld33 As String = ""
    Public Property AnlFld34 As String = ""
    Public Property AnlFld35 As String = ""
    Public Property AnlFld36 As String = ""
    Public Property AnlFld37 As String = ""
    Public Property AnlFld38 As String = ""
    Public Property AnlFld39 As String = ""
    Public Property AnlFld40 As String = ""
    Public Property AnlFld41 As String = ""
    Public Property AnlFld42 As String = ""
    Public Property AnlFld43 As String = ""
    Public Property AnlFld44 As String = ""
    Public Property AnlFld45 As String = ""
    Public Property AnlFld46 As String = ""
    Public Property AnlFld47 As String = ""
    Public Property AnlFld48 As String = ""
    Public Property AnlFld49 As String = ""
    Public Property AnlFld50 As String = ""
    Public Property AnlFld51 As String = ""
    Public Property AnlFld52 As String = ""
    Public Property AnlFld53 As String = ""
    Public Property AnlFld54 As String = ""
    Public Property AnlFld55 As String = ""
    Public Property AnlFld56 As String = ""
    Public Property AnlFld57 As String = ""
    Public Property AnlFld58 As String = ""
    Public Property AnlFld59 As String = ""
    ''' <summary>
    ''' AnlFld60 closes its group at position 61 in every write statement: 1 for AnlTypeBez plus 60.
    ''' The MySQL statements match by name, so there the position only keeps the text readable. In
    ''' the OLE DB statements, MesswFld01 must follow directly after it.
    ''' </summary>
    Public Property AnlFld60 As String = ""
    ''' <summary>
    ''' MesswFld01 is the 62nd value in each write statement: 1 for AnlTypeBez, plus 60 for AnlFld01
    ''' to AnlFld60, plus 1. MesswFldNN in general sits at position NN + 61, so MesswFld25 is the
    ''' 86th question mark in InsertAccess and UpdateAccess.
    ''' </summary>
    Public Property MesswFld01 As String = ""
    Public Property MesswFld02 As String = ""
    Public Property MesswFld03 As String = ""
    Public Property MesswFld04 As String = ""
    Public Property MesswFld05 As String = ""
    Public Property MesswFld06 As String = ""
    Public Property MesswFld07 As String = ""
    Public Property MesswFld08 As String = ""
    Public Property MesswFld09 As String = ""
    Public Property MesswFld10 As String = ""
    Public Property MesswFld11 As String = ""
    Public Property MesswFld12 As String = ""
    Public Property MesswFld13 As String = ""
    Public Property MesswFld14 As String = ""
    Public Property MesswFld15 As String = ""
    Public Property MesswFld16 As String = ""
    Public Property MesswFld17 As String = ""
    Public Property MesswFld18 As String = ""
    Public Property MesswFld19 As String = ""
    Public Property MesswFld20 As String = ""
    Public Property MesswFld21 As String = ""
    Public Property MesswFld22 As String = ""
    Public Property MesswFld23 As String = ""
    Public Property MesswFld24 As String = ""
    Public Property MesswFld25 As String = ""
    Public Property MesswFld26 As String = ""
    Public Property MesswFld27 As String = ""
    Public Property MesswFld28 As String = ""
    Public Property MesswFld29 As String = ""
    Public Property MesswFld30 As String = ""
    Public Property MesswFld31 As String = ""
    Public Property MesswFld32 As String = ""
    Public Property MesswFld33 As String = ""
    Public Property MesswFld34 As String = ""
    Public Property MesswFld35 As String = ""
    Public Property MesswFld36 As String = ""
    Public Property MesswFld37 As String = ""
    Public Property MesswFld38 As String = ""
    Public Property MesswFld39 As String = ""
    Public Property MesswFld40 As String = ""
    Public Property MesswFld41 As String = ""
    Public Property MesswFld42 As String = ""
    Public Property MesswFld43 As String = ""
    Public Property MesswFld44 As String = ""
    Public Property MesswFld45 As String = ""
    Public Property MesswFld46 As String = ""
    Public Property MesswFld47 As String = ""
    Public Property MesswFld48 As String = ""
    Public Property MesswFld49 As String = ""
    Public Property MesswFld50 As String = ""
    Public Property MesswFld51 As String = ""
    Public Property MesswFld52 As String = ""
    Public Property MesswFld53 As String = ""
    Public Property MesswFld54 As String = ""
    Public Property MesswFld55 As String = ""
    Public Property MesswFld56 As String = ""
    Public Property MesswFld57 As String = ""
    Public Property MesswFld58 As String = ""
    Public Property MesswFld59 As String = ""
    ''' <summary>
    ''' MesswFld60 ends the list at 121 bound values. That equals the number of question marks in
    ''' the VALUES clause of InsertAccess and the number of "= ?" pairs in UpdateAccess. A column
    ''' appended after it needs a 122nd placeholder and a 122nd parameter, both added at the end in
    ''' each of those statements.
    ''' </summary>
    Public Property MesswFld60 As String = ""

#End Region

    ''' <summary>
    ''' Standardkonstruktor, erzeugt ein leeres Objekt
    ''' </summary>
    Public Sub New()
        ' In Visual Basic, a class's own property initializers run at the start of its
        ' constructor, before this line. So DB_Check_Init always receives "ADRESSEN" here. A
        ' derived class that assigns another DBGrp in its own initializer or constructor does so
        ' only after this base constructor has returned, which is too late for this call.
        Call DB_Check_Init(Me.DBGrp)
    End Sub

    ''' <summary>
    ''' Konstruktor, der die Daten aus der DB in Klasse liest
    ''' </summary>
    Public Sub New(ByVal _AnlTypeID As Integer)
        ' This constructor never throws. A failed lookup is reported through msgError and leaves
        ' NoMatch True, so callers must check NoMatch after New(id). If DB_Check_Init throws, no
        ' read takes place and NoMatch is set to True.
        Dim cf = "Sub Tab_AnlagenTypen.new "
        ' The Try covers DB_Check_Init as well as the assignment below it. If DB_Check_Init
        ' throws, the next statement never runs, so AnlTypeID keeps its default of 0 instead of
        ' the requested id.
        Try
            ' Here DB_Check_Init runs inside a Try, and it runs before ReadByFilter asks
            ' dbAdressen for a connection. The parameterless constructor calls it with no Try
            ' around it, so a failure there reaches the code that called New().
            Call DB_Check_Init(Me.DBGrp)
            ' The id is stored before the query, and the filter below is built from the property
            ' rather than the argument. Both hold the same value at that point. On a hit, ReadData
            ' overwrites it with the row's own AnlTypeID, which for this equality filter is the
            ' same number.
            Me.AnlTypeID = _AnlTypeID

            ' The ID is an Integer, so the filter holds only digits after the column name and
            ' needs no quoting in either backend. For example, 17 gives "AnlTypeID = 17".
            Dim sFilter = "AnlTypeID = " & Me.AnlTypeID
            ' The Boolean result is discarded, and NoMatch carries the outcome. sOrderBy is left
            ' at its default of "", so if several rows share this id, the object receives
            ' whichever row the backend returns first.
            Call Me.ReadByFilter(sFilter)

        Catch ex As Exception
            ' NoMatch starts as False, so this assignment is what makes a failure visible. Without
            ' it, a constructor that failed before ReadByFilter could set NoMatch would leave an
            ' empty object that claims a match.
            Me.NoMatch = True
            msgError(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Read reloads an existing instance by id without calling DB_Check_Init again, and it can be
    ''' called any number of times on the same object. Its result is always Not NoMatch, so testing
    ''' the return value and testing NoMatch after the call give the same answer.
    ''' </summary>
    Public Function Read(ByVal _AnlTypeID As Integer) As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Read "

        ' ReadByFilter handles its own exceptions and does not rethrow them. The only code in this
        ' Try that could throw directly is the assignment and the concatenation.
        Try
            ' AnlTypeID is overwritten with the requested value before the query, whether or not a
            ' row exists. On a hit, ReadData sets it again from the row.
            Me.AnlTypeID = _AnlTypeID

            ' The filter is the same form the constructor builds. Read(-3) gives "AnlTypeID = -3"
            ' and Read(0) gives "AnlTypeID = 0". Neither needs quoting, because an Integer
            ' converts to digits with at most a leading minus sign.
            Dim sFilter = "AnlTypeID = " & Me.AnlTypeID
            ' The Boolean from ReadByFilter is not stored. ReadByFilter has already reset NoMatch
            ' through one of the backend methods, and the Return below reads it again.
            Call Me.ReadByFilter(sFilter)

        Catch ex As Exception
            ' This catch does not touch NoMatch. If something here threw before ReadByFilter ran,
            ' the result reflects whatever an earlier call left in NoMatch.
            msgError(ex)
        End Try
        ' Returns True only when a row was found and copied into the properties.
        Return Not Me.NoMatch
    End Function

    ''' <summary>
    ''' sFilter and sOrderBy are not parameters. They go to SQL_getSelectStr as text and become part
    ''' of the statement. The same text is sent to whichever backend IsMySQL selects, so a filter
    ''' has to suit that backend's SQL syntax. Any literal values inside it must be quoted by the
    ''' caller.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim cf = "Function Tab_AnlagenTypen.ReadByFilter " & sFilter
        ' Only the dispatch runs inside this Try. Each backend method has its own Try blocks and
        ' reports its own failures through msgError.
        Try
            ' The backend is chosen on every call, not once per object. A change of
            ' dbAdressen.IsMySQL takes effect for the next read of an existing object.
            If dbAdressen.IsMySQL = True Then
                ' Both ReadByFilterMySQL and ReadByFilterAccess set NoMatch to True as their first
                ' step. Whichever branch runs, the read therefore starts from "no match", no
                ' matter what an earlier read on this object left behind.
                Call Me.ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                Call Me.ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            ' This catch is reached only if the dispatch itself fails, for example while
            ' dbAdressen.IsMySQL is being evaluated. Neither backend method then runs, so NoMatch
            ' is not reset and keeps its value from before this call.
            msgError(ex)
        End Try
        ' The Boolean returned by the backend method is not used. The result comes from NoMatch,
        ' which that method and ReadData set.
        Return Not Me.NoMatch
    End Function


    ''' <summary>
    ''' sFilter and sOrderBy go to SQL_getSelectStr unchanged. ReadByFilter always passes both
    ''' arguments, so the Optional default here only matters for a caller inside this class that
    ''' leaves sOrderBy out.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean

        ' The outer Try covers getConnOleDB, SQL_getSelectStr and the command constructor. The
        ' inner Try below covers only opening, executing and copying the row.
        Try
            ' NoMatch is set to True before anything else. A connection that comes back as
            ' Nothing, a failed Open, or a failed query therefore all leave it True, and the
            ' method returns False. Only ReadData sets it back to False, and only after a row was
            ' actually read.
            Me.NoMatch = True

            ' The Using block disposes the connection returned by getConnOleDB when it ends, so
            ' this method takes ownership of it. getConnOleDB has to hand out a connection that
            ' nothing else goes on using. If it returns Nothing, the query is skipped and NoMatch
            ' stays True.
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            ' When getConnOleDB returns Nothing, no message is raised at all. The method falls
            ' through to its Return with NoMatch still True, so the caller sees the same False as
            ' for an empty result and cannot tell the two apart from the return value.
            If IsNothing(conn) = False Then
                Using conn
                    ' TableName and the filter are read at this moment. A caller or derived class
                    ' that changes TableName between calls therefore changes the table the next
                    ' SELECT targets, and the same holds for every write statement.
                    Dim sql As String = SQL_getSelectStr(Me.TableName, sFilter, sOrderBy)
                    ' The command is bound to the connection above. Its Using block ends first, so
                    ' the command is disposed before the connection, both on success and when an
                    ' exception escapes the inner Try.
                    Using cmd As New OleDb.OleDbCommand(sql, conn)
                        ' Open sits inside this Try, and it throws if the connection is already
                        ' open. The connection from getConnOleDB must therefore arrive closed,
                        ' otherwise every read on this path reports no match.
                        Try
                            ' Open is inside the inner Try, so a failed open or query is reported
                            ' there. The Using blocks still dispose the command and the connection
                            ' afterwards.
                            conn.Open()
                            ' ExecuteReader needs the connection opened just before it. If Open
                            ' failed, this statement never runs and control jumps straight to the
                            ' inner catch.
                            Dim dr = cmd.ExecuteReader()
                            ' Overload resolution on the reader type selects the OleDbDataReader
                            ' version of ReadData.
                            Call Me.ReadData(dr)

                            ' This Close is skipped when ReadData or ExecuteReader throws. The
                            ' connection is then released by the end of the Using block.
                            conn.Close()
                        Catch ex As Exception
                            ' Failures of Open, ExecuteReader or ReadData are reported here and do
                            ' not reach the outer catch, so each such failure produces one
                            ' message. NoMatch is not changed here and stays True, unless ReadData
                            ' had already finished its copy.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' Failures in getConnOleDB, SQL_getSelectStr or the command constructor land here.
            ' NoMatch was set to True before any of them ran, so each of these cases reports no
            ' match.
            msgError(ex)
        End Try

        ' ReadByFilter ignores this value and reads NoMatch itself, so both see the same result.
        Return Not Me.NoMatch
    End Function

    ''' <summary>
    ''' Each step has the same role as in ReadByFilterAccess: NoMatch is set first, the connection
    ''' comes from dbAdressen, the SELECT is built from TableName, and one row is copied by
    ''' ReadData. Only the client types differ.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Read "

        ' As in the OLE DB path, this outer Try covers getting the connection, building the SELECT
        ' text and creating the command.
        Try
            ' As in the Access path, NoMatch starts as True here, so every failure below makes the
            ' read report no match. The MySQL reader overload of ReadData is the only place that
            ' clears it.
            Me.NoMatch = True

            ' Same ownership rule as the OLE DB path: the Using block disposes the connection from
            ' getConnMySQL. A connection of Nothing skips the read and leaves NoMatch True.
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
            ' As with OLE DB, a connection of Nothing produces no message. The method returns
            ' False with NoMatch True, just as for a filter that matched no row.
            If IsNothing(conn) = False Then
                Using conn
                    ' SQL_getSelectStr receives the same three arguments on both read paths. Any
                    ' difference between the Access and MySQL statements therefore has to come
                    ' from inside that function or from the filter text the caller wrote.
                    Dim sql As String = SQL_getSelectStr(Me.TableName, sFilter, sOrderBy)

                    ' The command's Using ends before the connection's, so the command is disposed
                    ' first, also when the inner Try has caught an exception.
                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        Try
                            ' MySqlConnection.Open throws when the connection is already open, so
                            ' getConnMySQL has to return a closed connection. That exception is
                            ' caught just below, and the read then reports no match.
                            conn.Open()
                            ' If Open failed, this statement is skipped. On success, the reader is
                            ' handed to the MySqlDataReader overload of ReadData, which consumes
                            ' at most one row.
                            Dim dr = cmd.ExecuteReader()
                            ' Overload resolution on the reader type selects the MySqlDataReader
                            ' version of ReadData.
                            Call Me.ReadData(dr)
                            ' Close runs only when ExecuteReader and ReadData both finished
                            ' without an exception. Otherwise the enclosing Using releases the
                            ' connection.
                            conn.Close()
                        Catch ex As Exception
                            ' Reports failures of Open, ExecuteReader and ReadData. NoMatch keeps
                            ' the True set at the start unless ReadData had already cleared it.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If

        Catch ex As Exception
            ' Reached when getConnMySQL, SQL_getSelectStr or the command constructor throws.
            ' NoMatch is already True at that point.
            msgError(ex)
        End Try
        ' The Boolean mirrors NoMatch. ReadByFilter does not use it and takes the outcome from the
        ' property instead.
        Return Not Me.NoMatch
    End Function
    ''' <summary>
    ''' Copies the current row of an OLE DB reader into the properties and sets NoMatch. The reader
    ''' must already be executed. This method does not close it or its connection.
    ''' </summary>
    Public Function ReadData(ByVal dr As OleDb.OleDbDataReader) As Boolean
        Dim cf = "Function Tab_ArtikelTree.ReadData "

        ' dr.Read is inside the Try. A reader that is Nothing or already closed throws there, and
        ' the method ends in the catch with NoMatch and all properties unchanged.
        Try
            ' dr.Read moves the reader forward by one row, so only the first row of the result is
            ' copied. If the filter matches several rows, sOrderBy decides which one is loaded,
            ' and the rest are ignored. The method is Public and consumes one row per call, so a
            ' caller holding its own reader can call it again and again to load successive rows
            ' into this same object.
            If dr.Read Then
                ' Columns are fetched by name through Col_int and Col_Str, so their order in the
                ' result set does not matter, but every name must exist in the SELECT. AnlTypeID
                ' is taken from the row. After a read with any filter, the object therefore
                ' carries the ID of the row that was found.
                Me.AnlTypeID = Col_int(dr, "AnlTypeID")
                Me.AnlTypeBez = Col_Str(dr, "AnlTypeBez")
                Me.AnlFld01 = Col_Str(dr, "AnlFld01")
                Me.AnlFld02 = Col_Str(dr, "AnlFld02")
                Me.AnlFld03 = Col_Str(dr, "AnlFld03")
                Me.AnlFld04 = Col_Str(dr, "AnlFld04")
                Me.AnlFld05 = Col_Str(dr, "AnlFld05")
                Me.AnlFld06 = Col_Str(dr, "AnlFld06")
                Me.AnlFld07 = Col_Str(dr, "AnlFld07")
                Me.AnlFld08 = Col_Str(dr, "AnlFld08")
                Me.AnlFld09 = Col_Str(dr, "AnlFld09")
                Me.AnlFld10 = Col_Str(dr, "AnlFld10")
                Me.AnlFld11 = Col_Str(dr, "AnlFld11")
                Me.AnlFld12 = Col_Str(dr, "AnlFld12")
                Me.AnlFld13 = Col_Str(dr, "AnlFld13")
                Me.AnlFld14 = Col_Str(dr, "AnlFld14")
                Me.AnlFld15 = Col_Str(dr, "AnlFld15")
                Me.AnlFld16 = Col_Str(dr, "AnlFld16")
                Me.AnlFld17 = Col_Str(dr, "AnlFld17")
                Me.AnlFld18 = Col_Str(dr, "AnlFld18")
                Me.AnlFld19 = Col_Str(dr, "AnlFld19")
                Me.AnlFld20 = Col_Str(dr, "AnlFld20")
                Me.AnlFld21 = Col_Str(dr, "AnlFld21")
                Me.AnlFld22 = Col_Str(dr, "AnlFld22")
                Me.AnlFld23 = Col_Str(dr, "AnlFld23")
                Me.AnlFld24 = Col_Str(dr, "AnlFld24")
                Me.AnlFld25 = Col_Str(dr, "AnlFld25")
                Me.AnlFld26 = Col_Str(dr, "AnlFld26")
                Me.AnlFld27 = Col_Str(dr, "AnlFld27")
                Me.AnlFld28 = Col_Str(dr, "AnlFld28")
                Me.AnlFld29 = Col_Str(dr, "AnlFld29")
                Me.AnlFld30 = Col_Str(dr, "AnlFld30")
                Me.AnlFld31 = Col_Str(dr, "AnlFld31")
                Me.AnlFld32 = Col_Str(dr, "AnlFld32")
                Me.AnlFld33 = Col_Str(dr, "AnlFld33")
                Me.AnlFld34 = Col_Str(dr, "AnlFld34")
                Me.AnlFld35 = Col_Str(dr, "AnlFld35")
                Me.AnlFld36 = Col_Str(dr, "AnlFld36")
                Me.AnlFld37 = Col_Str(dr, "AnlFld37")
                Me.AnlFld38 = Col_Str(dr, "AnlFld38")
                Me.AnlFld39 = Col_Str(dr, "AnlFld39")
                Me.AnlFld40 = Col_Str(dr, "AnlFld40")
                Me.AnlFld41 = Col_Str(dr, "AnlFld41")
                Me.AnlFld42 = Col_Str(dr, "AnlFld42")
                Me.AnlFld43 = Col_Str(dr, "AnlFld43")
                Me.AnlFld44 = Col_Str(dr, "AnlFld44")
                Me.AnlFld45 = Col_Str(dr, "AnlFld45")
                Me.AnlFld46 = Col_Str(dr, "AnlFld46")
                Me.AnlFld47 = Col_Str(dr, "AnlFld47")
                Me.AnlFld48 = Col_Str(dr, "AnlFld48")
                Me.AnlFld49 = Col_Str(dr, "AnlFld49")
                Me.AnlFld50 = Col_Str(dr, "AnlFld50")
                Me.AnlFld51 = Col_Str(dr, "AnlFld51")
                Me.AnlFld52 = Col_Str(dr, "AnlFld52")
                Me.AnlFld53 = Col_Str(dr, "AnlFld53")
                Me.AnlFld54 = Col_Str(dr, "AnlFld54")
                Me.AnlFld55 = Col_Str(dr, "AnlFld55")
                Me.AnlFld56 = Col_Str(dr, "AnlFld56")
                Me.AnlFld57 = Col_Str(dr, "AnlFld57")
                Me.AnlFld58 = Col_Str(dr, "AnlFld58")
                Me.AnlFld59 = Col_Str(dr, "AnlFld59")
                Me.AnlFld60 = Col_Str(dr, "AnlFld60")
                ' The MesswFld columns follow the AnlFld columns here only by convention, because
                ' lookup is by name. In the write statements, by contrast, this order is binding
                ' for OLE DB.
                Me.MesswFld01 = Col_Str(dr, "MesswFld01")
                Me.MesswFld02 = Col_Str(dr, "MesswFld02")
                Me.MesswFld03 = Col_Str(dr, "MesswFld03")
                Me.MesswFld04 = Col_Str(dr, "MesswFld04")
                Me.MesswFld05 = Col_Str(dr, "MesswFld05")
                Me.MesswFld06 = Col_Str(dr, "MesswFld06")
                Me.MesswFld07 = Col_Str(dr, "MesswFld07")
                Me.MesswFld08 = Col_Str(dr, "MesswFld08")
                Me.MesswFld09 = Col_Str(dr, "MesswFld09")
                Me.MesswFld10 = Col_Str(dr, "MesswFld10")
                Me.MesswFld11 = Col_Str(dr, "MesswFld11")
                Me.MesswFld12 = Col_Str(dr, "MesswFld12")
                Me.MesswFld13 = Col_Str(dr, "MesswFld13")
                Me.MesswFld14 = Col_Str(dr, "MesswFld14")
                Me.MesswFld15 = Col_Str(dr, "MesswFld15")
                Me.MesswFld16 = Col_Str(dr, "MesswFld16")
                Me.MesswFld17 = Col_Str(dr, "MesswFld17")
                Me.MesswFld18 = Col_Str(dr, "MesswFld18")
                Me.MesswFld19 = Col_Str(dr, "MesswFld19")
                Me.MesswFld20 = Col_Str(dr, "MesswFld20")
                Me.MesswFld21 = Col_Str(dr, "MesswFld21")
                Me.MesswFld22 = Col_Str(dr, "MesswFld22")
                Me.MesswFld23 = Col_Str(dr, "MesswFld23")
                Me.MesswFld24 = Col_Str(dr, "MesswFld24")
                Me.MesswFld25 = Col_Str(dr, "MesswFld25")
                Me.MesswFld26 = Col_Str(dr, "MesswFld26")
                Me.MesswFld27 = Col_Str(dr, "MesswFld27")
                Me.MesswFld28 = Col_Str(dr, "MesswFld28")
                Me.MesswFld29 = Col_Str(dr, "MesswFld29")
                Me.MesswFld30 = Col_Str(dr, "MesswFld30")
                Me.MesswFld31 = Col_Str(dr, "MesswFld31")
                Me.MesswFld32 = Col_Str(dr, "MesswFld32")
                Me.MesswFld33 = Col_Str(dr, "MesswFld33")
                Me.MesswFld34 = Col_Str(dr, "MesswFld34")
                Me.MesswFld35 = Col_Str(dr, "MesswFld35")
                Me.MesswFld36 = Col_Str(dr, "MesswFld36")
                Me.MesswFld37 = Col_Str(dr, "MesswFld37")
                Me.MesswFld38 = Col_Str(dr, "MesswFld38")
                Me.MesswFld39 = Col_Str(dr, "MesswFld39")
                Me.MesswFld40 = Col_Str(dr, "MesswFld40")
                Me.MesswFld41 = Col_Str(dr, "MesswFld41")
                Me.MesswFld42 = Col_Str(dr, "MesswFld42")
                Me.MesswFld43 = Col_Str(dr, "MesswFld43")
                Me.MesswFld44 = Col_Str(dr, "MesswFld44")
                Me.MesswFld45 = Col_Str(dr, "MesswFld45")
                Me.MesswFld46 = Col_Str(dr, "MesswFld46")
                Me.MesswFld47 = Col_Str(dr, "MesswFld47")
                Me.MesswFld48 = Col_Str(dr, "MesswFld48")
                Me.MesswFld49 = Col_Str(dr, "MesswFld49")
                Me.MesswFld50 = Col_Str(dr, "MesswFld50")
                Me.MesswFld51 = Col_Str(dr, "MesswFld51")
                Me.MesswFld52 = Col_Str(dr, "MesswFld52")
                Me.MesswFld53 = Col_Str(dr, "MesswFld53")
                Me.MesswFld54 = Col_Str(dr, "MesswFld54")
                Me.MesswFld55 = Col_Str(dr, "MesswFld55")
                Me.MesswFld56 = Col_Str(dr, "MesswFld56")
                Me.MesswFld57 = Col_Str(dr, "MesswFld57")
                Me.MesswFld58 = Col_Str(dr, "MesswFld58")
                Me.MesswFld59 = Col_Str(dr, "MesswFld59")
                Me.MesswFld60 = Col_Str(dr, "MesswFld60")

                ' This is the last statement of the branch, after all 122 assignments: AnlTypeID,
                ' AnlTypeBez and the 120 numbered fields. When the call comes through
                ' ReadByFilterAccess, which set NoMatch to True beforehand, a row that was only
                ' partly copied therefore never reports a match.
                Me.NoMatch = False
            Else
                ' When no row comes back, the properties are not reset. They keep the values from
                ' an earlier read or from the caller. After a failed Read(id), AnlTypeID therefore
                ' holds the requested id while the other fields may still belong to another
                ' record. Check the return value or NoMatch before using them.
                Me.NoMatch = True
            End If
        Catch ex As Exception
            ' If a column lookup or conversion fails partway through the list, the properties
            ' assigned before that point keep their new values and the rest keep their old ones.
            ' NoMatch then stays as it was before the call, which is True when called from
            ' ReadByFilterAccess.
            Call msgError(ex)
        End Try
        ' The result is taken from NoMatch rather than from a local flag, so the Boolean and the
        ' property always agree when this method returns.
        Return Not Me.NoMatch
    End Function

    ''' <summary>
    ''' MySQL counterpart of the OLE DB overload above. Both must read the same set of columns, or
    ''' an object loaded from one backend will differ from one loaded from the other.
    ''' </summary>
    Public Function ReadData(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Dim cf = "Function Tab_ArtikelTree.ReadData "

        Try
            ' As in the OLE DB overload, one call copies at most one row and leaves the reader
            ' positioned on it. Neither the reader nor its connection is closed here.
            If dr.Read Then
                ' Keep this column list identical to the OLE DB overload, line for line.
                Me.AnlTypeID = Col_int(dr, "AnlTypeID")
                ' AnlTypeID is taken from the row, so after a read with any filter the object
                ' carries the ID of the row actually found, as it does on the OLE DB path.
                Me.AnlTypeBez = Col_Str(dr, "AnlTypeBez")
                Me.AnlFld01 = Col_Str(dr, "AnlFld01")
                Me.AnlFld02 = Col_Str(dr, "AnlFld02")
                Me.AnlFld03 = Col_Str(dr, "AnlFld03")
                Me.AnlFld04 = Col_Str(dr, "AnlFld04")
                Me.AnlFld05 = Col_Str(dr, "AnlFld05")
                Me.AnlFld06 = Col_Str(dr, "AnlFld06")
                Me.AnlFld07 = Col_Str(dr, "AnlFld07")
                Me.AnlFld08 = Col_Str(dr, "AnlFld08")
                Me.AnlFld09 = Col_Str(dr, "AnlFld09")
                Me.AnlFld10 = Col_Str(dr, "AnlFld10")
                Me.AnlFld11 = Col_Str(dr, "AnlFld11")
                Me.AnlFld12 = Col_Str(dr, "AnlFld12")
                Me.AnlFld13 = Col_Str(dr, "AnlFld13")
                Me.AnlFld14 = Col_Str(dr, "AnlFld14")
                Me.AnlFld15 = Col_Str(dr, "AnlFld15")
                Me.AnlFld16 = Col_Str(dr, "AnlFld16")
                Me.AnlFld17 = Col_Str(dr, "AnlFld17")
                Me.AnlFld18 = Col_Str(dr, "AnlFld18")
                Me.AnlFld19 = Col_Str(dr, "AnlFld19")
                Me.AnlFld20 = Col_Str(dr, "AnlFld20")
                Me.AnlFld21 = Col_Str(dr, "AnlFld21")
                Me.AnlFld22 = Col_Str(dr, "AnlFld22")
                Me.AnlFld23 = Col_Str(dr, "AnlFld23")
                Me.AnlFld24 = Col_Str(dr, "AnlFld24")
                Me.AnlFld25 = Col_Str(dr, "AnlFld25")
                Me.AnlFld26 = Col_Str(dr, "AnlFld26")
                Me.AnlFld27 = Col_Str(dr, "AnlFld27")
                Me.AnlFld28 = Col_Str(dr, "AnlFld28")
                Me.AnlFld29 = Col_Str(dr, "AnlFld29")
                Me.AnlFld30 = Col_Str(dr, "AnlFld30")
                Me.AnlFld31 = Col_Str(dr, "AnlFld31")
                Me.AnlFld32 = Col_Str(dr, "AnlFld32")
                Me.AnlFld33 = Col_Str(dr, "AnlFld33")
                Me.AnlFld34 = Col_Str(dr, "AnlFld34")
                Me.AnlFld35 = Col_Str(dr, "AnlFld35")
                Me.AnlFld36 = Col_Str(dr, "AnlFld36")
                Me.AnlFld37 = Col_Str(dr, "AnlFld37")
                Me.AnlFld38 = Col_Str(dr, "AnlFld38")
                Me.AnlFld39 = Col_Str(dr, "AnlFld39")
                Me.AnlFld40 = Col_Str(dr, "AnlFld40")
                Me.AnlFld41 = Col_Str(dr, "AnlFld41")
                Me.AnlFld42 = Col_Str(dr, "AnlFld42")
                Me.AnlFld43 = Col_Str(dr, "AnlFld43")
                Me.AnlFld44 = Col_Str(dr, "AnlFld44")
                Me.AnlFld45 = Col_Str(dr, "AnlFld45")
                Me.AnlFld46 = Col_Str(dr, "AnlFld46")
                Me.AnlFld47 = Col_Str(dr, "AnlFld47")
                Me.AnlFld48 = Col_Str(dr, "AnlFld48")
                Me.AnlFld49 = Col_Str(dr, "AnlFld49")
                Me.AnlFld50 = Col_Str(dr, "AnlFld50")
                Me.AnlFld51 = Col_Str(dr, "AnlFld51")
                Me.AnlFld52 = Col_Str(dr, "AnlFld52")
                Me.AnlFld53 = Col_Str(dr, "AnlFld53")
                Me.AnlFld54 = Col_Str(dr, "AnlFld54")
                Me.AnlFld55 = Col_Str(dr, "AnlFld55")
                Me.AnlFld56 = Col_Str(dr, "AnlFld56")
                Me.AnlFld57 = Col_Str(dr, "AnlFld57")
                Me.AnlFld58 = Col_Str(dr, "AnlFld58")
                Me.AnlFld59 = Col_Str(dr, "AnlFld59")
                Me.AnlFld60 = Col_Str(dr, "AnlFld60")
                Me.MesswFld01 = Col_Str(dr, "MesswFld01")
                Me.MesswFld02 = Col_Str(dr, "MesswFld02")
                Me.MesswFld03 = Col_Str(dr, "MesswFld03")
                Me.MesswFld04 = Col_Str(dr, "MesswFld04")
                Me.MesswFld05 = Col_Str(dr, "MesswFld05")
                Me.MesswFld06 = Col_Str(dr, "MesswFld06")
                Me.MesswFld07 = Col_Str(dr, "MesswFld07")
                Me.MesswFld08 = Col_Str(dr, "MesswFld08")
                Me.MesswFld09 = Col_Str(dr, "MesswFld09")
                Me.MesswFld10 = Col_Str(dr, "MesswFld10")
                Me.MesswFld11 = Col_Str(dr, "MesswFld11")
                Me.MesswFld12 = Col_Str(dr, "MesswFld12")
                Me.MesswFld13 = Col_Str(dr, "MesswFld13")
                Me.MesswFld14 = Col_Str(dr, "MesswFld14")
                Me.MesswFld15 = Col_Str(dr, "MesswFld15")
                Me.MesswFld16 = Col_Str(dr, "MesswFld16")
                Me.MesswFld17 = Col_Str(dr, "MesswFld17")
                Me.MesswFld18 = Col_Str(dr, "MesswFld18")
                Me.MesswFld19 = Col_Str(dr, "MesswFld19")
                Me.MesswFld20 = Col_Str(dr, "MesswFld20")
                Me.MesswFld21 = Col_Str(dr, "MesswFld21")
                Me.MesswFld22 = Col_Str(dr, "MesswFld22")
                Me.MesswFld23 = Col_Str(dr, "MesswFld23")
                Me.MesswFld24 = Col_Str(dr, "MesswFld24")
                Me.MesswFld25 = Col_Str(dr, "MesswFld25")
                Me.MesswFld26 = Col_Str(dr, "MesswFld26")
                Me.MesswFld27 = Col_Str(dr, "MesswFld27")
                Me.MesswFld28 = Col_Str(dr, "MesswFld28")
                Me.MesswFld29 = Col_Str(dr, "MesswFld29")
                Me.MesswFld30 = Col_Str(dr, "MesswFld30")
                Me.MesswFld31 = Col_Str(dr, "MesswFld31")
                Me.MesswFld32 = Col_Str(dr, "MesswFld32")
                Me.MesswFld33 = Col_Str(dr, "MesswFld33")
                Me.MesswFld34 = Col_Str(dr, "MesswFld34")
                Me.MesswFld35 = Col_Str(dr, "MesswFld35")
                Me.MesswFld36 = Col_Str(dr, "MesswFld36")
                Me.MesswFld37 = Col_Str(dr, "MesswFld37")
                Me.MesswFld38 = Col_Str(dr, "MesswFld38")
                Me.MesswFld39 = Col_Str(dr, "MesswFld39")
                Me.MesswFld40 = Col_Str(dr, "MesswFld40")
                Me.MesswFld41 = Col_Str(dr, "MesswFld41")
                Me.MesswFld42 = Col_Str(dr, "MesswFld42")
                Me.MesswFld43 = Col_Str(dr, "MesswFld43")
                Me.MesswFld44 = Col_Str(dr, "MesswFld44")
                Me.MesswFld45 = Col_Str(dr, "MesswFld45")
                Me.MesswFld46 = Col_Str(dr, "MesswFld46")
                Me.MesswFld47 = Col_Str(dr, "MesswFld47")
                Me.MesswFld48 = Col_Str(dr, "MesswFld48")
                Me.MesswFld49 = Col_Str(dr, "MesswFld49")
                Me.MesswFld50 = Col_Str(dr, "MesswFld50")
                Me.MesswFld51 = Col_Str(dr, "MesswFld51")
                Me.MesswFld52 = Col_Str(dr, "MesswFld52")
                Me.MesswFld53 = Col_Str(dr, "MesswFld53")
                Me.MesswFld54 = Col_Str(dr, "MesswFld54")
                Me.MesswFld55 = Col_Str(dr, "MesswFld55")
                Me.MesswFld56 = Col_Str(dr, "MesswFld56")
                Me.MesswFld57 = Col_Str(dr, "MesswFld57")
                Me.MesswFld58 = Col_Str(dr, "MesswFld58")
                Me.MesswFld59 = Col_Str(dr, "MesswFld59")
                Me.MesswFld60 = Col_Str(dr, "MesswFld60")

                ' This is cleared only after every column was copied. When called from
                ' ReadByFilterMySQL, which set NoMatch to True first, an exception partway through
                ' the list leaves it True.
                Me.NoMatch = False
            Else
                ' With no row, the properties keep their earlier values here too. Only NoMatch and
                ' the return value tell the caller that nothing was loaded.
                Me.NoMatch = True
            End If
        Catch ex As Exception
            ' A failed column lookup or conversion leaves the properties partly updated, and
            ' NoMatch keeps the value it had before this call.
            Call msgError(ex)
        End Try
        ' The result is Not NoMatch, the same as in the OLE DB overload, so callers can treat both
        ' readers alike.
        Return Not Me.NoMatch
    End Function
    ''' <summary>
    ''' Chooses the backend at call time and returns the result of InsertAccess or InsertMySQL. If
    ''' dispatch itself throws, bln stays False.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Insert "
        ' bln is assigned only from the return value of a backend method. Insert therefore returns
        ' True exactly when the chosen backend method did, and False if the dispatch fails before
        ' either runs.
        Dim bln As Boolean = False

        Try
            If dbAdressen.IsMySQL = True Then
                bln = Me.InsertMySQL()
            Else
                bln = Me.InsertAccess()
            End If
        Catch ex As Exception
            ' If dbAdressen.IsMySQL throws, neither insert runs and no row is written. Each call
            ' that gets past the dispatch executes a new INSERT, so calling Insert twice on the
            ' same object writes two rows; nothing here looks for an existing row with the same
            ' values.
            Call msgError(ex)
        End Try
        ' Because the insert never sets AnlTypeID, a new object that is inserted and then passed
        ' to Update still sends "WHERE AnlTypeID = 0". That Update does not touch the row just
        ' inserted.
        Return bln
    End Function

    ''' <summary>
    ''' Inserts a new row built from the current property values through OLE DB. Returns True only
    ''' when the statement ran and the connection closed without an exception.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.InsertAccess "
        ' The only assignment of True comes after Close in the inner Try. Every other exit returns
        ' False, including getConnOleDB returning Nothing, a case that raises no message.
        Dim bln As Boolean = False

        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            ' A connection of Nothing skips the whole insert silently. The caller only sees False,
            ' with nothing passed to msgError.
            If IsNothing(conn) = False Then
                Using conn
                    ' The column list names 121 columns: AnlTypeBez, then AnlFld01 to AnlFld60,
                    ' then MesswFld01 to MesswFld60. The VALUES part must hold exactly as many
                    ' question marks. AnlTypeID is not among them, so the store supplies its
                    ' value. The insert never writes a value back into Me.AnlTypeID, which keeps
                    ' whatever it held before.
                    Dim sql As String = "INSERT INTO " & Me.TableName & " ([AnlTypeBez], [AnlFld01], [AnlFld02], [AnlFld03], [AnlFld04], [AnlFld05], [AnlFld06], [AnlFld07], [AnlFld08], [AnlFld09], [AnlFld10], [AnlFld11], [AnlFld12], [AnlFld13], [AnlFld14], [AnlFld15], [AnlFld16], [AnlFld17], [AnlFld18], [AnlFld19], [AnlFld20], [AnlFld21], [AnlFld22], [AnlFld23], [AnlFld24], [AnlFld25], [AnlFld26], [AnlFld27], [AnlFld28], [AnlFld29], [AnlFld30], [AnlFld31], [AnlFld32], [AnlFld33], [AnlFld34], [AnlFld35], [AnlFld36], [AnlFld37], [AnlFld38], [AnlFld39], [AnlFld40], [AnlFld41], [AnlFld42], [AnlFld43], [AnlFld44], [AnlFld45], [AnlFld46], [AnlFld47], [AnlFld48], [AnlFld49], [AnlFld50], [AnlFld51], [AnlFld52], [AnlFld53], [AnlFld54], [AnlFld55], [AnlFld56], [AnlFld57], [AnlFld58], [AnlFld59], [AnlFld60], [MesswFld01], [MesswFld02], [MesswFld03], [MesswFld04], [MesswFld05], [MesswFld06], [MesswFld07], [MesswFld08], [MesswFld09], [MesswFld10], [MesswFld11], [MesswFld12], [MesswFld13], [MesswFld14], [MesswFld15], [MesswFld16], [MesswFld17], [MesswFld18], [MesswFld19], [MesswFld20], [MesswFld21], [MesswFld22], [MesswFld23], [MesswFld24], [MesswFld25], [MesswFld26], [MesswFld27], [MesswFld28], [MesswFld29], [MesswFld30], [MesswFld31], [MesswFld32], [MesswFld33], [MesswFld34], [MesswFld35], [MesswFld36], [MesswFld37], [MesswFld38], [MesswFld39], [MesswFld40], [MesswFld41], [MesswFld42], [MesswFld43], [MesswFld44], [MesswFld45], [MesswFld46], [MesswFld47], [MesswFld48], [MesswFld49], [MesswFld50], [MesswFld51], [MesswFld52], [MesswFld53], [MesswFld54], [MesswFld55], [MesswFld56], [MesswFld57], [MesswFld58], [MesswFld59], [MesswFld60]) " &
                                                        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    ' OLE DB binds the question-mark placeholders by position, not by name. The
                    ' "@AnlTypeBez" style names below are only labels. What matters is that the
                    ' Parameters.Add calls run in exactly the same order as the column list in the
                    ' INSERT text. If two Add lines are swapped, or a column enters the SQL
                    ' without its parameter at the same position, values go into the wrong columns
                    ' with no error raised.
                    Using insCmd As New OleDb.OleDbCommand(sql, conn)

                        ' AnlTypeBez comes first because it is the first column in the list above.
                        ' Every later Add must keep that same sequence.
                        insCmd.Parameters.Add("@AnlTypeBez", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlTypeBez, 50)
                        ' AnlFld01 is the second Add, so it binds to the second question mark,
                        ' which belongs to [AnlFld01], the second entry in the column list.
                        insCmd.Parameters.Add("@AnlFld01", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld01, 50)
                        insCmd.Parameters.Add("@AnlFld02", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld02, 50)
                        insCmd.Parameters.Add("@AnlFld03", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld03, 50)
                        insCmd.Parameters.Add("@AnlFld04", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld04, 50)
                        insCmd.Parameters.Add("@AnlFld05", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld05, 50)
                        insCmd.Parameters.Add("@AnlFld06", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld06, 50)
                        insCmd.Parameters.Add("@AnlFld07", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld07, 50)
                        insCmd.Parameters.Add("@AnlFld08", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld08, 50)
                        insCmd.Parameters.Add("@AnlFld09", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld09, 50)
                        insCmd.Parameters.Add("@AnlFld10", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld10, 50)
                        insCmd.Parameters.Add("@AnlFld11", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld11, 50)
                        insCmd.Parameters.Add("@AnlFld12", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld12, 50)
                        insCmd.Parameters.Add("@AnlFld13", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld13, 50)
                        insCmd.Parameters.Add("@AnlFld14", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld14, 50)
                        insCmd.Parameters.Add("@AnlFld15", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld15, 50)
                        insCmd.Parameters.Add("@AnlFld16", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld16, 50)
                        insCmd.Parameters.Add("@AnlFld17", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld17, 50)
                        insCmd.Parameters.Add("@AnlFld18", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld18, 50)
                        insCmd.Parameters.Add("@AnlFld19", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld19, 50)
                        insCmd.Parameters.Add("@AnlFld20", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld20, 50)
                        insCmd.Parameters.Add("@AnlFld21", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld21, 50)
                        insCmd.Parameters.Add("@AnlFld22", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld22, 50)
                        insCmd.Parameters.Add("@AnlFld23", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld23, 50)
                        insCmd.Parameters.Add("@AnlFld24", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld24, 50)
                        insCmd.Parameters.Add("@AnlFld25", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld25, 50)
                        insCmd.Parameters.Add("@AnlFld26", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld26, 50)
                        insCmd.Parameters.Add("@AnlFld27", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld27, 50)
                        insCmd.Parameters.Add("@AnlFld28", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld28, 50)
                        insCmd.Parameters.Add("@AnlFld29", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld29, 50)
                        insCmd.Parameters.Add("@AnlFld30", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld30, 50)
                        insCmd.Parameters.Add("@AnlFld31", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld31, 50)
                        insCmd.Parameters.Add("@AnlFld32", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld32, 50)
                        insCmd.Parameters.Add("@AnlFld33", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld33, 50)
                        insCmd.Parameters.Add("@AnlFld34", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld34, 50)
                        insCmd.Parameters.Add("@AnlFld35", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld35, 50)
                        insCmd.Parameters.Add("@AnlFld36", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld36, 50)
                        insCmd.Parameters.Add("@AnlFld37", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld37, 50)
                        insCmd.Parameters.Add("@AnlFld38", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld38, 50)
                        insCmd.Parameters.Add("@AnlFld39", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld39, 50)
                        insCmd.Parameters.Add("@AnlFld40", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld40, 50)
                        insCmd.Parameters.Add("@AnlFld41", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld41, 50)
                        insCmd.Parameters.Add("@AnlFld42", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld42, 50)
                        insCmd.Parameters.Add("@AnlFld43", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld43, 50)
                        insCmd.Parameters.Add("@AnlFld44", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld44, 50)
                        insCmd.Parameters.Add("@AnlFld45", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld45, 50)
                        insCmd.Parameters.Add("@AnlFld46", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld46, 50)
                        insCmd.Parameters.Add("@AnlFld47", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld47, 50)
                        insCmd.Parameters.Add("@AnlFld48", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld48, 50)
                        insCmd.Parameters.Add("@AnlFld49", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld49, 50)
                        insCmd.Parameters.Add("@AnlFld50", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld50, 50)
                        insCmd.Parameters.Add("@AnlFld51", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld51, 50)
                        insCmd.Parameters.Add("@AnlFld52", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld52, 50)
                        insCmd.Parameters.Add("@AnlFld53", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld53, 50)
                        insCmd.Parameters.Add("@AnlFld54", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld54, 50)
                        insCmd.Parameters.Add("@AnlFld55", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld55, 50)
                        insCmd.Parameters.Add("@AnlFld56", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld56, 50)
                        insCmd.Parameters.Add("@AnlFld57", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld57, 50)
                        insCmd.Parameters.Add("@AnlFld58", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld58, 50)
                        insCmd.Parameters.Add("@AnlFld59", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld59, 50)
                        ' AnlFld60 is Add number 61 and binds to the 61st question mark, the one
                        ' for [AnlFld60]. This is the last AnlFld column before the MesswFld group
                        ' starts.
                        insCmd.Parameters.Add("@AnlFld60", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld60, 50)
                        ' MesswFld01 is Add number 62, matching [MesswFld01], which is the 62nd
                        ' entry in the column list. From here on, MesswFldNN is Add number NN +
                        ' 61.
                        insCmd.Parameters.Add("@MesswFld01", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld01, 50)
                        insCmd.Parameters.Add("@MesswFld02", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld02, 50)
                        insCmd.Parameters.Add("@MesswFld03", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld03, 50)
                        insCmd.Parameters.Add("@MesswFld04", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld04, 50)
                        insCmd.Parameters.Add("@MesswFld05", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld05, 50)
                        insCmd.Parameters.Add("@MesswFld06", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld06, 50)
                        insCmd.Parameters.Add("@MesswFld07", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld07, 50)
                        insCmd.Parameters.Add("@MesswFld08", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld08, 50)
                        insCmd.Parameters.Add("@MesswFld09", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld09, 50)
                        insCmd.Parameters.Add("@MesswFld10", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld10, 50)
                        insCmd.Parameters.Add("@MesswFld11", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld11, 50)
                        insCmd.Parameters.Add("@MesswFld12", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld12, 50)
                        insCmd.Parameters.Add("@MesswFld13", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld13, 50)
                        insCmd.Parameters.Add("@MesswFld14", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld14, 50)
                        insCmd.Parameters.Add("@MesswFld15", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld15, 50)
                        insCmd.Parameters.Add("@MesswFld16", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld16, 50)
                        insCmd.Parameters.Add("@MesswFld17", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld17, 50)
                        insCmd.Parameters.Add("@MesswFld18", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld18, 50)
                        insCmd.Parameters.Add("@MesswFld19", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld19, 50)
                        insCmd.Parameters.Add("@MesswFld20", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld20, 50)
                        insCmd.Parameters.Add("@MesswFld21", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld21, 50)
                        insCmd.Parameters.Add("@MesswFld22", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld22, 50)
                        insCmd.Parameters.Add("@MesswFld23", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld23, 50)
                        insCmd.Parameters.Add("@MesswFld24", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld24, 50)
                        insCmd.Parameters.Add("@MesswFld25", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld25, 50)
                        insCmd.Parameters.Add("@MesswFld26", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld26, 50)
                        insCmd.Parameters.Add("@MesswFld27", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld27, 50)
                        insCmd.Parameters.Add("@MesswFld28", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld28, 50)
                        insCmd.Parameters.Add("@MesswFld29", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld29, 50)
                        insCmd.Parameters.Add("@MesswFld30", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld30, 50)
                        insCmd.Parameters.Add("@MesswFld31", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld31, 50)
                        insCmd.Parameters.Add("@MesswFld32", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld32, 50)
                        insCmd.Parameters.Add("@MesswFld33", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld33, 50)
                        insCmd.Parameters.Add("@MesswFld34", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld34, 50)
                        insCmd.Parameters.Add("@MesswFld35", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld35, 50)
                        insCmd.Parameters.Add("@MesswFld36", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld36, 50)
                        insCmd.Parameters.Add("@MesswFld37", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld37, 50)
                        insCmd.Parameters.Add("@MesswFld38", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld38, 50)
                        insCmd.Parameters.Add("@MesswFld39", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld39, 50)
                        insCmd.Parameters.Add("@MesswFld40", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld40, 50)
                        insCmd.Parameters.Add("@MesswFld41", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld41, 50)
                        insCmd.Parameters.Add("@MesswFld42", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld42, 50)
                        insCmd.Parameters.Add("@MesswFld43", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld43, 50)
                        insCmd.Parameters.Add("@MesswFld44", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld44, 50)
                        insCmd.Parameters.Add("@MesswFld45", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld45, 50)
                        insCmd.Parameters.Add("@MesswFld46", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld46, 50)
                        insCmd.Parameters.Add("@MesswFld47", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld47, 50)
                        insCmd.Parameters.Add("@MesswFld48", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld48, 50)
                        insCmd.Parameters.Add("@MesswFld49", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld49, 50)
                        insCmd.Parameters.Add("@MesswFld50", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld50, 50)
                        insCmd.Parameters.Add("@MesswFld51", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld51, 50)
                        insCmd.Parameters.Add("@MesswFld52", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld52, 50)
                        insCmd.Parameters.Add("@MesswFld53", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld53, 50)
                        insCmd.Parameters.Add("@MesswFld54", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld54, 50)
                        insCmd.Parameters.Add("@MesswFld55", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld55, 50)
                        insCmd.Parameters.Add("@MesswFld56", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld56, 50)
                        insCmd.Parameters.Add("@MesswFld57", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld57, 50)
                        insCmd.Parameters.Add("@MesswFld58", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld58, 50)
                        insCmd.Parameters.Add("@MesswFld59", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld59, 50)
                        ' MesswFld60 is the 121st and last Add. The number of Add calls has to
                        ' equal the 121 question marks in VALUES, one for each bracketed column
                        ' name.
                        insCmd.Parameters.Add("@MesswFld60", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld60, 50)
                        ' The inner Try starts only after all 121 parameters are in place. An
                        ' exception while building them, for example from c_left, is outside it.
                        ' It passes through both Using blocks, which dispose the command and the
                        ' still closed connection, and is then reported by the outer catch.
                        Try
                            ' OleDbConnection.Open throws if the connection is already open, so
                            ' getConnOleDB must hand out a closed connection. Otherwise this
                            ' insert fails here and returns False without writing anything.
                            conn.Open()
                            ' ExecuteScalar runs the INSERT, and its result is discarded. It does
                            ' not return the ID the store assigned, and nothing here retrieves
                            ' that ID.
                            insCmd.ExecuteScalar()
                            conn.Close()
                            ' bln is set only after conn.Close has run. If Close itself throws,
                            ' the method reports failure even though the row may already have been
                            ' written.
                            bln = True
                        Catch ex As Exception
                            ' CInt(conn.State) is compared with ConnectionState.Closed, which is
                            ' 0. A connection left in any other state, such as Open, is closed
                            ' before the error is reported. The enclosing Using block disposes it
                            ' in either case.
                            If CInt(conn.State) <> 0 Then
                                ' The Using block would dispose the connection anyway. Closing it
                                ' here releases it before msgError runs, not after.
                                conn.Close()
                            End If
                            ' Failures of Open, ExecuteScalar or Close are reported here. They do
                            ' not reach the outer catch, and bln stays False.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnOleDB, the construction of the command and the 121
            ' parameter assignments.
            Call msgError(ex)
        End Try

        ' False means either that no INSERT was attempted or that an exception was reported. True
        ' means the statement ran and the connection closed.
        Return bln
    End Function
    ''' <summary>
    ''' MySQL version of the insert. Same columns and the same c_left length as InsertAccess, so
    ''' both stores receive identical values.
    ''' </summary>
    Private Function InsertMySQL() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.InsertMySQL "
        ' As in InsertAccess, the only path to True runs through the successful Close in the inner
        ' Try.
        Dim bln As Boolean = False

        Try
            ' getConnMySQL is called on every insert, and the Using block below disposes whatever
            ' it returns. The same ownership rule applies as on the read path.
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
            ' A connection of Nothing ends the method with False and no message, the same as in
            ' InsertAccess.
            If IsNothing(conn) = False Then
                Using conn
                    ' Backticks quote the column names for MySQL, where InsertAccess uses square
                    ' brackets. The @ names in VALUES are the keys the parameters below are
                    ' matched to.
                    Dim sql As String = "INSERT INTO " & Me.TableName & " (`AnlTypeBez`, `AnlFld01`, `AnlFld02`, `AnlFld03`, `AnlFld04`, `AnlFld05`, `AnlFld06`, `AnlFld07`, `AnlFld08`, `AnlFld09`, `AnlFld10`, `AnlFld11`, `AnlFld12`, `AnlFld13`, `AnlFld14`, `AnlFld15`, `AnlFld16`, `AnlFld17`, `AnlFld18`, `AnlFld19`, `AnlFld20`, `AnlFld21`, `AnlFld22`, `AnlFld23`, `AnlFld24`, `AnlFld25`, `AnlFld26`, `AnlFld27`, `AnlFld28`, `AnlFld29`, `AnlFld30`, `AnlFld31`, `AnlFld32`, `AnlFld33`, `AnlFld34`, `AnlFld35`, `AnlFld36`, `AnlFld37`, `AnlFld38`, `AnlFld39`, `AnlFld40`, `AnlFld41`, `AnlFld42`, `AnlFld43`, `AnlFld44`, `AnlFld45`, `AnlFld46`, `AnlFld47`, `AnlFld48`, `AnlFld49`, `AnlFld50`, `AnlFld51`, `AnlFld52`, `AnlFld53`, `AnlFld54`, `AnlFld55`, `AnlFld56`, `AnlFld57`, `AnlFld58`, `AnlFld59`, `AnlFld60`, `MesswFld01`, `MesswFld02`, `MesswFld03`, `MesswFld04`, `MesswFld05`, `MesswFld06`, `MesswFld07`, `MesswFld08`, `MesswFld09`, `MesswFld10`, `MesswFld11`, `MesswFld12`, `MesswFld13`, `MesswFld14`, `MesswFld15`, `MesswFld16`, `MesswFld17`, `MesswFld18`, `MesswFld19`, `MesswFld20`, `MesswFld21`, `MesswFld22`, `MesswFld23`, `MesswFld24`, `MesswFld25`, `MesswFld26`, `MesswFld27`, `MesswFld28`, `MesswFld29`, `MesswFld30`, `MesswFld31`, `MesswFld32`, `MesswFld33`, `MesswFld34`, `MesswFld35`, `MesswFld36`, `MesswFld37`, `MesswFld38`, `MesswFld39`, `MesswFld40`, `MesswFld41`, `MesswFld42`, `MesswFld43`, `MesswFld44`, `MesswFld45`, `MesswFld46`, `MesswFld47`, `MesswFld48`, `MesswFld49`, `MesswFld50`, `MesswFld51`, `MesswFld52`, `MesswFld53`, `MesswFld54`, `MesswFld55`, `MesswFld56`, `MesswFld57`, `MesswFld58`, `MesswFld59`, `MesswFld60`) " &
                                                        "VALUES (@AnlTypeBez, @AnlFld01, @AnlFld02, @AnlFld03, @AnlFld04, @AnlFld05, @AnlFld06, @AnlFld07, @AnlFld08, @AnlFld09, @AnlFld10, @AnlFld11, @AnlFld12, @AnlFld13, @AnlFld14, @AnlFld15, @AnlFld16, @AnlFld17, @AnlFld18, @AnlFld19, @AnlFld20, @AnlFld21, @AnlFld22, @AnlFld23, @AnlFld24, @AnlFld25, @AnlFld26, @AnlFld27, @AnlFld28, @AnlFld29, @AnlFld30, @AnlFld31, @AnlFld32, @AnlFld33, @AnlFld34, @AnlFld35, @AnlFld36, @AnlFld37, @AnlFld38, @AnlFld39, @AnlFld40, @AnlFld41, @AnlFld42, @AnlFld43, @AnlFld44, @AnlFld45, @AnlFld46, @AnlFld47, @AnlFld48, @AnlFld49, @AnlFld50, @AnlFld51, @AnlFld52, @AnlFld53, @AnlFld54, @AnlFld55, @AnlFld56, @AnlFld57, @AnlFld58, @AnlFld59, @AnlFld60, @MesswFld01, @MesswFld02, @MesswFld03, @MesswFld04, @MesswFld05, @MesswFld06, @MesswFld07, @MesswFld08, @MesswFld09, @MesswFld10, @MesswFld11, @MesswFld12, @MesswFld13, @MesswFld14, @MesswFld15, @MesswFld16, @MesswFld17, @MesswFld18, @MesswFld19, @MesswFld20, @MesswFld21, @MesswFld22, @MesswFld23, @MesswFld24, @MesswFld25, @MesswFld26, @MesswFld27, @MesswFld28, @MesswFld29, @MesswFld30, @MesswFld31, @MesswFld32, @MesswFld33, @MesswFld34, @MesswFld35, @MesswFld36, @MesswFld37, @MesswFld38, @MesswFld39, @MesswFld40, @MesswFld41, @MesswFld42, @MesswFld43, @MesswFld44, @MesswFld45, @MesswFld46, @MesswFld47, @MesswFld48, @MesswFld49, @MesswFld50, @MesswFld51, @MesswFld52, @MesswFld53, @MesswFld54, @MesswFld55, @MesswFld56, @MesswFld57, @MesswFld58, @MesswFld59, @MesswFld60)"
                    ' The MySQL connector matches parameters by name. Each AddWithValue name must
                    ' equal a placeholder in the VALUES list exactly, including the @ sign. Unlike
                    ' the OLE DB version, the order of the Add calls does not matter here.
                    ' AddWithValue takes the parameter type from the String value passed in.
                    Using insCmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)

                        insCmd.Parameters.AddWithValue("@AnlTypeBez", c_left(Me.AnlTypeBez, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld01", c_left(Me.AnlFld01, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld02", c_left(Me.AnlFld02, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld03", c_left(Me.AnlFld03, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld04", c_left(Me.AnlFld04, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld05", c_left(Me.AnlFld05, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld06", c_left(Me.AnlFld06, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld07", c_left(Me.AnlFld07, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld08", c_left(Me.AnlFld08, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld09", c_left(Me.AnlFld09, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld10", c_left(Me.AnlFld10, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld11", c_left(Me.AnlFld11, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld12", c_left(Me.AnlFld12, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld13", c_left(Me.AnlFld13, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld14", c_left(Me.AnlFld14, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld15", c_left(Me.AnlFld15, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld16", c_left(Me.AnlFld16, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld17", c_left(Me.AnlFld17, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld18", c_left(Me.AnlFld18, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld19", c_left(Me.AnlFld19, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld20", c_left(Me.AnlFld20, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld21", c_left(Me.AnlFld21, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld22", c_left(Me.AnlFld22, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld23", c_left(Me.AnlFld23, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld24", c_left(Me.AnlFld24, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld25", c_left(Me.AnlFld25, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld26", c_left(Me.AnlFld26, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld27", c_left(Me.AnlFld27, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld28", c_left(Me.AnlFld28, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld29", c_left(Me.AnlFld29, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld30", c_left(Me.AnlFld30, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld31", c_left(Me.AnlFld31, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld32", c_left(Me.AnlFld32, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld33", c_left(Me.AnlFld33, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld34", c_left(Me.AnlFld34, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld35", c_left(Me.AnlFld35, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld36", c_left(Me.AnlFld36, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld37", c_left(Me.AnlFld37, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld38", c_left(Me.AnlFld38, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld39", c_left(Me.AnlFld39, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld40", c_left(Me.AnlFld40, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld41", c_left(Me.AnlFld41, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld42", c_left(Me.AnlFld42, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld43", c_left(Me.AnlFld43, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld44", c_left(Me.AnlFld44, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld45", c_left(Me.AnlFld45, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld46", c_left(Me.AnlFld46, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld47", c_left(Me.AnlFld47, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld48", c_left(Me.AnlFld48, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld49", c_left(Me.AnlFld49, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld50", c_left(Me.AnlFld50, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld51", c_left(Me.AnlFld51, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld52", c_left(Me.AnlFld52, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld53", c_left(Me.AnlFld53, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld54", c_left(Me.AnlFld54, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld55", c_left(Me.AnlFld55, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld56", c_left(Me.AnlFld56, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld57", c_left(Me.AnlFld57, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld58", c_left(Me.AnlFld58, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld59", c_left(Me.AnlFld59, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld60", c_left(Me.AnlFld60, 50))
                        ' The MesswFld parameters use the same naming as the AnlFld ones: property
                        ' MesswFldNN, placeholder @MesswFldNN, column `MesswFldNN`. A name in an
                        ' AddWithValue call that differs from its placeholder leaves that
                        ' placeholder unbound, and the whole INSERT then fails instead of writing
                        ' a partial row.
                        insCmd.Parameters.AddWithValue("@MesswFld01", c_left(Me.MesswFld01, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld02", c_left(Me.MesswFld02, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld03", c_left(Me.MesswFld03, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld04", c_left(Me.MesswFld04, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld05", c_left(Me.MesswFld05, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld06", c_left(Me.MesswFld06, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld07", c_left(Me.MesswFld07, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld08", c_left(Me.MesswFld08, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld09", c_left(Me.MesswFld09, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld10", c_left(Me.MesswFld10, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld11", c_left(Me.MesswFld11, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld12", c_left(Me.MesswFld12, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld13", c_left(Me.MesswFld13, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld14", c_left(Me.MesswFld14, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld15", c_left(Me.MesswFld15, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld16", c_left(Me.MesswFld16, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld17", c_left(Me.MesswFld17, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld18", c_left(Me.MesswFld18, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld19", c_left(Me.MesswFld19, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld20", c_left(Me.MesswFld20, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld21", c_left(Me.MesswFld21, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld22", c_left(Me.MesswFld22, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld23", c_left(Me.MesswFld23, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld24", c_left(Me.MesswFld24, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld25", c_left(Me.MesswFld25, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld26", c_left(Me.MesswFld26, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld27", c_left(Me.MesswFld27, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld28", c_left(Me.MesswFld28, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld29", c_left(Me.MesswFld29, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld30", c_left(Me.MesswFld30, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld31", c_left(Me.MesswFld31, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld32", c_left(Me.MesswFld32, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld33", c_left(Me.MesswFld33, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld34", c_left(Me.MesswFld34, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld35", c_left(Me.MesswFld35, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld36", c_left(Me.MesswFld36, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld37", c_left(Me.MesswFld37, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld38", c_left(Me.MesswFld38, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld39", c_left(Me.MesswFld39, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld40", c_left(Me.MesswFld40, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld41", c_left(Me.MesswFld41, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld42", c_left(Me.MesswFld42, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld43", c_left(Me.MesswFld43, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld44", c_left(Me.MesswFld44, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld45", c_left(Me.MesswFld45, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld46", c_left(Me.MesswFld46, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld47", c_left(Me.MesswFld47, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld48", c_left(Me.MesswFld48, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld49", c_left(Me.MesswFld49, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld50", c_left(Me.MesswFld50, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld51", c_left(Me.MesswFld51, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld52", c_left(Me.MesswFld52, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld53", c_left(Me.MesswFld53, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld54", c_left(Me.MesswFld54, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld55", c_left(Me.MesswFld55, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld56", c_left(Me.MesswFld56, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld57", c_left(Me.MesswFld57, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld58", c_left(Me.MesswFld58, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld59", c_left(Me.MesswFld59, 50))
                        ' This is the 121st named parameter, one for each placeholder in VALUES.
                        ' Here the order of the calls does not matter. The count and the exact
                        ' names do.
                        insCmd.Parameters.AddWithValue("@MesswFld60", c_left(Me.MesswFld60, 50))

                        ' As in InsertAccess, the inner Try starts after all parameters exist. A
                        ' failure while building them goes through both Using blocks to the outer
                        ' catch.
                        Try
                            ' MySqlConnection.Open throws on a connection that is already open, so
                            ' getConnMySQL has to return it closed. The exception would be caught
                            ' just below, and bln would stay False.
                            conn.Open()
                            ' ExecuteScalar runs the INSERT, and its result is not kept. The
                            ' generated ID is not read back into Me.AnlTypeID.
                            insCmd.ExecuteScalar()
                            conn.Close()
                            ' As in InsertAccess, bln is set only after Close succeeds.
                            bln = True
                        Catch ex As Exception
                            ' Compares the state with ConnectionState.Closed (0) and closes
                            ' anything still open before reporting the error.
                            If CInt(conn.State) <> 0 Then
                                ' This closes the connection before msgError runs. Disposal by the
                                ' Using block follows afterwards in either case.
                                conn.Close()
                            End If
                            ' The failure is reported once here. bln keeps False, and that is the
                            ' value InsertMySQL returns.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnMySQL, creating the command and the 121 AddWithValue calls,
            ' all of which run before the connection is opened.
            Call msgError(ex)
        End Try

        ' True means the INSERT ran and the connection closed. The generated ID is not known to
        ' this object afterwards.
        Return bln
    End Function

    ''' <summary>
    ''' Writes all 121 data columns of this object over the row whose AnlTypeID equals Me.AnlTypeID.
    ''' Every column is overwritten, so fields left empty on the object replace stored text with
    ''' empty text. To change only some fields, load the record first, then set them and call
    ''' Update.
    ''' </summary>
    Public Function Update() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Update "
        ' bln stays False unless the chosen backend method returns True. Update passes on that
        ' result without reading the row back.
        Dim bln As Boolean = False

        Try
            ' The backend is chosen at call time. Update returns whatever the chosen method
            ' returns, and False if dispatch itself throws.
            If dbAdressen.IsMySQL = True Then
                ' UpdateMySQL is Private, so the MySQL path can only be reached through this
                ' dispatch. UpdateAccess is Public and can be called directly.
                bln = Me.UpdateMySQL()
            Else
                bln = Me.UpdateAccess()
            End If
        Catch ex As Exception
            ' If the dispatch throws, no UPDATE runs and the result is False. Nothing on this
            ' object changes in either case.
            Call msgError(ex)
        End Try
        ' True means only that the statement ran. After DeleteByFilter removed the row this object
        ' was loaded from, Update still returns True while changing nothing.
        Return bln
    End Function

    ''' <summary>
    ''' This method is Public, unlike the other backend methods. Calling it directly always uses OLE
    ''' DB, whatever dbAdressen.IsMySQL says.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Update "
        ' As in the insert methods, the single path to True runs through a successful Close. A
        ' connection of Nothing returns False and raises no message.
        Dim bln As Boolean = False

        Try
            ' The UPDATE text built below reads Me.AnlTypeID when it is concatenated. Changing
            ' AnlTypeID before calling Update therefore retargets the statement, and the current
            ' field values are then written to that other row.
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            If IsNothing(conn) = False Then
                ' The Using block disposes the connection from getConnOleDB at its end, also when
                ' an exception leaves the block.
                Using conn
                    ' Only the 121 data columns are bound as parameters. AnlTypeID is an Integer
                    ' and goes into the WHERE clause as plain digits; for example 17 gives "WHERE
                    ' AnlTypeID = 17". With the default of 0, or an ID that no longer exists, the
                    ' statement matches no row and still finishes without an exception.
                    Dim sql As String = "UPDATE " & Me.TableName & " SET " &
                                        " [AnlTypeBez] = ?" &
                                        ", [AnlFld01] = ?" &
                                        ", [AnlFld02] = ?" &
                                        ", [AnlFld03] = ?" &
                                        ", [AnlFld04] = ?" &
                                        ", [AnlFld05] = ?" &
                                        ", [AnlFld06] = ?" &
                                        ", [AnlFld07] = ?" &
                                        ", [AnlFld08] = ?" &
                                        ", [AnlFld09] = ?" &
                                        ", [AnlFld10] = ?" &
                                        ", [AnlFld11] = ?" &
                                        ", [AnlFld12] = ?" &
                                        ", [AnlFld13] = ?" &
                                        ", [AnlFld14] = ?" &
                                        ", [AnlFld15] = ?" &
                                        ", [AnlFld16] = ?" &
                                        ", [AnlFld17] = ?" &
                                        ", [AnlFld18] = ?" &
                                        ", [AnlFld19] = ?" &
                                        ", [AnlFld20] = ?" &
                                        ", [AnlFld21] = ?" &
                                        ", [AnlFld22] = ?" &
                                        ", [AnlFld23] = ?" &
                                        ", [AnlFld24] = ?" &
                                        ", [AnlFld25] = ?" &
                                        ", [AnlFld26] = ?" &
                                        ", [AnlFld27] = ?" &
                                        ", [AnlFld28] = ?" &
                                        ", [AnlFld29] = ?" &
                                        ", [AnlFld30] = ?" &
                                        ", [AnlFld31] = ?" &
                                        ", [AnlFld32] = ?" &
                                        ", [AnlFld33] = ?" &
                                        ", [AnlFld34] = ?" &
                                        ", [AnlFld35] = ?" &
                                        ", [AnlFld36] = ?" &
                                        ", [AnlFld37] = ?" &
                                        ", [AnlFld38] = ?" &
                                        ", [AnlFld39] = ?" &
                                        ", [AnlFld40] = ?" &
                                        ", [AnlFld41] = ?" &
                                        ", [AnlFld42] = ?" &
                                        ", [AnlFld43] = ?" &
                                        ", [AnlFld44] = ?" &
                                        ", [AnlFld45] = ?" &
                                        ", [AnlFld46] = ?" &
                                        ", [AnlFld47] = ?" &
                                        ", [AnlFld48] = ?" &
                                        ", [AnlFld49] = ?" &
                                        ", [AnlFld50] = ?" &
                                        ", [AnlFld51] = ?" &
                                        ", [AnlFld52] = ?" &
                                        ", [AnlFld53] = ?" &
                                        ", [AnlFld54] = ?" &
                                        ", [AnlFld55] = ?" &
                                        ", [AnlFld56] = ?" &
                                        ", [AnlFld57] = ?" &
                                        ", [AnlFld58] = ?" &
                                        ", [AnlFld59] = ?" &
                                        ", [AnlFld60] = ?" &
                                        ", [MesswFld01] = ?" &
                                        ", [MesswFld02] = ?" &
                                        ", [MesswFld03] = ?" &
                                        ", [MesswFld04] = ?" &
                                        ", [MesswFld05] = ?" &
                                        ", [MesswFld06] = ?" &
                                        ", [MesswFld07] = ?" &
                                        ", [MesswFld08] = ?" &
                                        ", [MesswFld09] = ?" &
                                        ", [MesswFld10] = ?" &
                                        ", [MesswFld11] = ?" &
                                        ", [MesswFld12] = ?" &
                                        ", [MesswFld13] = ?" &
                                        ", [MesswFld14] = ?" &
                                        ", [MesswFld15] = ?" &
                                        ", [MesswFld16] = ?" &
                                        ", [MesswFld17] = ?" &
                                        ", [MesswFld18] = ?" &
                                        ", [MesswFld19] = ?" &
                                        ", [MesswFld20] = ?" &
                                        ", [MesswFld21] = ?" &
                                        ", [MesswFld22] = ?" &
                                        ", [MesswFld23] = ?" &
                                        ", [MesswFld24] = ?" &
                                        ", [MesswFld25] = ?" &
                                        ", [MesswFld26] = ?" &
                                        ", [MesswFld27] = ?" &
                                        ", [MesswFld28] = ?" &
                                        ", [MesswFld29] = ?" &
                                        ", [MesswFld30] = ?" &
                                        ", [MesswFld31] = ?" &
                                        ", [MesswFld32] = ?" &
                                        ", [MesswFld33] = ?" &
                                        ", [MesswFld34] = ?" &
                                        ", [MesswFld35] = ?" &
                                        ", [MesswFld36] = ?" &
                                        ", [MesswFld37] = ?" &
                                        ", [MesswFld38] = ?" &
                                        ", [MesswFld39] = ?" &
                                        ", [MesswFld40] = ?" &
                                        ", [MesswFld41] = ?" &
                                        ", [MesswFld42] = ?" &
                                        ", [MesswFld43] = ?" &
                                        ", [MesswFld44] = ?" &
                                        ", [MesswFld45] = ?" &
                                        ", [MesswFld46] = ?" &
                                        ", [MesswFld47] = ?" &
                                        ", [MesswFld48] = ?" &
                                        ", [MesswFld49] = ?" &
                                        ", [MesswFld50] = ?" &
                                        ", [MesswFld51] = ?" &
                                        ", [MesswFld52] = ?" &
                                        ", [MesswFld53] = ?" &
                                        ", [MesswFld54] = ?" &
                                        ", [MesswFld55] = ?" &
                                        ", [MesswFld56] = ?" &
                                        ", [MesswFld57] = ?" &
                                        ", [MesswFld58] = ?" &
                                        ", [MesswFld59] = ?" &
                                        ", [MesswFld60] = ?" &
                                        "  WHERE AnlTypeID = " & Me.AnlTypeID

                    ' As in InsertAccess, these parameters are matched to the question marks only
                    ' by position, and OLE DB ignores the names. The order must follow the SET
                    ' list above, field by field. The WHERE clause has no placeholder, so no
                    ' parameter is added for AnlTypeID; an extra parameter at the end would not
                    ' bind to it.
                    Using insCmd As New OleDb.OleDbCommand(sql, conn)
                        ' First parameter, first placeholder: AnlTypeBez. Keep each Add on the
                        ' same position as its column in the SET list above.
                        insCmd.Parameters.Add("@AnlTypeBez", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlTypeBez, 50)
                        ' AnlFld01 is the second parameter and binds to "[AnlFld01] = ?", the
                        ' second assignment in the SET list.
                        insCmd.Parameters.Add("@AnlFld01", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld01, 50)
                        insCmd.Parameters.Add("@AnlFld02", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld02, 50)
                        insCmd.Parameters.Add("@AnlFld03", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld03, 50)
                        insCmd.Parameters.Add("@AnlFld04", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld04, 50)
                        insCmd.Parameters.Add("@AnlFld05", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld05, 50)
                        insCmd.Parameters.Add("@AnlFld06", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld06, 50)
                        insCmd.Parameters.Add("@AnlFld07", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld07, 50)
                        insCmd.Parameters.Add("@AnlFld08", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld08, 50)
                        insCmd.Parameters.Add("@AnlFld09", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld09, 50)
                        insCmd.Parameters.Add("@AnlFld10", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld10, 50)
                        insCmd.Parameters.Add("@AnlFld11", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld11, 50)
                        insCmd.Parameters.Add("@AnlFld12", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld12, 50)
                        insCmd.Parameters.Add("@AnlFld13", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld13, 50)
                        insCmd.Parameters.Add("@AnlFld14", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld14, 50)
                        insCmd.Parameters.Add("@AnlFld15", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld15, 50)
                        insCmd.Parameters.Add("@AnlFld16", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld16, 50)
                        insCmd.Parameters.Add("@AnlFld17", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld17, 50)
                        insCmd.Parameters.Add("@AnlFld18", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld18, 50)
                        insCmd.Parameters.Add("@AnlFld19", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld19, 50)
                        insCmd.Parameters.Add("@AnlFld20", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld20, 50)
                        insCmd.Parameters.Add("@AnlFld21", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld21, 50)
                        insCmd.Parameters.Add("@AnlFld22", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld22, 50)
                        insCmd.Parameters.Add("@AnlFld23", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld23, 50)
                        insCmd.Parameters.Add("@AnlFld24", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld24, 50)
                        insCmd.Parameters.Add("@AnlFld25", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld25, 50)
                        insCmd.Parameters.Add("@AnlFld26", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld26, 50)
                        insCmd.Parameters.Add("@AnlFld27", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld27, 50)
                        insCmd.Parameters.Add("@AnlFld28", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld28, 50)
                        insCmd.Parameters.Add("@AnlFld29", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld29, 50)
                        insCmd.Parameters.Add("@AnlFld30", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld30, 50)
                        insCmd.Parameters.Add("@AnlFld31", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld31, 50)
                        insCmd.Parameters.Add("@AnlFld32", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld32, 50)
                        insCmd.Parameters.Add("@AnlFld33", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld33, 50)
                        insCmd.Parameters.Add("@AnlFld34", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld34, 50)
                        insCmd.Parameters.Add("@AnlFld35", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld35, 50)
                        insCmd.Parameters.Add("@AnlFld36", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld36, 50)
                        insCmd.Parameters.Add("@AnlFld37", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld37, 50)
                        insCmd.Parameters.Add("@AnlFld38", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld38, 50)
                        insCmd.Parameters.Add("@AnlFld39", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld39, 50)
                        insCmd.Parameters.Add("@AnlFld40", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld40, 50)
                        insCmd.Parameters.Add("@AnlFld41", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld41, 50)
                        insCmd.Parameters.Add("@AnlFld42", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld42, 50)
                        insCmd.Parameters.Add("@AnlFld43", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld43, 50)
                        insCmd.Parameters.Add("@AnlFld44", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld44, 50)
                        insCmd.Parameters.Add("@AnlFld45", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld45, 50)
                        insCmd.Parameters.Add("@AnlFld46", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld46, 50)
                        insCmd.Parameters.Add("@AnlFld47", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld47, 50)
                        insCmd.Parameters.Add("@AnlFld48", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld48, 50)
                        insCmd.Parameters.Add("@AnlFld49", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld49, 50)
                        insCmd.Parameters.Add("@AnlFld50", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld50, 50)
                        insCmd.Parameters.Add("@AnlFld51", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld51, 50)
                        insCmd.Parameters.Add("@AnlFld52", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld52, 50)
                        insCmd.Parameters.Add("@AnlFld53", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld53, 50)
                        insCmd.Parameters.Add("@AnlFld54", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld54, 50)
                        insCmd.Parameters.Add("@AnlFld55", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld55, 50)
                        insCmd.Parameters.Add("@AnlFld56", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld56, 50)
                        insCmd.Parameters.Add("@AnlFld57", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld57, 50)
                        insCmd.Parameters.Add("@AnlFld58", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld58, 50)
                        insCmd.Parameters.Add("@AnlFld59", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld59, 50)
                        ' AnlFld60 is parameter number 61 and matches the 61st "= ?" pair in the
                        ' SET list.
                        insCmd.Parameters.Add("@AnlFld60", OleDb.OleDbType.VarChar).Value = c_left(Me.AnlFld60, 50)
                        ' MesswFld01 is parameter number 62. From here on, MesswFldNN is parameter
                        ' NN + 61, the same positions as in InsertAccess.
                        insCmd.Parameters.Add("@MesswFld01", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld01, 50)
                        insCmd.Parameters.Add("@MesswFld02", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld02, 50)
                        insCmd.Parameters.Add("@MesswFld03", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld03, 50)
                        insCmd.Parameters.Add("@MesswFld04", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld04, 50)
                        insCmd.Parameters.Add("@MesswFld05", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld05, 50)
                        insCmd.Parameters.Add("@MesswFld06", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld06, 50)
                        insCmd.Parameters.Add("@MesswFld07", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld07, 50)
                        insCmd.Parameters.Add("@MesswFld08", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld08, 50)
                        insCmd.Parameters.Add("@MesswFld09", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld09, 50)
                        insCmd.Parameters.Add("@MesswFld10", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld10, 50)
                        insCmd.Parameters.Add("@MesswFld11", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld11, 50)
                        insCmd.Parameters.Add("@MesswFld12", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld12, 50)
                        insCmd.Parameters.Add("@MesswFld13", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld13, 50)
                        insCmd.Parameters.Add("@MesswFld14", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld14, 50)
                        insCmd.Parameters.Add("@MesswFld15", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld15, 50)
                        insCmd.Parameters.Add("@MesswFld16", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld16, 50)
                        insCmd.Parameters.Add("@MesswFld17", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld17, 50)
                        insCmd.Parameters.Add("@MesswFld18", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld18, 50)
                        insCmd.Parameters.Add("@MesswFld19", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld19, 50)
                        insCmd.Parameters.Add("@MesswFld20", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld20, 50)
                        insCmd.Parameters.Add("@MesswFld21", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld21, 50)
                        insCmd.Parameters.Add("@MesswFld22", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld22, 50)
                        insCmd.Parameters.Add("@MesswFld23", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld23, 50)
                        insCmd.Parameters.Add("@MesswFld24", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld24, 50)
                        insCmd.Parameters.Add("@MesswFld25", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld25, 50)
                        insCmd.Parameters.Add("@MesswFld26", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld26, 50)
                        insCmd.Parameters.Add("@MesswFld27", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld27, 50)
                        insCmd.Parameters.Add("@MesswFld28", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld28, 50)
                        insCmd.Parameters.Add("@MesswFld29", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld29, 50)
                        insCmd.Parameters.Add("@MesswFld30", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld30, 50)
                        insCmd.Parameters.Add("@MesswFld31", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld31, 50)
                        insCmd.Parameters.Add("@MesswFld32", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld32, 50)
                        insCmd.Parameters.Add("@MesswFld33", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld33, 50)
                        insCmd.Parameters.Add("@MesswFld34", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld34, 50)
                        insCmd.Parameters.Add("@MesswFld35", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld35, 50)
                        insCmd.Parameters.Add("@MesswFld36", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld36, 50)
                        insCmd.Parameters.Add("@MesswFld37", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld37, 50)
                        insCmd.Parameters.Add("@MesswFld38", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld38, 50)
                        insCmd.Parameters.Add("@MesswFld39", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld39, 50)
                        insCmd.Parameters.Add("@MesswFld40", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld40, 50)
                        insCmd.Parameters.Add("@MesswFld41", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld41, 50)
                        insCmd.Parameters.Add("@MesswFld42", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld42, 50)
                        insCmd.Parameters.Add("@MesswFld43", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld43, 50)
                        insCmd.Parameters.Add("@MesswFld44", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld44, 50)
                        insCmd.Parameters.Add("@MesswFld45", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld45, 50)
                        insCmd.Parameters.Add("@MesswFld46", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld46, 50)
                        insCmd.Parameters.Add("@MesswFld47", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld47, 50)
                        insCmd.Parameters.Add("@MesswFld48", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld48, 50)
                        insCmd.Parameters.Add("@MesswFld49", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld49, 50)
                        insCmd.Parameters.Add("@MesswFld50", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld50, 50)
                        insCmd.Parameters.Add("@MesswFld51", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld51, 50)
                        insCmd.Parameters.Add("@MesswFld52", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld52, 50)
                        insCmd.Parameters.Add("@MesswFld53", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld53, 50)
                        insCmd.Parameters.Add("@MesswFld54", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld54, 50)
                        insCmd.Parameters.Add("@MesswFld55", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld55, 50)
                        insCmd.Parameters.Add("@MesswFld56", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld56, 50)
                        insCmd.Parameters.Add("@MesswFld57", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld57, 50)
                        insCmd.Parameters.Add("@MesswFld58", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld58, 50)
                        insCmd.Parameters.Add("@MesswFld59", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld59, 50)
                        ' MesswFld60 is the 121st and last parameter. After it the SQL text holds
                        ' only the WHERE clause with AnlTypeID written in as digits, so no further
                        ' placeholder remains.
                        insCmd.Parameters.Add("@MesswFld60", OleDb.OleDbType.VarChar).Value = c_left(Me.MesswFld60, 50)

                        ' All parameters are in place before this Try. A failure while building
                        ' them reaches the outer catch after the Using blocks have disposed the
                        ' command and the still closed connection.
                        Try
                            ' OleDbConnection.Open throws on an open connection, so getConnOleDB
                            ' must return a closed one for the update to run.
                            conn.Open()
                            ' ExecuteScalar runs the UPDATE and its result is discarded, so the
                            ' number of affected rows is never seen.
                            insCmd.ExecuteScalar()
                            ' The connection is closed only after ExecuteScalar succeeded. If
                            ' ExecuteScalar throws, the catch below closes it instead.
                            conn.Close()
                            ' bln becomes True as soon as the statement ran and the connection
                            ' closed without an exception. It does not say whether a row was
                            ' changed: ExecuteScalar returns no row count, and its result is
                            ' dropped. A caller that needs to know the record existed has to read
                            ' it first.
                            bln = True
                        Catch ex As Exception
                            ' ConnectionState.Closed is 0. Any other state is closed here before
                            ' msgError reports the exception.
                            If CInt(conn.State) <> 0 Then
                                ' Any state other than Closed, including Broken, leads to Close
                                ' here before the error is reported.
                                conn.Close()
                            End If
                            ' Reports failures of Open, ExecuteScalar or Close. bln stays False,
                            ' and UpdateAccess returns False.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnOleDB, creating the command and assigning the 121
            ' parameters.
            Call msgError(ex)
        End Try

        ' A False result means no UPDATE completed. It can also mean the statement reached the
        ' store but Close failed afterwards.
        Return bln
    End Function
    ''' <summary>
    ''' MySQL version of the update, with the same columns, order of SET list and c_left length as
    ''' UpdateAccess. It targets the row given by Me.AnlTypeID.
    ''' </summary>
    Private Function UpdateMySQL() As Boolean
        Dim cf = "Function Tab_AnlagenTypen.Update "
        ' bln stays False unless the inner Try reaches its last statement, as in UpdateAccess.
        Dim bln As Boolean = False

        Try
            ' The connection comes from getConnMySQL, and the Using block below takes ownership of
            ' it, as on the other MySQL paths.
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
            ' If getConnMySQL returns Nothing, the method skips the update without a message and
            ' returns False.
            If IsNothing(conn) = False Then

                Using conn
                    ' Backticks quote the column names for MySQL. The AnlTypeID in the WHERE
                    ' clause is concatenated as digits, not bound.
                    Dim sql As String = "UPDATE " & Me.TableName & " SET " &
                                        " `AnlTypeBez`=@AnlTypeBez" &
                                        ", `AnlFld01`=@AnlFld01" &
                                        ", `AnlFld02`=@AnlFld02" &
                                        ", `AnlFld03`=@AnlFld03" &
                                        ", `AnlFld04`=@AnlFld04" &
                                        ", `AnlFld05`=@AnlFld05" &
                                        ", `AnlFld06`=@AnlFld06" &
                                        ", `AnlFld07`=@AnlFld07" &
                                        ", `AnlFld08`=@AnlFld08" &
                                        ", `AnlFld09`=@AnlFld09" &
                                        ", `AnlFld10`=@AnlFld10" &
                                        ", `AnlFld11`=@AnlFld11" &
                                        ", `AnlFld12`=@AnlFld12" &
                                        ", `AnlFld13`=@AnlFld13" &
                                        ", `AnlFld14`=@AnlFld14" &
                                        ", `AnlFld15`=@AnlFld15" &
                                        ", `AnlFld16`=@AnlFld16" &
                                        ", `AnlFld17`=@AnlFld17" &
                                        ", `AnlFld18`=@AnlFld18" &
                                        ", `AnlFld19`=@AnlFld19" &
                                        ", `AnlFld20`=@AnlFld20" &
                                        ", `AnlFld21`=@AnlFld21" &
                                        ", `AnlFld22`=@AnlFld22" &
                                        ", `AnlFld23`=@AnlFld23" &
                                        ", `AnlFld24`=@AnlFld24" &
                                        ", `AnlFld25`=@AnlFld25" &
                                        ", `AnlFld26`=@AnlFld26" &
                                        ", `AnlFld27`=@AnlFld27" &
                                        ", `AnlFld28`=@AnlFld28" &
                                        ", `AnlFld29`=@AnlFld29" &
                                        ", `AnlFld30`=@AnlFld30" &
                                        ", `AnlFld31`=@AnlFld31" &
                                        ", `AnlFld32`=@AnlFld32" &
                                        ", `AnlFld33`=@AnlFld33" &
                                        ", `AnlFld34`=@AnlFld34" &
                                        ", `AnlFld35`=@AnlFld35" &
                                        ", `AnlFld36`=@AnlFld36" &
                                        ", `AnlFld37`=@AnlFld37" &
                                        ", `AnlFld38`=@AnlFld38" &
                                        ", `AnlFld39`=@AnlFld39" &
                                        ", `AnlFld40`=@AnlFld40" &
                                        ", `AnlFld41`=@AnlFld41" &
                                        ", `AnlFld42`=@AnlFld42" &
                                        ", `AnlFld43`=@AnlFld43" &
                                        ", `AnlFld44`=@AnlFld44" &
                                        ", `AnlFld45`=@AnlFld45" &
                                        ", `AnlFld46`=@AnlFld46" &
                                        ", `AnlFld47`=@AnlFld47" &
                                        ", `AnlFld48`=@AnlFld48" &
                                        ", `AnlFld49`=@AnlFld49" &
                                        ", `AnlFld50`=@AnlFld50" &
                                        ", `AnlFld51`=@AnlFld51" &
                                        ", `AnlFld52`=@AnlFld52" &
                                        ", `AnlFld53`=@AnlFld53" &
                                        ", `AnlFld54`=@AnlFld54" &
                                        ", `AnlFld55`=@AnlFld55" &
                                        ", `AnlFld56`=@AnlFld56" &
                                        ", `AnlFld57`=@AnlFld57" &
                                        ", `AnlFld58`=@AnlFld58" &
                                        ", `AnlFld59`=@AnlFld59" &
                                        ", `AnlFld60`=@AnlFld60" &
                                        ", `MesswFld01`=@MesswFld01" &
                                        ", `MesswFld02`=@MesswFld02" &
                                        ", `MesswFld03`=@MesswFld03" &
                                        ", `MesswFld04`=@MesswFld04" &
                                        ", `MesswFld05`=@MesswFld05" &
                                        ", `MesswFld06`=@MesswFld06" &
                                        ", `MesswFld07`=@MesswFld07" &
                                        ", `MesswFld08`=@MesswFld08" &
                                        ", `MesswFld09`=@MesswFld09" &
                                        ", `MesswFld10`=@MesswFld10" &
                                        ", `MesswFld11`=@MesswFld11" &
                                        ", `MesswFld12`=@MesswFld12" &
                                        ", `MesswFld13`=@MesswFld13" &
                                        ", `MesswFld14`=@MesswFld14" &
                                        ", `MesswFld15`=@MesswFld15" &
                                        ", `MesswFld16`=@MesswFld16" &
                                        ", `MesswFld17`=@MesswFld17" &
                                        ", `MesswFld18`=@MesswFld18" &
                                        ", `MesswFld19`=@MesswFld19" &
                                        ", `MesswFld20`=@MesswFld20" &
                                        ", `MesswFld21`=@MesswFld21" &
                                        ", `MesswFld22`=@MesswFld22" &
                                        ", `MesswFld23`=@MesswFld23" &
                                        ", `MesswFld24`=@MesswFld24" &
                                        ", `MesswFld25`=@MesswFld25" &
                                        ", `MesswFld26`=@MesswFld26" &
                                        ", `MesswFld27`=@MesswFld27" &
                                        ", `MesswFld28`=@MesswFld28" &
                                        ", `MesswFld29`=@MesswFld29" &
                                        ", `MesswFld30`=@MesswFld30" &
                                        ", `MesswFld31`=@MesswFld31" &
                                        ", `MesswFld32`=@MesswFld32" &
                                        ", `MesswFld33`=@MesswFld33" &
                                        ", `MesswFld34`=@MesswFld34" &
                                        ", `MesswFld35`=@MesswFld35" &
                                        ", `MesswFld36`=@MesswFld36" &
                                        ", `MesswFld37`=@MesswFld37" &
                                        ", `MesswFld38`=@MesswFld38" &
                                        ", `MesswFld39`=@MesswFld39" &
                                        ", `MesswFld40`=@MesswFld40" &
                                        ", `MesswFld41`=@MesswFld41" &
                                        ", `MesswFld42`=@MesswFld42" &
                                        ", `MesswFld43`=@MesswFld43" &
                                        ", `MesswFld44`=@MesswFld44" &
                                        ", `MesswFld45`=@MesswFld45" &
                                        ", `MesswFld46`=@MesswFld46" &
                                        ", `MesswFld47`=@MesswFld47" &
                                        ", `MesswFld48`=@MesswFld48" &
                                        ", `MesswFld49`=@MesswFld49" &
                                        ", `MesswFld50`=@MesswFld50" &
                                        ", `MesswFld51`=@MesswFld51" &
                                        ", `MesswFld52`=@MesswFld52" &
                                        ", `MesswFld53`=@MesswFld53" &
                                        ", `MesswFld54`=@MesswFld54" &
                                        ", `MesswFld55`=@MesswFld55" &
                                        ", `MesswFld56`=@MesswFld56" &
                                        ", `MesswFld57`=@MesswFld57" &
                                        ", `MesswFld58`=@MesswFld58" &
                                        ", `MesswFld59`=@MesswFld59" &
                                        ", `MesswFld60`=@MesswFld60" &
                                        "  WHERE AnlTypeID = " & Me.AnlTypeID

                    ' The names here must match the @ placeholders in the SET list above. If a
                    ' placeholder has no matching parameter, the statement fails when it runs. The
                    ' catch below then reports the error and the method returns False.
                    Using insCmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        ' AnlTypeBez is matched to "`AnlTypeBez`=@AnlTypeBez" by its name. The
                        ' value is the same c_left result that UpdateAccess binds by position.
                        insCmd.Parameters.AddWithValue("@AnlTypeBez", c_left(Me.AnlTypeBez, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld01", c_left(Me.AnlFld01, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld02", c_left(Me.AnlFld02, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld03", c_left(Me.AnlFld03, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld04", c_left(Me.AnlFld04, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld05", c_left(Me.AnlFld05, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld06", c_left(Me.AnlFld06, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld07", c_left(Me.AnlFld07, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld08", c_left(Me.AnlFld08, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld09", c_left(Me.AnlFld09, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld10", c_left(Me.AnlFld10, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld11", c_left(Me.AnlFld11, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld12", c_left(Me.AnlFld12, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld13", c_left(Me.AnlFld13, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld14", c_left(Me.AnlFld14, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld15", c_left(Me.AnlFld15, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld16", c_left(Me.AnlFld16, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld17", c_left(Me.AnlFld17, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld18", c_left(Me.AnlFld18, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld19", c_left(Me.AnlFld19, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld20", c_left(Me.AnlFld20, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld21", c_left(Me.AnlFld21, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld22", c_left(Me.AnlFld22, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld23", c_left(Me.AnlFld23, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld24", c_left(Me.AnlFld24, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld25", c_left(Me.AnlFld25, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld26", c_left(Me.AnlFld26, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld27", c_left(Me.AnlFld27, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld28", c_left(Me.AnlFld28, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld29", c_left(Me.AnlFld29, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld30", c_left(Me.AnlFld30, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld31", c_left(Me.AnlFld31, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld32", c_left(Me.AnlFld32, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld33", c_left(Me.AnlFld33, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld34", c_left(Me.AnlFld34, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld35", c_left(Me.AnlFld35, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld36", c_left(Me.AnlFld36, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld37", c_left(Me.AnlFld37, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld38", c_left(Me.AnlFld38, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld39", c_left(Me.AnlFld39, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld40", c_left(Me.AnlFld40, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld41", c_left(Me.AnlFld41, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld42", c_left(Me.AnlFld42, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld43", c_left(Me.AnlFld43, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld44", c_left(Me.AnlFld44, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld45", c_left(Me.AnlFld45, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld46", c_left(Me.AnlFld46, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld47", c_left(Me.AnlFld47, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld48", c_left(Me.AnlFld48, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld49", c_left(Me.AnlFld49, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld50", c_left(Me.AnlFld50, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld51", c_left(Me.AnlFld51, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld52", c_left(Me.AnlFld52, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld53", c_left(Me.AnlFld53, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld54", c_left(Me.AnlFld54, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld55", c_left(Me.AnlFld55, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld56", c_left(Me.AnlFld56, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld57", c_left(Me.AnlFld57, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld58", c_left(Me.AnlFld58, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld59", c_left(Me.AnlFld59, 50))
                        insCmd.Parameters.AddWithValue("@AnlFld60", c_left(Me.AnlFld60, 50))
                        ' The MesswFld parameters follow the AnlFld ones here only to mirror the
                        ' SET list. The connector pairs each with its placeholder by name.
                        insCmd.Parameters.AddWithValue("@MesswFld01", c_left(Me.MesswFld01, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld02", c_left(Me.MesswFld02, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld03", c_left(Me.MesswFld03, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld04", c_left(Me.MesswFld04, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld05", c_left(Me.MesswFld05, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld06", c_left(Me.MesswFld06, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld07", c_left(Me.MesswFld07, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld08", c_left(Me.MesswFld08, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld09", c_left(Me.MesswFld09, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld10", c_left(Me.MesswFld10, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld11", c_left(Me.MesswFld11, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld12", c_left(Me.MesswFld12, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld13", c_left(Me.MesswFld13, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld14", c_left(Me.MesswFld14, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld15", c_left(Me.MesswFld15, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld16", c_left(Me.MesswFld16, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld17", c_left(Me.MesswFld17, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld18", c_left(Me.MesswFld18, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld19", c_left(Me.MesswFld19, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld20", c_left(Me.MesswFld20, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld21", c_left(Me.MesswFld21, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld22", c_left(Me.MesswFld22, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld23", c_left(Me.MesswFld23, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld24", c_left(Me.MesswFld24, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld25", c_left(Me.MesswFld25, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld26", c_left(Me.MesswFld26, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld27", c_left(Me.MesswFld27, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld28", c_left(Me.MesswFld28, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld29", c_left(Me.MesswFld29, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld30", c_left(Me.MesswFld30, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld31", c_left(Me.MesswFld31, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld32", c_left(Me.MesswFld32, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld33", c_left(Me.MesswFld33, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld34", c_left(Me.MesswFld34, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld35", c_left(Me.MesswFld35, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld36", c_left(Me.MesswFld36, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld37", c_left(Me.MesswFld37, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld38", c_left(Me.MesswFld38, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld39", c_left(Me.MesswFld39, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld40", c_left(Me.MesswFld40, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld41", c_left(Me.MesswFld41, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld42", c_left(Me.MesswFld42, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld43", c_left(Me.MesswFld43, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld44", c_left(Me.MesswFld44, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld45", c_left(Me.MesswFld45, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld46", c_left(Me.MesswFld46, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld47", c_left(Me.MesswFld47, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld48", c_left(Me.MesswFld48, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld49", c_left(Me.MesswFld49, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld50", c_left(Me.MesswFld50, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld51", c_left(Me.MesswFld51, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld52", c_left(Me.MesswFld52, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld53", c_left(Me.MesswFld53, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld54", c_left(Me.MesswFld54, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld55", c_left(Me.MesswFld55, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld56", c_left(Me.MesswFld56, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld57", c_left(Me.MesswFld57, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld58", c_left(Me.MesswFld58, 50))
                        insCmd.Parameters.AddWithValue("@MesswFld59", c_left(Me.MesswFld59, 50))
                        ' This is the 121st parameter, one for each placeholder in the SET list.
                        ' AnlTypeID has no parameter because it is written into the WHERE clause
                        ' as digits.
                        insCmd.Parameters.AddWithValue("@MesswFld60", c_left(Me.MesswFld60, 50))


                        ' Every parameter is added before this Try. A failure while building them
                        ' goes to the outer catch, which reports it, and bln stays False.
                        Try
                            ' MySqlConnection.Open throws if the connection is already open.
                            ' getConnMySQL therefore has to return it closed.
                            conn.Open()
                            ' As in UpdateAccess, success only means the statement ran. An
                            ' AnlTypeID with no matching row still leads to True below.
                            insCmd.ExecuteScalar()
                            ' Close runs only after ExecuteScalar succeeded. bln is set after it,
                            ' so a failing Close also makes the update report False.
                            conn.Close()
                            ' True here does not confirm that a row with this AnlTypeID exists.
                            ' Even the default ID of 0 produces True when no row has that value.
                            bln = True
                        Catch ex As Exception
                            ' Closes the connection if it is in any state other than Closed (0)
                            ' before the error is reported.
                            If CInt(conn.State) <> 0 Then
                                ' Any state other than Closed (0) is closed before msgError runs.
                                ' The Using block then disposes the connection either way.
                                conn.Close()
                            End If
                            ' The failure of Open, ExecuteScalar or Close is reported once here,
                            ' and UpdateMySQL returns False.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnMySQL, creating the command and the 121 AddWithValue calls.
            Call msgError(ex)
        End Try

        ' The result of UpdateMySQL becomes the result of Update, unchanged.
        Return bln
    End Function

    ''' <summary>
    ''' Removes every row matched by sFilter. Nothing here limits or checks the filter, so a broad
    ''' condition removes every row it covers. Returns False only when the backend method reported
    ''' an error.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim cf = "Function Tab_AnlagenTypen.DeleteByFilter "
        ' bln is set only from a backend method's return, so DeleteByFilter reports True exactly
        ' when that method ran its DELETE and closed the connection.
        Dim bln As Boolean = False

        ' DeleteByFilter does not read or change any property of this object. After the row it was
        ' loaded from is deleted, the object still holds that row's values, and a later Insert
        ' would write them again as a new row.
        Try
            ' The backend is chosen at call time, and the matching private method builds and runs
            ' the DELETE.
            If dbAdressen.IsMySQL = True Then
                ' The MySQL path receives the filter unchanged, so it must use MySQL syntax and
                ' quoting.
                bln = Me.DeleteByFilterMySQL(sFilter)
            Else
                bln = Me.DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            ' A failure in the dispatch means no DELETE ran. The result is False.
            Call msgError(ex)
        End Try

        ' True covers a DELETE that removed no rows as well as one that removed many. The result
        ' carries no row count.
        Return bln
    End Function

    ''' <summary>
    ''' Runs the DELETE through OLE DB. The connection comes from getConnOleDB, and the Using block
    ''' disposes it when done.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim cf = "Function Tab_AnlagenTypen.DeleteByFilterMySQL "
        ' As in the insert and update methods, only a successful Close sets bln to True. A
        ' connection of Nothing returns False and raises no message.
        Dim bln As Boolean = False

        Try
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            ' A Nothing connection skips the delete without a message, so False can mean "no
            ' connection" as well as a reported error.
            If IsNothing(conn) = False Then
                ' The Using block disposes the connection at its end, also when an exception
                ' leaves the block.
                Using conn
                    ' sFilter goes to SQL_GetDelStr as text, as in ReadByFilter. Literal values
                    ' inside it must be quoted by the caller, and the text must suit the backend
                    ' chosen above.
                    Dim sql As String = SQL_GetDelStr(Me.TableName, sFilter)
                    ' Nothing is bound to this command. The whole statement, filter included, is
                    ' the text that SQL_GetDelStr returned.
                    Using delCmd As New OleDb.OleDbCommand(sql, conn)
                        Try
                            ' OleDbConnection.Open throws if the connection is already open, so
                            ' getConnOleDB must return a closed one for the DELETE to run.
                            conn.Open()
                            ' ExecuteScalar runs the DELETE and its result is discarded, so the
                            ' number of removed rows is not known here.
                            delCmd.ExecuteScalar()
                            conn.Close()
                            ' True means the DELETE ran without an exception, not that a row was
                            ' removed. A filter that matches nothing also returns True.
                            bln = True
                        Catch ex As Exception
                            ' Closes a connection left in any state other than Closed (0) before
                            ' reporting the error.
                            If CInt(conn.State) <> 0 Then
                                ' Any state other than Closed leads to Close before the error is
                                ' reported. Disposal by the Using block follows.
                                conn.Close()
                            End If
                            ' Failures of Open, ExecuteScalar or Close are reported here, and the
                            ' method returns False.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnOleDB, SQL_GetDelStr and the command constructor, which all
            ' run before the connection is opened.
            Call msgError(ex)
        End Try

        ' The result says only whether the DELETE completed without an exception.
        Return bln
    End Function
    ''' <summary>
    ''' MySQL counterpart of DeleteByFilterAccess, with the same filter handling and the same
    ''' meaning of the result.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim cf = "Function Tab_AnlagenTypen.DeleteByFilterAccess "
        ' bln turns True only after ExecuteScalar and Close both succeed in the inner Try below.
        Dim bln As Boolean = False

        Try
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
            ' When getConnMySQL returns Nothing, the delete is skipped silently and the method
            ' returns False.
            If IsNothing(conn) = False Then
                Using conn
                    ' The filter text becomes part of the statement as given, so it must be
                    ' written in MySQL syntax on this path.
                    Dim sql As String = SQL_GetDelStr(Me.TableName, sFilter)
                    ' The command carries no parameters. Everything it sends comes from the text
                    ' that SQL_GetDelStr built.
                    Using delCmd As New MySql.Data.MySqlClient.MySqlCommand(sql, conn)
                        Try
                            ' MySqlConnection.Open throws on a connection that is already open, so
                            ' getConnMySQL has to return it closed.
                            conn.Open()
                            ' ExecuteScalar runs the DELETE and its result is dropped, so the
                            ' number of removed rows is not available here.
                            delCmd.ExecuteScalar()
                            conn.Close()
                            ' As in the Access path, True means the statement ran, not that any
                            ' row matched.
                            bln = True
                        Catch ex As Exception
                            ' Any state other than Closed (0) is closed before msgError runs.
                            If CInt(conn.State) <> 0 Then
                                conn.Close()
                            End If
                            ' The failure is reported once here. bln stays False, and that is what
                            ' DeleteByFilter returns.
                            Call msgError(ex)
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catch covers getConnMySQL, SQL_GetDelStr and creating the command.
            Call msgError(ex)
        End Try

        ' The result of DeleteByFilterMySQL becomes the result of DeleteByFilter, unchanged.
        Return bln
    End Function

End Class
