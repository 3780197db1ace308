' Maps rows of a form-layout table (name, description, four page margins, page size and format,
' created and changed stamps) onto properties, and reads, inserts, updates and deletes those rows
' in either a MySQL or an OleDb database. Each public operation checks dbBriefe.IsMySQL and
' forwards to a matching private Access or MySQL variant. That variant fetches its own connection,
' opens it, runs one command and lets Using dispose it. Reads go through ReadData, which copies
' the first reader row into the properties and sets the shared NoMatch flag that the read methods
' turn into their Boolean result. Errors are reported through msgError and swallowed, so callers
' learn of failure only from the returned Boolean or from NoMatch.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Declared MustInherit, so it is used through derived classes, which inherit the property set, the
''' backend switching and all the database methods.
''' </summary>
Public MustInherit Class Tab_Frm_Base
    ''' <summary>
    ''' Passed to DB_Check_Init by both constructors. Property initializers run before the
    ''' constructor body, so "BRIEFE" is already set when that call happens.
    ''' </summary>
    Public Property DBGrp As String = "BRIEFE"
    ''' <summary>
    ''' Concatenated as plain text into every SELECT, INSERT, UPDATE and DELETE built by this class,
    ''' so changing it redirects all of them to another table.
    ''' </summary>
    Public Property TableName As String = "Frm"
    ''' <summary>
    ''' Each ReadByFilter variant sets this to True first, and only ReadData sets it back to False,
    ''' after a row has been copied. A missing connection, an exception or an empty result therefore
    ''' all leave it True. Insert, Update and Delete never change it.
    ''' </summary>
    Public Property NoMatch As Boolean = False
    ''' <summary>
    ''' Used as the key in Read's filter and in Update's WHERE clause. Insert does not write this
    ''' column, so after Insert the property is not refreshed with the new row's key.
    ''' </summary>
    Public Property ID As Integer = 0
    Public Property FrmName As String = ""
    Public Property Beschreibung As String = ""
    Public Property PageLeftMargin As Double = 0
    Public Property PageRightMargin As Double = 0
    Public Property PageTopMargin As Double = 0
    Public Property PageBottomMargin As Double = 0
    ''' <summary>
    ''' A Date left unread keeps the default Date value. Both stamps go through CmdPars_AddDate on
    ''' Insert and are only filled from the database by ReadData.
    ''' </summary>
    Public Property ErstelltDat As Date
    Public Property ErstelltUser As String = ""
    Public Property ErstelltWinUser As String = ""
    Public Property GeaendertDat As Date
    Public Property GeaendertUser As String = ""
    Public Property GeaendertWinUser As String = ""
    ''' <summary>
    ''' PageHeight, PageWidth and PageFormat are stored by Insert and loaded by ReadData, but Update
    ''' does not write them.
    ''' </summary>
    Public Property PageHeight As Double = 0
    Public Property PageWidth As Double = 0
    Public Property PageFormat As String = ""

    ''' <summary>
    ''' Only prepares the database group; every property keeps its default, which suits building a
    ''' new record and then calling Insert.
    ''' </summary>
    Public Sub New()
        DB_Check_Init(DBGrp)
    End Sub
    ' ------------------------------------------------------------------------
    ' Konstruktor: Read
    ' ------------------------------------------------------------------------
    Public Sub New(_ID As Integer)
        Const rNam As String = "Sub Tab_Frm.new "
        ' ReadByFilter reports and swallows its own errors, so this Catch mainly covers a failure
        ' in DB_Check_Init. Since a constructor cannot return a result, callers must check NoMatch
        ' afterwards.
        Try
            DB_Check_Init(DBGrp)
            ID = _ID
            ' ID is an Integer, so the filter needs no quoting. For example, _ID = 5 gives the
            ' text "ID = 5".
            Dim sFilter As String = "ID = " & ID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            NoMatch = True
            msgError(ex, "")
        End Try
    End Sub

    ' ------------------------------------------------------------------------
    ' Datum aus der DB lesen
    ' ------------------------------------------------------------------------
    Public Function Read(_ID As Integer) As Boolean
        Const rNam As String = "Function Tab_Frm.Read "
        Try
            ' ID is assigned before the read. If no row matches, ID holds the requested value
            ' while all other properties keep whatever they held before, because ReadData does not
            ' clear them.
            ID = _ID
            Dim sFilter As String = "ID = " & ID
            ReadByFilter(sFilter, "")
        Catch ex As Exception
            msgError(ex, "")
        End Try
        ' Returns True only when ReadData actually copied a row.
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Datum aus der DB auf Basis eines Filters lesen
    ' ------------------------------------------------------------------------
    Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rNam As String = "Function Tab_Frm.ReadByFilter " & sFilter
        Try
            ' The backend is chosen on each call, not once per object, so the same instance
            ' follows whatever dbBriefe is currently set to.
            If dbBriefe.IsMySQL Then
                ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                ReadByFilterAccess(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Datum aus der DB auf Basis eines Filters lesen
    ' ------------------------------------------------------------------------
    Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Dim rNam As String = "Function Tab_Frm.ReadByFilterAccess " & sFilter
        Try
            ' Setting NoMatch first makes the early return below and every caught exception
            ' produce False.
            NoMatch = True
            Dim conn As OleDbConnection = dbBriefe.getConnOleDB()
            ' A missing connection returns False without any msgError report.
            If IsNothing(conn) Then Return Not NoMatch
            Using conn
                ' SQL_getSelectStr builds the SELECT from the table name, the caller's filter and
                ' the optional ordering.
                Dim cmdtxt As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using cmd As New OleDbCommand(cmdtxt, conn)
                    Try
                        conn.Open()
                        ' ReadData consumes only the first row. When the filter matches several
                        ' rows, the one loaded is the first in sOrderBy order, and the rest are
                        ' ignored.
                        Dim dr As OleDbDataReader = cmd.ExecuteReader()
                        ReadData(dr)
                        ' Closing here is repeated by the Using blocks' dispose, which also covers
                        ' the exception path.
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Datum aus der DB auf Basis eines Filters lesen
    ' ------------------------------------------------------------------------
    Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
        Const rNam As String = "Function Tab_Frm.Read "
        Try
            ' Same pattern as the Access variant: NoMatch is preset so that a missing connection
            ' or an exception yields False.
            NoMatch = True
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()
            If IsNothing(conn) Then Return Not NoMatch
            Using conn
                ' The same select builder serves both backends, so filter and ordering text must
                ' be valid for whichever database is active.
                Dim cmdtxt As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)
                Using cmd As New MySqlCommand(cmdtxt, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = cmd.ExecuteReader
                        ' Calls the MySqlDataReader overload of ReadData, which maps the same
                        ' columns as the OleDb overload.
                        ReadData(dr)
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Liest aus einem DataReader in Atribute dieser Klasse
    ' ------------------------------------------------------------------------
    Public Function ReadData(dr As OleDbDataReader) As Boolean
        Const rNam As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' Read advances to the first row and returns False for an empty result. Only this
            ' single row is ever examined.
            If dr.Read Then
                ID = Col_int(dr, "ID")
                FrmName = Col_Str(dr, "FrmName", 0)
                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                PageLeftMargin = Col_dbl(dr, "PageLeftMargin")
                PageRightMargin = Col_dbl(dr, "PageRightMargin")
                PageTopMargin = Col_dbl(dr, "PageTopMargin")
                PageBottomMargin = Col_dbl(dr, "PageBottomMargin")
                ErstelltDat = Col_date(dr, "ErstelltDat")
                ErstelltUser = Col_Str(dr, "ErstelltUser", 0)
                ErstelltWinUser = Col_Str(dr, "ErstelltWinUser", 0)
                GeaendertDat = Col_date(dr, "GeaendertDat")
                GeaendertUser = Col_Str(dr, "GeaendertUser", 0)
                GeaendertWinUser = Col_Str(dr, "GeaendertWinUser", 0)
                PageHeight = Col_dbl(dr, "PageHeight")
                PageWidth = Col_dbl(dr, "PageWidth")
                PageFormat = Col_Str(dr, "PageFormat", 0)
                ' NoMatch is cleared only after every column has been copied. If a Col_ call
                ' throws partway, the earlier properties already hold new values while NoMatch
                ' keeps its previous state.
                NoMatch = False
            Else
                ' With no row, the properties are left untouched, so they still show the
                ' previously loaded record.
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Liest aus einem DataReader in Atribute dieser Klasse
    ' ------------------------------------------------------------------------
    Public Function ReadData(dr As MySqlDataReader) As Boolean
        Const rNam As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then
                ID = Col_int(dr, "ID")
                FrmName = Col_Str(dr, "FrmName", 0)
                Beschreibung = Col_Str(dr, "Beschreibung", 0)
                PageLeftMargin = Col_dbl(dr, "PageLeftMargin")
                PageRightMargin = Col_dbl(dr, "PageRightMargin")
                PageTopMargin = Col_dbl(dr, "PageTopMargin")
                PageBottomMargin = Col_dbl(dr, "PageBottomMargin")
                ErstelltDat = Col_date(dr, "ErstelltDat")
                ErstelltUser = Col_Str(dr, "ErstelltUser", 0)
                ErstelltWinUser = Col_Str(dr, "ErstelltWinUser", 0)
                GeaendertDat = Col_date(dr, "GeaendertDat")
                GeaendertUser = Col_Str(dr, "GeaendertUser", 0)
                GeaendertWinUser = Col_Str(dr, "GeaendertWinUser", 0)
                PageHeight = Col_dbl(dr, "PageHeight")
                PageWidth = Col_dbl(dr, "PageWidth")
                PageFormat = Col_Str(dr, "PageFormat", 0)
                ' Same rule as the OleDb overload: False only after all columns were read without
                ' an exception.
                NoMatch = False
            Else
                NoMatch = True
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return Not NoMatch
    End Function

    ' ------------------------------------------------------------------------
    ' Datum ind DB speichern
    ' ------------------------------------------------------------------------
    Public Function Insert() As Boolean
        Const rNam As String = "Function Tab_Frm.Insert "
        ' Stays False unless the chosen variant reports a completed insert.
        Dim bOK As Boolean = False
        Try
            If dbBriefe.IsMySQL Then
                bOK = InsertMySQL()
            Else
                bOK = InsertAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ' ------------------------------------------------------------------------
    ' Datum ind DB speichern
    ' ------------------------------------------------------------------------
    Private Function InsertAccess() As Boolean
        Const rNam As String = "Function Tab_Frm.InsertAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDbConnection = dbBriefe.getConnOleDB()

            If IsNothing(conn) Then Return bOK

            Using conn
                ' OleDb binds ? placeholders by the order in which parameters are added, not by
                ' name. The fifteen columns listed here must match the order of the Parameters.Add
                ' calls below exactly. The ID column is left out of the insert.
                Dim cmdtxt As String = "INSERT INTO " & TableName & " (" &
                                       "[FrmName], " &
                                       "[Beschreibung], " &
                                       "[PageLeftMargin], " &
                                       "[PageRightMargin], " &
                                       "[PageTopMargin], " &
                                       "[PageBottomMargin], " &
                                       "[ErstelltDat], " &
                                       "[ErstelltUser], " &
                                       "[ErstelltWinUser], " &
                                       "[GeaendertDat], " &
                                       "[GeaendertUser], " &
                                       "[GeaendertWinUser], " &
                                       "[PageHeight], " &
                                       "[PageWidth], " &
                                       "[PageFormat]) VALUES (" &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?, " &
                                       "?)"

                Using cmd As New OleDbCommand(cmdtxt, conn)
                    With cmd
                        ' The names given to Parameters.Add are ignored by the positional ?
                        ' binding; only the sequence of the calls matters.
                        .Parameters.Add("@FrmName", OleDbType.VarChar).Value = c_left(FrmName, 50)
                        ' Beschreibung is sent as LongVarChar and, unlike the other strings, is
                        ' not passed through c_left.
                        .Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung
                        .Parameters.Add("@PageLeftMargin", OleDbType.Double).Value = PageLeftMargin
                        .Parameters.Add("@PageRightMargin", OleDbType.Double).Value = PageRightMargin
                        .Parameters.Add("@PageTopMargin", OleDbType.Double).Value = PageTopMargin
                        .Parameters.Add("@PageBottomMargin", OleDbType.Double).Value = PageBottomMargin
                        ' CmdPars_AddDate must stay in this position, between the margins and
                        ' ErstelltUser, so that the date lands on the seventh placeholder.
                        CmdPars_AddDate(cmd, "ErstelltDat", ErstelltDat)
                        .Parameters.Add("@ErstelltUser", OleDbType.VarChar).Value = c_left(ErstelltUser, 50)
                        .Parameters.Add("@ErstelltWinUser", OleDbType.VarChar).Value = c_left(ErstelltWinUser, 50)
                        ' Tenth placeholder, after ErstelltWinUser. Moving this call would shift
                        ' every later value onto the wrong column.
                        CmdPars_AddDate(cmd, "GeaendertDat", GeaendertDat)
                        .Parameters.Add("@GeaendertUser", OleDbType.VarChar).Value = c_left(GeaendertUser, 50)
                        .Parameters.Add("@GeaendertWinUser", OleDbType.VarChar).Value = c_left(GeaendertWinUser, 50)
                        .Parameters.Add("@PageHeight", OleDbType.Double).Value = PageHeight
                        .Parameters.Add("@PageWidth", OleDbType.Double).Value = PageWidth
                        .Parameters.Add("@PageFormat", OleDbType.VarChar).Value = c_left(PageFormat, 30)
                        Try
                            conn.Open()
                            ' ExecuteScalar runs the INSERT and its result is discarded. Success
                            ' means only that no exception was raised.
                            .ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            ' The connection is closed before reporting, so that msgError is not
                            ' reached while it is still open.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End With
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ' ------------------------------------------------------------------------
    ' Datum ind DB speichern
    ' ------------------------------------------------------------------------
    Private Function InsertMySQL() As Boolean
        Const rNam As String = "Function Tab_Frm.InsertMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()

            If IsNothing(conn) Then Return bOK

            Using conn
                ' The MySQL statement uses named @ placeholders, so values are matched by name
                ' rather than by the order in which they are added.
                Dim cmdtxt As String = "INSERT INTO " & TableName & " (" &
                                        "`FrmName`, " &
                                        "`Beschreibung`, " &
                                        "`PageLeftMargin`, " &
                                        "`PageRightMargin`, " &
                                        "`PageTopMargin`, " &
                                        "`PageBottomMargin`, " &
                                        "`ErstelltDat`, " &
                                        "`ErstelltUser`, " &
                                        "`ErstelltWinUser`, " &
                                        "`GeaendertDat`, " &
                                        "`GeaendertUser`, " &
                                        "`GeaendertWinUser`, " &
                                        "`PageHeight`, " &
                                        "`PageWidth`, " &
                                        "`PageFormat`" &
                                        ") VALUES (" &
                                        "@FrmName, " &
                                        "@Beschreibung, " &
                                        "@PageLeftMargin, " &
                                        "@PageRightMargin, " &
                                        "@PageTopMargin, " &
                                        "@PageBottomMargin, " &
                                        "@ErstelltDat, " &
                                        "@ErstelltUser, " &
                                        "@ErstelltWinUser, " &
                                        "@GeaendertDat, " &
                                        "@GeaendertUser, " &
                                        "@GeaendertWinUser, " &
                                        "@PageHeight, " &
                                        "@PageWidth, " &
                                        "@PageFormat)"

                Using cmd As New MySqlCommand(cmdtxt, conn)
                    With cmd
                        ' AddWithValue lets the provider infer the database type from the .NET
                        ' value: String, Double or Date here.
                        .Parameters.AddWithValue("@FrmName", c_left(FrmName, 50))
                        .Parameters.AddWithValue("@Beschreibung", Beschreibung)
                        .Parameters.AddWithValue("@PageLeftMargin", PageLeftMargin)
                        .Parameters.AddWithValue("@PageRightMargin", PageRightMargin)
                        .Parameters.AddWithValue("@PageTopMargin", PageTopMargin)
                        .Parameters.AddWithValue("@PageBottomMargin", PageBottomMargin)
                        ' CmdPars_AddDate is called with a MySqlCommand here and with an
                        ' OleDbCommand in InsertAccess, so it handles both command types. The name
                        ' it adds has to resolve the @ErstelltDat placeholder.
                        CmdPars_AddDate(cmd, "ErstelltDat", ErstelltDat)
                        .Parameters.AddWithValue("@ErstelltUser", c_left(ErstelltUser, 50))
                        .Parameters.AddWithValue("@ErstelltWinUser", c_left(ErstelltWinUser, 50))
                        CmdPars_AddDate(cmd, "GeaendertDat", GeaendertDat)
                        .Parameters.AddWithValue("@GeaendertUser", c_left(GeaendertUser, 50))
                        .Parameters.AddWithValue("@GeaendertWinUser", c_left(GeaendertWinUser, 50))
                        .Parameters.AddWithValue("@PageHeight", PageHeight)
                        .Parameters.AddWithValue("@PageWidth", PageWidth)
                        ' PageFormat goes through c_left with 30; the other short strings use 50.
                        .Parameters.AddWithValue("@PageFormat", c_left(PageFormat, 30))
                        Try
                            conn.Open()
                            ' As in the Access variant, the scalar result is ignored and bOK
                            ' records only that execution did not throw.
                            .ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End With
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function


    ' ------------------------------------------------------------------------
    ' Aktuellen Datensatz ändern
    ' ------------------------------------------------------------------------
    Public Function Update() As Boolean
        Const rNam As String = "Function Tab_Frm.Update "
        Dim bOK As Boolean = False
        Try
            ' Same per-call backend choice as ReadByFilter and Insert.
            If dbBriefe.IsMySQL Then
                bOK = UpdateMySQL()
            Else
                bOK = UpdateAccess()
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ' ------------------------------------------------------------------------
    ' Aktuellen Datensatz ändern
    ' ------------------------------------------------------------------------
    Public Function UpdateAccess() As Boolean
        ' Writes only ID and Beschreibung. The name, margins, page size, format and change stamps
        ' in the row are not altered by this method.
        Const rNam As String = "Function Tab_Frm.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDbConnection = dbBriefe.getConnOleDB()

            If IsNothing(conn) Then Return bOK

            Using conn
                ' The WHERE clause uses the current ID as literal text. For example, ID = 7 yields
                ' "... WHERE ID = 7", and SET [ID] assigns that same value back, so the key does
                ' not change.
                Dim cmdtxt As String = "UPDATE " & TableName & " SET " &
                    " [ID] = ?, " &
                    "[Beschreibung] = ? " &
                    " WHERE ID = " & ID
                Using cmd As New OleDbCommand(cmdtxt, conn)
                    With cmd
                        ' Added first because it fills the first ? placeholder. Beschreibung must
                        ' follow for the second.
                        .Parameters.Add("@ID", OleDbType.Integer).Value = ID
                        .Parameters.Add("@Beschreibung", OleDbType.LongVarChar).Value = Beschreibung

                        Try
                            conn.Open()
                            ' The number of affected rows is not checked, so an ID that matches no
                            ' row still returns True.
                            .ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End With
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK

    End Function

    ' ------------------------------------------------------------------------
    ' Aktuellen Datensatz ändern
    ' ------------------------------------------------------------------------
    Private Function UpdateMySQL() As Boolean
        Const rNam As String = "Function Tab_Frm.Update "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()

            If IsNothing(conn) Then Return bOK

            Using conn
                ' Same two columns as the Access variant. The WHERE value is concatenated, while
                ' the SET values are bound by name.
                Dim cmdtxt As String = "UPDATE " & TableName & " SET " &
                    " `ID`=@ID, " &
                    "`Beschreibung`=@Beschreibung " &
                    " WHERE ID = " & ID
                Using cmd As New MySqlCommand(cmdtxt, conn)
                    With cmd
                        ' Binds the same ID used in the WHERE text, leaving the key unchanged.
                        .Parameters.AddWithValue("@ID", ID)
                        .Parameters.AddWithValue("@Beschreibung", Beschreibung)

                        Try
                            conn.Open()
                            ' As in the Access path, True is returned whether or not any row
                            ' matched the ID.
                            .ExecuteScalar()
                            conn.Close()
                            bOK = True
                        Catch ex As Exception
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            msgError(ex, "")
                        End Try
                    End With
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function


    ' ------------------------------------------------------------------------
    ' Datensätze aus DB löschen
    ' ------------------------------------------------------------------------
    Public Function DeleteByFilter(sFilter As String) As Boolean
        ' The filter text is handed unchanged to SQL_GetDelStr. Which rows go, and how many,
        ' depends entirely on that filter.
        Const rNam As String = "Function Tab_Frm.DeleteByFilter "
        Dim bOK As Boolean = False
        Try
            ' Same backend switch as the other public operations. This method adds only its own
            ' error catch.
            If dbBriefe.IsMySQL Then
                bOK = DeleteByFilterMySQL(sFilter)
            Else
                bOK = DeleteByFilterAccess(sFilter)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ' ------------------------------------------------------------------------
    ' Datensätze aus DB löschen
    ' ------------------------------------------------------------------------
    Private Function DeleteByFilterAccess(sFilter As String) As Boolean
        Const rNam As String = "Function Tab_Frm.DeleteByFilterMySQL "
        Dim bOK As Boolean = False
        Try
            Dim conn As OleDbConnection = dbBriefe.getConnOleDB()

            If IsNothing(conn) Then Return bOK

            Using conn
                ' SQL_GetDelStr builds the DELETE from table and filter, the counterpart of
                ' SQL_getSelectStr used by the reads.
                Dim cmdtxt As String = SQL_GetDelStr(TableName, sFilter)
                Using cmd As New OleDbCommand(cmdtxt, conn)
                    Try
                        conn.Open()
                        ' bOK becomes True when the statement runs without an exception, even if
                        ' it deleted no rows.
                        cmd.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        ' Closes the connection before reporting, as in the insert and update
                        ' paths.
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

    ' ------------------------------------------------------------------------
    ' Datensätze aus DB löschen
    ' ------------------------------------------------------------------------
    Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
        Const rNam As String = "Function Tab_Frm.DeleteByFilterAccess "
        Dim bOK As Boolean = False
        Try
            Dim conn As MySqlConnection = dbBriefe.getConnMySQL()

            ' A missing MySQL connection returns False without a report, like every other variant
            ' here.
            If IsNothing(conn) Then Return bOK

            Using conn
                ' The same delete builder serves both backends, so the filter must be valid for
                ' the active database.
                Dim cmdtxt As String = SQL_GetDelStr(TableName, sFilter)
                Using cmd As New MySqlCommand(cmdtxt, conn)
                    Try
                        conn.Open()
                        ' As in the Access variant, the result is ignored, and success means only
                        ' that execution did not throw.
                        cmd.ExecuteScalar()
                        conn.Close()
                        bOK = True
                    Catch ex As Exception
                        If conn.State <> ConnectionState.Closed Then conn.Close()
                        msgError(ex, "")
                    End Try
                End Using
            End Using
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bOK
    End Function

End Class
