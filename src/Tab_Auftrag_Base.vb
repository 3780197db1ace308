Option Compare Text

Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

''' <summary>
''' Reads, inserts, updates and deletes records of a table chosen by Belegart, and holds every
''' column in a public property so a caller can load a row, edit it and write it back. Init must run
''' first because it sets TableName and dbBeleg. Each public operation then dispatches on
''' dbBeleg.IsMySQL to an OLE DB variant with positional ? parameters or a MySQL variant with named
''' @ parameters. Reads copy only the first matching row and set NoMatch. Errors go to msgError
''' instead of being thrown, so callers see failure only through the Boolean results and NoMatch.
''' </summary>
Public MustInherit Class Tab_Auftrag_Base
	''' <summary>
	''' Document kind passed to Init, where it selects dbBeleg and DBGrp and, joined with Zus, forms
	''' TableName.
	''' </summary>
	Public Property Belegart As String = ""
	''' <summary>
	''' Set only by Init, from dbAngebot, dbAuftrag and the like. Every read and write dereferences
	''' it first, so Init must have matched a kind before any of them runs.
	''' </summary>
	Public Property dbBeleg As DB
	''' <summary>
	''' Suffix appended to Belegart to form TableName. Init is the only place that reads it, so a
	''' value set after construction takes effect only on the next Init, for example through Read.
	''' With Zus = "_M" and Belegart "Auftrag", TableName becomes "Auftrag_M".
	''' </summary>
	Public Property Zus As String = ""
	''' <summary>
	''' Group name handed to DB_Check_Init. It differs from Belegart for some kinds: "Lieferschein"
	''' gives "Liefers", "Gutschrift" gives "Gutschr" and "WaBericht" gives "Wartung".
	''' </summary>
	Public Property DBGrp As String = ""

	''' <summary>
	''' Table name used by every statement in this class. It is concatenated into the SQL without
	''' brackets or backticks, so it must be a name the database accepts as written.
	''' </summary>
	Public Property TableName As String = ""
	''' <summary>
	''' True after a read that copied no row. Each reader sets it to True before querying and back
	''' to False only after copying a row, and Read and ReadByFilter return its negation.
	''' </summary>
	Public Property NoMatch As Boolean = False

	''' <summary>
	''' Key of the record. The constructor and Read filter on "Nr = " &amp; Nr, Update targets the
	''' row with this Nr, and Insert writes it as given instead of generating one.
	''' </summary>
	Public Property Nr As Integer = 0 	'Nr
	Public Property ProjektID As Integer = 0 	'ProjektID
	Public Property Belegtext As String = "" 	'Belegtext
	''' <summary>
	''' Date properties without an initializer start at Date's default, midnight on 1 January of
	''' year 1, until a read or the caller sets them.
	''' </summary>
	Public Property Datum As Date 	'Datum
	Public Property UnserZeichen As String = "" 	'UnserZeichen
	Public Property Sachbearbeiter As String = "" 	'Sachbearbeiter
	Public Property KundenNr As Integer = 0 	'KundenNr
	Public Property Matchcode As String = "" 	'Matchcode
	Public Property Name1 As String = "" 	'Name1
	Public Property Name2 As String = "" 	'Name2
	Public Property Name3 As String = "" 	'Name3
	Public Property Strasse As String = "" 	'Straße
	Public Property SPLZ As String = "" 	'S-PLZ
	Public Property SOrt As String = "" 	'S-Ort
	Public Property Ansprechpartner As String = "" 	'Ansprechpartner
	Public Property Objekt As String = "" 	'Objekt
	Public Property ObjID As Integer = 0 	'ObjID
	Public Property ObjMatchcode As String = "" 	'ObjMatchcode
	Public Property ObjName1 As String = "" 	'ObjName1
	Public Property ObjName2 As String = "" 	'ObjName2
	Public Property ObjName3 As String = "" 	'ObjName3
	Public Property ObjStrasse As String = "" 	'ObjStraße
	Public Property ObjSPLZ As String = "" 	'ObjS-PLZ
	Public Property ObjSOrt As String = "" 	'ObjS-Ort
	Public Property ObjAnsprechpartner As String = "" 	'ObjAnsprechpartner
	Public Property AnlID As Integer = 0 	'AnlID
	''' <summary>
	''' Vortext, Nachtext, Vortext2 and Notiz are the only text values sent as LongVarChar on OLE
	''' DB. They are also the only text values not passed through c_left, in either variant.
	''' </summary>
	Public Property Vortext As String = "" 	'Vortext
	Public Property Nachtext As String = "" 	'Nachtext
	Public Property Erloeskonto As String = "" 	'Erlöskonto
	Public Property PreislisteNr As Integer = 0 	'PreislisteNr
	Public Property LohnHptGrp As Integer = 0 	'LohnHptGrp
	Public Property LohnGrp As Integer = 0 	'LohnGrp
	Public Property StdME As String = "" 	'StdME
	''' <summary>
	''' The four Kz flags are read with Col_bool. On OLE DB they are bound as OleDbType.Boolean,
	''' while on MySQL AddWithValue takes the Boolean value directly.
	''' </summary>
	Public Property KzAutoNum As Boolean = False 	'KzAutoNum
	Public Property Kzuebernommen As Boolean = False 	'KzÜbernommen
	Public Property KzCuAufschlag As Boolean = False 	'KzCuAufschlag
	Public Property KzListenpreis As Boolean = False 	'KzListenpreis
	Public Property RabattHptGrp As String = "" 	'RabattHptGrp
	Public Property Flag As Integer = 0 	'Flag
	Public Property Vortext2 As String = "" 	'Vortext2
	Public Property Kostenstelle As String = "" 	'Kostenstelle
	Public Property MitarbNr As Integer = 0 	'MitarbNr
	Public Property AuftragErteiltdurch As String = "" 	'AuftragErteiltdurch
	Public Property MontageStelle As String = "" 	'MontageStelle

	Public Property Abgeschlossen As Date 	'Abgeschlossen
	Public Property Notiz As String = "" 	'Notiz
	Public Property Tel1 As String = "" 	'Tel1
	Public Property ObjTel1 As String = "" 	'ObjTel1
	Public Property AutoNumStep As Integer = 0 	'AutoNumStep
	Public Property Anrede As String = "" 	'Anrede
	Public Property ObjAnrede As String = "" 	'ObjAnrede
	Public Property Zahlziel As Integer = 0 	'Zahlziel
	''' <summary>
	''' Three numbered pairs, each an Integer SkontoTage value and a Double Skontosatz value, are
	''' read and written side by side in the order 1, 2, 3.
	''' </summary>
	Public Property SkontoTage As Integer = 0 	'SkontoTage
	Public Property Skontosatz As Double = 0 	'Skontosatz
	Public Property SkontoTage2 As Integer = 0 	'SkontoTage2
	Public Property Skontosatz2 As Double = 0 	'Skontosatz2
	Public Property SkontoTage3 As Integer = 0 	'SkontoTage3
	Public Property Skontosatz3 As Double = 0 	'Skontosatz3
	Public Property Kategorie As String = "" 	'Kategorie
	Public Property Status As String = "" 	'Status
	Public Property MwSt As Double = 0 	'MwSt%
	Public Property AufschlagMat As Double = 0 	'AufschlagMat
	Public Property CuNotierung As Double = 0 	'CuNotierung
	Public Property Briefanrede As String = "" 	'Briefanrede
	Public Property objBriefanrede As String = "" 	'objBriefanrede
	Public Property ErloesGrp As Integer = 0 	'ErlösGrp
	Public Property AufschlagMasch As Double = 0 	'AufschlagMasch
	Public Property AufschlagFremd As Double = 0 	'AufschlagFremd
	Public Property AufschlagLohn As Double = 0 	'AufschlagLohn
	Public Property PlanDatum As Date 	'PlanDatum
	Public Property PlanZeit As String = "" 	'PlanZeit
	Public Property NrTempMobil As String = "" 	'NrTempMobil
	Public Property StatusAbarbeitung As String = "" 	'StatusAbarbeitung
	Public Property StatusAbarbeitungU As String = "" 	'StatusAbarbeitungU
	Public Property StatusDatumZeit As Date 	'StatusDatumZeit
	Public Property Wiedervorlage As Date 	'Wiedervorlage
	Public Property LastUpdateMobil As Date 	'LastUpdateMobil
	Public Property LastUpdateFirma As Date 	'LastUpdateFirma
	Public Property MitarbNrMobil As Integer = 0 	'MitarbNrMobil

	''' <summary>
	''' Sets up the table name and the database handle only. No row is read, so every column
	''' property keeps its initializer value, which is the starting point for building a new record
	''' for Insert.
	''' </summary>
	Public Sub New(sBelegart As String)
		Init(sBelegart)
	End Sub

	''' <summary>
	''' Loads record _Nr at construction. A constructor cannot return a result, so the caller checks
	''' NoMatch afterwards. With _Nr = 1234 the read runs SELECT * FROM &lt;TableName&gt; WHERE Nr =
	''' 1234, and NoMatch stays True if no such row exists.
	''' </summary>
	Public Sub New(sBelegart As String, _Nr As Integer)
		Dim sSQL As String
		Dim sSub As String = "Sub Tab_Auftrag_Base.new "

		Try
			' Init must come before the read because ReadByFilter needs dbBeleg and TableName.
			Init(sBelegart)
			' Nr is set before reading, so it still holds the requested number when nothing is
			' found.
			Nr = _Nr
			sSQL = "Nr = " & Nr
			ReadByFilter(sSQL, "")
		Catch ex As Exception
			msgError(ex, "")
		End Try
	End Sub

	''' <summary>
	''' Derives the table name and the database handle from the document kind. Under Option Compare
	''' Text, the Select Case compares without regard to case, so "auftrag" selects the same branch
	''' as "Auftrag". A kind with no matching Case leaves DBGrp and dbBeleg as they were.
	''' </summary>
	Public Sub Init(sBelegart As String)

		Dim sSub As String = "Sub Tab_Auftrag_Base.Init " & sBelegart
		Try

			' TableName is built from Belegart and the current Zus. When Init runs from a
			' constructor, Zus is still "", because Zus can only be assigned once construction has
			' finished.
			Belegart = sBelegart

			'Table Zusatz, z.B. Migration
			TableName = Belegart & Zus


			Select Case sBelegart
				Case "Angebot"
					DBGrp = "Angebot"
					' Every branch calls DB_Check_Init with the group name first and only then
					' copies the matching handle into dbBeleg.
					DB_Check_Init(DBGrp)
					dbBeleg = dbAngebot
				Case "Auftrag"
					DBGrp = "Auftrag"
					DB_Check_Init(DBGrp)
					dbBeleg = dbAuftrag
				Case "Lieferschein"
					DBGrp = "Liefers"
					DB_Check_Init(DBGrp)
					dbBeleg = dbLiefers
				Case "Rechnung"
					DBGrp = "Rechnung"
					DB_Check_Init(DBGrp)
					dbBeleg = dbRechnung
				Case "Gutschrift"
					DBGrp = "Gutschr"
					DB_Check_Init(DBGrp)
					dbBeleg = dbGutschr
				Case "WaBericht"
					DBGrp = "Wartung"
					DB_Check_Init(DBGrp)
					dbBeleg = dbWartung
			End Select

		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Sub

	''' <summary>
	''' Re-initialises for sBelegart, so one object can be reused for another kind or a changed Zus,
	''' and then loads record _Nr. Returns True when a row was copied. On a miss, every property
	''' except Nr keeps its earlier value, so check the result before using them.
	''' </summary>
	Public Function Read(sBelegart As String, _Nr As Integer) As Boolean
		Dim sSub As String = "Function Tab_Auftrag.Read "

		Try
			' Init runs on every Read, so TableName picks up any Zus assigned since construction.
			Init(sBelegart)
			Nr = _Nr
			Dim sFilter = "Nr = " & Nr
			Call ReadByFilter(sFilter, "")
		Catch ex As Exception
			msgError(ex, "")
		End Try

		' If Init or the read throws, msgError handles it and the result comes from whatever
		' NoMatch holds at that point.
		Return Not NoMatch

	End Function

	''' <summary>
	''' Dispatches to the OLE DB or MySQL reader. sFilter is WHERE text without the keyword, e.g.
	''' "KundenNr = 5", and sOrderBy is ORDER BY text such as "Datum DESC". Only the first returned
	''' row is copied, so sOrderBy decides which of several matches is loaded. Those two arguments
	''' together load the row with the latest Datum among those with KundenNr 5.
	''' </summary>
	Public Function ReadByFilter(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim sSub As String = "Function Tab_Auftrag.ReadByFilter " & sFilter
		Try

			' Both readers set NoMatch and copy the same columns into the same properties, so
			' callers need not know which database is in use.
			If dbBeleg.IsMySQL Then
				ReadByFilterMySQL(sFilter, sOrderBy)
			Else
				ReadByFilterAccess(sFilter, sOrderBy)
			End If


		Catch ex As Exception
			msgError(ex, "")
		End Try

		' Returns the negation of NoMatch as left by the reader; the readers' own return values
		' are not used here.
		Return Not NoMatch

	End Function


	''' <summary>
	''' Builds SELECT * FROM TableName, adds WHERE and ORDER BY only when their texts are non-empty,
	''' and copies the first row into the properties.
	''' </summary>
	Private Function ReadByFilterAccess(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim sSub As String = "Function Tab_Auftrag.ReadByFilterAccess " & sFilter

		Try
			' The row counts as missing until one is copied, so every failure path below leaves
			' the result False.
			NoMatch = True

			Dim OleDBconn As System.Data.OleDb.OleDbConnection
			' getConnOleDB supplies the connection. When it returns Nothing, the whole read is
			' skipped and NoMatch stays True.
			OleDBconn = dbBeleg.getConnOleDB
			If Not IsNothing(OleDBconn) Then

				' The Using disposes the connection object obtained from getConnOleDB when this
				' method leaves the block.
				Using clCon As OleDbConnection = OleDBconn

					Dim sSQL As String = "SELECT * FROM " & TableName
					Dim sWhere As String

					If Not Len(sFilter) = 0 Then
						' Every * anywhere in the filter text becomes %, so a caller can write
						' Access-style wildcards: "Matchcode LIKE 'MU*'" becomes "Matchcode LIKE
						' 'MU%'".
						sFilter = Replace(sFilter, "*", "%")
						sWhere = " WHERE " & sFilter
						sSQL = sSQL & sWhere
					End If

					' With both texts empty, the statement is just SELECT * FROM TableName, and
					' whichever row the database returns first is loaded.
					If Not Len(sOrderBy) = 0 Then
						sSQL = sSQL & " ORDER BY " & sOrderBy
					End If

					' The command is built on the same connection object that clCon refers to, so
					' opening clCon opens the command's connection.
					Using cmd As OleDbCommand = New OleDbCommand(sSQL, OleDBconn)
						Try
							' The connection is opened only inside this inner Try, so open and
							' query errors reach msgError here. The Using blocks still dispose the
							' command and the connection either way.
							clCon.Open()
							Dim dr As OleDbDataReader = cmd.ExecuteReader

							' Each Col_ call gets the reader and the exact column name. Names with
							' ß, Ü, % or hyphens are written exactly as they are stored in the
							' table.
							Do While dr.Read

								' Nr is overwritten too. A filter that is not on Nr therefore
								' leaves the key of the loaded row in Nr, which a later Update
								' then targets.
								Nr = Col_int(dr, "Nr")

								ProjektID = Col_int(dr, "ProjektID")
								Belegtext = Col_Str(dr, "Belegtext", 0)
								Datum = Col_date(dr, "Datum")
								UnserZeichen = Col_Str(dr, "UnserZeichen", 0)
								Sachbearbeiter = Col_Str(dr, "Sachbearbeiter", 0)
								KundenNr = Col_int(dr, "KundenNr")
								Matchcode = Col_Str(dr, "Matchcode", 0)
								Name1 = Col_Str(dr, "Name1", 0)
								Name2 = Col_Str(dr, "Name2", 0)
								Name3 = Col_Str(dr, "Name3", 0)
								Strasse = Col_Str(dr, "Straße", 0)
								SPLZ = Col_Str(dr, "S-PLZ", 0)
								SOrt = Col_Str(dr, "S-Ort", 0)
								Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
								Objekt = Col_Str(dr, "Objekt", 0)
								ObjID = Col_int(dr, "ObjID")
								ObjMatchcode = Col_Str(dr, "ObjMatchcode", 0)
								ObjName1 = Col_Str(dr, "ObjName1", 0)
								ObjName2 = Col_Str(dr, "ObjName2", 0)
								ObjName3 = Col_Str(dr, "ObjName3", 0)
								ObjStrasse = Col_Str(dr, "ObjStraße", 0)
								ObjSPLZ = Col_Str(dr, "ObjS-PLZ", 0)
								ObjSOrt = Col_Str(dr, "ObjS-Ort", 0)
								ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner", 0)
								AnlID = Col_int(dr, "AnlID")
								Vortext = Col_Str(dr, "Vortext", 0)
								Nachtext = Col_Str(dr, "Nachtext", 0)
								Erloeskonto = Col_Str(dr, "Erlöskonto", 0)
								PreislisteNr = Col_int(dr, "PreislisteNr")
								LohnHptGrp = Col_int(dr, "LohnHptGrp")
								LohnGrp = Col_int(dr, "LohnGrp")
								StdME = Col_Str(dr, "StdME", 0)
								KzAutoNum = Col_bool(dr, "KzAutoNum")
								Kzuebernommen = Col_bool(dr, "KzÜbernommen")
								KzCuAufschlag = Col_bool(dr, "KzCuAufschlag")
								KzListenpreis = Col_bool(dr, "KzListenpreis")
								RabattHptGrp = Col_Str(dr, "RabattHptGrp", 0)
								Flag = Col_int(dr, "Flag")
								Vortext2 = Col_Str(dr, "Vortext2", 0)
								Kostenstelle = Col_Str(dr, "Kostenstelle", 0)
								MitarbNr = Col_int(dr, "MitarbNr")
								AuftragErteiltdurch = Col_Str(dr, "AuftragErteiltdurch", 0)
								MontageStelle = Col_Str(dr, "MontageStelle", 0)

								Abgeschlossen = Col_date(dr, "Abgeschlossen")
								Notiz = Col_Str(dr, "Notiz", 0)
								Tel1 = Col_Str(dr, "Tel1", 0)
								ObjTel1 = Col_Str(dr, "ObjTel1", 0)
								AutoNumStep = Col_int(dr, "AutoNumStep")
								Anrede = Col_Str(dr, "Anrede", 0)
								ObjAnrede = Col_Str(dr, "ObjAnrede", 0)
								Zahlziel = Col_int(dr, "Zahlziel")
								SkontoTage = Col_int(dr, "SkontoTage")
								Skontosatz = Col_dbl(dr, "Skontosatz")
								SkontoTage2 = Col_int(dr, "SkontoTage2")
								Skontosatz2 = Col_dbl(dr, "Skontosatz2")
								SkontoTage3 = Col_int(dr, "SkontoTage3")
								Skontosatz3 = Col_dbl(dr, "Skontosatz3")
								Kategorie = Col_Str(dr, "Kategorie", 0)
								Status = Col_Str(dr, "Status", 0)
								MwSt = Col_dbl(dr, "MwSt%")
								AufschlagMat = Col_dbl(dr, "AufschlagMat")
								CuNotierung = Col_dbl(dr, "CuNotierung")
								Briefanrede = Col_Str(dr, "Briefanrede", 0)
								objBriefanrede = Col_Str(dr, "objBriefanrede", 0)
								ErloesGrp = Col_int(dr, "ErlösGrp")
								AufschlagMasch = Col_dbl(dr, "AufschlagMasch")
								AufschlagFremd = Col_dbl(dr, "AufschlagFremd")
								AufschlagLohn = Col_dbl(dr, "AufschlagLohn")
								PlanDatum = Col_date(dr, "PlanDatum")
								PlanZeit = Col_Str(dr, "PlanZeit", 0)
								NrTempMobil = Col_Str(dr, "NrTempMobil", 0)
								StatusAbarbeitung = Col_Str(dr, "StatusAbarbeitung", 0)
								StatusAbarbeitungU = Col_Str(dr, "StatusAbarbeitungU", 0)
								StatusDatumZeit = Col_date(dr, "StatusDatumZeit")
								Wiedervorlage = Col_date(dr, "Wiedervorlage")
								LastUpdateMobil = Col_date(dr, "LastUpdateMobil")
								LastUpdateFirma = Col_date(dr, "LastUpdateFirma")
								MitarbNrMobil = Col_int(dr, "MitarbNrMobil")
								' Set only after every column has been copied. An exception while
								' copying leaves NoMatch True even if some properties have already
								' changed.
								NoMatch = False
								' Leaves the loop after the first row, so any further matches are
								' ignored.
								Exit Do
							Loop

							' Reached only when the query succeeded. On an error, the enclosing
							' Using disposes the connection instead.
							clCon.Close()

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
	''' MySQL counterpart of ReadByFilterAccess with the same filter, ordering and first-row rules.
	''' Only the connection, command and reader types differ, so any change to the column list must
	''' be made in both.
	''' </summary>
	Private Function ReadByFilterMySQL(sFilter As String, Optional sOrderBy As String = "") As Boolean
		Dim sSub As String = "Function Tab_Auftrag.Read " & sFilter

		Try
			NoMatch = True

			Dim OleDBconn As MySqlConnection
			' Same check as the OLE DB reader: with no MySQL connection there is no query and the
			' result is False.
			OleDBconn = dbBeleg.getConnMySQL
			If Not IsNothing(OleDBconn) Then

				Using clCon As MySqlConnection = OleDBconn

					' Assembled exactly as in the OLE DB reader. For TableName "Angebot", filter
					' "Nr = 3" and an empty order, the text is SELECT * FROM Angebot WHERE Nr = 3.
					Dim sSQL As String = "SELECT * FROM " & TableName
					Dim sWhere As String

					If Not Len(sFilter) = 0 Then
						' Same * to % replacement as the OLE DB reader, so one filter string works
						' against either database.
						sFilter = Replace(sFilter, "*", "%")
						sWhere = " WHERE " & sFilter
						sSQL = sSQL & sWhere
					End If

					If Not Len(sOrderBy) = 0 Then
						sSQL = sSQL & " ORDER BY " & sOrderBy
					End If


					Using cmd As MySqlCommand = New MySqlCommand(sSQL, OleDBconn)
						Try
							' Open and query errors are caught and reported here, and the Using
							' blocks dispose the command and the connection either way.
							clCon.Open()
							Dim dr As MySqlDataReader = cmd.ExecuteReader

							' The column mapping below mirrors the OLE DB reader line for line;
							' keep the two in step when a column is added.
							Do While dr.Read

								Nr = Col_int(dr, "Nr")

								ProjektID = Col_int(dr, "ProjektID")
								Belegtext = Col_Str(dr, "Belegtext", 0)
								Datum = Col_date(dr, "Datum")
								UnserZeichen = Col_Str(dr, "UnserZeichen", 0)
								Sachbearbeiter = Col_Str(dr, "Sachbearbeiter", 0)
								KundenNr = Col_int(dr, "KundenNr")
								Matchcode = Col_Str(dr, "Matchcode", 0)
								Name1 = Col_Str(dr, "Name1", 0)
								Name2 = Col_Str(dr, "Name2", 0)
								Name3 = Col_Str(dr, "Name3", 0)
								Strasse = Col_Str(dr, "Straße", 0)
								SPLZ = Col_Str(dr, "S-PLZ", 0)
								SOrt = Col_Str(dr, "S-Ort", 0)
								Ansprechpartner = Col_Str(dr, "Ansprechpartner", 0)
								Objekt = Col_Str(dr, "Objekt", 0)
								ObjID = Col_int(dr, "ObjID")
								ObjMatchcode = Col_Str(dr, "ObjMatchcode", 0)
								ObjName1 = Col_Str(dr, "ObjName1", 0)
								ObjName2 = Col_Str(dr, "ObjName2", 0)
								ObjName3 = Col_Str(dr, "ObjName3", 0)
								ObjStrasse = Col_Str(dr, "ObjStraße", 0)
								ObjSPLZ = Col_Str(dr, "ObjS-PLZ", 0)
								ObjSOrt = Col_Str(dr, "ObjS-Ort", 0)
								ObjAnsprechpartner = Col_Str(dr, "ObjAnsprechpartner", 0)
								AnlID = Col_int(dr, "AnlID")
								Vortext = Col_Str(dr, "Vortext", 0)
								Nachtext = Col_Str(dr, "Nachtext", 0)
								Erloeskonto = Col_Str(dr, "Erlöskonto", 0)
								PreislisteNr = Col_int(dr, "PreislisteNr")
								LohnHptGrp = Col_int(dr, "LohnHptGrp")
								LohnGrp = Col_int(dr, "LohnGrp")
								StdME = Col_Str(dr, "StdME", 0)
								KzAutoNum = Col_bool(dr, "KzAutoNum")
								Kzuebernommen = Col_bool(dr, "KzÜbernommen")
								KzCuAufschlag = Col_bool(dr, "KzCuAufschlag")
								KzListenpreis = Col_bool(dr, "KzListenpreis")
								RabattHptGrp = Col_Str(dr, "RabattHptGrp", 0)
								Flag = Col_int(dr, "Flag")
								Vortext2 = Col_Str(dr, "Vortext2", 0)
								Kostenstelle = Col_Str(dr, "Kostenstelle", 0)
								MitarbNr = Col_int(dr, "MitarbNr")
								AuftragErteiltdurch = Col_Str(dr, "AuftragErteiltdurch", 0)
								MontageStelle = Col_Str(dr, "MontageStelle", 0)

								Abgeschlossen = Col_date(dr, "Abgeschlossen")
								Notiz = Col_Str(dr, "Notiz", 0)
								Tel1 = Col_Str(dr, "Tel1", 0)
								ObjTel1 = Col_Str(dr, "ObjTel1", 0)
								AutoNumStep = Col_int(dr, "AutoNumStep")
								Anrede = Col_Str(dr, "Anrede", 0)
								ObjAnrede = Col_Str(dr, "ObjAnrede", 0)
								Zahlziel = Col_int(dr, "Zahlziel")
								SkontoTage = Col_int(dr, "SkontoTage")
								Skontosatz = Col_dbl(dr, "Skontosatz")
								SkontoTage2 = Col_int(dr, "SkontoTage2")
								Skontosatz2 = Col_dbl(dr, "Skontosatz2")
								SkontoTage3 = Col_int(dr, "SkontoTage3")
								Skontosatz3 = Col_dbl(dr, "Skontosatz3")
								Kategorie = Col_Str(dr, "Kategorie", 0)
								Status = Col_Str(dr, "Status", 0)
								MwSt = Col_dbl(dr, "MwSt%")
								AufschlagMat = Col_dbl(dr, "AufschlagMat")
								CuNotierung = Col_dbl(dr, "CuNotierung")
								Briefanrede = Col_Str(dr, "Briefanrede", 0)
								objBriefanrede = Col_Str(dr, "objBriefanrede", 0)
								ErloesGrp = Col_int(dr, "ErlösGrp")
								AufschlagMasch = Col_dbl(dr, "AufschlagMasch")
								AufschlagFremd = Col_dbl(dr, "AufschlagFremd")
								AufschlagLohn = Col_dbl(dr, "AufschlagLohn")
								PlanDatum = Col_date(dr, "PlanDatum")
								PlanZeit = Col_Str(dr, "PlanZeit", 0)
								NrTempMobil = Col_Str(dr, "NrTempMobil", 0)
								StatusAbarbeitung = Col_Str(dr, "StatusAbarbeitung", 0)
								StatusAbarbeitungU = Col_Str(dr, "StatusAbarbeitungU", 0)
								StatusDatumZeit = Col_date(dr, "StatusDatumZeit")
								Wiedervorlage = Col_date(dr, "Wiedervorlage")
								LastUpdateMobil = Col_date(dr, "LastUpdateMobil")
								LastUpdateFirma = Col_date(dr, "LastUpdateFirma")
								MitarbNrMobil = Col_int(dr, "MitarbNrMobil")
								' As in the OLE DB reader, NoMatch turns False only after all
								' columns have been copied.
								NoMatch = False

								Exit Do
							Loop

							clCon.Close()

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
	''' Writes the current property values as a new row through the variant chosen by
	''' dbBeleg.IsMySQL. The result starts as False, so an exception raised while dispatching yields
	''' False.
	''' </summary>
	Public Function Insert() As Boolean

		Dim sSub As String = "Function Tab_Auftrag.Insert "
		Insert = False

		Try
			' Both variants write the same columns from the same properties with the same c_left
			' numbers.
			If dbBeleg.IsMySQL Then
				Insert = InsertMySQL()
			Else
				Insert = InsertAccess()
			End If

		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' Inserts all columns including Nr, so the caller must supply the Nr value. Any database
	''' error, such as a rejected value, is caught, reported through msgError and returns False.
	''' </summary>
	Private Function InsertAccess() As Boolean

		Dim sSub As String = "Function Tab_Auftrag.InsertAccess "
		InsertAccess = False

		Try
			Dim OleDBconn As System.Data.OleDb.OleDbConnection
			OleDBconn = dbBeleg.getConnOleDB
			' Without a connection, nothing is written and the result stays False.
			If Not IsNothing(OleDBconn) Then

				Using clCon As OleDbConnection = OleDBconn

					' OLE DB binds ? placeholders by position, not by name. The Nth parameter
					' added below fills the Nth column in this list, so the column list, the ?
					' list and the Add calls must keep the same order and count; names like @Nr
					' only label the parameters.
					Dim sSQL As String = "INSERT INTO " & TableName & " ([Nr], [ProjektID], [Belegtext], [Datum], [UnserZeichen], [Sachbearbeiter], [KundenNr], [Matchcode], [Name1], [Name2], [Name3], [Straße], [S-PLZ], [S-Ort], [Ansprechpartner], [Objekt], [ObjID], [ObjMatchcode], [ObjName1], [ObjName2], [ObjName3], [ObjStraße], [ObjS-PLZ], [ObjS-Ort], [ObjAnsprechpartner], [AnlID], [Vortext], [Nachtext], [Erlöskonto], [PreislisteNr], [LohnHptGrp], [LohnGrp], [StdME], [KzAutoNum], [KzÜbernommen], [KzCuAufschlag], [KzListenpreis], [RabattHptGrp], [Flag], [Vortext2], [Kostenstelle], [MitarbNr], [AuftragErteiltdurch], [MontageStelle], [Abgeschlossen], [Notiz], [Tel1], [ObjTel1], [AutoNumStep], [Anrede], [ObjAnrede], [Zahlziel], [SkontoTage], [Skontosatz], [SkontoTage2], [Skontosatz2], [SkontoTage3], [Skontosatz3], [Kategorie], [Status], [MwSt%], [AufschlagMat], [CuNotierung], [Briefanrede], [objBriefanrede], [ErlösGrp], [AufschlagMasch], [AufschlagFremd], [AufschlagLohn], [PlanDatum], [PlanZeit], [NrTempMobil], [StatusAbarbeitung], [StatusAbarbeitungU], [StatusDatumZeit], [Wiedervorlage], [LastUpdateMobil], [LastUpdateFirma], [MitarbNrMobil]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
					Using cmd As OleDbCommand = New OleDbCommand(sSQL, OleDBconn)
						cmd.Parameters.Add("@Nr", OleDbType.Integer).Value = Nr
						cmd.Parameters.Add("@ProjektID", OleDbType.Integer).Value = ProjektID
						' Text values pass through c_left with a number that differs per column,
						' e.g. 30 for Belegtext, 20 for UnserZeichen, 40 for Name1 to Name3 and 10
						' for SPLZ. The same numbers appear in all four write methods.
						cmd.Parameters.Add("@Belegtext", OleDbType.VarChar).Value = c_left(Belegtext, 30)
						' Date columns go through CmdPars_AddDate at their own place in the
						' sequence. For positional OLE DB binding, the sequence only lines up if
						' each such call adds exactly one parameter.
						CmdPars_AddDate(cmd, "Datum", Datum)
						cmd.Parameters.Add("@UnserZeichen", OleDbType.VarChar).Value = c_left(UnserZeichen, 20)
						cmd.Parameters.Add("@Sachbearbeiter", OleDbType.VarChar).Value = c_left(Sachbearbeiter, 20)
						cmd.Parameters.Add("@KundenNr", OleDbType.Integer).Value = KundenNr
						cmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Matchcode, 30)
						cmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Name1, 40)
						cmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = c_left(Name2, 40)
						cmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = c_left(Name3, 40)
						cmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Strasse, 40)
						cmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(SPLZ, 10)
						cmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(SOrt, 40)
						cmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = c_left(Ansprechpartner, 50)
						cmd.Parameters.Add("@Objekt", OleDbType.VarChar).Value = c_left(Objekt, 50)
						cmd.Parameters.Add("@ObjID", OleDbType.Integer).Value = ObjID
						cmd.Parameters.Add("@ObjMatchcode", OleDbType.VarChar).Value = c_left(ObjMatchcode, 30)
						cmd.Parameters.Add("@ObjName1", OleDbType.VarChar).Value = c_left(ObjName1, 40)
						cmd.Parameters.Add("@ObjName2", OleDbType.VarChar).Value = c_left(ObjName2, 40)
						cmd.Parameters.Add("@ObjName3", OleDbType.VarChar).Value = c_left(ObjName3, 40)
						cmd.Parameters.Add("@ObjStrasse", OleDbType.VarChar).Value = c_left(ObjStrasse, 40)
						cmd.Parameters.Add("@ObjSPLZ", OleDbType.VarChar).Value = c_left(ObjSPLZ, 10)
						cmd.Parameters.Add("@ObjSOrt", OleDbType.VarChar).Value = c_left(ObjSOrt, 40)
						cmd.Parameters.Add("@ObjAnsprechpartner", OleDbType.VarChar).Value = c_left(ObjAnsprechpartner, 50)
						cmd.Parameters.Add("@AnlID", OleDbType.Integer).Value = AnlID
						' Long texts use LongVarChar and skip c_left, so their full length is
						' passed to the database.
						cmd.Parameters.Add("@Vortext", OleDbType.LongVarChar).Value = Vortext
						cmd.Parameters.Add("@Nachtext", OleDbType.LongVarChar).Value = Nachtext
						cmd.Parameters.Add("@Erloeskonto", OleDbType.VarChar).Value = c_left(Erloeskonto, 5)
						cmd.Parameters.Add("@PreislisteNr", OleDbType.Integer).Value = PreislisteNr
						cmd.Parameters.Add("@LohnHptGrp", OleDbType.Integer).Value = LohnHptGrp
						cmd.Parameters.Add("@LohnGrp", OleDbType.Integer).Value = LohnGrp
						cmd.Parameters.Add("@StdME", OleDbType.VarChar).Value = c_left(StdME, 4)
						cmd.Parameters.Add("@KzAutoNum", OleDbType.Boolean).Value = KzAutoNum
						cmd.Parameters.Add("@Kzuebernommen", OleDbType.Boolean).Value = Kzuebernommen
						cmd.Parameters.Add("@KzCuAufschlag", OleDbType.Boolean).Value = KzCuAufschlag
						cmd.Parameters.Add("@KzListenpreis", OleDbType.Boolean).Value = KzListenpreis
						cmd.Parameters.Add("@RabattHptGrp", OleDbType.VarChar).Value = c_left(RabattHptGrp, 40)
						cmd.Parameters.Add("@Flag", OleDbType.Integer).Value = Flag
						cmd.Parameters.Add("@Vortext2", OleDbType.LongVarChar).Value = Vortext2
						cmd.Parameters.Add("@Kostenstelle", OleDbType.VarChar).Value = c_left(Kostenstelle, 10)
						cmd.Parameters.Add("@MitarbNr", OleDbType.Integer).Value = MitarbNr
						cmd.Parameters.Add("@AuftragErteiltdurch", OleDbType.VarChar).Value = c_left(AuftragErteiltdurch, 50)
						cmd.Parameters.Add("@MontageStelle", OleDbType.VarChar).Value = c_left(MontageStelle, 50)
						CmdPars_AddDate(cmd, "Abgeschlossen", Abgeschlossen)
						cmd.Parameters.Add("@Notiz", OleDbType.LongVarChar).Value = Notiz
						cmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Tel1, 50)
						cmd.Parameters.Add("@ObjTel1", OleDbType.VarChar).Value = c_left(ObjTel1, 50)
						cmd.Parameters.Add("@AutoNumStep", OleDbType.Integer).Value = AutoNumStep
						cmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = c_left(Anrede, 40)
						cmd.Parameters.Add("@ObjAnrede", OleDbType.VarChar).Value = c_left(ObjAnrede, 40)
						cmd.Parameters.Add("@Zahlziel", OleDbType.Integer).Value = Zahlziel
						cmd.Parameters.Add("@SkontoTage", OleDbType.Integer).Value = SkontoTage
						cmd.Parameters.Add("@Skontosatz", OleDbType.Double).Value = Skontosatz
						cmd.Parameters.Add("@SkontoTage2", OleDbType.Integer).Value = SkontoTage2
						cmd.Parameters.Add("@Skontosatz2", OleDbType.Double).Value = Skontosatz2
						cmd.Parameters.Add("@SkontoTage3", OleDbType.Integer).Value = SkontoTage3
						cmd.Parameters.Add("@Skontosatz3", OleDbType.Double).Value = Skontosatz3
						cmd.Parameters.Add("@Kategorie", OleDbType.VarChar).Value = c_left(Kategorie, 50)
						cmd.Parameters.Add("@Status", OleDbType.VarChar).Value = c_left(Status, 50)
						cmd.Parameters.Add("@MwSt", OleDbType.Double).Value = MwSt
						cmd.Parameters.Add("@AufschlagMat", OleDbType.Double).Value = AufschlagMat
						cmd.Parameters.Add("@CuNotierung", OleDbType.Double).Value = CuNotierung
						cmd.Parameters.Add("@Briefanrede", OleDbType.VarChar).Value = c_left(Briefanrede, 80)
						cmd.Parameters.Add("@objBriefanrede", OleDbType.VarChar).Value = c_left(objBriefanrede, 80)
						cmd.Parameters.Add("@ErloesGrp", OleDbType.Integer).Value = ErloesGrp
						cmd.Parameters.Add("@AufschlagMasch", OleDbType.Double).Value = AufschlagMasch
						cmd.Parameters.Add("@AufschlagFremd", OleDbType.Double).Value = AufschlagFremd
						cmd.Parameters.Add("@AufschlagLohn", OleDbType.Double).Value = AufschlagLohn
						CmdPars_AddDate(cmd, "PlanDatum", PlanDatum)
						cmd.Parameters.Add("@PlanZeit", OleDbType.VarChar).Value = c_left(PlanZeit, 40)
						cmd.Parameters.Add("@NrTempMobil", OleDbType.VarChar).Value = c_left(NrTempMobil, 20)
						cmd.Parameters.Add("@StatusAbarbeitung", OleDbType.VarChar).Value = c_left(StatusAbarbeitung, 50)
						cmd.Parameters.Add("@StatusAbarbeitungU", OleDbType.VarChar).Value = c_left(StatusAbarbeitungU, 50)
						CmdPars_AddDate(cmd, "StatusDatumZeit", StatusDatumZeit)
						CmdPars_AddDate(cmd, "Wiedervorlage", Wiedervorlage)
						CmdPars_AddDate(cmd, "LastUpdateMobil", LastUpdateMobil)
						CmdPars_AddDate(cmd, "LastUpdateFirma", LastUpdateFirma)
						cmd.Parameters.Add("@MitarbNrMobil", OleDbType.Integer).Value = MitarbNrMobil


						' Open, execute and close form one unit; any failure among them is
						' reported and leaves the result False.
						Try
							clCon.Open()
							' ExecuteScalar runs the INSERT and its return value is discarded.
							' Success is signalled only by reaching the following assignment
							' without an exception.
							cmd.ExecuteScalar()
							clCon.Close()
							' Set only after the statement has run and the connection has been
							' closed.
							InsertAccess = True
						Catch ex As Exception
							' Closes only when the connection is still open, e.g. when the open
							' succeeded but the execute failed. The result stays False.
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try

					End Using 'SQL
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' MySQL variant of InsertAccess, writing the same columns with the same c_left numbers, using
	''' backtick-quoted names and named @ placeholders.
	''' </summary>
	Private Function InsertMySQL() As Boolean

		Dim sSub As String = "Function Tab_Auftrag.InsertMySQL "
		InsertMySQL = False

		Try
			Dim oConn As MySqlConnection
			oConn = dbBeleg.getConnMySQL
			' Without a MySQL connection, nothing is written and False is returned.
			If Not IsNothing(oConn) Then

				Using clCon As MySqlConnection = oConn

					' Here the @ placeholders are matched by name, so each AddWithValue name must
					' equal its placeholder: column `Straße` takes @Strasse, `KzÜbernommen` takes
					' @Kzuebernommen and `MwSt%` takes @MwSt.
					Dim sSQL As String = "INSERT INTO " & TableName & " (`Nr`, `ProjektID`, `Belegtext`, `Datum`, `UnserZeichen`, `Sachbearbeiter`, `KundenNr`, `Matchcode`, `Name1`, `Name2`, `Name3`, `Straße`, `S-PLZ`, `S-Ort`, `Ansprechpartner`, `Objekt`, `ObjID`, `ObjMatchcode`, `ObjName1`, `ObjName2`, `ObjName3`, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, `ObjAnsprechpartner`, `AnlID`, `Vortext`, `Nachtext`, `Erlöskonto`, `PreislisteNr`, `LohnHptGrp`, `LohnGrp`, `StdME`, `KzAutoNum`, `KzÜbernommen`, `KzCuAufschlag`, `KzListenpreis`, `RabattHptGrp`, `Flag`, `Vortext2`, `Kostenstelle`, `MitarbNr`, `AuftragErteiltdurch`, `MontageStelle`, `Abgeschlossen`, `Notiz`, `Tel1`, `ObjTel1`, `AutoNumStep`, `Anrede`, `ObjAnrede`, `Zahlziel`, `SkontoTage`, `Skontosatz`, `SkontoTage2`, `Skontosatz2`, `SkontoTage3`, `Skontosatz3`, `Kategorie`, `Status`, `MwSt%`, `AufschlagMat`, `CuNotierung`, `Briefanrede`, `objBriefanrede`, `ErlösGrp`, `AufschlagMasch`, `AufschlagFremd`, `AufschlagLohn`, `PlanDatum`, `PlanZeit`, `NrTempMobil`, `StatusAbarbeitung`, `StatusAbarbeitungU`, `StatusDatumZeit`, `Wiedervorlage`, `LastUpdateMobil`, `LastUpdateFirma`, `MitarbNrMobil`) VALUES (@Nr, @ProjektID, @Belegtext, @Datum, @UnserZeichen, @Sachbearbeiter, @KundenNr, @Matchcode, @Name1, @Name2, @Name3, @Strasse, @SPLZ, @SOrt, @Ansprechpartner, @Objekt, @ObjID, @ObjMatchcode, @ObjName1, @ObjName2, @ObjName3, @ObjStrasse, @ObjSPLZ, @ObjSOrt, @ObjAnsprechpartner, @AnlID, @Vortext, @Nachtext, @Erloeskonto, @PreislisteNr, @LohnHptGrp, @LohnGrp, @StdME, @KzAutoNum, @Kzuebernommen, @KzCuAufschlag, @KzListenpreis, @RabattHptGrp, @Flag, @Vortext2, @Kostenstelle, @MitarbNr, @AuftragErteiltdurch, @MontageStelle, @Abgeschlossen, @Notiz, @Tel1, @ObjTel1, @AutoNumStep, @Anrede, @ObjAnrede, @Zahlziel, @SkontoTage, @Skontosatz, @SkontoTage2, @Skontosatz2, @SkontoTage3, @Skontosatz3, @Kategorie, @Status, @MwSt, @AufschlagMat, @CuNotierung, @Briefanrede, @objBriefanrede, @ErloesGrp, @AufschlagMasch, @AufschlagFremd, @AufschlagLohn, @PlanDatum, @PlanZeit, @NrTempMobil, @StatusAbarbeitung, @StatusAbarbeitungU, @StatusDatumZeit, @Wiedervorlage, @LastUpdateMobil, @LastUpdateFirma, @MitarbNrMobil)"
					Using cmd As MySqlCommand = New MySqlCommand(sSQL, oConn)
						' AddWithValue takes the database type from the .NET value, so Integer,
						' Double, Boolean and String properties bind as their own types without an
						' explicit type.
						cmd.Parameters.AddWithValue("@Nr", Nr)
						cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
						cmd.Parameters.AddWithValue("@Belegtext", c_left(Belegtext, 30))
						' The same CmdPars_AddDate receives the MySqlCommand here and the
						' OleDbCommand in the Access variants, always with the column name given
						' without the @ prefix.
						CmdPars_AddDate(cmd, "Datum", Datum)
						cmd.Parameters.AddWithValue("@UnserZeichen", c_left(UnserZeichen, 20))
						cmd.Parameters.AddWithValue("@Sachbearbeiter", c_left(Sachbearbeiter, 20))
						cmd.Parameters.AddWithValue("@KundenNr", KundenNr)
						cmd.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
						cmd.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
						cmd.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
						cmd.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
						cmd.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
						cmd.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
						cmd.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
						cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 50))
						cmd.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
						cmd.Parameters.AddWithValue("@ObjID", ObjID)
						cmd.Parameters.AddWithValue("@ObjMatchcode", c_left(ObjMatchcode, 30))
						cmd.Parameters.AddWithValue("@ObjName1", c_left(ObjName1, 40))
						cmd.Parameters.AddWithValue("@ObjName2", c_left(ObjName2, 40))
						cmd.Parameters.AddWithValue("@ObjName3", c_left(ObjName3, 40))
						cmd.Parameters.AddWithValue("@ObjStrasse", c_left(ObjStrasse, 40))
						cmd.Parameters.AddWithValue("@ObjSPLZ", c_left(ObjSPLZ, 10))
						cmd.Parameters.AddWithValue("@ObjSOrt", c_left(ObjSOrt, 40))
						cmd.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(ObjAnsprechpartner, 50))
						cmd.Parameters.AddWithValue("@AnlID", AnlID)
						cmd.Parameters.AddWithValue("@Vortext", Vortext)
						cmd.Parameters.AddWithValue("@Nachtext", Nachtext)
						cmd.Parameters.AddWithValue("@Erloeskonto", c_left(Erloeskonto, 5))
						cmd.Parameters.AddWithValue("@PreislisteNr", PreislisteNr)
						cmd.Parameters.AddWithValue("@LohnHptGrp", LohnHptGrp)
						cmd.Parameters.AddWithValue("@LohnGrp", LohnGrp)
						cmd.Parameters.AddWithValue("@StdME", c_left(StdME, 4))
						cmd.Parameters.AddWithValue("@KzAutoNum", KzAutoNum)
						cmd.Parameters.AddWithValue("@Kzuebernommen", Kzuebernommen)
						cmd.Parameters.AddWithValue("@KzCuAufschlag", KzCuAufschlag)
						cmd.Parameters.AddWithValue("@KzListenpreis", KzListenpreis)
						cmd.Parameters.AddWithValue("@RabattHptGrp", c_left(RabattHptGrp, 40))
						cmd.Parameters.AddWithValue("@Flag", Flag)
						cmd.Parameters.AddWithValue("@Vortext2", Vortext2)
						cmd.Parameters.AddWithValue("@Kostenstelle", c_left(Kostenstelle, 10))
						cmd.Parameters.AddWithValue("@MitarbNr", MitarbNr)
						cmd.Parameters.AddWithValue("@AuftragErteiltdurch", c_left(AuftragErteiltdurch, 50))
						cmd.Parameters.AddWithValue("@MontageStelle", c_left(MontageStelle, 50))
						CmdPars_AddDate(cmd, "Abgeschlossen", Abgeschlossen)
						cmd.Parameters.AddWithValue("@Notiz", Notiz)
						cmd.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
						cmd.Parameters.AddWithValue("@ObjTel1", c_left(ObjTel1, 50))
						cmd.Parameters.AddWithValue("@AutoNumStep", AutoNumStep)
						cmd.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
						cmd.Parameters.AddWithValue("@ObjAnrede", c_left(ObjAnrede, 40))
						cmd.Parameters.AddWithValue("@Zahlziel", Zahlziel)
						cmd.Parameters.AddWithValue("@SkontoTage", SkontoTage)
						cmd.Parameters.AddWithValue("@Skontosatz", Skontosatz)
						cmd.Parameters.AddWithValue("@SkontoTage2", SkontoTage2)
						cmd.Parameters.AddWithValue("@Skontosatz2", Skontosatz2)
						cmd.Parameters.AddWithValue("@SkontoTage3", SkontoTage3)
						cmd.Parameters.AddWithValue("@Skontosatz3", Skontosatz3)
						cmd.Parameters.AddWithValue("@Kategorie", c_left(Kategorie, 50))
						cmd.Parameters.AddWithValue("@Status", c_left(Status, 50))
						cmd.Parameters.AddWithValue("@MwSt", MwSt)
						cmd.Parameters.AddWithValue("@AufschlagMat", AufschlagMat)
						cmd.Parameters.AddWithValue("@CuNotierung", CuNotierung)
						cmd.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
						cmd.Parameters.AddWithValue("@objBriefanrede", c_left(objBriefanrede, 80))
						cmd.Parameters.AddWithValue("@ErloesGrp", ErloesGrp)
						cmd.Parameters.AddWithValue("@AufschlagMasch", AufschlagMasch)
						cmd.Parameters.AddWithValue("@AufschlagFremd", AufschlagFremd)
						cmd.Parameters.AddWithValue("@AufschlagLohn", AufschlagLohn)
						CmdPars_AddDate(cmd, "PlanDatum", PlanDatum)
						cmd.Parameters.AddWithValue("@PlanZeit", c_left(PlanZeit, 40))
						cmd.Parameters.AddWithValue("@NrTempMobil", c_left(NrTempMobil, 20))
						cmd.Parameters.AddWithValue("@StatusAbarbeitung", c_left(StatusAbarbeitung, 50))
						cmd.Parameters.AddWithValue("@StatusAbarbeitungU", c_left(StatusAbarbeitungU, 50))
						CmdPars_AddDate(cmd, "StatusDatumZeit", StatusDatumZeit)
						CmdPars_AddDate(cmd, "Wiedervorlage", Wiedervorlage)
						CmdPars_AddDate(cmd, "LastUpdateMobil", LastUpdateMobil)
						CmdPars_AddDate(cmd, "LastUpdateFirma", LastUpdateFirma)
						cmd.Parameters.AddWithValue("@MitarbNrMobil", MitarbNrMobil)


						Try
							clCon.Open()
							' As in the Access variant, the scalar result is ignored and True is
							' set only when no exception occurred.
							cmd.ExecuteScalar()
							clCon.Close()
							InsertMySQL = True
						Catch ex As Exception
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try

					End Using 'SQL
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' Writes the current properties back to the row whose Nr equals the Nr property, through the
	''' variant chosen by dbBeleg.IsMySQL. Returns False on any exception.
	''' </summary>
	Public Function Update() As Boolean

		Dim sSub As String = "Function Tab_Auftrag.Update "
		Update = False

		Try
			If dbBeleg.IsMySQL Then
				Update = UpdateMySQL()
			Else
				Update = UpdateAccess()
			End If

		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' Public, unlike the other variants, so it can be called directly, but it always takes the OLE
	''' DB path whatever dbBeleg.IsMySQL says. Every column except Nr is overwritten with the
	''' current property values, so properties that were never loaded send their initial values to
	''' the row.
	''' </summary>
	Public Function UpdateAccess() As Boolean
		Dim sSub As String = "Function Tab_Auftrag.Update "
		UpdateAccess = False

		Try
			Dim OleDBconn As System.Data.OleDb.OleDbConnection
			OleDBconn = dbBeleg.getConnOleDB
			' Without a connection, the update is skipped and False is returned.
			If Not IsNothing(OleDBconn) Then

				Using clCon As OleDbConnection = OleDBconn

					' Nr is left out of SET and appended to WHERE as text, so with Nr = 1234 the
					' statement ends "WHERE Nr = 1234". The ? placeholders therefore start at
					' ProjektID, and the WHERE part has no placeholder of its own.
					Dim sSQL As String = "UPDATE " & TableName & " SET " & " [ProjektID] = ?, [Belegtext] = ?, [Datum] = ?, [UnserZeichen] = ?, [Sachbearbeiter] = ?, [KundenNr] = ?, [Matchcode] = ?, [Name1] = ?, [Name2] = ?, [Name3] = ?, [Straße] = ?, [S-PLZ] = ?, [S-Ort] = ?, [Ansprechpartner] = ?, [Objekt] = ?, [ObjID] = ?, [ObjMatchcode] = ?, [ObjName1] = ?, [ObjName2] = ?, [ObjName3] = ?, [ObjStraße] = ?, [ObjS-PLZ] = ?, [ObjS-Ort] = ?, [ObjAnsprechpartner] = ?, [AnlID] = ?, [Vortext] = ?, [Nachtext] = ?, [Erlöskonto] = ?, [PreislisteNr] = ?, [LohnHptGrp] = ?, [LohnGrp] = ?, [StdME] = ?, [KzAutoNum] = ?, [KzÜbernommen] = ?, [KzCuAufschlag] = ?, [KzListenpreis] = ?, [RabattHptGrp] = ?, [Flag] = ?, [Vortext2] = ?, [Kostenstelle] = ?, [MitarbNr] = ?, [AuftragErteiltdurch] = ?, [MontageStelle] = ?, [Abgeschlossen] = ?, [Notiz] = ?, [Tel1] = ?, [ObjTel1] = ?, [AutoNumStep] = ?, [Anrede] = ?, [ObjAnrede] = ?, [Zahlziel] = ?, [SkontoTage] = ?, [Skontosatz] = ?, [SkontoTage2] = ?, [Skontosatz2] = ?, [SkontoTage3] = ?, [Skontosatz3] = ?, [Kategorie] = ?, [Status] = ?, [MwSt%] = ?, [AufschlagMat] = ?, [CuNotierung] = ?, [Briefanrede] = ?, [objBriefanrede] = ?, [ErlösGrp] = ?, [AufschlagMasch] = ?, [AufschlagFremd] = ?, [AufschlagLohn] = ?, [PlanDatum] = ?, [PlanZeit] = ?, [NrTempMobil] = ?, [StatusAbarbeitung] = ?, [StatusAbarbeitungU] = ?, [StatusDatumZeit] = ?, [Wiedervorlage] = ?, [LastUpdateMobil] = ?, [LastUpdateFirma] = ?, [MitarbNrMobil] = ? " & " WHERE Nr = " & Nr
					Using cmd As OleDbCommand = New OleDbCommand(sSQL, OleDBconn)
						' Same order as the SET list above, without Nr. Because binding is
						' positional, adding or removing a line here shifts every later value into
						' the wrong column.
						cmd.Parameters.Add("@ProjektID", OleDbType.Integer).Value = ProjektID
						cmd.Parameters.Add("@Belegtext", OleDbType.VarChar).Value = c_left(Belegtext, 30)
						CmdPars_AddDate(cmd, "Datum", Datum)
						cmd.Parameters.Add("@UnserZeichen", OleDbType.VarChar).Value = c_left(UnserZeichen, 20)
						cmd.Parameters.Add("@Sachbearbeiter", OleDbType.VarChar).Value = c_left(Sachbearbeiter, 20)
						cmd.Parameters.Add("@KundenNr", OleDbType.Integer).Value = KundenNr
						cmd.Parameters.Add("@Matchcode", OleDbType.VarChar).Value = c_left(Matchcode, 30)
						cmd.Parameters.Add("@Name1", OleDbType.VarChar).Value = c_left(Name1, 40)
						cmd.Parameters.Add("@Name2", OleDbType.VarChar).Value = c_left(Name2, 40)
						cmd.Parameters.Add("@Name3", OleDbType.VarChar).Value = c_left(Name3, 40)
						cmd.Parameters.Add("@Strasse", OleDbType.VarChar).Value = c_left(Strasse, 40)
						cmd.Parameters.Add("@SPLZ", OleDbType.VarChar).Value = c_left(SPLZ, 10)
						cmd.Parameters.Add("@SOrt", OleDbType.VarChar).Value = c_left(SOrt, 40)
						cmd.Parameters.Add("@Ansprechpartner", OleDbType.VarChar).Value = c_left(Ansprechpartner, 50)
						cmd.Parameters.Add("@Objekt", OleDbType.VarChar).Value = c_left(Objekt, 50)
						cmd.Parameters.Add("@ObjID", OleDbType.Integer).Value = ObjID
						cmd.Parameters.Add("@ObjMatchcode", OleDbType.VarChar).Value = c_left(ObjMatchcode, 30)
						cmd.Parameters.Add("@ObjName1", OleDbType.VarChar).Value = c_left(ObjName1, 40)
						cmd.Parameters.Add("@ObjName2", OleDbType.VarChar).Value = c_left(ObjName2, 40)
						cmd.Parameters.Add("@ObjName3", OleDbType.VarChar).Value = c_left(ObjName3, 40)
						cmd.Parameters.Add("@ObjStrasse", OleDbType.VarChar).Value = c_left(ObjStrasse, 40)
						cmd.Parameters.Add("@ObjSPLZ", OleDbType.VarChar).Value = c_left(ObjSPLZ, 10)
						cmd.Parameters.Add("@ObjSOrt", OleDbType.VarChar).Value = c_left(ObjSOrt, 40)
						cmd.Parameters.Add("@ObjAnsprechpartner", OleDbType.VarChar).Value = c_left(ObjAnsprechpartner, 50)
						cmd.Parameters.Add("@AnlID", OleDbType.Integer).Value = AnlID
						cmd.Parameters.Add("@Vortext", OleDbType.LongVarChar).Value = Vortext
						cmd.Parameters.Add("@Nachtext", OleDbType.LongVarChar).Value = Nachtext
						cmd.Parameters.Add("@Erloeskonto", OleDbType.VarChar).Value = c_left(Erloeskonto, 5)
						cmd.Parameters.Add("@PreislisteNr", OleDbType.Integer).Value = PreislisteNr
						cmd.Parameters.Add("@LohnHptGrp", OleDbType.Integer).Value = LohnHptGrp
						cmd.Parameters.Add("@LohnGrp", OleDbType.Integer).Value = LohnGrp
						cmd.Parameters.Add("@StdME", OleDbType.VarChar).Value = c_left(StdME, 4)
						cmd.Parameters.Add("@KzAutoNum", OleDbType.Boolean).Value = KzAutoNum
						cmd.Parameters.Add("@Kzuebernommen", OleDbType.Boolean).Value = Kzuebernommen
						cmd.Parameters.Add("@KzCuAufschlag", OleDbType.Boolean).Value = KzCuAufschlag
						cmd.Parameters.Add("@KzListenpreis", OleDbType.Boolean).Value = KzListenpreis
						cmd.Parameters.Add("@RabattHptGrp", OleDbType.VarChar).Value = c_left(RabattHptGrp, 40)
						cmd.Parameters.Add("@Flag", OleDbType.Integer).Value = Flag
						cmd.Parameters.Add("@Vortext2", OleDbType.LongVarChar).Value = Vortext2
						cmd.Parameters.Add("@Kostenstelle", OleDbType.VarChar).Value = c_left(Kostenstelle, 10)
						cmd.Parameters.Add("@MitarbNr", OleDbType.Integer).Value = MitarbNr
						cmd.Parameters.Add("@AuftragErteiltdurch", OleDbType.VarChar).Value = c_left(AuftragErteiltdurch, 50)
						cmd.Parameters.Add("@MontageStelle", OleDbType.VarChar).Value = c_left(MontageStelle, 50)
						CmdPars_AddDate(cmd, "Abgeschlossen", Abgeschlossen)
						cmd.Parameters.Add("@Notiz", OleDbType.LongVarChar).Value = Notiz
						cmd.Parameters.Add("@Tel1", OleDbType.VarChar).Value = c_left(Tel1, 50)
						cmd.Parameters.Add("@ObjTel1", OleDbType.VarChar).Value = c_left(ObjTel1, 50)
						cmd.Parameters.Add("@AutoNumStep", OleDbType.Integer).Value = AutoNumStep
						cmd.Parameters.Add("@Anrede", OleDbType.VarChar).Value = c_left(Anrede, 40)
						cmd.Parameters.Add("@ObjAnrede", OleDbType.VarChar).Value = c_left(ObjAnrede, 40)
						cmd.Parameters.Add("@Zahlziel", OleDbType.Integer).Value = Zahlziel
						cmd.Parameters.Add("@SkontoTage", OleDbType.Integer).Value = SkontoTage
						cmd.Parameters.Add("@Skontosatz", OleDbType.Double).Value = Skontosatz
						cmd.Parameters.Add("@SkontoTage2", OleDbType.Integer).Value = SkontoTage2
						cmd.Parameters.Add("@Skontosatz2", OleDbType.Double).Value = Skontosatz2
						cmd.Parameters.Add("@SkontoTage3", OleDbType.Integer).Value = SkontoTage3
						cmd.Parameters.Add("@Skontosatz3", OleDbType.Double).Value = Skontosatz3
						cmd.Parameters.Add("@Kategorie", OleDbType.VarChar).Value = c_left(Kategorie, 50)
						cmd.Parameters.Add("@Status", OleDbType.VarChar).Value = c_left(Status, 50)
						cmd.Parameters.Add("@MwSt", OleDbType.Double).Value = MwSt
						cmd.Parameters.Add("@AufschlagMat", OleDbType.Double).Value = AufschlagMat
						cmd.Parameters.Add("@CuNotierung", OleDbType.Double).Value = CuNotierung
						cmd.Parameters.Add("@Briefanrede", OleDbType.VarChar).Value = c_left(Briefanrede, 80)
						cmd.Parameters.Add("@objBriefanrede", OleDbType.VarChar).Value = c_left(objBriefanrede, 80)
						cmd.Parameters.Add("@ErloesGrp", OleDbType.Integer).Value = ErloesGrp
						cmd.Parameters.Add("@AufschlagMasch", OleDbType.Double).Value = AufschlagMasch
						cmd.Parameters.Add("@AufschlagFremd", OleDbType.Double).Value = AufschlagFremd
						cmd.Parameters.Add("@AufschlagLohn", OleDbType.Double).Value = AufschlagLohn
						CmdPars_AddDate(cmd, "PlanDatum", PlanDatum)
						cmd.Parameters.Add("@PlanZeit", OleDbType.VarChar).Value = c_left(PlanZeit, 40)
						cmd.Parameters.Add("@NrTempMobil", OleDbType.VarChar).Value = c_left(NrTempMobil, 20)
						cmd.Parameters.Add("@StatusAbarbeitung", OleDbType.VarChar).Value = c_left(StatusAbarbeitung, 50)
						cmd.Parameters.Add("@StatusAbarbeitungU", OleDbType.VarChar).Value = c_left(StatusAbarbeitungU, 50)
						CmdPars_AddDate(cmd, "StatusDatumZeit", StatusDatumZeit)
						CmdPars_AddDate(cmd, "Wiedervorlage", Wiedervorlage)
						CmdPars_AddDate(cmd, "LastUpdateMobil", LastUpdateMobil)
						CmdPars_AddDate(cmd, "LastUpdateFirma", LastUpdateFirma)
						cmd.Parameters.Add("@MitarbNrMobil", OleDbType.Integer).Value = MitarbNrMobil

						Try
							clCon.Open()
							' True afterwards means the UPDATE ran, not that a row changed. A Nr
							' with no matching row affects zero rows and still returns True.
							cmd.ExecuteScalar()
							clCon.Close()
							UpdateAccess = True
						Catch ex As Exception
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try

					End Using 'SQL
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' MySQL counterpart of UpdateAccess, with the same SET columns, the same c_left numbers and
	''' the same Nr-based WHERE text, but with parameters bound by name.
	''' </summary>
	Private Function UpdateMySQL() As Boolean
		Dim sSub As String = "Function Tab_Auftrag.Update "
		UpdateMySQL = False

		Try
			Dim oConn As MySqlConnection
			oConn = dbBeleg.getConnMySQL
			If Not IsNothing(oConn) Then

				Using clCon As MySqlConnection = oConn

					' Each column is paired with its own @ name in the SET list, so every
					' AddWithValue name below must match one of them. Nr again enters only through
					' the WHERE text, e.g. "WHERE Nr = 1234".
					Dim sSQL As String = "UPDATE " & TableName & " SET " & " `ProjektID`=@ProjektID, `Belegtext`=@Belegtext, `Datum`=@Datum, `UnserZeichen`=@UnserZeichen, `Sachbearbeiter`=@Sachbearbeiter, `KundenNr`=@KundenNr, `Matchcode`=@Matchcode, `Name1`=@Name1, `Name2`=@Name2, `Name3`=@Name3, `Straße`=@Strasse, `S-PLZ`=@SPLZ, `S-Ort`=@SOrt, `Ansprechpartner`=@Ansprechpartner, `Objekt`=@Objekt, `ObjID`=@ObjID, `ObjMatchcode`=@ObjMatchcode, `ObjName1`=@ObjName1, `ObjName2`=@ObjName2, `ObjName3`=@ObjName3, `ObjStraße`=@ObjStrasse, `ObjS-PLZ`=@ObjSPLZ, `ObjS-Ort`=@ObjSOrt, `ObjAnsprechpartner`=@ObjAnsprechpartner, `AnlID`=@AnlID, `Vortext`=@Vortext, `Nachtext`=@Nachtext, `Erlöskonto`=@Erloeskonto, `PreislisteNr`=@PreislisteNr, `LohnHptGrp`=@LohnHptGrp, `LohnGrp`=@LohnGrp, `StdME`=@StdME, `KzAutoNum`=@KzAutoNum, `KzÜbernommen`=@Kzuebernommen, `KzCuAufschlag`=@KzCuAufschlag, `KzListenpreis`=@KzListenpreis, `RabattHptGrp`=@RabattHptGrp, `Flag`=@Flag, `Vortext2`=@Vortext2, `Kostenstelle`=@Kostenstelle, `MitarbNr`=@MitarbNr, `AuftragErteiltdurch`=@AuftragErteiltdurch, `MontageStelle`=@MontageStelle, `Abgeschlossen`=@Abgeschlossen, `Notiz`=@Notiz, `Tel1`=@Tel1, `ObjTel1`=@ObjTel1, `AutoNumStep`=@AutoNumStep, `Anrede`=@Anrede, `ObjAnrede`=@ObjAnrede, `Zahlziel`=@Zahlziel, `SkontoTage`=@SkontoTage, `Skontosatz`=@Skontosatz, `SkontoTage2`=@SkontoTage2, `Skontosatz2`=@Skontosatz2, `SkontoTage3`=@SkontoTage3, `Skontosatz3`=@Skontosatz3, `Kategorie`=@Kategorie, `Status`=@Status, `MwSt%`=@MwSt, `AufschlagMat`=@AufschlagMat, `CuNotierung`=@CuNotierung, `Briefanrede`=@Briefanrede, `objBriefanrede`=@objBriefanrede, `ErlösGrp`=@ErloesGrp, `AufschlagMasch`=@AufschlagMasch, `AufschlagFremd`=@AufschlagFremd, `AufschlagLohn`=@AufschlagLohn, `PlanDatum`=@PlanDatum, `PlanZeit`=@PlanZeit, `NrTempMobil`=@NrTempMobil, `StatusAbarbeitung`=@StatusAbarbeitung, `StatusAbarbeitungU`=@StatusAbarbeitungU, `StatusDatumZeit`=@StatusDatumZeit, `Wiedervorlage`=@Wiedervorlage, `LastUpdateMobil`=@LastUpdateMobil, `LastUpdateFirma`=@LastUpdateFirma, `MitarbNrMobil`=@MitarbNrMobil " & " WHERE Nr = " & Nr
					Using cmd As MySqlCommand = New MySqlCommand(sSQL, oConn)
						cmd.Parameters.AddWithValue("@ProjektID", ProjektID)
						cmd.Parameters.AddWithValue("@Belegtext", c_left(Belegtext, 30))
						CmdPars_AddDate(cmd, "Datum", Datum)
						cmd.Parameters.AddWithValue("@UnserZeichen", c_left(UnserZeichen, 20))
						cmd.Parameters.AddWithValue("@Sachbearbeiter", c_left(Sachbearbeiter, 20))
						cmd.Parameters.AddWithValue("@KundenNr", KundenNr)
						cmd.Parameters.AddWithValue("@Matchcode", c_left(Matchcode, 30))
						cmd.Parameters.AddWithValue("@Name1", c_left(Name1, 40))
						cmd.Parameters.AddWithValue("@Name2", c_left(Name2, 40))
						cmd.Parameters.AddWithValue("@Name3", c_left(Name3, 40))
						cmd.Parameters.AddWithValue("@Strasse", c_left(Strasse, 40))
						cmd.Parameters.AddWithValue("@SPLZ", c_left(SPLZ, 10))
						cmd.Parameters.AddWithValue("@SOrt", c_left(SOrt, 40))
						cmd.Parameters.AddWithValue("@Ansprechpartner", c_left(Ansprechpartner, 50))
						cmd.Parameters.AddWithValue("@Objekt", c_left(Objekt, 50))
						cmd.Parameters.AddWithValue("@ObjID", ObjID)
						cmd.Parameters.AddWithValue("@ObjMatchcode", c_left(ObjMatchcode, 30))
						cmd.Parameters.AddWithValue("@ObjName1", c_left(ObjName1, 40))
						cmd.Parameters.AddWithValue("@ObjName2", c_left(ObjName2, 40))
						cmd.Parameters.AddWithValue("@ObjName3", c_left(ObjName3, 40))
						cmd.Parameters.AddWithValue("@ObjStrasse", c_left(ObjStrasse, 40))
						cmd.Parameters.AddWithValue("@ObjSPLZ", c_left(ObjSPLZ, 10))
						cmd.Parameters.AddWithValue("@ObjSOrt", c_left(ObjSOrt, 40))
						cmd.Parameters.AddWithValue("@ObjAnsprechpartner", c_left(ObjAnsprechpartner, 50))
						cmd.Parameters.AddWithValue("@AnlID", AnlID)
						cmd.Parameters.AddWithValue("@Vortext", Vortext)
						cmd.Parameters.AddWithValue("@Nachtext", Nachtext)
						cmd.Parameters.AddWithValue("@Erloeskonto", c_left(Erloeskonto, 5))
						cmd.Parameters.AddWithValue("@PreislisteNr", PreislisteNr)
						cmd.Parameters.AddWithValue("@LohnHptGrp", LohnHptGrp)
						cmd.Parameters.AddWithValue("@LohnGrp", LohnGrp)
						cmd.Parameters.AddWithValue("@StdME", c_left(StdME, 4))
						cmd.Parameters.AddWithValue("@KzAutoNum", KzAutoNum)
						cmd.Parameters.AddWithValue("@Kzuebernommen", Kzuebernommen)
						cmd.Parameters.AddWithValue("@KzCuAufschlag", KzCuAufschlag)
						cmd.Parameters.AddWithValue("@KzListenpreis", KzListenpreis)
						cmd.Parameters.AddWithValue("@RabattHptGrp", c_left(RabattHptGrp, 40))
						cmd.Parameters.AddWithValue("@Flag", Flag)
						cmd.Parameters.AddWithValue("@Vortext2", Vortext2)
						cmd.Parameters.AddWithValue("@Kostenstelle", c_left(Kostenstelle, 10))
						cmd.Parameters.AddWithValue("@MitarbNr", MitarbNr)
						cmd.Parameters.AddWithValue("@AuftragErteiltdurch", c_left(AuftragErteiltdurch, 50))
						cmd.Parameters.AddWithValue("@MontageStelle", c_left(MontageStelle, 50))
						CmdPars_AddDate(cmd, "Abgeschlossen", Abgeschlossen)
						cmd.Parameters.AddWithValue("@Notiz", Notiz)
						cmd.Parameters.AddWithValue("@Tel1", c_left(Tel1, 50))
						cmd.Parameters.AddWithValue("@ObjTel1", c_left(ObjTel1, 50))
						cmd.Parameters.AddWithValue("@AutoNumStep", AutoNumStep)
						cmd.Parameters.AddWithValue("@Anrede", c_left(Anrede, 40))
						cmd.Parameters.AddWithValue("@ObjAnrede", c_left(ObjAnrede, 40))
						cmd.Parameters.AddWithValue("@Zahlziel", Zahlziel)
						cmd.Parameters.AddWithValue("@SkontoTage", SkontoTage)
						cmd.Parameters.AddWithValue("@Skontosatz", Skontosatz)
						cmd.Parameters.AddWithValue("@SkontoTage2", SkontoTage2)
						cmd.Parameters.AddWithValue("@Skontosatz2", Skontosatz2)
						cmd.Parameters.AddWithValue("@SkontoTage3", SkontoTage3)
						cmd.Parameters.AddWithValue("@Skontosatz3", Skontosatz3)
						cmd.Parameters.AddWithValue("@Kategorie", c_left(Kategorie, 50))
						cmd.Parameters.AddWithValue("@Status", c_left(Status, 50))
						cmd.Parameters.AddWithValue("@MwSt", MwSt)
						cmd.Parameters.AddWithValue("@AufschlagMat", AufschlagMat)
						cmd.Parameters.AddWithValue("@CuNotierung", CuNotierung)
						cmd.Parameters.AddWithValue("@Briefanrede", c_left(Briefanrede, 80))
						cmd.Parameters.AddWithValue("@objBriefanrede", c_left(objBriefanrede, 80))
						cmd.Parameters.AddWithValue("@ErloesGrp", ErloesGrp)
						cmd.Parameters.AddWithValue("@AufschlagMasch", AufschlagMasch)
						cmd.Parameters.AddWithValue("@AufschlagFremd", AufschlagFremd)
						cmd.Parameters.AddWithValue("@AufschlagLohn", AufschlagLohn)
						CmdPars_AddDate(cmd, "PlanDatum", PlanDatum)
						cmd.Parameters.AddWithValue("@PlanZeit", c_left(PlanZeit, 40))
						cmd.Parameters.AddWithValue("@NrTempMobil", c_left(NrTempMobil, 20))
						cmd.Parameters.AddWithValue("@StatusAbarbeitung", c_left(StatusAbarbeitung, 50))
						cmd.Parameters.AddWithValue("@StatusAbarbeitungU", c_left(StatusAbarbeitungU, 50))
						CmdPars_AddDate(cmd, "StatusDatumZeit", StatusDatumZeit)
						CmdPars_AddDate(cmd, "Wiedervorlage", Wiedervorlage)
						CmdPars_AddDate(cmd, "LastUpdateMobil", LastUpdateMobil)
						CmdPars_AddDate(cmd, "LastUpdateFirma", LastUpdateFirma)
						cmd.Parameters.AddWithValue("@MitarbNrMobil", MitarbNrMobil)

						Try
							clCon.Open()
							cmd.ExecuteScalar()
							clCon.Close()
							' Set only after the statement ran without an exception; the number of
							' affected rows is not checked.
							UpdateMySQL = True
						Catch ex As Exception
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try

					End Using 'SQL
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' Deletes every row matching sFilter, dispatching on dbBeleg.IsMySQL. sFilter is WHERE text
	''' without the keyword: "Nr = 1234" removes that one record, while "KundenNr = 5" removes all
	''' rows with KundenNr 5.
	''' </summary>
	Public Function DeleteByFilter(sFilter As String) As Boolean

		Dim sSub As String = "Function Tab_Auftrag.DeleteByFilter "
		DeleteByFilter = False

		Try
			If dbBeleg.IsMySQL Then
				DeleteByFilter = DeleteByFilterMySQL(sFilter)
			Else
				DeleteByFilter = DeleteByFilterAccess(sFilter)
			End If

		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' Unlike the readers, this uses the filter exactly as given, with no * to % replacement and no
	''' empty check. An empty sFilter leaves the statement ending in a bare where; the database
	''' rejects it, msgError reports the error and False is returned.
	''' </summary>
	Private Function DeleteByFilterAccess(sFilter As String) As Boolean

		Dim sSub As String = "Function Tab_Auftrag.DeleteByFilterMySQL "
		DeleteByFilterAccess = False

		Try

			Dim OleDBconn As System.Data.OleDb.OleDbConnection
			OleDBconn = dbBeleg.getConnOleDB
			' Without a connection, nothing is deleted and False is returned.
			If Not IsNothing(OleDBconn) Then

				Using clCon As OleDbConnection = OleDBconn

					' Example: TableName "Rechnung" and sFilter "Nr = 7" give "Delete from
					' Rechnung where Nr = 7".
					Dim sSQL As String = "Delete from " & TableName & " where " & sFilter
					Using cmd As OleDbCommand = New OleDbCommand(sSQL, OleDBconn)
						Try
							clCon.Open()
							' True after this only means the statement ran; how many rows were
							' removed, possibly none, is not checked.
							cmd.ExecuteScalar()
							clCon.Close()
							DeleteByFilterAccess = True
						Catch ex As Exception
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function

	''' <summary>
	''' MySQL variant with the same rules: the filter goes in verbatim after where, an empty filter
	''' makes the statement fail and return False, and True means only that the statement executed.
	''' </summary>
	Private Function DeleteByFilterMySQL(sFilter As String) As Boolean

		Dim sSub As String = "Function Tab_Auftrag.DeleteByFilterAccess "
		DeleteByFilterMySQL = False

		Try

			Dim oConn As MySqlConnection
			oConn = dbBeleg.getConnMySQL
			If Not IsNothing(oConn) Then

				Using clCon As MySqlConnection = oConn

					' The extra space after Delete does not change the statement, which otherwise
					' matches the OLE DB one character for character.
					Dim sSQL As String = "Delete  from " & TableName & " where " & sFilter
					Using cmd As MySqlCommand = New MySqlCommand(sSQL, oConn)
						Try
							clCon.Open()
							cmd.ExecuteScalar()
							clCon.Close()
							DeleteByFilterMySQL = True
						Catch ex As Exception
							If Not clCon.State = ConnectionState.Closed Then
								clCon.Close()
							End If
							msgError(ex, "")
						End Try
					End Using
				End Using
			End If
		Catch ex As Exception
			msgError(ex, "")
		End Try

	End Function


End Class
