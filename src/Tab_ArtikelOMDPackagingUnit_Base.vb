' Loads, inserts, updates and deletes rows of the ArtikelOMDPackagingUnit table, holding one row's
' columns in the class's public properties. Each operation is routed to either a MySQL or an OLE
' DB (Access) implementation, depending on dbSet.IsMySQL. Reads copy the first row the filter
' returns into the properties and record in NoMatch whether a row was found; Read, ReadByFilter
' and the GUID constructor then report that. Insert and Update write the current property values
' back with parameterised commands, while DeleteByFilter runs a caller-supplied WHERE condition as
' given. Apart from the parameterless constructor, the public members catch errors themselves,
' pass them to modSonst.msgError and signal failure through a False result or NoMatch.
Option Compare Text
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' MustInherit, so it can only be instantiated through a derived class; its properties double as
''' the row buffer that reads fill and writes send.
''' </summary>
Public MustInherit Class Tab_ArtikelOMDPackagingUnit_Base
    ''' <summary>
    ''' DBGrp already holds "SET" when the constructors pass it to modDB.DB_Check_Init, because
    ''' property initializers run before the constructor body.
    ''' </summary>
    Public Property DBGrp As String = "SET"
    ''' <summary>
    ''' TableName is concatenated directly into every SELECT, INSERT, UPDATE and DELETE text, so it
    ''' must be a valid table name for both backends.
    ''' </summary>
    Public Property TableName As String = "ArtikelOMDPackagingUnit"
    ''' <summary>
    ''' NoMatch is the shared found/not-found state: each backend read sets it to True before
    ''' querying and back to False only after a row was copied, and Read and ReadByFilter return its
    ''' negation.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    Public Property GUID As String = ""
    Public Property IdentNr As String = ""
    Public Property packagingType As String = ""
    ''' <summary>
    ''' Numeric columns are read with Col_dbl and written as Double parameters; the default of 0 is
    ''' what Insert sends when the property was never assigned.
    ''' </summary>
    Public Property quantity As Double = 0
    Public Property gtin As String = ""
    Public Property measureA As Double = 0
    Public Property unitA As String = ""
    Public Property measureB As Double = 0
    Public Property unitB As String = ""
    Public Property measureC As Double = 0
    Public Property unitC As String = ""
    Public Property weight As Double = 0
    Public Property weightUnit As String = ""

    ''' <summary>
    ''' Only prepares the database group; the properties keep their defaults until a read or an
    ''' assignment. Errors from DB_Check_Init are not caught here.
    ''' </summary>
    Public Sub New()
        modDB.DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the row whose GUID equals _GUID; since a constructor cannot return a result, callers
    ''' check NoMatch afterwards.
    ''' </summary>
    Public Sub New(_GUID As String)
        Dim myName As String = "Sub Tab_ArtikelOMDPackagingUnit.new "

        Try
            modDB.DB_Check_Init(DBGrp)

            Me.GUID = _GUID
            ' GuidFilter quotes and escapes the value, producing a plain equality such as GUID =
            ' 'abc' that ReadByFilter appends after WHERE.
            Dim sFilter As String = GuidFilter(Me.GUID)
            ReadByFilter(sFilter)

        Catch ex As Exception
            ' ReadByFilter handles its own database errors, so this catch is reached for failures
            ' before it, such as in DB_Check_Init or GuidFilter; setting NoMatch keeps the object
            ' reporting "not found" in that case.
            NoMatch = True
            modSonst.msgError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reuses an existing instance for another row. GUID is set to the requested value even when
    ''' nothing is found, and the other properties are overwritten only when a row comes back, so
    ''' after a miss they still hold the previous row's data.
    ''' </summary>
    Public Function Read(_GUID As String) As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Read "

        Try
            Me.GUID = _GUID
            Dim sFilter As String = GuidFilter(Me.GUID)
            ReadByFilter(sFilter)

        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Not NoMatch ' gefunden oder nicht
    End Function

    ''' <summary>
    ''' Builds an equality condition on the GUID column for the active backend, with the value
    ''' inside single quotes.
    ''' </summary>
    Private Function GuidFilter(value As String) As String
        ' Nothing is turned into an empty string so the Replace call below has an instance to work
        ' on instead of raising a NullReferenceException.
        If value Is Nothing Then value = ""
        ' MySqlHelper.EscapeString escapes quotes and backslashes as MySQL string literals
        ' require.
        If dbSet.IsMySQL Then
            Return "GUID = '" & MySqlHelper.EscapeString(value) & "'"
        End If
        ' Access string literals escape a single quote by doubling it, e.g. ab'c becomes GUID =
        ' 'ab''c'.
        Return "GUID = '" & value.Replace("'", "''") & "'"
    End Function

    ''' <summary>
    '''  Lesen der Packungseinheit</summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <param name="sOrderBy">Sortier. Feld </param>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        ' Dispatch only; the result is read from NoMatch, which the chosen backend method sets,
        ' rather than from that method's return value.
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.ReadByFilter " & sFilter
        Try
            If dbSet.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Not NoMatch ' gefunden oder nicht
    End Function

    ''' <summary>
    '''  Lesen der Packungseinheit</summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <param name="sOrderBy">Sortier. Feld </param>
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.ReadByFilterAccess " & sFilter

        Try
            ' Set before anything else, so that a Nothing connection, a failed query or an empty
            ' result all leave the object reporting "not found".
            Me.NoMatch = True
            Using conn As OleDbConnection = dbSet.getConnOleDB
                ' dbSet.getConnOleDB may return Nothing; the command is then skipped, NoMatch
                ' stays True and the method returns False.
                If Not IsNothing(conn) Then
                    Using cmd As New OleDbCommand("SELECT * FROM " & TableName, conn)

                        '/ wegen der Jokerzeichen beim Filter in VisualStudio
                        '/ darf der Filter beim lesen per ADO nicht verwendet werden
                        '/ also: filter ausführen mit * dann ersetzen durch %, erst dann an Command übergeben
                        If Len(sFilter) Then
                            ' Len gives 0 for an empty or Nothing filter, so a WHERE clause is
                            ' added only when text was given; otherwise every row is selected and
                            ' the first one is read. Every asterisk is replaced, including any
                            ' inside quoted values.
                            sFilter = Replace(sFilter, "*", "%")
                            ' Example: the filter IdentNr LIKE 'A*' is sent as SELECT * FROM
                            ' ArtikelOMDPackagingUnit WHERE IdentNr LIKE 'A%'.
                            cmd.CommandText = cmd.CommandText & " WHERE " & sFilter
                        End If
                        If Len(sOrderBy) Then
                            ' sOrderBy is appended unchanged; because only the first row is kept,
                            ' the sort order decides which of several matching rows ends up in the
                            ' properties.
                            cmd.CommandText = cmd.CommandText & " ORDER BY " & sOrderBy
                        End If

                        Try
                            conn.Open()
                            Dim dr As OleDbDataReader = cmd.ExecuteReader
                            While dr.Read

                                ' Values are copied onto the properties by column name through
                                ' Col_Str and Col_dbl, so the order of these assignments does not
                                ' matter.
                                Me.GUID = Col_Str(dr, "GUID")
                                Me.IdentNr = Col_Str(dr, "IdentNr")
                                Me.packagingType = Col_Str(dr, "packagingType")
                                Me.quantity = Col_dbl(dr, "quantity")
                                Me.gtin = Col_Str(dr, "gtin")
                                Me.measureA = Col_dbl(dr, "measureA")
                                Me.unitA = Col_Str(dr, "unitA")
                                Me.measureB = Col_dbl(dr, "measureB")
                                Me.unitB = Col_Str(dr, "unitB")
                                Me.measureC = Col_dbl(dr, "measureC")
                                Me.unitC = Col_Str(dr, "unitC")
                                Me.weight = Col_dbl(dr, "weight")
                                Me.weightUnit = Col_Str(dr, "weightUnit")

                                ' Werte wurden gefunden
                                NoMatch = False
                                ' Leaving after the first row means a filter that matches several
                                ' rows loads only one of them; NoMatch = False says only that at
                                ' least one row matched.
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            ' Errors while opening or reading are reported here, before the Using
                            ' block disposes the connection; NoMatch stays True, so the read
                            ' returns False.
                            modSonst.msgError(ex)
                        End Try

                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Not NoMatch ' gefunden oder nicht
    End Function


    ''' <summary>
    '''  Lesen der Packungseinheit per Filter</summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <param name="sOrderBy">Sortier. Feld </param>
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Read "

        Try
            ' Same steps as the OLE DB variant but on a MySqlConnection, so the filter and ORDER
            ' BY text must be valid MySQL syntax.
            Me.NoMatch = True

            Using conn As MySqlConnection = dbSet.getConnMySQL
                If Not IsNothing(conn) Then
                    Using cmd As New MySqlCommand("SELECT * FROM " & TableName, conn)

                        '/ wegen der Jokerzeichen beim Filter in VisualStudio
                        '/ darf der Filter beim lesen per ADO nicht verwendet werden
                        '/ also: filter ausführen mit * dann ersetzen durch %, erst dann an Command übergeben
                        If Len(sFilter) Then
                            ' Same asterisk-to-percent rewrite as the Access path, so LIKE
                            ' patterns written with * work here too.
                            sFilter = Replace(sFilter, "*", "%")
                            cmd.CommandText = cmd.CommandText & " WHERE " & sFilter
                        End If
                        If Len(sOrderBy) Then
                            cmd.CommandText = cmd.CommandText & " ORDER BY " & sOrderBy
                        End If

                        Try
                            conn.Open()
                            Dim dr As MySqlDataReader = cmd.ExecuteReader
                            While dr.Read
                                Me.GUID = Col_Str(dr, "GUID")
                                Me.IdentNr = Col_Str(dr, "IdentNr")
                                Me.packagingType = Col_Str(dr, "packagingType")
                                Me.quantity = Col_dbl(dr, "quantity")
                                Me.gtin = Col_Str(dr, "gtin")
                                Me.measureA = Col_dbl(dr, "measureA")
                                Me.unitA = Col_Str(dr, "unitA")
                                Me.measureB = Col_dbl(dr, "measureB")
                                Me.unitB = Col_Str(dr, "unitB")
                                Me.measureC = Col_dbl(dr, "measureC")
                                Me.unitC = Col_Str(dr, "unitC")
                                Me.weight = Col_dbl(dr, "weight")
                                Me.weightUnit = Col_Str(dr, "weightUnit")

                                ' Werte wurden gefunden
                                NoMatch = False
                                ' As with Access, only the first row returned is loaded into the
                                ' properties.
                                Exit While
                            End While
                            conn.Close()
                        Catch ex As Exception
                            modSonst.msgError(ex)
                        End Try

                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return Not NoMatch ' gefunden oder nicht
    End Function
    ''' <summary>
    '''  Satz hinzufügen</summary>
    ''' <returns> Erfolg </returns>
    Public Function Insert() As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Insert "
        ' Stays False unless the chosen backend reports success, including when the dbSet.IsMySQL
        ' check itself throws.
        Dim myReturn As Boolean = False

        Try
            If dbSet.IsMySQL Then
                myReturn = InsertMySQL()
            Else
                myReturn = InsertAccess()
            End If

        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function

    ''' <summary>
    '''  Satz hinzufügen</summary>
    ''' <returns> Erfolg </returns>
    Private Function InsertAccess() As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.InsertAccess "
        Dim myReturn As Boolean = False

        Try
            Using conn As OleDbConnection = dbSet.getConnOleDB
                If Not IsNothing(conn) Then
                    ' The column list uses Access bracket quoting. GUID is written exactly as
                    ' currently set, so a caller must assign it before Insert; nothing here
                    ' generates one.
                    Dim cmdText As String = "INSERT INTO " & TableName &
                    " ([GUID], [IdentNr], [packagingType], [quantity], [gtin], [measureA], [unitA], [measureB], [unitB], [measureC], [unitC], [weight], [weightUnit])" &
                    " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    ' OLE DB binds ? placeholders by position and ignores the parameter names, so
                    ' the Add calls below must stay in exactly the column order of the INSERT
                    ' list.
                    Using cmd As New OleDbCommand(cmdText, conn)
                        ' Each text value passes through c_left with a fixed length for its column
                        ' (36, 20, 50 or 10), matching the lengths Update uses; numeric values are
                        ' bound as Double.
                        cmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = c_left(Me.GUID, 36)
                        cmd.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(Me.IdentNr, 20)
                        cmd.Parameters.Add("@packagingType", OleDbType.VarChar).Value = c_left(Me.packagingType, 50)
                        cmd.Parameters.Add("@quantity", OleDbType.Double).Value = Me.quantity
                        cmd.Parameters.Add("@gtin", OleDbType.VarChar).Value = c_left(Me.gtin, 20)
                        cmd.Parameters.Add("@measureA", OleDbType.Double).Value = Me.measureA
                        cmd.Parameters.Add("@unitA", OleDbType.VarChar).Value = c_left(Me.unitA, 10)
                        cmd.Parameters.Add("@measureB", OleDbType.Double).Value = Me.measureB
                        cmd.Parameters.Add("@unitB", OleDbType.VarChar).Value = c_left(Me.unitB, 10)
                        cmd.Parameters.Add("@measureC", OleDbType.Double).Value = Me.measureC
                        cmd.Parameters.Add("@unitC", OleDbType.VarChar).Value = c_left(Me.unitC, 10)
                        cmd.Parameters.Add("@weight", OleDbType.Double).Value = Me.weight
                        cmd.Parameters.Add("@weightUnit", OleDbType.VarChar).Value = c_left(Me.weightUnit, 10)
                        Try
                            conn.Open()
                            ' The result of ExecuteScalar is discarded; success here means only
                            ' that the statement ran without an exception.
                            cmd.ExecuteScalar()
                            conn.Close()

                            myReturn = True
                        Catch ex As Exception
                            ' The connection may still be open when the error comes from
                            ' ExecuteScalar, so it is closed before reporting; myReturn stays
                            ' False.
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Satz hinzufügen</summary>
    ''' <returns> Erfolg </returns>
    Private Function InsertMySQL() As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.InsertMySQL "
        Dim myReturn As Boolean = False

        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL
                If Not IsNothing(conn) Then
                    ' Backtick quoting and named @ parameters for MySQL; each name must match an
                    ' AddWithValue call below, but the order of those calls does not matter.
                    Dim cmdText As String = "INSERT INTO " & TableName &
                    " (`GUID`, `IdentNr`, `packagingType`, `quantity`, `gtin`, `measureA`, `unitA`, `measureB`, `unitB`, `measureC`, `unitC`, `weight`, `weightUnit`)" &
                    " VALUES (@GUID, @IdentNr, @packagingType, @quantity, @gtin, @measureA, @unitA, @measureB, @unitB, @measureC, @unitC, @weight, @weightUnit)"
                    Using cmd As New MySqlCommand(cmdText, conn)
                        ' AddWithValue takes the parameter type from the .NET value, so String
                        ' properties are sent as text and Double properties as doubles.
                        cmd.Parameters.AddWithValue("@GUID", c_left(Me.GUID, 36))
                        cmd.Parameters.AddWithValue("@IdentNr", c_left(Me.IdentNr, 20))
                        cmd.Parameters.AddWithValue("@packagingType", c_left(Me.packagingType, 50))
                        cmd.Parameters.AddWithValue("@quantity", Me.quantity)
                        cmd.Parameters.AddWithValue("@gtin", c_left(Me.gtin, 20))
                        cmd.Parameters.AddWithValue("@measureA", Me.measureA)
                        cmd.Parameters.AddWithValue("@unitA", c_left(Me.unitA, 10))
                        cmd.Parameters.AddWithValue("@measureB", Me.measureB)
                        cmd.Parameters.AddWithValue("@unitB", c_left(Me.unitB, 10))
                        cmd.Parameters.AddWithValue("@measureC", Me.measureC)
                        cmd.Parameters.AddWithValue("@unitC", c_left(Me.unitC, 10))
                        cmd.Parameters.AddWithValue("@weight", Me.weight)
                        cmd.Parameters.AddWithValue("@weightUnit", c_left(Me.weightUnit, 10))
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()

                            myReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Satz aktualisieren </summary>
    ''' <returns> Erfolg </returns>
    Public Function Update() As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Update "
        ' As with Insert, False covers both a failed statement and an error before dispatch.
        Dim myReturn As Boolean = False

        Try
            If dbSet.IsMySQL Then
                myReturn = UpdateMySQL()
            Else
                myReturn = UpdateAccess()
            End If

        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Satz aktualisieren </summary>
    ''' <returns> Erfolg </returns>
    Public Function UpdateAccess() As Boolean
        ' Unlike the other backend methods this one is Public, so it can be called directly
        ' without going through the IsMySQL check in Update.
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Update "
        Dim myReturn As Boolean = False

        Try
            Using conn As OleDbConnection = dbSet.getConnOleDB
                If Not IsNothing(conn) Then
                    ' GUID identifies the row and is not in the SET list, so Update never changes
                    ' a row's GUID.
                    Dim cmdText As String = "UPDATE " & TableName &
                    " SET  [IdentNr] = ?, [packagingType] = ?, [quantity] = ?, [gtin] = ?, [measureA] = ?, [unitA] = ?, [measureB] = ?, [unitB] = ?, [measureC] = ?, [unitC] = ?, [weight] = ?, [weightUnit] = ? " &
                    " WHERE GUID = ?"
                    Using cmd As New OleDbCommand(cmdText, conn)
                        cmd.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(Me.IdentNr, 20)
                        cmd.Parameters.Add("@packagingType", OleDbType.VarChar).Value = c_left(Me.packagingType, 50)
                        cmd.Parameters.Add("@quantity", OleDbType.Double).Value = Me.quantity
                        cmd.Parameters.Add("@gtin", OleDbType.VarChar).Value = c_left(Me.gtin, 20)
                        cmd.Parameters.Add("@measureA", OleDbType.Double).Value = Me.measureA
                        cmd.Parameters.Add("@unitA", OleDbType.VarChar).Value = c_left(Me.unitA, 10)
                        cmd.Parameters.Add("@measureB", OleDbType.Double).Value = Me.measureB
                        cmd.Parameters.Add("@unitB", OleDbType.VarChar).Value = c_left(Me.unitB, 10)
                        cmd.Parameters.Add("@measureC", OleDbType.Double).Value = Me.measureC
                        cmd.Parameters.Add("@unitC", OleDbType.VarChar).Value = c_left(Me.unitC, 10)
                        cmd.Parameters.Add("@weight", OleDbType.Double).Value = Me.weight
                        cmd.Parameters.Add("@weightUnit", OleDbType.VarChar).Value = c_left(Me.weightUnit, 10)
                        ' Added last because it fills the final ? in WHERE GUID = ?; moving it
                        ' would shift every value into the wrong column. Unlike the SET values, it
                        ' is not passed through c_left.
                        cmd.Parameters.Add("@GUID", OleDbType.VarChar).Value = Me.GUID
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()

                            ' True means the UPDATE ran without error, not that a row with this
                            ' GUID existed; with no match nothing changes and True is still
                            ' returned.
                            myReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Satz aktualisieren </summary>
    ''' <returns> Erfolg </returns>
    Private Function UpdateMySQL() As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.Update "
        Dim myReturn As Boolean = False

        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL
                If Not IsNothing(conn) Then
                    Dim cmdText As String = "UPDATE " & TableName &
                    " SET  `IdentNr`=@IdentNr, `packagingType`=@packagingType, `quantity`=@quantity, `gtin`=@gtin, `measureA`=@measureA, `unitA`=@unitA, `measureB`=@measureB, `unitB`=@unitB, `measureC`=@measureC, `unitC`=@unitC, `weight`=@weight, `weightUnit`=@weightUnit " &
                    " WHERE GUID = @GUID"
                    Using cmd As New MySqlCommand(cmdText, conn)
                        cmd.Parameters.AddWithValue("@IdentNr", c_left(Me.IdentNr, 20))
                        cmd.Parameters.AddWithValue("@packagingType", c_left(Me.packagingType, 50))
                        cmd.Parameters.AddWithValue("@quantity", Me.quantity)
                        cmd.Parameters.AddWithValue("@gtin", c_left(Me.gtin, 20))
                        cmd.Parameters.AddWithValue("@measureA", Me.measureA)
                        cmd.Parameters.AddWithValue("@unitA", c_left(Me.unitA, 10))
                        cmd.Parameters.AddWithValue("@measureB", Me.measureB)
                        cmd.Parameters.AddWithValue("@unitB", c_left(Me.unitB, 10))
                        cmd.Parameters.AddWithValue("@measureC", Me.measureC)
                        cmd.Parameters.AddWithValue("@unitC", c_left(Me.unitC, 10))
                        cmd.Parameters.AddWithValue("@weight", Me.weight)
                        cmd.Parameters.AddWithValue("@weightUnit", c_left(Me.weightUnit, 10))
                        ' With named MySQL parameters, the position of @GUID in the Parameters
                        ' collection does not matter, unlike in the OLE DB version.
                        cmd.Parameters.AddWithValue("@GUID", Me.GUID)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()

                            ' As with Access, a GUID that matches no row still yields True.
                            myReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Löschen des/der Sätze </summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <returns> Erfolg </returns>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.DeleteByFilter "
        Dim myReturn As Boolean = False

        Try
            ' Dispatch only; the filter reaches the backend method unchanged.
            If dbSet.IsMySQL Then
                myReturn = DeleteByFilterMySQL(sFilter)
            Else
                myReturn = DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Löschen des/der Sätze </summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <returns> Erfolg </returns>
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.DeleteByFilterMySQL "
        Dim myReturn As Boolean = False

        Try
            Using conn As OleDbConnection = dbSet.getConnOleDB
                If Not IsNothing(conn) Then
                    ' sFilter is inserted verbatim after WHERE, without the asterisk rewrite that
                    ' reads apply, so it must be a complete condition in Access syntax; GUID = 'x'
                    ' removes that one row, while a broader condition removes every row it
                    ' matches.
                    Dim cmdText As String = "Delete from " & TableName & " where " & sFilter
                    Using cmd As New OleDbCommand(cmdText, conn)
                        Try
                            conn.Open()
                            ' As elsewhere, the result of ExecuteScalar is ignored, so True does
                            ' not tell whether any row was actually deleted.
                            cmd.ExecuteScalar()
                            conn.Close()

                            myReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)

        End Try
        Return myReturn
    End Function
    ''' <summary>
    '''  Löschen des/der Sätze </summary>
    ''' <param name="sFilter"> Filter Bedingung </param>
    ''' <returns> Erfolg </returns>
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim myName As String = "Function Tab_ArtikelOMDPackagingUnit.DeleteByFilterAccess "
        Dim myReturn As Boolean = False

        Try
            Using conn As MySqlConnection = dbSet.getConnMySQL
                If Not IsNothing(conn) Then
                    ' The filter is used verbatim here too; an empty sFilter leaves nothing after
                    ' where, so the statement fails and the method returns False.
                    Dim cmdText As String = "Delete  from " & TableName & " where " & sFilter
                    Using cmd As New MySqlCommand(cmdText, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()

                            myReturn = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then
                                conn.Close()
                            End If
                            modSonst.msgError(ex)
                        End Try
                    End Using
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex)
        End Try
        Return myReturn
    End Function
End Class
