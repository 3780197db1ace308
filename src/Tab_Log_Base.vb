' Maps one row of the Log table onto properties and reads, inserts, updates and deletes it on
' either a MySQL or an OleDb database. Each public operation checks dbDaten.IsMySQL and hands off
' to a MySQL or Access twin. That twin takes a connection from dbDaten, runs one statement and
' disposes the connection. Reads go through ReadByFilter into the matching ReadData overload,
' which fills the properties from the first row and sets NoMatch; Insert and Update write the
' current property values back. Exceptions are caught at each level and passed to msgError, so
' callers see False results instead of exceptions.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public MustInherit Class Tab_Log_Base
    ''' <summary>
    ''' Group name that both constructors pass to DB_Check_Init; property initializers run before
    ''' the constructor body, so this value is already set when the constructors use it.
    ''' </summary>
    Public Property DBGrp As String = "DATEN"
    ''' <summary>
    ''' Concatenated unquoted into every SELECT, INSERT, UPDATE and DELETE, so changing it redirects
    ''' all operations to another table with the same columns.
    ''' </summary>
    Public Property TableName As String = "Log"
    ''' <summary>
    ''' State of the last read, which every read method returns as Not NoMatch. It is True when no
    ''' row was found or the read failed after its reset. It starts False, so an object built with
    ''' the parameterless constructor reports a match although nothing was read.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    '-------------------------
    Public Property PNGUID As String = ""
    Public Property Version As String = ""
    Public Property Vorgang As String = ""
    ''' <summary>
    ''' Date properties keep VB's default Date (1/1/0001 00:00) until a row is read or the caller
    ''' assigns them.
    ''' </summary>
    Public Property StartDateTime As Date
    Public Property PC As String = ""
    Public Property Programmpfad As String = ""
    Public Property Datenpfad As String = ""
    Public Property PNBenutzer As String = ""
    Public Property WinBenutzer As String = ""
    Public Property EndeDateTime As Date
    ' Konstruktoren ----------------------------------------
    Public Sub New()
        ' Only prepares the database group; no row is read and every property keeps its default.
        DB_Check_Init(DBGrp)
    End Sub
    ''' <summary>
    ''' Loads the row with this PNGUID. On an exception that escapes ReadByFilter, NoMatch is forced
    ''' to True, so callers can test NoMatch right after construction.
    ''' </summary>
    Public Sub New(ByVal _PNGUID As String)
        Dim sFunc As String = "Sub Tab_Log.new "
        Try
            DB_Check_Init(DBGrp)
            PNGUID = _PNGUID
            ' The key is escaped before it goes into quotes, e.g. PNGUID ab'c gives the filter
            ' PNGUID = 'ab''c'.
            Dim sFilter As String = "PNGUID = '" & SqlStr(PNGUID) & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception : NoMatch = True : msgError(ex, "")
        End Try
    End Sub
    ' Lese-Operationen -------------------------------------
    Public Function Read(ByVal _PNGUID As String) As Boolean
        Dim sFunc As String = "Function Tab_Log.Read "
        Try
            ' Same lookup as the key constructor, on an existing object; PNGUID is overwritten
            ' first and keeps the new value even when no row is found.
            PNGUID = _PNGUID
            Dim sFilter As String = "PNGUID = '" & SqlStr(PNGUID) & "'"
            ReadByFilter(sFilter)
        Catch ex As Exception : msgError(ex, "")
        End Try
        ' The result comes from the NoMatch state left by ReadByFilter, not from its return value;
        ' if an error occurs before the inner reset, the previous read's state is returned.
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' sFilter and sOrderBy are passed unchanged to SQL_getSelectStr and are not escaped here, so
    ''' literals inside them must already be escaped as Read does with SqlStr. Only the first
    ''' returned row is loaded, so sOrderBy decides which row that is when several match.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_Log.ReadByFilter " & sFilter
        Try
            If dbDaten.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_Log.ReadByFilterAccess " & sFilter
        Try
            ' Reset before connecting so that a missing connection or a failed query leaves the
            ' object reporting no match instead of the previous read's result.
            NoMatch = True
            Dim conn As OleDbConnection = dbDaten.getConnOleDB()
            ' When getConnOleDB returns Nothing, nothing is read and the method returns False.
            If Not IsNothing(conn) Then
                ' This method owns the connection: the Using block disposes it at the end, also
                ' after an exception inside.
                Using conn
                    Dim sSQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As New OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As OleDbDataReader = cmd.ExecuteReader
                            ' ReadData consumes just one row of the reader and sets NoMatch from
                            ' whether that row existed.
                            ReadData(dr)
                            conn.Close()
                        Catch ex As Exception : msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim sFunc As String = "Function Tab_Log.Read "
        Try
            ' Same steps as ReadByFilterAccess with the MySQL provider, including the initial
            ' reset of NoMatch.
            NoMatch = True
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    Dim sSQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As New MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            Dim dr As MySqlDataReader = cmd.ExecuteReader
                            ReadData(dr)
                            conn.Close()
                        Catch ex As Exception : msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ' Hilfsfunktionen --------------------------------------
    Private Function SqlStr(ByVal s As String) As String
        ' Escapes a value for a single-quoted SQL literal. On MySQL backslashes are doubled first;
        ' then every single quote is doubled on both backends, e.g. O'Hara\x becomes O''Hara\\x on
        ' MySQL and O''Hara\x on OleDb.
        If dbDaten.IsMySQL Then s = Replace(s, "\", "\\")
        Return Replace(s, "'", "''")
    End Function
    ''' <summary>
    ''' Public so a caller holding an open reader can fill the object. Each call advances the reader
    ''' by one row, copies the ten columns into the properties and sets NoMatch, so a second call on
    ''' the same reader loads the next row.
    ''' </summary>
    Public Function ReadData(ByVal dr As OleDbDataReader) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' If a column copy throws, the properties assigned so far keep their new values and
            ' NoMatch keeps its earlier value.
            If dr.Read Then
                PNGUID = Col_Str(dr, "PNGUID", 0)
                Version = Col_Str(dr, "Version", 0)
                Vorgang = Col_Str(dr, "Vorgang", 0)
                StartDateTime = Col_date(dr, "StartDateTime")
                PC = Col_Str(dr, "PC", 0)
                Programmpfad = Col_Str(dr, "Programmpfad", 0)
                Datenpfad = Col_Str(dr, "Datenpfad", 0)
                PNBenutzer = Col_Str(dr, "PNBenutzer", 0)
                WinBenutzer = Col_Str(dr, "WinBenutzer", 0)
                EndeDateTime = Col_date(dr, "EndeDateTime")
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ''' <summary>
    ''' Same column mapping as the OleDb overload; both overloads must be changed together when a
    ''' column is added or renamed.
    ''' </summary>
    Public Function ReadData(ByVal dr As MySqlDataReader) As Boolean
        Dim sFunc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then
                PNGUID = Col_Str(dr, "PNGUID", 0)
                Version = Col_Str(dr, "Version", 0)
                Vorgang = Col_Str(dr, "Vorgang", 0)
                StartDateTime = Col_date(dr, "StartDateTime")
                PC = Col_Str(dr, "PC", 0)
                Programmpfad = Col_Str(dr, "Programmpfad", 0)
                Datenpfad = Col_Str(dr, "Datenpfad", 0)
                PNBenutzer = Col_Str(dr, "PNBenutzer", 0)
                WinBenutzer = Col_Str(dr, "WinBenutzer", 0)
                EndeDateTime = Col_date(dr, "EndeDateTime")
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function
    ' Insert/Update-Operationen-----------------------------
    Function Insert() As Boolean
        Dim sFunc As String = "Function Tab_Log.Insert "
        Dim bRet As Boolean = False
        Try
            ' Inserts all ten properties as a new row without reading back or checking the key, so
            ' a second call with the same PNGUID attempts a duplicate whose outcome depends on the
            ' table's constraints.
            If dbDaten.IsMySQL Then
                bRet = InsertMySQL()
            Else
                bRet = InsertAccess()
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Function InsertAccess() As Boolean
        Dim sFunc As String = "Function Tab_Log.InsertAccess "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    ' Insert-String aufbauen
                    Dim sSQL As String = "INSERT INTO " & TableName & " ([PNGUID], [Version], [Vorgang], [StartDateTime], [PC], [Programmpfad], [Datenpfad], [PNBenutzer], [WinBenutzer], [EndeDateTime]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                    ' OleDb binds the ? placeholders by position, not by name, so parameters must
                    ' be added in the exact column order of the INSERT list. The @ names are only
                    ' labels, and the two CmdPars_AddDate calls sit fourth and tenth for that
                    ' reason.
                    Using cmd As OleDbCommand = New OleDbCommand(sSQL, conn)
                        ' Each text value passes through c_left with its own limit: 20 for
                        ' Version, 255 for the two paths and 50 for the rest.
                        cmd.Parameters.Add("@PNGUID", OleDbType.VarChar).Value = c_left(PNGUID, 50)
                        cmd.Parameters.Add("@Version", OleDbType.VarChar).Value = c_left(Version, 20)
                        cmd.Parameters.Add("@Vorgang", OleDbType.VarChar).Value = c_left(Vorgang, 50)
                        CmdPars_AddDate(cmd, "StartDateTime", StartDateTime)
                        cmd.Parameters.Add("@PC", OleDbType.VarChar).Value = c_left(PC, 50)
                        cmd.Parameters.Add("@Programmpfad", OleDbType.VarChar).Value = c_left(Programmpfad, 255)
                        cmd.Parameters.Add("@Datenpfad", OleDbType.VarChar).Value = c_left(Datenpfad, 255)
                        cmd.Parameters.Add("@PNBenutzer", OleDbType.VarChar).Value = c_left(PNBenutzer, 50)
                        cmd.Parameters.Add("@WinBenutzer", OleDbType.VarChar).Value = c_left(WinBenutzer, 50)
                        CmdPars_AddDate(cmd, "EndeDateTime", EndeDateTime)

                        Try
                            conn.Open()
                            ' The result of ExecuteScalar is ignored; bRet becomes True only when
                            ' Open and the execution both finish without an exception.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            ' The Close in the Try block was skipped by the exception, so an
                            ' opened connection is closed here before the error is reported.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Function InsertMySQL() As Boolean
        Dim sFunc As String = "Function Tab_Log.InsertMySQL "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    ' Insert-String aufbauen
                    Dim sSQL As String = "INSERT INTO " & TableName & " (`PNGUID`, `Version`, `Vorgang`, `StartDateTime`, `PC`, `Programmpfad`, `Datenpfad`, `PNBenutzer`, `WinBenutzer`, `EndeDateTime`) VALUES (@PNGUID, @Version, @Vorgang, @StartDateTime, @PC, @Programmpfad, @Datenpfad, @PNBenutzer, @WinBenutzer, @EndeDateTime)"
                    ' Named @ parameters are bound by name here, so the order of the Add calls
                    ' does not affect binding, but each name must match a placeholder in sSQL.
                    Using cmd As MySqlCommand = New MySqlCommand(sSQL, conn)
                        cmd.Parameters.AddWithValue("@PNGUID", c_left(PNGUID, 50))
                        cmd.Parameters.AddWithValue("@Version", c_left(Version, 20))
                        cmd.Parameters.AddWithValue("@Vorgang", c_left(Vorgang, 50))
                        CmdPars_AddDate(cmd, "StartDateTime", StartDateTime)
                        cmd.Parameters.AddWithValue("@PC", c_left(PC, 50))
                        cmd.Parameters.AddWithValue("@Programmpfad", c_left(Programmpfad, 255))
                        cmd.Parameters.AddWithValue("@Datenpfad", c_left(Datenpfad, 255))
                        cmd.Parameters.AddWithValue("@PNBenutzer", c_left(PNBenutzer, 50))
                        cmd.Parameters.AddWithValue("@WinBenutzer", c_left(WinBenutzer, 50))
                        CmdPars_AddDate(cmd, "EndeDateTime", EndeDateTime)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Overwrites every column except PNGUID in rows whose PNGUID equals the current property. True
    ''' only means the statement ran, also when no row has that key.
    ''' </summary>
    Function Update() As Boolean
        Dim sFunc As String = "Function Tab_Log.Update "
        Dim bRet As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bRet = UpdateMySQL()
            Else
                bRet = UpdateAccess()
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Function UpdateAccess() As Boolean
        Dim sFunc As String = "Function Tab_Log.Update "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    ' Update-String aufbauen
                    Dim sSQL As String = "UPDATE " & TableName & " SET " &
                        " [Version] = ?," &
                        " [Vorgang] = ?," &
                        " [StartDateTime] = ?," &
                        " [PC] = ?," &
                        " [Programmpfad] = ?," &
                        " [Datenpfad] = ?," &
                        " [PNBenutzer] = ?," &
                        " [WinBenutzer] = ?," &
                        " [EndeDateTime] = ? " &
                        " WHERE PNGUID = ?"
                    ' The WHERE placeholder is the last ?, so the key must be added last. Adding
                    ' it first would bind the key to Version and shift every value by one
                    ' position.
                    Using cmd As OleDbCommand = New OleDbCommand(sSQL, conn)
                        cmd.Parameters.Add("@Version", OleDbType.VarChar).Value = c_left(Version, 20)
                        cmd.Parameters.Add("@Vorgang", OleDbType.VarChar).Value = c_left(Vorgang, 50)
                        CmdPars_AddDate(cmd, "StartDateTime", StartDateTime)
                        cmd.Parameters.Add("@PC", OleDbType.VarChar).Value = c_left(PC, 50)
                        cmd.Parameters.Add("@Programmpfad", OleDbType.VarChar).Value = c_left(Programmpfad, 255)
                        cmd.Parameters.Add("@Datenpfad", OleDbType.VarChar).Value = c_left(Datenpfad, 255)
                        cmd.Parameters.Add("@PNBenutzer", OleDbType.VarChar).Value = c_left(PNBenutzer, 50)
                        cmd.Parameters.Add("@WinBenutzer", OleDbType.VarChar).Value = c_left(WinBenutzer, 50)
                        CmdPars_AddDate(cmd, "EndeDateTime", EndeDateTime)
                        ' The key is bound as stored in PNGUID, without the c_left limit that
                        ' Insert applies to it.
                        cmd.Parameters.Add("@PNGUID", OleDbType.VarChar).Value = PNGUID

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Function UpdateMySQL() As Boolean
        Dim sFunc As String = "Function Tab_Log.Update "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    ' Update-String aufbauen
                    Dim sSQL As String = "UPDATE " & TableName & " SET " &
                        " `Version`=@Version," &
                        " `Vorgang`=@Vorgang," &
                        " `StartDateTime`=@StartDateTime," &
                        " `PC`=@PC," &
                        " `Programmpfad`=@Programmpfad," &
                        " `Datenpfad`=@Datenpfad," &
                        " `PNBenutzer`=@PNBenutzer," &
                        " `WinBenutzer`=@WinBenutzer," &
                        " `EndeDateTime`=@EndeDateTime " &
                        " WHERE PNGUID = @PNGUID"
                    Using cmd As MySqlCommand = New MySqlCommand(sSQL, conn)
                        cmd.Parameters.AddWithValue("@Version", c_left(Version, 20))
                        cmd.Parameters.AddWithValue("@Vorgang", c_left(Vorgang, 50))
                        CmdPars_AddDate(cmd, "StartDateTime", StartDateTime)
                        cmd.Parameters.AddWithValue("@PC", c_left(PC, 50))
                        cmd.Parameters.AddWithValue("@Programmpfad", c_left(Programmpfad, 255))
                        cmd.Parameters.AddWithValue("@Datenpfad", c_left(Datenpfad, 255))
                        cmd.Parameters.AddWithValue("@PNBenutzer", c_left(PNBenutzer, 50))
                        cmd.Parameters.AddWithValue("@WinBenutzer", c_left(WinBenutzer, 50))
                        CmdPars_AddDate(cmd, "EndeDateTime", EndeDateTime)
                        cmd.Parameters.AddWithValue("@PNGUID", PNGUID)

                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Removes every row matching sFilter, which is raw SQL text handed to SQL_GetDelStr as in
    ''' ReadByFilter. The object's properties are neither used nor cleared, and True is returned
    ''' also when no row matched.
    ''' </summary>
    Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_Log.DeleteByFilter "
        Dim bRet As Boolean = False
        Try
            If dbDaten.IsMySQL Then
                bRet = DeleteByFilterMySQL(sFilter)
            Else
                bRet = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_Log.DeleteByFilterMySQL "
        Dim bRet As Boolean = False
        Try
            Dim conn As OleDbConnection = dbDaten.getConnOleDB()
            If Not IsNothing(conn) Then
                Using conn
                    ' Delete-String aufbauen
                    Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As OleDbCommand = New OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim sFunc As String = "Function Tab_Log.DeleteByFilterAccess "
        Dim bRet As Boolean = False
        Try
            Dim conn As MySqlConnection = dbDaten.getConnMySQL()
            If Not IsNothing(conn) Then
                Using conn
                    ' Delete-String aufbauen
                    Dim sSQL As String = SQL_GetDelStr(TableName, sFilter)
                    Using cmd As MySqlCommand = New MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRet = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End Using
                End Using
            End If
        Catch ex As Exception : msgError(ex, "")
        End Try
        Return bRet
    End Function
End Class
