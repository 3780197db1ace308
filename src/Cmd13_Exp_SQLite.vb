' Copies either the address data (Kdn, KdnObj, Anlagen, AnlagenMesswerte, AnlagenTypen) or the
' material data (Artikel, ArtikelTree, ArtikelTreeArtikel and optional thumbnails) from an OleDb
' or MySQL source into a new SQLite file in the temp folder, then zips and uploads it. A shared
' entry point adjusts the filter, creates an instance for the target file and calls ExpAdr or
' ExpMat. These recreate the file, create every target table, choose the _Access or _MySQL reader
' chain by the source's IsMySQL flag, close the SQLite connection and call ZipAndUpload. Instance
' fields hold the filter, the thumbnail paths and the InfoMsg counters, which keep adding up
' across the nested calls of one export.
Option Compare Text

Imports IxneLia.modGlobals
Imports IxneLia.modAf
Imports IxneLia.modSQLite

Imports System.Data.SQLite
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient


Public Class Cmd13_Exp_SQLite
    ''' <summary>
    ''' Column list handed to SQL_getSelectStr for the plain article exports, so only these columns
    ''' are read rather than the whole Artikel row. Every column the Mob_Artikel mapping reads in
    ''' those methods must be listed here. A newly mapped column that is not added would be missing
    ''' from the reader, so the Col_ helper would be asked for a column the query never returned.
    ''' </summary>
    Private Const ARTIKEL_EXP_FELDER As String = "IdentNr, LfKennz, ArtikelNr, Matchcode, PosArt, " & _
                                            "Kurztext1, Kurztext2, Langtext, " & _
                                            "VPE, ME, EAN, EK, Aufschlag, VK2, FormelID, KzKasse"
    ''' <summary>
    ''' Full path of the SQLite file this instance writes. It is deleted and created again at the
    ''' start of each export and later turned into the zip name by ZipAndUpload.
    ''' </summary>
    Private mFileDBName As String = ""
    ''' <summary>
    ''' WHERE condition for the top-level Kdn or Artikel query. The shared entry points assign it
    ''' after construction, so calling ExpAdr or ExpMat on a fresh instance exports without a
    ''' filter.
    ''' </summary>
    Private mFilter As String = ""
    ''' <summary>
    ''' Set only by ExpMat. While True, each article reached through the tree also has its thumbnail
    ''' copied, and ZipAndUpload builds and uploads a second zip.
    ''' </summary>
    Private mTreeThumbnails As Boolean = False
    ''' <summary>
    ''' Path of the separate thumbnail zip. It is deleted before each material export so files from
    ''' an earlier run are not carried over.
    ''' </summary>
    Private mZipFileThumbnails As String = ""
    ''' <summary>
    ''' Folder that collects the copied thumbnails. It ends in a backslash, so a file name can be
    ''' appended to it directly.
    ''' </summary>
    Private mPathThumbnails As String = ""
    ''' <summary>
    ''' Running counters for the five InfoMsg levels, indexes 0 to 4. They belong to the instance
    ''' and are never reset, so one level can keep counting across all customers or all pages of a
    ''' single export.
    ''' </summary>
    Private mInfoCount(4) As Integer
    ''' <summary>
    ''' Latest text for each of the five InfoMsg levels. An empty slot means that level is left out
    ''' of the combined status text.
    ''' </summary>
    Private mInfo(4) As String

