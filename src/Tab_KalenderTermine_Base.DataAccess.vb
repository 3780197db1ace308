' Loads, inserts, updates and deletes rows of the calendar appointment table for
' Tab_KalenderTermine_Base, choosing on every public call between a MySQL path and an OLE DB
' (Access) path according to dbAdressen.IsMySQL. Each public method only dispatches, and the
' private counterpart does the work on a connection it gets from dbAdressen, opens for one command
' and disposes. Reads copy one row into the object's properties through ReadData and report the
' outcome in the shared NoMatch property, while writes send those same properties back as command
' parameters. Errors go to modSonst.msgError and are never rethrown, so callers only see a False
' result.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb

Partial Public Class Tab_KalenderTermine_Base

   ''' <summary>
   ''' objekt per Filter abrufen
   ''' </summary>
   ''' <param name="sFilter">db-Filterstring</param>
   ''' <param name="sOrderBy">Sortdefinition - Feldnamen</param>
   ''' <returns>True wenn Datensatz gefunden</returns>
   ''' <remarks></remarks>
   Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
      ' The private readers' return values are ignored, and the result comes from NoMatch instead.
      ' Each reader sets NoMatch to True before querying, and ReadData clears it only when a row
      ' was read. Example: the filter "ID = 7" with no such row leaves NoMatch True, so this
      ' returns False.
      Dim Tag As String = "Function Tab_KalenderTermine.ReadByFilter " & sFilter

      Try

         ' The database type is checked on each call rather than once per object, so both branches
         ' must leave the object in the same state.
         If (dbAdressen.IsMySQL) Then
            ReadByFilterMySQL(sFilter, sOrderBy)
         Else
            ReadByFilterAccess(sFilter, sOrderBy)
         End If

      Catch ex As Exception
         ' Both readers catch their own errors, so only the dispatch itself can land here. In that
         ' case NoMatch keeps its previous value.
         modSonst.msgError(ex, "")
      End Try

      Return Not NoMatch
   End Function

   Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.ReadByFilterAccess " & sFilter

      Try
         ' NoMatch is reset before anything else so that a missing connection or a failed query
         ' reports no match instead of the outcome of an earlier read.
         NoMatch = True

         Dim myConn As OleDbConnection = dbAdressen.getConnOleDB
         ' Without a connection nothing is queried and the method returns False.
         If Not IsNothing(myConn) Then
            ' The Using block disposes the connection obtained above when the block ends, whether
            ' or not the query succeeded.
            Using myConn
               ' SQL_getSelectStr builds the SELECT from the table name, the caller's filter and
               ' the sort. The filter arrives as SQL text, not as a parameter, so it has to be
               ' written in the syntax of the active database.
               Dim mySQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

               Using cmd As New OleDbCommand(mySQL, myConn)

                  Try
                     myConn.Open()
                     ' The reader is never closed on its own; closing and disposing the connection
                     ' ends it.
                     Dim DR As OleDbDataReader = cmd.ExecuteReader()
                     ' ReadData consumes at most one row. With several matches only the first one,
                     ' in the order given by sOrderBy, is loaded into the object.
                     ReadData(DR)
                     myConn.Close()

                  Catch ex As Exception
                     ' A failure at Open or ExecuteReader is reported and swallowed, and NoMatch
                     ' stays True, so the caller gets False.
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return Not NoMatch
   End Function

   Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Read "

      Try
         ' This is the same reset as on the OLE DB path, so both branches give False when the
         ' connection or query fails.
         NoMatch = True

         Dim myConn As MySqlConnection = dbAdressen.getConnMySQL
         If Not IsNothing(myConn) Then
            ' The MySQL connection is likewise disposed when the block ends.
            Using myConn
               ' The same select builder is used here, so the filter must now be valid MySQL.
               Dim mySQL As String = SQL_getSelectStr(TableName, sFilter, sOrderBy, "", 0, 0)

               Using cmd As New MySqlCommand(mySQL, myConn)

                  Try
                     myConn.Open()
                     Dim DR As MySqlDataReader = cmd.ExecuteReader()
                     ' This calls the MySqlDataReader overload of ReadData, which maps the same
                     ' columns in the same order.
                     ReadData(DR)
                     myConn.Close()

                  Catch ex As Exception
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return Not NoMatch
   End Function

   ''' <summary>
   ''' aktuellen DB-Satz lesen und in Felder stellen
   ''' </summary>
   ''' <param name="dr"></param>
   ''' <returns>true wenn ein Data Reader vorhanen</returns>
   Public Function ReadData(dr As OleDbDataReader) As Boolean
      Dim Tag As String = "Function Tab_ArtikelTree.ReadData "
      Try
         ' The reader is advanced exactly once here, so the caller must not have called Read
         ' already, or the first row would be skipped.
         If (dr.Read()) Then
            ' Column names match property names one for one. A new field therefore needs a line
            ' here, one in the MySQL overload, and one in each INSERT and UPDATE statement with
            ' its parameter.
            ID = Col_int(dr, "ID")
            ParentID = Col_int(dr, "ParentID")
            ' GUID is read here, but the INSERT and UPDATE statements below do not write it.
            GUID = Col_Str(dr, "GUID", 0)
            MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
            KzMitarbeiterFix = Col_bool(dr, "KzMitarbeiterFix")
            VonDatum = Col_date(dr, "VonDatum")
            ' VonZeit and BisZeit go through col_Time, whereas MeldeZeit is read with Col_date.
            ' The write paths mirror this with CmdPars_AddTime and CmdPars_AddDate.
            VonZeit = col_Time(dr, "VonZeit")
            BisDatum = Col_date(dr, "BisDatum")
            BisZeit = col_Time(dr, "BisZeit")
            Suchbegriff = Col_Str(dr, "Suchbegriff", 0)
            Beschreibung = Col_Str(dr, "Beschreibung", 0)
            MeldeDatumZeit = Col_date(dr, "MeldeDatumZeit")
            ProjektID = Col_int(dr, "ProjektID")
            Belegart = Col_Str(dr, "Belegart", 0)
            BelegNr = Col_int(dr, "BelegNr")
            KzErledigt = Col_bool(dr, "KzErledigt")
            KzAufgabe = Col_bool(dr, "KzAufgabe")
            MeldeDatum = Col_date(dr, "MeldeDatum")
            MeldeZeit = Col_date(dr, "MeldeZeit")
            AdressNr = Col_int(dr, "AdressNr")
            Adressart = Col_Str(dr, "Adressart", 0)
            AdressMatchcode = Col_Str(dr, "AdressMatchcode", 0)
            MitarbeiterNrErsteller = Col_int(dr, "MitarbeiterNrErsteller")
            Balkenfarbe = Col_int(dr, "Balkenfarbe")
            OLEntryID = Col_Str(dr, "OLEntryID", 0)
            LastUpdated = Col_date(dr, "LastUpdated")
            GoogleUID = Col_Str(dr, "GoogleUID", 0)
            GoogleSyncTime = Col_date(dr, "GoogleSyncTime")
            GoogleSyncMaster = Col_Str(dr, "GoogleSyncMaster", 0)
            GoogleEditUrl = Col_Str(dr, "GoogleEditUrl", 0)
            IsRecurring = Col_bool(dr, "IsRecurring")
            TransferStatus = Col_int(dr, "TransferStatus")
            KzOutlookNotSync = Col_bool(dr, "KzOutlookNotSync")
            ParentRecurringGUID = Col_Str(dr, "ParentRecurringGUID", 0)
            LastUpdatedUser = Col_Str(dr, "LastUpdatedUser", 0)
            ' NoMatch is cleared only after every column has been assigned. An exception part way
            ' through leaves NoMatch True, as the calling reader set it, while some properties
            ' already hold the new row's values.
            NoMatch = False
         Else
            ' On an empty result all properties keep their previous values, and only NoMatch shows
            ' that nothing was loaded.
            NoMatch = True
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return Not NoMatch
   End Function

   ''' <summary>
   ''' aktuellen DB-Satz lesen und in Felder stellen
   ''' </summary>
   ''' <param name="dr"></param>
   ''' <returns>true wenn ein Data Reader vorhanen</returns>
   Public Function ReadData(dr As MySqlDataReader) As Boolean
      Dim Tag As String = "Function Tab_ArtikelTree.ReadData "
      Try
         ' This is the same mapping as the OLE DB overload. Keep both lists in step so that either
         ' database yields the same object state.
         If (dr.Read()) Then
            ID = Col_int(dr, "ID")
            ParentID = Col_int(dr, "ParentID")
            GUID = Col_Str(dr, "GUID", 0)
            MitarbeiterNr = Col_int(dr, "MitarbeiterNr")
            KzMitarbeiterFix = Col_bool(dr, "KzMitarbeiterFix")
            VonDatum = Col_date(dr, "VonDatum")
            VonZeit = col_Time(dr, "VonZeit")
            BisDatum = Col_date(dr, "BisDatum")
            BisZeit = col_Time(dr, "BisZeit")
            Suchbegriff = Col_Str(dr, "Suchbegriff", 0)
            Beschreibung = Col_Str(dr, "Beschreibung", 0)
            MeldeDatumZeit = Col_date(dr, "MeldeDatumZeit")
            ProjektID = Col_int(dr, "ProjektID")
            Belegart = Col_Str(dr, "Belegart", 0)
            BelegNr = Col_int(dr, "BelegNr")
            KzErledigt = Col_bool(dr, "KzErledigt")
            KzAufgabe = Col_bool(dr, "KzAufgabe")
            MeldeDatum = Col_date(dr, "MeldeDatum")
            MeldeZeit = Col_date(dr, "MeldeZeit")
            AdressNr = Col_int(dr, "AdressNr")
            Adressart = Col_Str(dr, "Adressart", 0)
            AdressMatchcode = Col_Str(dr, "AdressMatchcode", 0)
            MitarbeiterNrErsteller = Col_int(dr, "MitarbeiterNrErsteller")
            Balkenfarbe = Col_int(dr, "Balkenfarbe")
            OLEntryID = Col_Str(dr, "OLEntryID", 0)
            LastUpdated = Col_date(dr, "LastUpdated")
            GoogleUID = Col_Str(dr, "GoogleUID", 0)
            GoogleSyncTime = Col_date(dr, "GoogleSyncTime")
            GoogleSyncMaster = Col_Str(dr, "GoogleSyncMaster", 0)
            GoogleEditUrl = Col_Str(dr, "GoogleEditUrl", 0)
            IsRecurring = Col_bool(dr, "IsRecurring")
            TransferStatus = Col_int(dr, "TransferStatus")
            KzOutlookNotSync = Col_bool(dr, "KzOutlookNotSync")
            ParentRecurringGUID = Col_Str(dr, "ParentRecurringGUID", 0)
            LastUpdatedUser = Col_Str(dr, "LastUpdatedUser", 0)
            NoMatch = False
         Else
            NoMatch = True
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      ' The result mirrors NoMatch, so it is True only when a row was read and every column
      ' assignment succeeded.
      Return Not NoMatch
   End Function

   ''' <summary>
   ''' aktuelles Objekt speichern
   ''' </summary>
   ''' <returns>TRUE/FALSE</returns>
   ''' <remarks></remarks>
   Public Function Insert() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Insert "
      Dim bOK As Boolean = False

      Try
         ' Returns True only if the chosen path executed the INSERT and stored the generated key
         ' in the ID property.
         If (dbAdressen.IsMySQL) Then
            bOK = InsertMySQL()
         Else
            bOK = InsertAccess()
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function
   ''' <summary>
   ''' aktuelles Objekt speichern
   ''' </summary>
   ''' <returns>TRUE/FALSE</returns>
   ''' <remarks></remarks>
   Private Function InsertAccess() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.InsertAccess "
      Dim bOK As Boolean = False

      Try
         ' open Connection
         Dim myConn As OleDbConnection = dbAdressen.getConnOleDB
         ' Without a connection nothing is written and the method returns False.
         If Not IsNothing(myConn) Then
            Using myConn
               Dim mySQL As String
               ' ID is left out of the column list because the database assigns it, and GUID is
               ' not in the list either. The remaining properties are written in the order listed
               ' here.
               mySQL = "INSERT INTO " & TableName & " " &
               "([ParentID], [MitarbeiterNr], [KzMitarbeiterFix], [VonDatum], [VonZeit], [BisDatum], [BisZeit], " &
               "[Suchbegriff], [Beschreibung], [MeldeDatumZeit], [ProjektID], [Belegart], [BelegNr], [KzErledigt], " &
               "[KzAufgabe], [MeldeDatum], [MeldeZeit], [AdressNr], [Adressart], [AdressMatchcode], " &
               "[MitarbeiterNrErsteller], [Balkenfarbe], [OLEntryID], [LastUpdated], [GoogleUID], [GoogleSyncTime], " &
               "[GoogleSyncMaster], [GoogleEditUrl], [IsRecurring], [TransferStatus], [KzOutlookNotSync], [ParentRecurringGUID], [LastUpdatedUser]) " &
                      "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
               ' OLE DB binds ? placeholders by position and ignores parameter names. Each Add
               ' below must therefore follow the INSERT's column order exactly: 33 columns, 33
               ' placeholders, 33 parameters.
               Using cmd As New OleDbCommand(mySQL, myConn)
                  cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                  cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                  cmd.Parameters.Add("@KzMitarbeiterFix", OleDb.OleDbType.Boolean).Value = KzMitarbeiterFix
                  ' CmdPars_AddDate and CmdPars_AddTime receive the name without the @ prefix.
                  ' They are called at the matching position because the ? binding depends on call
                  ' order.
                  CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                  CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                  CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                  CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                  ' Text values pass through c_left with a length per column: 50 here, then 15,
                  ' 10, 30, 250, 250, 6, 36 and 50 further down. Beschreibung and GoogleEditUrl
                  ' are sent as LongVarChar without such a limit.
                  cmd.Parameters.Add("@Suchbegriff", OleDb.OleDbType.VarChar).Value = c_left(Suchbegriff, 50)
                  cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                  CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                  cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                  cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                  cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                  cmd.Parameters.Add("@KzErledigt", OleDb.OleDbType.Boolean).Value = KzErledigt
                  cmd.Parameters.Add("@KzAufgabe", OleDb.OleDbType.Boolean).Value = KzAufgabe
                  CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                  ' MeldeZeit is written as a date, matching how ReadData reads it.
                  CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                  cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                  cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                  cmd.Parameters.Add("@AdressMatchcode", OleDb.OleDbType.VarChar).Value = c_left(AdressMatchcode, 30)
                  cmd.Parameters.Add("@MitarbeiterNrErsteller", OleDb.OleDbType.Integer).Value = MitarbeiterNrErsteller
                  cmd.Parameters.Add("@Balkenfarbe", OleDb.OleDbType.Integer).Value = Balkenfarbe
                  cmd.Parameters.Add("@OLEntryID", OleDb.OleDbType.VarChar).Value = c_left(OLEntryID, 250)
                  CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                  cmd.Parameters.Add("@GoogleUID", OleDb.OleDbType.VarChar).Value = c_left(GoogleUID, 250)
                  CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                  cmd.Parameters.Add("@GoogleSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(GoogleSyncMaster, 6)
                  cmd.Parameters.Add("@GoogleEditUrl", OleDb.OleDbType.LongVarChar).Value = GoogleEditUrl
                  cmd.Parameters.Add("@IsRecurring", OleDb.OleDbType.Boolean).Value = IsRecurring
                  cmd.Parameters.Add("@TransferStatus", OleDb.OleDbType.Integer).Value = TransferStatus
                  cmd.Parameters.Add("@KzOutlookNotSync", OleDb.OleDbType.Boolean).Value = KzOutlookNotSync
                  cmd.Parameters.Add("@ParentRecurringGUID", OleDb.OleDbType.VarChar).Value = c_left(ParentRecurringGUID, 36)
                  cmd.Parameters.Add("@LastUpdatedUser", OleDb.OleDbType.VarChar).Value = c_left(LastUpdatedUser, 50)

                  Try
                     myConn.Open()
                     ' ExecuteScalar only runs the statement here, and its result is discarded.
                     cmd.ExecuteScalar()
                     ' The generated key is fetched through the same connection before it is
                     ' closed, so this call has to stay between the INSERT and Close.
                     ID = OleDb_GetAutoID(myConn)
                     myConn.Close()
                     bOK = True
                  Catch ex As Exception
                     ' The connection is closed if Open succeeded before the failure, and the
                     ' method returns False. If the INSERT ran but fetching the key failed, the
                     ' row exists while ID keeps its old value.
                     If Not myConn.State = ConnectionState.Closed Then
                        myConn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function
   ''' <summary>
   ''' This is the same INSERT as InsertAccess, but with named @ parameters, and the command itself
   ''' returns the new key.
   ''' </summary>
   Private Function InsertMySQL() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.InsertMySQL "
      Dim bOK As Boolean = False

      Try
         Dim conn As MySqlConnection = dbAdressen.getConnMySQL
         ' open Connection
         If Not IsNothing(conn) Then
            Using conn
               Dim mySQL As String
               mySQL = "INSERT INTO " & TableName & " " &
               "(`ParentID`, `MitarbeiterNr`, `KzMitarbeiterFix`, `VonDatum`, `VonZeit`, `BisDatum`, `BisZeit`, " &
               "`Suchbegriff`, `Beschreibung`, `MeldeDatumZeit`, `ProjektID`, `Belegart`, `BelegNr`, `KzErledigt`, " &
               "`KzAufgabe`, `MeldeDatum`, `MeldeZeit`, `AdressNr`, `Adressart`, `AdressMatchcode`, " &
               "`MitarbeiterNrErsteller`, `Balkenfarbe`, `OLEntryID`, `LastUpdated`, `GoogleUID`, `GoogleSyncTime`, " &
               "`GoogleSyncMaster`, `GoogleEditUrl`, `IsRecurring`, `TransferStatus`, `KzOutlookNotSync`, `ParentRecurringGUID`, `LastUpdatedUser`) " &
                      "VALUES (@ParentID, @MitarbeiterNr, @KzMitarbeiterFix, @VonDatum, @VonZeit, @BisDatum, @BisZeit, " &
                      "@Suchbegriff, @Beschreibung, @MeldeDatumZeit, @ProjektID, @Belegart, @BelegNr, @KzErledigt, " &
                      "@KzAufgabe, @MeldeDatum, @MeldeZeit, @AdressNr, @Adressart, @AdressMatchcode, " &
                      "@MitarbeiterNrErsteller, @Balkenfarbe, @OLEntryID, @LastUpdated, @GoogleUID, @GoogleSyncTime, " &
                      "@GoogleSyncMaster, @GoogleEditUrl, @IsRecurring, @TransferStatus, @KzOutlookNotSync, @ParentRecurringGUID, @LastUpdatedUser)"

               ' The appended SELECT LAST_INSERT_ID() makes this command return the new
               ' auto-increment key, so ExecuteScalar yields it directly. Both statements run as
               ' one batch on one connection.
               mySQL &= ";SELECT LAST_INSERT_ID();"

               Using cmd As New MySqlCommand(mySQL, conn)
                  ' MySQL binds by name, so the order of these calls need not match the column
                  ' list, but every name must match a placeholder in the SQL. AddWithValue infers
                  ' each database type from the .NET value.
                  cmd.Parameters.AddWithValue("@ParentID", ParentID)
                  cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                  cmd.Parameters.AddWithValue("@KzMitarbeiterFix", KzMitarbeiterFix)
                  CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                  CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                  CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                  CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                  cmd.Parameters.AddWithValue("@Suchbegriff", c_left(Suchbegriff, 50))
                  cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                  CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                  cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                  cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                  cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                  cmd.Parameters.AddWithValue("@KzErledigt", KzErledigt)
                  cmd.Parameters.AddWithValue("@KzAufgabe", KzAufgabe)
                  CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                  CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                  cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                  cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                  cmd.Parameters.AddWithValue("@AdressMatchcode", c_left(AdressMatchcode, 30))
                  cmd.Parameters.AddWithValue("@MitarbeiterNrErsteller", MitarbeiterNrErsteller)
                  cmd.Parameters.AddWithValue("@Balkenfarbe", Balkenfarbe)
                  cmd.Parameters.AddWithValue("@OLEntryID", c_left(OLEntryID, 250))
                  CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                  cmd.Parameters.AddWithValue("@GoogleUID", c_left(GoogleUID, 250))
                  CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                  cmd.Parameters.AddWithValue("@GoogleSyncMaster", c_left(GoogleSyncMaster, 6))
                  cmd.Parameters.AddWithValue("@GoogleEditUrl", GoogleEditUrl)
                  cmd.Parameters.AddWithValue("@IsRecurring", IsRecurring)
                  cmd.Parameters.AddWithValue("@TransferStatus", TransferStatus)
                  cmd.Parameters.AddWithValue("@KzOutlookNotSync", KzOutlookNotSync)
                  cmd.Parameters.AddWithValue("@ParentRecurringGUID", c_left(ParentRecurringGUID, 36))
                  cmd.Parameters.AddWithValue("@LastUpdatedUser", c_left(LastUpdatedUser, 50))

                  Try
                     conn.Open()
                     ' c_int converts the scalar from the SELECT into the new key. Example: if the
                     ' database assigns 42, ExecuteScalar returns 42 and ID becomes 42.
                     ID = c_int(cmd.ExecuteScalar())
                     conn.Close()
                     bOK = True
                  Catch ex As Exception
                     ' On failure ID is unchanged and the method returns False. An error after the
                     ' INSERT itself can still leave a new row behind.
                     If Not conn.State = ConnectionState.Closed Then
                        conn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

   ''' <summary>
   ''' aktuelles Objekt speichern
   ''' </summary>
   ''' <returns>TRUE/FALSE</returns>
   ''' <remarks></remarks>
   Public Function Update() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Update "
      Dim bOK As Boolean = False

      Try
         ' Every mapped column is written to the row whose key equals the current ID. The object
         ' must therefore have been loaded by Read or ReadByFilter, or saved by Insert,
         ' beforehand.
         If (dbAdressen.IsMySQL) Then
            bOK = UpdateMySQL()
         Else
            bOK = UpdateAccess()
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

   Public Function UpdateAccess() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Update "
      Dim bOK As Boolean = False

      Try
         ' open Connection
         Dim myConn As OleDbConnection = dbAdressen.getConnOleDB
         If Not IsNothing(myConn) Then
            Using myConn
               Dim mySQL As String
               ' The key is concatenated into the WHERE clause, while all other values are bound
               ' as parameters. With ID still 0 the statement targets the row with key 0.
               mySQL = "UPDATE " & TableName & " SET " & _
               " [ParentID] = ?" &
                 ", [MitarbeiterNr] = ?" &
                 ", [KzMitarbeiterFix] = ?" &
                 ", [VonDatum] = ?" &
                 ", [VonZeit] = ?" &
                 ", [BisDatum] = ?" &
                 ", [BisZeit] = ?" &
                 ", [Suchbegriff] = ?" &
                 ", [Beschreibung] = ?" &
                 ", [MeldeDatumZeit] = ?" &
                 ", [ProjektID] = ?" &
                 ", [Belegart] = ?" &
                 ", [BelegNr] = ?" &
                 ", [KzErledigt] = ?" &
                 ", [KzAufgabe] = ?" &
                 ", [MeldeDatum] = ?" &
                 ", [MeldeZeit] = ?" &
                 ", [AdressNr] = ?" &
                 ", [Adressart] = ?" &
                 ", [AdressMatchcode] = ?" &
                 ", [MitarbeiterNrErsteller] = ?" &
                 ", [Balkenfarbe] = ?" &
                 ", [OLEntryID] = ?" &
                 ", [LastUpdated] = ?" &
                 ", [GoogleUID] = ?" &
                 ", [GoogleSyncTime] = ?" &
                 ", [GoogleSyncMaster] = ?" &
                 ", [GoogleEditUrl] = ?" &
                 ", [IsRecurring] = ?" &
                 ", [TransferStatus] = ?" &
                 ", [KzOutlookNotSync] = ?" &
                 ", [ParentRecurringGUID] = ?" &
                 ", [LastUpdatedUser] = ? " &
                     " WHERE ID = " & ID
               ' As in InsertAccess, the ? placeholders bind by position, so the Add order below
               ' must follow the SET list exactly.
               Using cmd As New OleDbCommand(mySQL, myConn)
                  cmd.Parameters.Add("@ParentID", OleDb.OleDbType.Integer).Value = ParentID
                  cmd.Parameters.Add("@MitarbeiterNr", OleDb.OleDbType.Integer).Value = MitarbeiterNr
                  cmd.Parameters.Add("@KzMitarbeiterFix", OleDb.OleDbType.Boolean).Value = KzMitarbeiterFix
                  CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                  CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                  CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                  CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                  cmd.Parameters.Add("@Suchbegriff", OleDb.OleDbType.VarChar).Value = c_left(Suchbegriff, 50)
                  cmd.Parameters.Add("@Beschreibung", OleDb.OleDbType.LongVarChar).Value = Beschreibung
                  CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                  cmd.Parameters.Add("@ProjektID", OleDb.OleDbType.Integer).Value = ProjektID
                  cmd.Parameters.Add("@Belegart", OleDb.OleDbType.VarChar).Value = c_left(Belegart, 15)
                  cmd.Parameters.Add("@BelegNr", OleDb.OleDbType.Integer).Value = BelegNr
                  cmd.Parameters.Add("@KzErledigt", OleDb.OleDbType.Boolean).Value = KzErledigt
                  cmd.Parameters.Add("@KzAufgabe", OleDb.OleDbType.Boolean).Value = KzAufgabe
                  CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                  CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                  cmd.Parameters.Add("@AdressNr", OleDb.OleDbType.Integer).Value = AdressNr
                  cmd.Parameters.Add("@Adressart", OleDb.OleDbType.VarChar).Value = c_left(Adressart, 10)
                  cmd.Parameters.Add("@AdressMatchcode", OleDb.OleDbType.VarChar).Value = c_left(AdressMatchcode, 30)
                  cmd.Parameters.Add("@MitarbeiterNrErsteller", OleDb.OleDbType.Integer).Value = MitarbeiterNrErsteller
                  cmd.Parameters.Add("@Balkenfarbe", OleDb.OleDbType.Integer).Value = Balkenfarbe
                  cmd.Parameters.Add("@OLEntryID", OleDb.OleDbType.VarChar).Value = c_left(OLEntryID, 250)
                  CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                  cmd.Parameters.Add("@GoogleUID", OleDb.OleDbType.VarChar).Value = c_left(GoogleUID, 250)
                  CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                  cmd.Parameters.Add("@GoogleSyncMaster", OleDb.OleDbType.VarChar).Value = c_left(GoogleSyncMaster, 6)
                  cmd.Parameters.Add("@GoogleEditUrl", OleDb.OleDbType.LongVarChar).Value = GoogleEditUrl
                  cmd.Parameters.Add("@IsRecurring", OleDb.OleDbType.Boolean).Value = IsRecurring
                  cmd.Parameters.Add("@TransferStatus", OleDb.OleDbType.Integer).Value = TransferStatus
                  cmd.Parameters.Add("@KzOutlookNotSync", OleDb.OleDbType.Boolean).Value = KzOutlookNotSync
                  cmd.Parameters.Add("@ParentRecurringGUID", OleDb.OleDbType.VarChar).Value = c_left(ParentRecurringGUID, 36)
                  cmd.Parameters.Add("@LastUpdatedUser", OleDb.OleDbType.VarChar).Value = c_left(LastUpdatedUser, 50)

                  Try
                     myConn.Open()
                     ' True afterwards means only that no exception was thrown. No row count is
                     ' checked, so an UPDATE that matches no row, for example an unknown ID, still
                     ' yields True.
                     cmd.ExecuteScalar()
                     myConn.Close()
                     bOK = True
                  Catch ex As Exception
                     If Not myConn.State = ConnectionState.Closed Then
                        myConn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function
   ''' <summary>
   ''' This is the named-parameter counterpart of UpdateAccess. The key again goes into the WHERE
   ''' clause as text.
   ''' </summary>
   Private Function UpdateMySQL() As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Update "
      Dim bOK As Boolean = False

      Try
         Dim conn As MySqlConnection = dbAdressen.getConnMySQL
         ' open Connection
         If Not IsNothing(conn) Then
            Using conn
               Dim mySQL As String
               mySQL = "UPDATE " & TableName & " SET " & _
               " `ParentID`=@ParentID" &
                 ", `MitarbeiterNr`=@MitarbeiterNr" &
                 ", `KzMitarbeiterFix`=@KzMitarbeiterFix" &
                 ", `VonDatum`=@VonDatum" &
                 ", `VonZeit`=@VonZeit" &
                 ", `BisDatum`=@BisDatum" &
                 ", `BisZeit`=@BisZeit" &
                 ", `Suchbegriff`=@Suchbegriff" &
                 ", `Beschreibung`=@Beschreibung" &
                 ", `MeldeDatumZeit`=@MeldeDatumZeit" &
                 ", `ProjektID`=@ProjektID" &
                 ", `Belegart`=@Belegart" &
                 ", `BelegNr`=@BelegNr" &
                 ", `KzErledigt`=@KzErledigt" &
                 ", `KzAufgabe`=@KzAufgabe" &
                 ", `MeldeDatum`=@MeldeDatum" &
                 ", `MeldeZeit`=@MeldeZeit" &
                 ", `AdressNr`=@AdressNr" &
                 ", `Adressart`=@Adressart" &
                 ", `AdressMatchcode`=@AdressMatchcode" &
                 ", `MitarbeiterNrErsteller`=@MitarbeiterNrErsteller" &
                 ", `Balkenfarbe`=@Balkenfarbe" &
                 ", `OLEntryID`=@OLEntryID" &
                 ", `LastUpdated`=@LastUpdated" &
                 ", `GoogleUID`=@GoogleUID" &
                 ", `GoogleSyncTime`=@GoogleSyncTime" &
                 ", `GoogleSyncMaster`=@GoogleSyncMaster" &
                 ", `GoogleEditUrl`=@GoogleEditUrl" &
                 ", `IsRecurring`=@IsRecurring" &
                 ", `TransferStatus`=@TransferStatus" &
                 ", `KzOutlookNotSync`=@KzOutlookNotSync" &
                 ", `ParentRecurringGUID`=@ParentRecurringGUID" &
                 ", `LastUpdatedUser`=@LastUpdatedUser " &
                     " WHERE ID = " & ID
               ' Parameters bind by name here, so each @ name below must appear in the SET list
               ' above.
               Using cmd As New MySqlCommand(mySQL, conn)
                  cmd.Parameters.AddWithValue("@ParentID", ParentID)
                  cmd.Parameters.AddWithValue("@MitarbeiterNr", MitarbeiterNr)
                  cmd.Parameters.AddWithValue("@KzMitarbeiterFix", KzMitarbeiterFix)
                  CmdPars_AddDate(cmd, "VonDatum", VonDatum)
                  CmdPars_AddTime(cmd, "VonZeit", VonZeit)
                  CmdPars_AddDate(cmd, "BisDatum", BisDatum)
                  CmdPars_AddTime(cmd, "BisZeit", BisZeit)
                  cmd.Parameters.AddWithValue("@Suchbegriff", c_left(Suchbegriff, 50))
                  cmd.Parameters.AddWithValue("@Beschreibung", Beschreibung)
                  CmdPars_AddDate(cmd, "MeldeDatumZeit", MeldeDatumZeit)
                  cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
                  cmd.Parameters.AddWithValue("@Belegart", c_left(Belegart, 15))
                  cmd.Parameters.AddWithValue("@BelegNr", BelegNr)
                  cmd.Parameters.AddWithValue("@KzErledigt", KzErledigt)
                  cmd.Parameters.AddWithValue("@KzAufgabe", KzAufgabe)
                  CmdPars_AddDate(cmd, "MeldeDatum", MeldeDatum)
                  CmdPars_AddDate(cmd, "MeldeZeit", MeldeZeit)
                  cmd.Parameters.AddWithValue("@AdressNr", AdressNr)
                  cmd.Parameters.AddWithValue("@Adressart", c_left(Adressart, 10))
                  cmd.Parameters.AddWithValue("@AdressMatchcode", c_left(AdressMatchcode, 30))
                  cmd.Parameters.AddWithValue("@MitarbeiterNrErsteller", MitarbeiterNrErsteller)
                  cmd.Parameters.AddWithValue("@Balkenfarbe", Balkenfarbe)
                  cmd.Parameters.AddWithValue("@OLEntryID", c_left(OLEntryID, 250))
                  CmdPars_AddDate(cmd, "LastUpdated", LastUpdated)
                  cmd.Parameters.AddWithValue("@GoogleUID", c_left(GoogleUID, 250))
                  CmdPars_AddDate(cmd, "GoogleSyncTime", GoogleSyncTime)
                  cmd.Parameters.AddWithValue("@GoogleSyncMaster", c_left(GoogleSyncMaster, 6))
                  cmd.Parameters.AddWithValue("@GoogleEditUrl", GoogleEditUrl)
                  cmd.Parameters.AddWithValue("@IsRecurring", IsRecurring)
                  cmd.Parameters.AddWithValue("@TransferStatus", TransferStatus)
                  cmd.Parameters.AddWithValue("@KzOutlookNotSync", KzOutlookNotSync)
                  cmd.Parameters.AddWithValue("@ParentRecurringGUID", c_left(ParentRecurringGUID, 36))
                  cmd.Parameters.AddWithValue("@LastUpdatedUser", c_left(LastUpdatedUser, 50))

                  Try
                     conn.Open()
                     ' As on the Access path, success means only that no exception occurred,
                     ' whether or not a row matched.
                     cmd.ExecuteScalar()
                     conn.Close()
                     bOK = True
                  Catch ex As Exception
                     If Not conn.State = ConnectionState.Closed Then
                        conn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

   ''' <summary>
   ''' Objekt aus DB löschen
   ''' </summary>
   ''' <returns>TRUE/FALSE</returns>
   ''' <remarks></remarks>
   Public Function DeleteByFilter(sFilter As String) As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.DeleteByFilter "
      Dim bOK As Boolean = False

      Try
         ' Deletes every row matching sFilter, not just the current object. The object's
         ' properties, including ID, are left unchanged.
         If (dbAdressen.IsMySQL) Then
            bOK = DeleteByFilterMySQL(sFilter)
         Else
            bOK = DeleteByFilterAccess(sFilter)
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

   ''' <summary>
   ''' Objekat aus DB löschen
   ''' </summary>
   ''' <param name="sFilter"></param>
   ''' <returns>True bei Erfolg</returns>
   ''' <remarks></remarks>
   Private Function DeleteByFilterAccess(sFilter As String) As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.DeleteByFilterMySQL "
      Dim bOK As Boolean = False

      Try
         Dim myConn As OleDbConnection = dbAdressen.getConnOleDB
         If Not IsNothing(myConn) Then

            Using myConn
               ' modDB.SQL_GetDelStr builds the DELETE from the table name and the caller's filter
               ' text. Because the filter is SQL text, its syntax has to suit the active database.
               Dim mySQL As String = modDB.SQL_GetDelStr(TableName, sFilter)
               Using cmd As New OleDbCommand(mySQL, myConn)

                  Try
                     myConn.Open()
                     ' True after this means the statement ran, and zero deleted rows still counts
                     ' as success.
                     cmd.ExecuteScalar()
                     myConn.Close()
                     bOK = True

                  Catch ex As Exception
                     If Not myConn.State = ConnectionState.Closed Then
                        myConn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

   ''' <summary>
   ''' This mirrors DeleteByFilterAccess on a MySQL connection, with the same filter handling and
   ''' the same meaning of the result.
   ''' </summary>
   Private Function DeleteByFilterMySQL(sFilter As String) As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.DeleteByFilterAccess "
      Dim bOK As Boolean = False

      Try
         Dim conn As MySqlConnection = dbAdressen.getConnMySQL
         If Not IsNothing(conn) Then

            Using conn
               ' The same delete builder is used, so the filter must now be valid MySQL.
               Dim mySQL As String = modDB.SQL_GetDelStr(TableName, sFilter)
               Using cmd As New MySqlCommand(mySQL, conn)

                  Try
                     conn.Open()
                     cmd.ExecuteScalar()
                     conn.Close()
                     bOK = True

                  Catch ex As Exception
                     If Not conn.State = ConnectionState.Closed Then
                        conn.Close()
                     End If
                     modSonst.msgError(ex, "")
                  End Try
               End Using
            End Using
         End If

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return bOK
   End Function

End Class
