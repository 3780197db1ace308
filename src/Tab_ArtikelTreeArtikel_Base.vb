' Holds one ArtikelTreeArtikel row, identified by NodeID together with IdentNr and carrying a Sort
' value, and reads, inserts, updates or deletes it in MySQL or Access. Each public operation
' checks dbMaterial.IsMySQL on every call and hands off to a dialect-specific private method. That
' method gets a connection from dbMaterial, opens it inside a Using block, runs one command and
' closes it. Reads take caller-supplied filter text and copy the first matching row into the
' properties, while Insert and Update send the current property values as parameters. Failures are
' reported through msgError and surface only as a False result or NoMatch = True.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Public MustInherit Class Tab_ArtikelTreeArtikel_Base

    Public Property DBGrp As String = "MATERIAL"
    ''' <summary>
    ''' Every SQL statement built in this class uses this table name.
    ''' </summary>
    Public Property TableName As String = "ArtikelTreeArtikel"

    'False, wenn bei Read kein Datensatz gefunden wurde
    Public Property NoMatch() As Boolean = False

    'Attributes
    Public Property NodeID As Integer = 0
    Public Property IdentNr As String = ""
    Public Property Sort As Integer = 0

    ''' <summary>
    ''' Only prepares the database group. The properties keep their defaults (0, "", 0) until set,
    ''' which is the usual start for an Insert.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub

    ''' <summary>
    ''' Konstruktor der Klasse, das Objekt wird über die UID aus der DB geholt
    ''' </summary>
    ''' <param name="_NodeID"></param>
    ''' <param name="_IdentNr"></param>
    Public Sub New(_NodeID As Integer, _IdentNr As String)
        Dim rName As String = "Sub Tab_ArtikelTreeArtikel.new "

        Try
            DB_Check_Init(DBGrp)

            ' The key is stored before reading, so when no row matches, NodeID and IdentNr still
            ' hold the requested key and Sort stays 0.
            NodeID = _NodeID
            IdentNr = _IdentNr

            ' Example: NodeID 7 and IdentNr A'1 give the filter NodeID = 7 and IdentNr = 'A''1'.
            Dim sFilter As String = "NodeID = " & NodeID & " and IdentNr = '" & SqlText(IdentNr) & "'"

            ' aus der DB lesen
            ReadByFilter(sFilter)
        Catch ex As Exception
            ' ReadByFilter catches its own errors, so this branch only runs for exceptions raised
            ' outside it, such as in DB_Check_Init.
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Datensatz aus der DB lesen
    ''' über die ID einlesen
    ''' </summary>
    ''' <param name="_NodeID"></param>
    ''' <param name="_IdentNr"></param>
    ''' <returns></returns>
    Public Function Read(_NodeID As Integer, _IdentNr As String) As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Read "

        Try
            ' Unlike the constructor, Sort is not reset here, so after a failed Read it keeps the
            ' value from the earlier state of the object.
            NodeID = _NodeID
            IdentNr = _IdentNr

            Dim sFilter As String = "NodeID = " & NodeID & " and IdentNr = '" & SqlText(IdentNr) & "'"

            ' aus der DB lesen
            ReadByFilter(sFilter)
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    'Text für ein SQL-Literal maskieren
    Private Function SqlText(sValue As String) As String
        If dbMaterial.IsMySQL Then sValue = Replace(sValue, "\", "\\")
        Return Replace(sValue, "'", "''")
    End Function

    ''' <summary>
    ''' Lesen eines Datensatzes über Filter und ggf. Sortierung
    ''' Anmerkung: mit Dim SQL As String = "Select First * From ..." 
    '''           kann nur 1 Datensatz gelesen werden, aber keine Sortierung erfolgen
    ''' </summary>
    ''' <param name="sFilter">MySQL Filter</param>
    ''' <param name="sOrderBy">MySQL Sortierung</param>
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        ' Both strings go unchanged to SQL_getSelectStr, so they must be written in the active
        ' dialect. The result is Not NoMatch, true only if a row was copied.
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.ReadByFilter " & sFilter

        Try
            ' aus der DB lesen
            If dbMaterial.IsMySQL Then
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
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.ReadByFilterAccess " & sFilter

        Try
            ' Set before connecting, so a missing connection or any error counts as no match.
            NoMatch = True

            Dim dbConnection As OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(dbConnection) Then

                ' Using disposes the connection obtained from dbMaterial when the block ends,
                ' including on exceptions.
                Using (dbConnection)
                    'Wenn MySQL Sortierung ausgegeben wird, dann gibt es sofort einen Fehler, daher mit Select First *, ...
                    Dim SQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using sqlComm As New OleDbCommand(SQL, dbConnection)
                        Try
                            dbConnection.Open()
                            Dim reader As OleDbDataReader = sqlComm.ExecuteReader()

                            ' Only the first row is copied and the loop exits at once, so with
                            ' several matches the sort order decides which row wins.
                            While (reader.Read())
                                NodeID = Col_int(reader, "NodeID")
                                IdentNr = Col_Str(reader, "IdentNr", 0)
                                Sort = Col_int(reader, "Sort")

                                NoMatch = False
                                Exit While
                            End While
                            ' Reached only on success. On an exception the inner catch reports it
                            ' and the Using block still disposes the connection.
                            dbConnection.Close()
                        Catch ex As Exception
                            ' NoMatch stays True here unless the exception came after a row had
                            ' already been copied.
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

    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Read "

        Try
            NoMatch = True

            Dim dbConnection As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    'Wenn MySQL Sortierung ausgegeben wird, dann gibt es sofort einen Fehler, daher mit Select First *, ...
                    Dim SQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                    Using sqlComm As New MySqlCommand(SQL, dbConnection)
                        Try
                            dbConnection.Open()
                            Dim reader As MySqlDataReader = sqlComm.ExecuteReader()

                            While (reader.Read())
                                NodeID = Col_int(reader, "NodeID")
                                IdentNr = Col_Str(reader, "IdentNr", 0)
                                Sort = Col_int(reader, "Sort")

                                NoMatch = False
                                Exit While
                            End While
                            dbConnection.Close()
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
    ''' Datensatz in vorhandene DB einfügen
    ''' </summary>
    ''' <returns></returns>
    Public Function Insert() As Boolean
        ' Returns True only if the INSERT ran without an exception. A duplicate key or a missing
        ' connection gives False.
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Insert "
        Dim bRet As Boolean = False

        Try
            If dbMaterial.IsMySQL Then
                bRet = InsertMySQL()
            Else
                bRet = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function InsertAccess() As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.InsertAccess "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    ' OleDb binds ? placeholders by position, so the order of Parameters.Add must
                    ' match the column list. The @ names are labels only.
                    Dim SQL As String = "INSERT INTO " & TableName & " ([NodeID], [IdentNr], [Sort]) VALUES (?, ?, ?)"
                    Using sqlComm As New OleDbCommand(SQL, dbConnection)
                        'Parameters
                        sqlComm.Parameters.Add("@NodeID", OleDbType.Integer).Value = NodeID
                        ' Only the insert passes IdentNr through c_left with 20. Read, Update and
                        ' the filters use IdentNr unchanged, so a key longer than 20 characters
                        ' may not match the stored row later.
                        sqlComm.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = c_left(IdentNr, 20)
                        sqlComm.Parameters.Add("@Sort", OleDbType.Integer).Value = Sort

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()
                            bRet = True
                        Catch ex As Exception
                            ' Closes an already opened connection before reporting, so the error
                            ' path does not depend on disposal alone.
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function InsertMySQL() As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.InsertMySQL "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    ' MySQL binds the @ names, so the order in which parameters are added does not
                    ' matter.
                    Dim SQL As String = "INSERT INTO " & TableName & " (`NodeID`, `IdentNr`, `Sort`) VALUES (@NodeID, @IdentNr, @Sort)"
                    Using sqlComm As New MySqlCommand(SQL, dbConnection)
                        'Parameters
                        sqlComm.Parameters.AddWithValue("@NodeID", NodeID)
                        sqlComm.Parameters.AddWithValue("@IdentNr", c_left(IdentNr, 20))
                        sqlComm.Parameters.AddWithValue("@Sort", Sort)

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()
                            bRet = True
                        Catch ex As Exception
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Public Function Update() As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Update "
        Dim bRet As Boolean = False

        Try
            If dbMaterial.IsMySQL Then
                bRet = UpdateMySQL()
            Else
                bRet = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Only Sort is written. NodeID and IdentNr serve only to find the row, so changing the key
    ''' needs DeleteByFilter followed by Insert.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Update "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    Dim SQL As String = "UPDATE " & TableName & _
                            " SET  [Sort] = ? " & _
                            " WHERE NodeID = ? and IdentNr = ?"
                    Using sqlComm As New OleDbCommand(SQL, dbConnection)
                        'Parameters
                        sqlComm.Parameters.Add("@Sort", OleDbType.Integer).Value = Sort
                        sqlComm.Parameters.Add("@NodeID", OleDbType.Integer).Value = NodeID
                        sqlComm.Parameters.Add("@IdentNr", OleDbType.VarChar).Value = IdentNr

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()
                            ' True means no exception occurred. If no row has this key, nothing
                            ' changes and the result is still True.
                            bRet = True
                        Catch ex As Exception
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function UpdateMySQL() As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.Update "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    Dim SQL As String = "UPDATE " & TableName & _
                            " SET  `Sort`=@Sort " & _
                            " WHERE NodeID = @NodeID and IdentNr = @IdentNr"
                    Using sqlComm As New MySqlCommand(SQL, dbConnection)
                        'Parameters
                        sqlComm.Parameters.AddWithValue("@Sort", Sort)
                        ' The same key rule as the Access version: NodeID and IdentNr must already
                        ' hold the key of the stored row.
                        sqlComm.Parameters.AddWithValue("@NodeID", NodeID)
                        sqlComm.Parameters.AddWithValue("@IdentNr", IdentNr)

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()
                            bRet = True
                        Catch ex As Exception
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Datensatz in der DB löschen
    ''' </summary>
    ''' <returns></returns>
    Public Function DeleteByFilter(sFilter As String) As Boolean
        ' Deletes every row that matches sFilter, not only the one loaded in this object. Example:
        ' "NodeID = 7 and IdentNr = 'A1'" removes that single pair, while "NodeID = 7" removes
        ' every article of the node.
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.DeleteByFilter "
        Dim bRet As Boolean = False

        Try
            If dbMaterial.IsMySQL Then
                bRet = DeleteByFilterMySQL(sFilter)
            Else
                bRet = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.DeleteByFilterMySQL "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    ' The filter follows "where" as raw text. An empty filter leaves a bare
                    ' "where", the statement fails and the result is False.
                    Dim SQL As String = "Delete from " & TableName & " where " & sFilter
                    Using sqlComm As New OleDbCommand(SQL, dbConnection)

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()
                            bRet = True
                        Catch ex As Exception
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Dim rName As String = "Function Tab_ArtikelTreeArtikel.DeleteByFilterAccess "
        Dim bRet As Boolean = False

        Try
            Dim dbConnection As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(dbConnection) Then

                Using (dbConnection)
                    ' Same as the Access version apart from the dialect: sFilter must be MySQL
                    ' syntax, and backslashes in text values need SqlText-style escaping.
                    Dim SQL As String = "Delete  from " & TableName & " where " & sFilter
                    Using sqlComm As New MySqlCommand(SQL, dbConnection)

                        Try
                            'Los gehts
                            dbConnection.Open()

                            'Command ausführen
                            sqlComm.ExecuteScalar()

                            'Abschließen
                            dbConnection.Close()

                            ' True whenever the statement ran, even if no row matched the filter.
                            bRet = True
                        Catch ex As Exception
                            If dbConnection.State <> ConnectionState.Closed Then dbConnection.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function


End Class