#Region "Public methods"
    ''' <summary>
    ''' Only stores the target path. The file is not touched until ExpAdr or ExpMat runs.
    ''' </summary>
    Public Sub New(ByVal sSQLiteDBName As String)
        mFileDBName = sSQLiteDBName
    End Sub

    ''' <summary>
    ''' Entry point for the address export. Exceptions are not thrown to the caller; their message
    ''' comes back in the result's ErrorMsg.
    ''' </summary>
    Public Shared Function Exp_SQLite_Adressen(sFilter As String) As ixneLiaResult
        Dim iRes As New ixneLiaResult
        Try
            DB_Check_Init("ADRESSEN")
            ' MySQL quotes identifiers with backticks instead of square brackets, so a filter
            ' written for the OleDb source is rewritten. For example "[S-PLZ] = '12345'" becomes
            ' "`S-PLZ` = '12345'". Every bracket is replaced, including any inside string
            ' literals.
            If dbAdressen.IsMySQL Then
                sFilter = Replace(sFilter, "[", "`")
                sFilter = Replace(sFilter, "]", "`")
            End If
            ' The file name is fixed, so each address export overwrites the previous adressen.db
            ' in the temp folder.
            Dim mySQLite As Cmd13_Exp_SQLite = New Cmd13_Exp_SQLite(cEinst.PathTemp & "adressen.db")
            mySQLite.mFilter = sFilter
            ' The result from ExpAdr replaces the empty one created above, so any ErrorMsg that
            ' ExpAdr sets is what the caller sees.
            iRes = mySQLite.ExpAdr()
            ' Level 4 is the last line of the combined status text. With an add of 0 its text is
            ' shown without a count.
            mySQLite.InfoMsg("Export abgeschlossen ", 4, 0)

        Catch ex As Exception
            ' Only exceptions that escape DB_Check_Init, the filter rewrite or the constructor end
            ' up here, because ExpAdr catches its own errors.
            iRes.ErrorMsg = ex.Message
        End Try
        Return iRes
    End Function

    ''' <summary>
    ''' Entry point for the material export. It works like the address entry point, and
    ''' bTreeThumbnails is passed through so that ExpMat also collects and uploads thumbnails.
    ''' </summary>
    Public Shared Function Exp_SQLite_Material(sFilter As String, bTreeThumbnails As Boolean) As ixneLiaResult
        Dim iRes As New ixneLiaResult
        Try
            DB_Check_Init("MATERIAL")
            If dbMaterial.IsMySQL Then
                sFilter = Replace(sFilter, "[", "`")
                sFilter = Replace(sFilter, "]", "`")
            End If
            Dim mySQLite As Cmd13_Exp_SQLite = New Cmd13_Exp_SQLite(cEinst.PathTemp & "material.db")
            ' Level 0 starts the status text. Before this call all five levels are still empty, so
            ' this line is all that shows.
            mySQLite.InfoMsg("Export Beginn ", 0, 0)
            mySQLite.mFilter = sFilter
            iRes = mySQLite.ExpMat(bTreeThumbnails)
            mySQLite.InfoMsg("Export abgeschlossen ", 4, 0)

        Catch ex As Exception
            iRes.ErrorMsg = ex.Message
        End Try
        Return iRes
    End Function

    ''' <summary>
    ''' Keeps a five-level status text. The level iEbene gets the new text and its counter grows by
    ''' iAddCount; then all levels are rebuilt and joined into Debug_InfoText. Example: three calls
    ''' with ("Objekte exportiert ...", 2, 1) leave level 2 showing "3 Objekte exportiert ...". An
    ''' iEbene outside 0 to 4 raises an index error that the empty Catch swallows, so that message
    ''' is simply dropped.
    ''' </summary>
    Public Sub InfoMsg(sText As String, iEbene As Integer, iAddCount As Integer)
        Try
            Dim sInfo(4) As String

            ' The counter grows before the text is stored. A caller can therefore pass 0 just to
            ' change the text without touching the count.
            mInfoCount(iEbene) += iAddCount
            mInfo(iEbene) = sText

            ' The display is rebuilt from the fields into a local copy, so the stored texts never
            ' get the count prefix, and the prefix does not build up on later calls.
            For i As Integer = 0 To 4
                sInfo(i) = mInfo(i)
                ' Len used as a condition is True for any non-empty text. Empty levels stay empty
                ' and get no count prefix.
                If Len(sInfo(i)) Then
                    ' A count of zero is treated as False, so a level that never counted shows
                    ' only its text.
                    If mInfoCount(i) Then sInfo(i) = mInfoCount(i) & " " & sInfo(i)
                End If
            Next
            ' The levels are chained in order 0 to 4 through str_sNLs, which decides how each part
            ' is added to the text built so far.
            Dim asub5 As String
            asub5 = sInfo(0)
            asub5 = str_sNLs(asub5, sInfo(1), 0)
            asub5 = str_sNLs(asub5, sInfo(2), 0)
            asub5 = str_sNLs(asub5, sInfo(3), 0)
            asub5 = str_sNLs(asub5, sInfo(4), 0)
            ' The joined text goes to the shared Debug_InfoText, which is where this class's
            ' status output ends up.
            Debug_InfoText = asub5

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds adressen-style SQLite output. It deletes the old file, creates and opens a new one,
    ''' creates all five tables, runs the customer chain and then the AnlagenTypen export for the
    ''' active source, closes the connection and zips and uploads the result. Errors are reported
    ''' through the returned ErrorMsg, and the connection is closed on both paths.
    ''' </summary>
    Public Function ExpAdr() As ixneLiaResult
        Dim iRes As New ixneLiaResult
        Dim connLite As SQLiteConnection = Nothing
        Try
            ' Five steps for the main progress bar. This method reports steps 1, 2 and 4 of them.
            Dim iProBar1Count As Integer = 5
            ' Becomes True only when the file was created and opened. It decides both whether any
            ' data is written and whether anything is uploaded.
            Dim bConnLiteIsOpen As Boolean = False

            ' The file is removed first so the new export never adds to rows from an earlier run.
            ' If the delete fails because the file is locked, the File_isExist check below stops
            ' the export.
            File_Delete(mFileDBName)
            If File_isExist(mFileDBName) Then
                iRes.ErrorMsg = "Datei " & mFileDBName & " ist bereits vorhanden und kann nicht gelöscht werden!"
                msgError(iRes.ErrorMsg)
            Else
                ' The database is created only after the old file is confirmed gone. The second
                ' existence check guards against CreateDataBase failing without throwing.
                CreateDataBase(mFileDBName)
                If File_isExist(mFileDBName) Then
                    If Conn_Open(connLite, mFileDBName) Then
                        bConnLiteIsOpen = True
                    End If
                End If
            End If
            If bConnLiteIsOpen Then
                ' The total number of Kdn rows that match the filter is counted once up front. The
                ' customer loops use it as the maximum of the main progress bar.
                Dim iCount As Integer = Tab_Kdn.GetCount(mFilter)
                ' All tables are created before any row is read. The nested exports insert into
                ' KdnObj, Anlagen and AnlagenMesswerte in the middle of the customer loop, so
                ' those tables must already exist.
                Mob_Kdn.createTable(connLite)
                Mob_KdnObj.createTable(connLite)
                Mob_Anlagen.createTable(connLite)
                Mob_AnlagenMesswerte.createTable(connLite)
                Mob_AnlagenTypen.createTable(connLite)
                ' The flag chooses between two parallel reader chains. Each one calls only its own
                ' kind of nested methods, so the OleDb and MySQL paths never mix within one
                ' export.
                If dbAdressen.IsMySQL Then
                    modGlobals.ProBar1_set("Kunden export ... ", 1, iProBar1Count)
                    ExpAdr_Kdn_MySQL(connLite, mFilter, iCount)

                    modGlobals.ProBar1_set("AnlagenTypen ... ", 2, iProBar1Count)
                    ExpAdr_AnlagenTypen_MySQL(connLite)

                Else
                    modGlobals.ProBar1_set("Kunden export ... ", 1, iProBar1Count)
                    ExpAdr_Kdn_Access(connLite, mFilter, iCount)

                    modGlobals.ProBar1_set("AnlagenTypen export ... ", 2, iProBar1Count)
                    ExpAdr_AnlagenTypen_Access(connLite)

                End If
            End If
            ' The SQLite connection is closed before zipping, so the database file is no longer
            ' held open when zipCreate reads it.
            Conn_Close(connLite)
            ' Nothing is uploaded when the file could not be created or opened. In that case only
            ' the error message is returned.
            If bConnLiteIsOpen Then
                modGlobals.ProBar1_set("Zippen und Upload ... ", 4, iProBar1Count)
                ZipAndUpload(mFileDBName)
            End If
            ' Resets the main progress bar with a closing text. This runs whether or not anything
            ' was exported.
            modGlobals.ProBar1_set("Kunden export ... abgeschlossen", 0, 0)
        Catch ex As Exception
            ' Also closes the SQLite connection on failure, because the normal close call above is
            ' skipped when an exception jumps here.
            iRes.ErrorMsg = ex.Message
            Conn_Close(connLite)
        End Try
        Return iRes
    End Function

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Reads every Kdn row that matches the filter from the OleDb source. Each row is written to
    ''' SQLite, and then the KdnObj export for that customer runs, which itself goes down to Anlagen
    ''' and AnlagenMesswerte. It returns True once at least one customer was inserted. An error
    ''' inside the loop is reported and ends the loop, and rows already inserted stay in the SQLite
    ''' file.
    ''' </summary>
    Private Function ExpAdr_Kdn_Access(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim mobKdn As Mob_Kdn
        Dim bRet As Boolean = False
        Try
            ' No sort column and no limit, so the source decides the row order and all matching
            ' customers arrive in one reader.
            Dim sSQL As String = SQL_getSelectStr("Kdn", sFilter, "", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        ' While this reader is open, the nested exports below get a connection
                        ' from dbAdressen.getConnOleDB and open it themselves, once per customer.
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            mobKdn = New Mob_Kdn
                            mobKdn.KdnNr = Col_int(dr, "Nr")
                            mobKdn.KdnSuchbegriff = Col_Str(dr, "Matchcode", 0)
                            mobKdn.KdnAnrede = Col_Str(dr, "Anrede", 0)
                            mobKdn.KdnName1 = Col_Str(dr, "Name1", 0)
                            mobKdn.KdnName2 = Col_Str(dr, "Name2", 0)
                            mobKdn.KdnName3 = Col_Str(dr, "Name3", 0)
                            mobKdn.KdnStrasse = Col_Str(dr, "Straße", 0)
                            mobKdn.KdnPLZ = Col_Str(dr, "S-PLZ", 0)
                            mobKdn.KdnOrt = Col_Str(dr, "S-Ort", 0)
                            mobKdn.KdnTel1 = Col_Str(dr, "Tel1", 0)
                            mobKdn.KdnTel2 = Col_Str(dr, "Tel2", 0)
                            mobKdn.KdnTel3 = Col_Str(dr, "Tel3", 0)
                            ' The mail address is taken from the Tel4 column. The same mapping is
                            ' used in the MySQL path and for KdnObj with ObjTel4.
                            mobKdn.KdnMail = Col_Str(dr, "Tel4", 0)
                            mobKdn.KdnAnsprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                            mobKdn.KdnBemerkungen = Col_Str(dr, "Bemerkungen", 0)
                            mobKdn.KdnHinweis = Col_Str(dr, "Hinweis", 0)
                            ' The customer row is inserted before its objects. The nested rows
                            ' only carry the customer number, so the order keeps the parent row
                            ' ahead of its children in the file.
                            mobKdn.insert(connLite)
                            iCounter += 1
                            modGlobals.Msg3_Set("{count} Kunden exportiert ...", 1)
                            ' The progress bar shows the customer number and position, for example
                            ' customer 12 of iCount 40.
                            modGlobals.ProBar1_set("Kunde " & mobKdn.KdnNr & " wird exportiert ...", iCounter, iCount)
                            ' Child objects are found by matching their KundenNr to this
                            ' customer's number, built into a plain filter string such as
                            ' "KundenNr = 1042".
                            ExpAdr_KdnObj_Access(connLite, "KundenNr = " & mobKdn.KdnNr)
                            bRet = True
                        End While
                        ' Reached only when the loop finishes without an error. On an error the
                        ' Catch below reports it instead.
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version that reads all matching customers in one query ordered by Nr, without paging.
    ''' It does the same work per row as the paged version below.
    ''' </summary>
    Private Function ExpAdr_Kdn_MySQL_altOhneLimit(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim bRet As Boolean = False
        Dim iCounter As Integer = 0
        Try
            Dim sSQL As String = SQL_getSelectStr("Kdn", sFilter, "Nr", "", 0, 0)
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        While dr.Read
                            ' The row mapping and insert are shared with the paged version through
                            ' ExpAdr_Kdn_MySQL_U.
                            ExpAdr_Kdn_MySQL_U(dr, connLite)
                            iCounter += 1
                            modGlobals.Msg3_Set("{count} Kunden exportiert ...", iCounter)
                            modGlobals.ProBar1_set("Kunde " & Col_int(dr, "Nr") & " wird exportiert ...", iCounter, iCount)
                            ' Nr is read from the reader again instead of from the inserted
                            ' object. The current row is unchanged, so it is the same value.
                            ExpAdr_KdnObj_MySQL(connLite, "KundenNr = " & Col_int(dr, "Nr"))
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Pages through the MySQL customers 100 at a time by offset, until a page comes back empty.
    ''' Example: 250 customers lead to calls at offset 0 (100 rows), 100 (100), 200 (50) and 300 (0
    ''' rows, which ends the loop), so there are four queries.
    ''' </summary>
    Private Function ExpAdr_Kdn_MySQL(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            ' Page size for LIMIT. With offset paging each later page makes the server skip all
            ' earlier rows again.
            Dim iLimit As Integer = 100
            Dim iOffSet As Integer = 0
            Dim mySQLiteconn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(mySQLiteconn) Then
                ' The same MySqlConnection is passed to every page. Each page opens and closes it
                ' itself, so it is closed between pages.
                While ExpAdr_Kdn_MySQL_Limit(mySQLiteconn, connLite, sFilter, iCount, iLimit, iOffSet)
                    iOffSet = iOffSet + iLimit
                End While
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports one page of customers by LIMIT and OFFSET, ordered by Nr so that consecutive offsets
    ''' cover the rows without gaps or overlaps. It returns False only when the page produced no
    ''' rows, which ends the paging loop. An exception after some rows still returns True, so paging
    ''' continues with the next offset. An exception before the first row, for example from
    ''' conn.Open, stops the whole export.
    ''' </summary>
    Private Function ExpAdr_Kdn_MySQL_Limit(conn As MySqlConnection, connLite As SQLiteConnection, sFilter As String, iCount As Integer, iLimit As Integer, iOffSet As Integer) As Boolean
        ' Starts as True, so the result depends only on the row count check below.
        Dim bRet As Boolean = True
        Dim iCounterAll As Integer = 0
        Try
            Dim iCounterNew As Integer = 0
            ' "Nr" as the sort column makes the offset pages deterministic. Without a fixed order,
            ' rows could repeat or be skipped between pages.
            Dim sSQL As String = SQL_getSelectStr("Kdn", sFilter, "Nr", "", iLimit, iOffSet)
            Using mySQLcomm As New MySqlCommand(sSQL, conn)
                Try
                    conn.Open()
                    Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                    While dr.Read
                        ' The reader is not advanced by this call, so the Nr reads below still
                        ' refer to the same customer.
                        ExpAdr_Kdn_MySQL_U(dr, connLite)
                        iCounterNew += 1
                        ' The position is counted across all pages. For example, the third row of
                        ' the page at offset 200 is shown as 203 of iCount.
                        modGlobals.ProBar1_set("Kunde " & Col_int(dr, "Nr") & " wird exportiert ...", iCounterNew + iOffSet, iCount)
                        ExpAdr_KdnObj_MySQL(connLite, "KundenNr = " & Col_int(dr, "Nr"))
                        bRet = True
                    End While
                    ' Sets the status counter to the total reached so far once per page, rather
                    ' than adding per row.
                    modGlobals.Msg3_SetCount("{count} Kunden exportiert ...", iCounterNew + iOffSet)
                    conn.Close()
                Catch ex As Exception
                    msgError(ex, "")
                    ' The connection is closed on error too, because the next page calls conn.Open
                    ' on the same instance.
                    conn.Close()
                End Try
            End Using
            ' An empty page, including one that failed before reading any row, is the stop signal
            ' for the caller's loop.
            If iCounterNew = 0 Then
                bRet = False
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Maps the current reader row to a Mob_Kdn and inserts it into SQLite. Errors are reported and
    ''' not passed on, so one bad customer does not stop the page. Both callers ignore the return
    ''' value.
    ''' </summary>
    Private Function ExpAdr_Kdn_MySQL_U(dr As MySqlDataReader, connLite As SQLiteConnection) As Boolean
        Dim bRet As Boolean = False
        Dim KdnNr As Integer = 0
        Try
            Dim mobKdn As Mob_Kdn = New Mob_Kdn
            Try
                KdnNr = Col_int(dr, "Nr")

                mobKdn.KdnNr = Col_int(dr, "Nr")
                mobKdn.KdnSuchbegriff = Col_Str(dr, "Matchcode", 0)
                mobKdn.KdnAnrede = Col_Str(dr, "Anrede", 0)
                mobKdn.KdnName1 = Col_Str(dr, "Name1", 0)
                mobKdn.KdnName2 = Col_Str(dr, "Name2", 0)
                mobKdn.KdnName3 = Col_Str(dr, "Name3", 0)
                mobKdn.KdnStrasse = Col_Str(dr, "Straße", 0)
                mobKdn.KdnPLZ = Col_Str(dr, "S-PLZ", 0)
                mobKdn.KdnOrt = Col_Str(dr, "S-Ort", 0)
                mobKdn.KdnTel1 = Col_Str(dr, "Tel1", 0)
                mobKdn.KdnTel2 = Col_Str(dr, "Tel2", 0)
                mobKdn.KdnTel3 = Col_Str(dr, "Tel3", 0)
                mobKdn.KdnMail = Col_Str(dr, "Tel4", 0)
                mobKdn.KdnAnsprechpartner = Col_Str(dr, "Ansprechpartner", 0)
                mobKdn.KdnBemerkungen = Col_Str(dr, "Bemerkungen", 0)
                mobKdn.KdnHinweis = Col_Str(dr, "Hinweis", 0)
                ' Insert errors from Mob_Kdn are caught by the inner Catch. The outer one only
                ' covers creating the object.
                mobKdn.insert(connLite)
            Catch ex As Exception
                msgError(ex, "")
            End Try
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports the objects (KdnObj) of one customer from the OleDb source, ordered by Objekt. For
    ''' each object it then exports the Anlagen that belong to it. The second progress bar counts
    ''' the objects of this customer, while InfoMsg level 2 keeps a running total across all
    ''' customers.
    ''' </summary>
    Private Function ExpAdr_KdnObj_Access(connLite As SQLiteConnection, sFilter As String) As Boolean
        Dim mobKdnObj As Mob_KdnObj
        Dim bRet As Boolean = False
        Try
            ' sFilter is the "KundenNr = n" string built by the customer export. It is used for
            ' both the query and the count, so iAll matches the number of rows read.
            Dim sSQL As String = SQL_getSelectStr("KdnObj", sFilter, "Objekt", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        ' The count is a separate query on the source. It only sizes the progress
                        ' bar and does not limit the loop.
                        Dim iAll As Integer = Tab_KdnObj.GetCount(sFilter)
                        While dr.Read()
                            iCounter += 1
                            ' Adds 1 to the level-2 counter for each object, so the status line
                            ' shows the total number of objects exported in this run.
                            InfoMsg("Objekte exportiert ...", 2, 1)
                            modGlobals.ProBar2_set("Objekte werden exportiert ...", iCounter, iAll, False)

                            ' The SQLite row gets the customer number from the KundenNr column,
                            ' which links it back to the Kdn row inserted before it.
                            mobKdnObj = New Mob_KdnObj
                            mobKdnObj.ObjKdnNr = Col_int(dr, "KundenNr")
                            mobKdnObj.Objekt = Col_Str(dr, "Objekt", 0)
                            mobKdnObj.ObjSuchbegriff = Col_Str(dr, "ObjMatchcode", 0)
                            mobKdnObj.ObjAnrede = Col_Str(dr, "ObjAnrede", 0)
                            mobKdnObj.ObjName1 = Col_Str(dr, "ObjName1", 0)
                            mobKdnObj.ObjName2 = Col_Str(dr, "ObjName2", 0)
                            mobKdnObj.ObjName3 = Col_Str(dr, "ObjName3", 0)
                            mobKdnObj.ObjStrasse = Col_Str(dr, "ObjStraße", 0)
                            mobKdnObj.ObjPLZ = Col_Str(dr, "ObjS-PLZ", 0)
                            mobKdnObj.ObjOrt = Col_Str(dr, "ObjS-Ort", 0)
                            mobKdnObj.ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner", 0)
                            mobKdnObj.ObjTel1 = Col_Str(dr, "ObjTel1", 0)
                            mobKdnObj.ObjTel2 = Col_Str(dr, "ObjTel2", 0)
                            mobKdnObj.ObjTel3 = Col_Str(dr, "ObjTel3", 0)
                            mobKdnObj.ObjMail = Col_Str(dr, "ObjTel4", 0)
                            mobKdnObj.ObjBemerkungen = Col_Str(dr, "ObjBemerkungen", 0)
                            mobKdnObj.ObjHinweis = Col_Str(dr, "ObjHinweis", 0)
                            mobKdnObj.ObjBreitengrad = Col_Str(dr, "ObjBreitengrad", 0)
                            mobKdnObj.ObjLaengengrad = Col_Str(dr, "ObjLaengengrad", 0)
                            mobKdnObj.insert(connLite)
                            ' ObjID is read from the source only to select the Anlagen. It is not
                            ' stored in the Mob_KdnObj row.
                            Dim iObjID As Integer = Col_int(dr, "ObjID")
                            ' The Anlagen are selected by ObjID but saved with customer number and
                            ' Objekt, so in SQLite they are linked by those two values.
                            ExpAdr_Anlagen_Access(connLite, "ObjID = " & iObjID, mobKdnObj.ObjKdnNr, mobKdnObj.Objekt)
                            bRet = True
                        End While
                        ' Clears the second progress bar after each customer's objects, so it
                        ' starts again for the next customer.
                        modGlobals.ProBar2_set(" ", 0, 0, False)
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the object export. It builds the same Mob_KdnObj with the same mapping,
    ''' including ObjTel4 as mail, and it also passes on to the Anlagen export by ObjID.
    ''' </summary>
    Private Function ExpAdr_KdnObj_MySQL(connLite As SQLiteConnection, sFilter As String) As Boolean
        Dim mobKdnObj As Mob_KdnObj
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("KdnObj", sFilter, "Objekt", "", 0, 0)
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        Dim iAll As Integer = Tab_KdnObj.GetCount(sFilter)
                        While dr.Read()
                            iCounter += 1
                            InfoMsg("Objekte exportiert ...", 2, 1)
                            modGlobals.ProBar2_set("Objekte werden exportiert ...", iCounter, iAll, False)

                            ' Same columns and target fields as in the OleDb path, written here as
                            ' an object initializer.
                            mobKdnObj = New Mob_KdnObj With {
                                .ObjKdnNr = Col_int(dr, "KundenNr"),
                                .Objekt = Col_Str(dr, "Objekt", 0),
                                .ObjSuchbegriff = Col_Str(dr, "ObjMatchcode", 0),
                                .ObjAnrede = Col_Str(dr, "ObjAnrede", 0),
                                .ObjName1 = Col_Str(dr, "ObjName1", 0),
                                .ObjName2 = Col_Str(dr, "ObjName2", 0),
                                .ObjName3 = Col_Str(dr, "ObjName3", 0),
                                .ObjStrasse = Col_Str(dr, "ObjStraße", 0),
                                .ObjPLZ = Col_Str(dr, "ObjS-PLZ", 0),
                                .ObjOrt = Col_Str(dr, "ObjS-Ort", 0),
                                .ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner", 0),
                                .ObjTel1 = Col_Str(dr, "ObjTel1", 0),
                                .ObjTel2 = Col_Str(dr, "ObjTel2", 0),
                                .ObjTel3 = Col_Str(dr, "ObjTel3", 0),
                                .ObjMail = Col_Str(dr, "ObjTel4", 0),
                                .ObjBemerkungen = Col_Str(dr, "ObjBemerkungen", 0),
                                .ObjHinweis = Col_Str(dr, "ObjHinweis", 0),
                                .ObjBreitengrad = Col_Str(dr, "ObjBreitengrad", 0),
                                .ObjLaengengrad = Col_Str(dr, "ObjLaengengrad", 0)
                            }
                            mobKdnObj.insert(connLite)
                            Dim iObjID As Integer = Col_int(dr, "ObjID")
                            ExpAdr_Anlagen_MySQL(connLite, "ObjID = " & iObjID, mobKdnObj.ObjKdnNr, mobKdnObj.Objekt)
                            bRet = True
                        End While
                        modGlobals.ProBar2_set(" ", 0, 0, False)
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports the Anlagen of one object from the OleDb source. The source type ID becomes the
    ''' type's description text, customer number and Objekt come from the caller, and 60 numbered
    ''' fields are copied. Each inserted Anlage then gets its measurements exported, linked by its
    ''' GUID.
    ''' </summary>
    Private Function ExpAdr_Anlagen_Access(connLite As SQLiteConnection, sFilter As String, iKdnNr As Integer, sObjekt As String) As Boolean
        Dim mobAnlagen As Mob_Anlagen
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("Anlagen", sFilter, "", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            ' The type ID is looked up here because the SQLite row stores the type
                            ' description, AnlTypeBez, rather than the ID. AnlagenTypen are
                            ' exported with the same description, so that text is the link between
                            ' the two tables.
                            Dim iTypID As Integer = Col_int(dr, "AnlTypeID")
                            ' AnlKdnNr and AnlObjekt come from the parameters, not from the
                            ' Anlagen row. Customer number and Objekt are therefore the same for
                            ' every Anlage of the object.
                            mobAnlagen = New Mob_Anlagen With {
                                .AnlTypeBez = Tab_AnlagenTypen.Read_AnlTypeBez(iTypID),
                                .AnlGUID = Col_Str(dr, "GUID", 0),
                                .AnlKdnNr = iKdnNr,
                                .AnlObjekt = sObjekt,
                                .AnlHinweis = Col_Str(dr, "Hinweis", 0),
                                .AnlSpezielles = Col_Str(dr, "Spezielles", 0),
                                .AnlLetzteWartung = Col_date(dr, "LetzteWartung")
                            }
                            ' Columns Anl01 to Anl60 go into Anl(1) to Anl(60). Format(i, "00")
                            ' gives the two-digit suffix, for example 7 becomes "Anl07". Each of
                            ' the 60 columns must exist in the source row.
                            For i As Integer = 1 To 60
                                mobAnlagen.Anl(i) = Col_Str(dr, "Anl" & Format(i, "00"), 0)
                            Next
                            ' The Anlage is inserted before its measurements, and they refer to it
                            ' by its GUID.
                            mobAnlagen.insert(connLite)
                            Dim iAnlID As Integer = Col_int(dr, "AnlID")
                            ' Measurements are selected by the numeric AnlID in the source but
                            ' stored with the Anlage's GUID. In SQLite they link to the Anlage
                            ' through that GUID.
                            ExpAdr_AnlagenMesswerte_Access(connLite, "AnlID = " & iAnlID, mobAnlagen.AnlGUID)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the Anlagen export, with the same type lookup, the same 60-field copy and
    ''' the same handing off of AnlID and GUID to the measurement export.
    ''' </summary>
    Private Function ExpAdr_Anlagen_MySQL(connLite As SQLiteConnection, sFilter As String, iKdnNr As Integer, sObjekt As String) As Boolean
        Dim mobAnlagen As Mob_Anlagen
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("Anlagen", sFilter, "", "", 0, 0)
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            Dim iTypID As Integer = Col_int(dr, "AnlTypeID")
                            mobAnlagen = New Mob_Anlagen With {
                                .AnlTypeBez = Tab_AnlagenTypen.Read_AnlTypeBez(iTypID),
                                .AnlGUID = Col_Str(dr, "GUID", 0),
                                .AnlKdnNr = iKdnNr,
                                .AnlObjekt = sObjekt,
                                .AnlHinweis = Col_Str(dr, "Hinweis", 0),
                                .AnlSpezielles = Col_Str(dr, "Spezielles", 0),
                                .AnlLetzteWartung = Col_date(dr, "LetzteWartung")
                            }
                            ' Same mapping of Anl01 to Anl60 into the 1-based Anl array as in the
                            ' OleDb path.
                            For i As Integer = 1 To 60
                                mobAnlagen.Anl(i) = Col_Str(dr, "Anl" & Format(i, "00"), 0)
                            Next
                            mobAnlagen.insert(connLite)
                            Dim iAnlID As Integer = Col_int(dr, "AnlID")
                            ExpAdr_AnlagenMesswerte_MySQL(connLite, "AnlID = " & iAnlID, mobAnlagen.AnlGUID)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports the measurement rows of one Anlage from the OleDb source. Each row gets its own
    ''' GUID, the GUID of the Anlage it belongs to, its date and text fields and 60 numbered values.
    ''' </summary>
    Private Function ExpAdr_AnlagenMesswerte_Access(connLite As SQLiteConnection, sFilter As String, sAnlGUID As String) As Boolean
        Dim mobAnlgMesswerte As Mob_AnlagenMesswerte
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("AnlagenMesswerte", sFilter, "", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            ' MesswAnlGUID comes from the caller. It links the measurement to the
                            ' Mob_Anlagen row just inserted, not to the source's AnlID.
                            mobAnlgMesswerte = New Mob_AnlagenMesswerte With {
                                .MesswGUID = Col_Str(dr, "GUID", 0),
                                .MesswAnlGUID = sAnlGUID,
                                .MesswDatum = Col_date(dr, "Datum"),
                                .MesswBemerkung = Col_Str(dr, "Bemerkung", 0),
                                .MesswKurzBemerkung = Col_Str(dr, "KurzBemerkung", 0),
                                .MesswMitarbeiterNr = Col_Str(dr, "MitarbeiterNr", 0)
                            }
                            ' Columns Messw01 to Messw60 go into Messw(1) to Messw(60). The
                            ' two-digit suffix comes from Format(i, "00"), for example 12 becomes
                            ' "Messw12".
                            For i As Integer = 1 To 60
                                mobAnlgMesswerte.Messw(i) = Col_Str(dr, "Messw" & Format(i, "00"), 0)
                            Next
                            mobAnlgMesswerte.insert(connLite)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the measurement export, with the same mapping and the same link by Anlage
    ''' GUID.
    ''' </summary>
    Private Function ExpAdr_AnlagenMesswerte_MySQL(connLite As SQLiteConnection, sFilter As String, sAnlGUID As String) As Boolean
        Dim mobAnlgMesswerte As Mob_AnlagenMesswerte
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("AnlagenMesswerte", sFilter, "", "", 0, 0)
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            mobAnlgMesswerte = New Mob_AnlagenMesswerte With {
                                .MesswGUID = Col_Str(dr, "GUID", 0),
                                .MesswAnlGUID = sAnlGUID,
                                .MesswDatum = Col_date(dr, "Datum"),
                                .MesswBemerkung = Col_Str(dr, "Bemerkung", 0),
                                .MesswKurzBemerkung = Col_Str(dr, "KurzBemerkung", 0),
                                .MesswMitarbeiterNr = Col_Str(dr, "MitarbeiterNr", 0)
                            }
                            For i As Integer = 1 To 60
                                mobAnlgMesswerte.Messw(i) = Col_Str(dr, "Messw" & Format(i, "00"), 0)
                            Next
                            mobAnlgMesswerte.insert(connLite)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports every AnlagenTypen row from the OleDb source: the description plus 60 field labels
    ''' for Anlagen and 60 for measurements. It runs after the customer chain and is not limited by
    ''' the customer filter.
    ''' </summary>
    Private Function ExpAdr_AnlagenTypen_Access(connLite As SQLiteConnection) As Boolean
        Dim mobAnlgTypen As Mob_AnlagenTypen
        Dim bRet As Boolean = False
        Try
            ' An empty filter selects all types, so types no exported Anlage uses are included as
            ' well.
            Dim sSQL As String = SQL_getSelectStr("AnlagenTypen", "", "", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            mobAnlgTypen = New Mob_AnlagenTypen
                            mobAnlgTypen.AnlTypeBez = Col_Str(dr, "AnlTypeBez", 0)
                            ' One loop fills both label arrays. AnlFldNN and MesswFldNN share the
                            ' index i, so position 5 in both arrays comes from the same row's
                            ' columns 05.
                            For i As Integer = 1 To 60
                                mobAnlgTypen.AnlFld(i) = Col_Str(dr, "AnlFld" & Format(i, "00"), 0)
                                mobAnlgTypen.MesswFld(i) = Col_Str(dr, "MesswFld" & Format(i, "00"), 0)
                            Next
                            mobAnlgTypen.insert(connLite)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the type export, reading the same columns into the same two 60-slot label
    ''' arrays.
    ''' </summary>
    Private Function ExpAdr_AnlagenTypen_MySQL(connLite As SQLiteConnection) As Boolean
        Dim mobAnlgTypen As Mob_AnlagenTypen
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = SQL_getSelectStr("AnlagenTypen", "", "", "", 0, 0)
            Dim conn As MySqlConnection = dbAdressen.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            mobAnlgTypen = New Mob_AnlagenTypen
                            mobAnlgTypen.AnlTypeBez = Col_Str(dr, "AnlTypeBez", 0)
                            For i As Integer = 1 To 60
                                mobAnlgTypen.AnlFld(i) = Col_Str(dr, "AnlFld" & Format(i, "00"), 0)
                                mobAnlgTypen.MesswFld(i) = Col_Str(dr, "MesswFld" & Format(i, "00"), 0)
                            Next
                            mobAnlgTypen.insert(connLite)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Builds the material SQLite file. It prepares the thumbnail folder if asked, recreates the
    ''' database, creates the article, full-text, tree and tree-link tables, exports the filtered
    ''' articles and then the article tree for the active source, and rebuilds the full-text index.
    ''' Then it closes, zips and uploads. Errors come back through ErrorMsg, and the connection is
    ''' closed on both paths.
    ''' </summary>
    Public Function ExpMat(bTreeThumbnails As Boolean) As ixneLiaResult
        Dim iRes As New ixneLiaResult
        Dim connLite As SQLiteConnection = Nothing
        Try
            Dim iProBar1Count As Integer = 5
            Dim bConnLiteIsOpen As Boolean = False

            ' Stored in the field because the tree-article methods and ZipAndUpload read it deep
            ' in the call chain rather than as a parameter.
            mTreeThumbnails = bTreeThumbnails
            If mTreeThumbnails Then
                modGlobals.ProBar1_set("Thumbnails vorbereiten ... ", 0, 0)

                ' The old thumbnail zip is deleted so ZipAndUpload builds it only from this run's
                ' files.
                mZipFileThumbnails = cEinst.PathTemp & "thumbnails.zip"
                File_Delete(mZipFileThumbnails)
                ' The folder is emptied if it exists and created otherwise. Either way it starts
                ' empty and then holds only thumbnails copied in this run.
                mPathThumbnails = cEinst.PathTemp & "thumbnails\"
                If Path_isExist(mPathThumbnails) Then
                    Path_AllFilesDelete(mPathThumbnails)
                Else
                    Path_Create(mPathThumbnails)
                End If
            End If
            ' Same delete and existence check as in ExpAdr. A file that cannot be deleted stops
            ' the export with an error message.
            File_Delete(mFileDBName)

            If File_isExist(mFileDBName) Then
                iRes.ErrorMsg = "Datei " & mFileDBName & " ist bereits vorhanden und kann nicht gelöscht werden!"
                msgError(iRes.ErrorMsg)
            Else
                CreateDataBase(mFileDBName)
                If File_isExist(mFileDBName) Then
                    If Conn_Open(connLite, mFileDBName) Then
                        bConnLiteIsOpen = True
                    End If
                End If
            End If
            If bConnLiteIsOpen Then
                ' The matching articles are counted once. The count sizes the progress bars of the
                ' article loop.
                Dim iCount As Integer = Tab_Artikel.GetCount(mFilter)
                Mob_Artikel.createTable(connLite)
                ' The full-text table is created with the other tables and filled in one step at
                ' the end by the rebuild command below.
                Mob_Artikel.createTableFts(connLite)
                Mob_ArtikelTree.createTable(connLite)
                Mob_ArtikelTreeArtikel.createTable(connLite)
                ' The flat article list is exported first and the tree second. The tree export
                ' also inserts the articles it links, so an article found both ways is passed to
                ' Mob_Artikel.insert twice.
                If dbMaterial.IsMySQL Then
                    modGlobals.ProBar1_set("Artikel export ... ", 1, iProBar1Count)
                    ExpMat_Artikel_MySQL(connLite, mFilter, iCount)

                    modGlobals.ProBar1_set("Artikel export ... ", 2, iProBar1Count)
                    ExpMat_ArtikelTree_MySQL(connLite)

                Else
                    modGlobals.ProBar1_set("Artikel export ... ", 1, iProBar1Count)
                    ExpMat_Artikel_Access(connLite, mFilter, iCount)

                    modGlobals.ProBar1_set("Artikel export ... ", 2, iProBar1Count)
                    ExpMat_ArtikelTree_Access(connLite)

                End If
                ' Clears the Msg3 counter that the tree-article loops increased, before the
                ' full-text step.
                Msg3_Init()
                modGlobals.ProBar1_set("Artikel Volltextindex aufbauen ... ", 3, iProBar1Count)
                ' The 'rebuild' command of SQLite full-text tables rebuilds the index of
                ' fts_artikel from its content. It runs once after all inserts instead of keeping
                ' the index current row by row.
                ExecuteNonQuery(connLite, "INSERT INTO fts_artikel(fts_artikel) VALUES('rebuild');")
            End If
            ' Closed before zipping so the database file is complete and no longer held open when
            ' zipCreate reads it.
            Conn_Close(connLite)
            If bConnLiteIsOpen Then
                modGlobals.ProBar1_set("Zippen und Upload ... ", 4, iProBar1Count)
                ZipAndUpload(mFileDBName)
            End If
            modGlobals.ProBar1_set("Artikel export ... abgeschlossen", 0, 0)
        Catch ex As Exception
            iRes.ErrorMsg = ex.Message
            Conn_Close(connLite)
        End Try
        Return iRes
    End Function

    ''' <summary>
    ''' Reads the filtered articles from the OleDb source in one query and writes them to SQLite
    ''' inside transactions of about 10,000 rows. Each row has its two short texts merged, its long
    ''' text reduced by plaintext and a few columns renamed. It returns True once any article was
    ''' inserted.
    ''' </summary>
    Private Function ExpMat_Artikel_Access(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            ' Only the columns in ARTIKEL_EXP_FELDER are selected, with no sort and no limit.
            Dim sSQL As String = SQL_getSelectStr("Artikel", sFilter, "", ARTIKEL_EXP_FELDER, 0, 0)
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Dim oTranslite As SQLiteTransaction = Nothing
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        ' Grouping the inserts into a transaction lets SQLite commit once per
                        ' batch instead of once per row, which makes a large export much faster.
                        oTranslite = connLite.BeginTransaction()
                        While dr.Read()
                            iCounter += 1
                            ' Every 10,000th row commits the open batch and starts a new one
                            ' before that row is inserted. With 25,000 rows, commits come before
                            ' rows 10,000 and 20,000, and the final Commit below writes rows
                            ' 20,000 to 25,000.
                            If iCounter Mod 10000 = 0 Then
                                oTranslite.Commit()
                                oTranslite = connLite.BeginTransaction()
                                ' Adds 10,000 to the level-1 counter at each batch boundary, so
                                ' the status count moves in steps of 10,000.
                                InfoMsg("Artikel exportiert ...", 1, 10000)
                                modGlobals.ProBar2_set("Artikel export ... ", iCounter, iCount, False)
                            End If
                            Dim mobArtikel As Mob_Artikel = New Mob_Artikel
                            With mobArtikel
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .LfKennz = Col_Str(dr, "LfKennz", 0)
                                .ArtikelNr = Col_Str(dr, "ArtikelNr", 0)
                                .Matchcode = Col_Str(dr, "Matchcode", 0)
                                .PosArt = Col_Str(dr, "PosArt", 0)
                                ' The two short-text columns are joined into one Kurztext through
                                ' str_sNLs.
                                .Kurztext = str_sNLs(Col_Str(dr, "Kurztext1", 0), Col_Str(dr, "Kurztext2", 0), 0)
                                .Langtext = Col_Str(dr, "Langtext", 0)
                                .VPE = Col_dbl(dr, "VPE")
                                .pME = Col_Str(dr, "ME", 0)
                                .EAN = Col_Str(dr, "EAN", 0)
                                .EK = Col_dbl(dr, "EK")
                                .Aufschlag = Col_dbl(dr, "Aufschlag")
                                .VK = Col_dbl(dr, "VK2")
                                .FormelID = Col_int(dr, "FormelID")
                                ' The KzKasse column is stored as KzStandard. Likewise VK2 becomes
                                ' VK and ME becomes pME.
                                .KzStandard = Col_bool(dr, "KzKasse")
                            End With
                            ' Only a non-empty long text is passed to plaintext. Empty ones are
                            ' stored as read.
                            If Len(mobArtikel.Langtext) Then
                                mobArtikel.Langtext = plaintext(mobArtikel.Langtext)
                            End If
                            ' mobArtikel is then set to Nothing, leaving the row object
                            ' unreferenced before the next loop pass.
                            mobArtikel.insert(connLite)
                            mobArtikel = Nothing
                            bRet = True
                        End While
                        ' Commits the last, partly filled batch. Without this the rows after the
                        ' last 10,000 boundary would not be saved.
                        oTranslite.Commit()
                        oTranslite.Dispose()
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                        ' On error the open batch is committed rather than dropped, so the rows
                        ' inserted before the failure stay in the file. The Connection check skips
                        ' a transaction that is no longer active.
                        If oTranslite IsNot Nothing AndAlso oTranslite.Connection IsNot Nothing Then oTranslite.Commit()
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version that reads all filtered articles in one query, without paging. It uses the
    ''' same 10,000-row transaction batches and the same mapping as the OleDb path.
    ''' </summary>
    Private Function ExpMat_Artikel_MySQL_altOhneLimit(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim bRet As Boolean = False
        Dim iCounter As Integer = 0
        Try
            Dim sSQL As String = SQL_getSelectStr("Artikel", sFilter, "", ARTIKEL_EXP_FELDER, 0, 0)
            Dim conn As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        ' The transaction is started after the reader is open and is renewed every
                        ' 10,000 rows, as in the OleDb version.
                        Dim oTranslite As SQLiteTransaction = connLite.BeginTransaction()
                        While dr.Read()
                            iCounter += 1
                            If iCounter Mod 10000 = 0 Then
                                oTranslite.Commit()
                                oTranslite = connLite.BeginTransaction()
                                InfoMsg(iCounter & " Artikel exportiert ...", 1, 10000)
                                modGlobals.ProBar2_set("Artikel export ...", iCounter, iCount, False)
                            End If
                            Dim mobArtikel As Mob_Artikel = New Mob_Artikel
                            With mobArtikel
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .LfKennz = Col_Str(dr, "LfKennz", 0)
                                .ArtikelNr = Col_Str(dr, "ArtikelNr", 0)
                                .Matchcode = Col_Str(dr, "Matchcode", 0)
                                .PosArt = Col_Str(dr, "PosArt", 0)
                                .Kurztext = str_sNLs(Col_Str(dr, "Kurztext1", 0), Col_Str(dr, "Kurztext2", 0), 0)
                                .Langtext = Col_Str(dr, "Langtext", 0)
                                .VPE = Col_dbl(dr, "VPE")
                                .pME = Col_Str(dr, "ME", 0)
                                .EAN = Col_Str(dr, "EAN", 0)
                                .EK = Col_dbl(dr, "EK")
                                .Aufschlag = Col_dbl(dr, "Aufschlag")
                                .VK = Col_dbl(dr, "VK2")
                                .FormelID = Col_int(dr, "FormelID")
                                .KzStandard = Col_bool(dr, "KzKasse")
                            End With
                            If Len(mobArtikel.Langtext) Then
                                mobArtikel.Langtext = plaintext(mobArtikel.Langtext)
                            End If
                            mobArtikel.insert(connLite)
                            mobArtikel = Nothing
                            bRet = True
                        End While
                        oTranslite.Commit()
                        oTranslite.Dispose()
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Pages through the MySQL articles 10,000 at a time by keyset. Each page starts after the last
    ''' IdentNr of the previous one, and the loop ends when a page returns no rows. Example: 25,000
    ''' matching rows lead to four calls, returning 10,000, 10,000 and 5,000 rows and then none,
    ''' which ends the loop.
    ''' </summary>
    Private Function ExpMat_Artikel_MySQL(connLite As SQLiteConnection, sFilter As String, iCount As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim sLastIdentNr As String = ""
            ' Page size, which is also the size of each SQLite transaction, since every page
            ' commits once.
            Dim iLimit As Integer = 10000
            Dim iProBar2 As Integer = 0
            Dim conn As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(conn) Then
                ' sLastIdentNr is passed ByRef. The page method sets it to the last IdentNr it
                ' inserted, and that is where the next page starts.
                While ExpMat_Artikel_MySQL_Limit(conn, connLite, sLastIdentNr, sFilter, iCount, iLimit)
                    ' Adds one full page size to the level-1 counter for each page that returned
                    ' rows.
                    InfoMsg("Artikel exportiert ...", 1, iLimit)
                    modGlobals.ProBar2_set("Artikel export ...", iProBar2, iCount, False)

                    ' The progress value is increased after it is shown, so the bar shows the rows
                    ' finished before the page that just ended.
                    iProBar2 += iLimit
                End While
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Exports one page of up to iLimit articles ordered by IdentNr. After the first page the query
    ''' only takes rows with IdentNr greater than the last one seen, so pages follow on without an
    ''' offset. All rows of the page go into one SQLite transaction. It returns False when the page
    ''' was empty, including when it failed before the first row.
    ''' </summary>
    Private Function ExpMat_Artikel_MySQL_Limit(conn As MySqlConnection, connLite As SQLiteConnection, ByRef sLastIdentNr As String, sFilter As String, iCount As Integer, iLimit As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim sSQLFilter As String = ""
            ' An empty sLastIdentNr marks the first page, which uses only the caller's filter.
            If Len(sLastIdentNr) Then
                sSQLFilter = "(IdentNr > @LastIdentNr)"
                ' Both conditions are put in brackets so that an OR inside the user filter cannot
                ' bypass the IdentNr bound. For example "A or B" becomes "(IdentNr > @LastIdentNr)
                ' and (A or B)".
                If Len(sFilter) Then sSQLFilter = sSQLFilter & " and (" & sFilter & ")"
            Else
                sSQLFilter = sFilter
            End If
            ' Sorting by IdentNr is needed for the keyset: "greater than the last IdentNr" only
            ' picks up where the last page ended if the pages come in that order. The offset stays
            ' 0.
            Dim sSQL As String = SQL_getSelectStr("Artikel", sSQLFilter, "IdentNr", ARTIKEL_EXP_FELDER, iLimit, 0)
            Dim iCounterNew As Integer = 0
            Using mySQLcomm As New MySqlCommand(sSQL, conn)
                ' The parameter is added only when the placeholder was put into the filter above,
                ' so the first page has neither.
                If Len(sLastIdentNr) Then mySQLcomm.Parameters.AddWithValue("@LastIdentNr", sLastIdentNr)
                Dim oTranslite As SQLiteTransaction = Nothing
                Try
                    conn.Open()
                    Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                    ' One transaction per page, so all rows of the page are committed together.
                    oTranslite = connLite.BeginTransaction()
                    While dr.Read()
                        iCounterNew += 1
                        Dim mobArtikel As Mob_Artikel = New Mob_Artikel
                        With mobArtikel
                            .IdentNr = Col_Str(dr, "IdentNr", 0)
                            .LfKennz = Col_Str(dr, "LfKennz", 0)
                            .ArtikelNr = Col_Str(dr, "ArtikelNr", 0)
                            .Matchcode = Col_Str(dr, "Matchcode", 0)
                            .PosArt = Col_Str(dr, "PosArt", 0)
                            .Kurztext = str_sNLs(Col_Str(dr, "Kurztext1", 0), Col_Str(dr, "Kurztext2", 0), 0)
                            .Langtext = Col_Str(dr, "Langtext", 0)
                            .VPE = Col_dbl(dr, "VPE")
                            .pME = Col_Str(dr, "ME", 0)
                            .EAN = Col_Str(dr, "EAN", 0)
                            .EK = Col_dbl(dr, "EK")
                            .Aufschlag = Col_dbl(dr, "Aufschlag")
                            .VK = Col_dbl(dr, "VK2")
                            .FormelID = Col_int(dr, "FormelID")
                            .KzStandard = Col_bool(dr, "KzKasse")
                        End With
                        If Len(mobArtikel.Langtext) Then
                            mobArtikel.Langtext = plaintext(mobArtikel.Langtext)
                        End If
                        mobArtikel.insert(connLite)
                        ' Updated after each successful insert. After an error it holds the last
                        ' IdentNr actually written, so the next page carries on from there.
                        sLastIdentNr = mobArtikel.IdentNr
                        mobArtikel = Nothing
                        bRet = True
                    End While
                    ' Commits the page. The connection is then closed, because the next page opens
                    ' the same MySqlConnection again.
                    oTranslite.Commit()
                    oTranslite.Dispose()
                    conn.Close()
                Catch ex As Exception
                    msgError(ex, "")
                    conn.Close()
                    ' On error the rows already inserted in this page are committed. If at least
                    ' one row was read, the page still returns True, and paging continues after
                    ' the last saved IdentNr.
                    If oTranslite IsNot Nothing AndAlso oTranslite.Connection IsNot Nothing Then oTranslite.Commit()
                End Try
            End Using
            ' Zero rows, whether from the end of the data or an early failure, is what stops the
            ' caller's loop.
            If iCounterNew = 0 Then
                bRet = False
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Chooses where the tree export starts in the OleDb source. With no configured IDs in
    ''' Tab_mobAndroidEinstArtikelTreeIDList, the whole tree is exported from its root nodes
    ''' (ParentID = 0); otherwise only the listed nodes and everything below them.
    ''' </summary>
    Private Function ExpMat_ArtikelTree_Access(connLite As SQLiteConnection) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim oList As New Tab_mobAndroidEinstArtikelTreeIDList("", "")
            ' An empty list means no restriction, so every top-level node is a starting point.
            If oList.Items.Count = 0 Then
                ExpMat_ArtikelTreeU_Access(connLite, "ParentID = 0", True)
            Else
                ' Each listed ID starts its own subtree export. A listed node that lies inside
                ' another listed node's subtree is exported twice.
                For Each oArtikelTreeId In oList.Items
                    ExpMat_ArtikelTreeU_Access(connLite, "ID = " & oArtikelTreeId.ArtikelTreeID, True)
                Next
                modGlobals.ProBar2_set("", 0, 0, False)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the tree start. It also shows the second progress bar across the configured
    ''' nodes, for example 3 of 8.
    ''' </summary>
    Private Function ExpMat_ArtikelTree_MySQL(connLite As SQLiteConnection) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim oList As New Tab_mobAndroidEinstArtikelTreeIDList("", "")
            If oList.Items.Count = 0 Then
                ExpMat_ArtikelTreeU_MySQL(connLite, "ParentID = 0", True)
            Else
                Dim iAll As Integer = oList.Items.Count
                Dim iIndex As Integer = 0
                For Each oArtikelTreeId In oList.Items
                    iIndex += 1
                    ' The progress is per configured node. The subtree calls below pass True, so
                    ' each of them also updates the second bar for its own level.
                    modGlobals.ProBar2_set("Artikelbaum exportieren ... ", iIndex, iAll, False)
                    ExpMat_ArtikelTreeU_MySQL(connLite, "ID = " & oArtikelTreeId.ArtikelTreeID, True)
                Next
                modGlobals.ProBar2_set("", 0, 0, False)
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Recursively exports the tree nodes that match sFilter from the OleDb source, ordered by
    ''' Text. Each node is inserted first, then all of its child nodes and their subtrees, and then
    ''' the articles linked to it, so the walk goes depth first. The ParentID links must form a
    ''' tree: a node that is its own ancestor would make this recursion never end.
    ''' </summary>
    Private Function ExpMat_ArtikelTreeU_Access(connLite As SQLiteConnection, sFilter As String, bWithProBar As Boolean) As Boolean
        Dim bRet As Boolean = False
        Try
            ' Counts the matching nodes for the progress bar. The count is only used when
            ' bWithProBar is True.
            Dim iCount As Integer = Tab_ArtikelTree.GetCount(sFilter)
            ' The tree source is dbMaterial, as for the articles. Sorting by Text exports siblings
            ' in alphabetical order.
            Dim sSQL As String = SQL_getSelectStr("ArtikelTree", sFilter, "Text", "", 0, 0)
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            Dim mobArtikelTree As Mob_ArtikelTree = New Mob_ArtikelTree()
                            With mobArtikelTree
                                .ID = Col_Str(dr, "ID", 0)
                                .ParentID = Col_Str(dr, "ParentID", 0)
                                .Text = Col_Str(dr, "Text", 0)
                            End With
                            mobArtikelTree.insert(connLite)
                            iCounter += 1
                            ' Only the first call level updates the status. Recursive calls pass
                            ' False, so deep levels do not overwrite the bar with their own
                            ' smaller counts.
                            If bWithProBar Then
                                InfoMsg("ArtikelTree exportiert ...", 2, 1)
                                modGlobals.ProBar2_set("ArtikelTree export ... " & mobArtikelTree.Text, iCounter, iCount, False)
                            End If
                            ' Children are selected with a filter built from this node's ID, for
                            ' example "ParentID = 57". This call does not update the progress bar.
                            ExpMat_ArtikelTreeU_Access(connLite, "ParentID = " & mobArtikelTree.ID, False)
                            ' The node's articles are exported after its whole subtree, and the
                            ' link rows store this node's ID as ArtikelTreeID.
                            ExpMat_ArtikelTreeArtikel_Access(connLite, mobArtikelTree.ID)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' MySQL version of the recursive node export, with the same order: node, then its subtree,
    ''' then its articles, and progress only at the first level.
    ''' </summary>
    Private Function ExpMat_ArtikelTreeU_MySQL(connLite As SQLiteConnection, sFilter As String, bWithProBar As Boolean) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim iCount As Integer = Tab_ArtikelTree.GetCount(sFilter)
            Dim sSQL As String = SQL_getSelectStr("ArtikelTree", sFilter, "Text", "", 0, 0)
            Dim conn As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0

                        While dr.Read()

                            Dim mobArtikelTree As Mob_ArtikelTree = New Mob_ArtikelTree()
                            With mobArtikelTree
                                .ID = Col_Str(dr, "ID", 0)
                                .ParentID = Col_Str(dr, "ParentID", 0)
                                .Text = Col_Str(dr, "Text", 0)
                            End With
                            mobArtikelTree.insert(connLite)
                            iCounter += 1

                            If bWithProBar Then
                                InfoMsg("ArtikelTree exportiert ...", 2, 1)
                                modGlobals.ProBar2_set("ArtikelTree export ... " & mobArtikelTree.Text, iCounter, iCount, False)
                            End If
                            ExpMat_ArtikelTreeU_MySQL(connLite, "ParentID = " & mobArtikelTree.ID, False)
                            ExpMat_ArtikelTreeArtikel_MySQL(connLite, mobArtikelTree.ID)
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Exports the articles linked to one tree node from the OleDb source, ordered by Sort. Each
    ''' joined row produces a link row, the full article row and, if enabled, a thumbnail copy.
    ''' Because of the inner join, links whose IdentNr has no Artikel row are left out.
    ''' </summary>
    Private Function ExpMat_ArtikelTreeArtikel_Access(connLite As SQLiteConnection, iNodeID As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            ' Artikel.* brings every article column, including BildID for the thumbnail. The
            ' link's IdentNr gets the alias Tree_IdentNr so it does not collide with
            ' Artikel.IdentNr. The node ID is inserted into the SQL as a number.
            Dim sSQL As String = "SELECT ArtikelTreeArtikel.NodeID, ArtikelTreeArtikel.Sort, ArtikelTreeArtikel.IdentNr AS Tree_IdentNr, Artikel.* " & _
                "  FROM ArtikelTreeArtikel INNER JOIN Artikel ON ArtikelTreeArtikel.IdentNr = Artikel.IdentNr " & _
                " WHERE (((ArtikelTreeArtikel.NodeID)= " & iNodeID & ")) Order By Sort;"
            Dim conn As OleDb.OleDbConnection = dbMaterial.getConnOleDB
            If Not IsNothing(conn) Then
                Using oleDBComm As OleDbCommand = New OleDbCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As OleDbDataReader = oleDBComm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            ' Increases the Msg3 status count for each link row. ExpMat resets it
                            ' with Msg3_Init after the tree export.
                            modGlobals.Msg3_Set("{count} ArtikelTreeArtikel exportiert ...", 1)
                            Dim mobArtikelTreeArtikel As Mob_ArtikelTreeArtikel = New Mob_ArtikelTreeArtikel
                            With mobArtikelTreeArtikel
                                ' The link row stores NodeID, the article's IdentNr and Sort,
                                ' which keeps the order of the articles under the node.
                                .ArtikelTreeID = Col_int(dr, "NodeID")
                                ' IdentNr here is the Artikel column, which the join makes equal
                                ' to the link's IdentNr.
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .Sort = Col_int(dr, "Sort")
                            End With
                            mobArtikelTreeArtikel.insert(connLite)

                            ' The article is built with the same mapping as in the flat export, so
                            ' an article reached only through the tree still ends up in the
                            ' Artikel table.
                            Dim mobArtikel As Mob_Artikel = New Mob_Artikel
                            With mobArtikel
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .LfKennz = Col_Str(dr, "LfKennz", 0)
                                .ArtikelNr = Col_Str(dr, "ArtikelNr", 0)
                                .Matchcode = Col_Str(dr, "Matchcode", 0)
                                .PosArt = Col_Str(dr, "PosArt", 0)
                                .Kurztext = str_sNLs(Col_Str(dr, "Kurztext1", 0), Col_Str(dr, "Kurztext2", 0), 0)
                                .Langtext = Col_Str(dr, "Langtext", 0)
                                .VPE = Col_dbl(dr, "VPE")
                                .pME = Col_Str(dr, "ME", 0)
                                .EAN = Col_Str(dr, "EAN", 0)
                                .EK = Col_dbl(dr, "EK")
                                .Aufschlag = Col_dbl(dr, "Aufschlag")
                                .VK = Col_dbl(dr, "VK2")
                                .FormelID = Col_int(dr, "FormelID")
                                .KzStandard = Col_bool(dr, "KzKasse")
                            End With
                            If Len(mobArtikel.Langtext) Then
                                mobArtikel.Langtext = plaintext(mobArtikel.Langtext)
                            End If
                            ' This inserts the article even if the flat export already wrote it.
                            ' The result for a repeated IdentNr depends on Mob_Artikel.insert.
                            mobArtikel.insert(connLite)

                            ' Thumbnails are copied only for articles reached through the tree,
                            ' not for those from the flat article list.
                            If mTreeThumbnails Then
                                ExpMat_ArtikelTreeArtikel_Thumbnails(mobArtikel.IdentNr, Col_int(dr, "BildID"))
                            End If
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' MySQL version of the node article export, with the same join and the same link, article and
    ''' thumbnail steps.
    ''' </summary>
    Private Function ExpMat_ArtikelTreeArtikel_MySQL(connLite As SQLiteConnection, iNodeID As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim sSQL As String = "SELECT ArtikelTreeArtikel.NodeID, ArtikelTreeArtikel.Sort, ArtikelTreeArtikel.IdentNr AS Tree_IdentNr, Artikel.* " & _
                "  FROM ArtikelTreeArtikel INNER JOIN Artikel ON ArtikelTreeArtikel.IdentNr = Artikel.IdentNr " & _
                " WHERE (((ArtikelTreeArtikel.NodeID)= " & iNodeID & ")) Order By Sort;"
            If iNodeID = 67390 AndAlso Debugger.IsAttached Then
                Debugger.Break()
            End If
            Dim conn As MySqlConnection = dbMaterial.getConnMySQL
            If Not IsNothing(conn) Then
                Using mySQLcomm As New MySqlCommand(sSQL, conn)
                    Try
                        conn.Open()
                        Dim dr As MySqlDataReader = mySQLcomm.ExecuteReader()
                        Dim iCounter As Integer = 0
                        While dr.Read()
                            iCounter += 1
                            modGlobals.Msg3_Set("{count} ArtikelTreeArtikel exportiert ...", 1)
                            Dim mobArtikelTreeArtikel As Mob_ArtikelTreeArtikel = New Mob_ArtikelTreeArtikel
                            With mobArtikelTreeArtikel
                                .ArtikelTreeID = Col_int(dr, "NodeID")
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .Sort = Col_int(dr, "Sort")
                            End With
                            mobArtikelTreeArtikel.insert(connLite)

                            Dim mobArtikel As Mob_Artikel = New Mob_Artikel
                            With mobArtikel
                                .IdentNr = Col_Str(dr, "IdentNr", 0)
                                .LfKennz = Col_Str(dr, "LfKennz", 0)
                                .ArtikelNr = Col_Str(dr, "ArtikelNr", 0)
                                .Matchcode = Col_Str(dr, "Matchcode", 0)
                                .PosArt = Col_Str(dr, "PosArt", 0)
                                .Kurztext = str_sNLs(Col_Str(dr, "Kurztext1", 0), Col_Str(dr, "Kurztext2", 0), 0)
                                .Langtext = Col_Str(dr, "Langtext", 0)
                                .VPE = Col_dbl(dr, "VPE")
                                .pME = Col_Str(dr, "ME", 0)
                                .EAN = Col_Str(dr, "EAN", 0)
                                .EK = Col_dbl(dr, "EK")
                                .Aufschlag = Col_dbl(dr, "Aufschlag")
                                .VK = Col_dbl(dr, "VK2")
                                .FormelID = Col_int(dr, "FormelID")
                                .KzStandard = Col_bool(dr, "KzKasse")
                            End With
                            If Len(mobArtikel.Langtext) Then
                                mobArtikel.Langtext = plaintext(mobArtikel.Langtext)
                            End If
                            mobArtikel.insert(connLite)

                            If mTreeThumbnails Then
                                ExpMat_ArtikelTreeArtikel_Thumbnails(mobArtikel.IdentNr, Col_int(dr, "BildID"))
                            End If
                            bRet = True
                        End While
                        conn.Close()
                    Catch ex As Exception
                        msgError(ex, "")
                    End Try
                End Using
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Copies the thumbnail of one picture record into the collection folder, named by the
    ''' article's IdentNr and the source file's extension. For example IdentNr "A100" and a source
    ''' "x.jpg" give "A100.jpg". A picture record that is not found or a missing source file is
    ''' skipped without a message.
    ''' </summary>
    Private Function ExpMat_ArtikelTreeArtikel_Thumbnails(sIdentNr As String, iBildID As Integer) As Boolean
        Dim bRet As Boolean = False
        Try
            Dim sPathFileThumbnailsSrc As String = ""
            Dim sPathFileThumbnailsDest As String = ""
            ' Looks up the picture record by BildID. An article without a picture goes through
            ' here too and is skipped by the NoMatch check.
            Dim oBild As New Tab_Bilder(iBildID)
            If Not oBild.NoMatch Then
                sPathFileThumbnailsSrc = oBild.FileFullNameTh
                ' Each article gets one target file name, so a later copy for the same IdentNr
                ' goes to the same path.
                sPathFileThumbnailsDest = mPathThumbnails & sIdentNr & "." & File_GetExt(sPathFileThumbnailsSrc)
                ' The thumbnail path from the picture record may point to a file that no longer
                ' exists, so the copy only runs when it is there.
                If File_isExist(sPathFileThumbnailsSrc) Then
                    File_Copy(sPathFileThumbnailsSrc, sPathFileThumbnailsDest)
                End If
            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Zips the database file, builds the thumbnail zip for material exports, reads the upload
    ''' settings from Tab_Stdrdwerte and starts an upload for each zip. Nothing is uploaded if the
    ''' database zip cannot be created. Errors are reported, not passed on.
    ''' </summary>
    Private Sub ZipAndUpload(sFileDBName As String)
        Try
            ' Every ".db" in the path is replaced, not only the extension. For example
            ' "...\adressen.db" becomes "...\adressen.zip", so the temp folder path itself must
            ' not contain ".db".
            Dim sFileZip As String = Replace(sFileDBName, ".db", ".zip")
            ' The database goes into its own zip. Thumbnails are put into a separate archive.
            If zipCreate(sFileZip, sFileDBName) Then
                If mTreeThumbnails Then
                    ' Adds the whole thumbnail folder to the separate thumbnail zip that ExpMat
                    ' deleted at the start.
                    Cmd15_Zip.AddFilesFromFolder(mZipFileThumbnails, mPathThumbnails, "", True, True)
                End If
                Dim sFileName As String = File_GetFileName(sFileZip)
                ' Web service address and credentials come from the stored default values at each
                ' upload, so a change there takes effect on the next export.
                Dim sWSURL As String = Tab_Stdrdwerte.getWert("Android_WSURL")
                Dim sWSPasswort As String = Tab_Stdrdwerte.getWert("Android_WSPasswort")
                Dim sWSBenutzer As String = Tab_Stdrdwerte.getWert("Android_WSBenutzer")

                ' The upload is started by constructing Cmd03_UploadWCF with the file name and
                ' full path. No method is called on the instance afterwards.
                Dim pnFileUpload As Cmd03_UploadWCF = New Cmd03_UploadWCF(sFileName, sWSURL, sWSBenutzer, sWSPasswort, sFileZip)
                If mTreeThumbnails Then
                    ' For material exports with thumbnails a second upload is started for the
                    ' thumbnail zip, with the same address and credentials, and this variable then
                    ' refers to that second upload object.
                    pnFileUpload = New Cmd03_UploadWCF(File_GetFileName(mZipFileThumbnails), sWSURL, sWSBenutzer, sWSPasswort, mZipFileThumbnails)
                End If

            End If
        Catch ex As Exception
            msgError(ex, "")
        End Try

    End Sub

#End Region

End Class
