' Holds one article row of the material database as properties and moves it between those
' properties and either an OleDb or a MySQL database, chosen by modGlobals.dbMaterial.IsMySQL on
' every call. ReadByFilter, Insert, Update and DeleteByFilter each only dispatch to a backend
' twin. Each twin opens its own connection, runs one statement and closes it. Reads copy the first
' row into the properties through one of two ReadData overloads and report the result through
' NoMatch. Errors go to modSonst.msgError instead of being thrown, and the method returns False.
' The column list is repeated in both ReadData bodies, both INSERTs and both UPDATEs, so a column
' change must be made in all six.
Option Strict Off
Option Explicit On

''' <summary>
''' MustInherit, so rows are handled through derived classes. DBGrp is the group passed to
''' modDB.DB_Check_Init. TableName is concatenated as the table name into every INSERT and UPDATE
''' and passed to the SELECT and DELETE builders, so one value governs all statements of the class.
''' Properties are named after their columns, except pME for column ME and ErloesGrp for column
''' ErlösGrp.
''' </summary>
Public MustInherit Class Tab_Artikel_Base
    ' Datenbankgruppe
    Public Property DBGrp As String = "MATERIAL"

    ' Name der DB-Tabelle
    Public Property TableName As String = "Artikel"

    ''' <summary>
    ''' True when the last read found no row or failed before the row was fully mapped.
    ''' ReadByFilterAccess and ReadByFilterMySQL set it to True before querying. Only ReadData sets
    ''' it back to False, and only after the last column was copied. Read, ReadByFilter and both
    ''' ReadData overloads return its negation. For the constructor that takes an IdentNr, it is the
    ''' only sign of success. Insert, Update and DeleteByFilter leave it unchanged, so after a write
    ''' it still describes the last read.
    ''' </summary>
    Public Property NoMatch As Boolean = False

    ' DB-Spalten

    ' Artikel
    Public Property IdentNr As String = ""
    ''' <summary>
    ''' On write, the short texts pass through modAf.c_left with a length argument: Matchcode 20,
    ''' EAN 13, WerksNr 50, LfKennz 4. The same numbers appear in all four write methods and have to
    ''' be changed in all of them together.
    ''' </summary>
    Public Property Matchcode As String = ""
    Public Property EAN As String = ""      ' EAN-Nummer
    Public Property WerksNr As String = ""
    Public Property LfKennz As String = ""
    ''' <summary>
    ''' Written with length argument 18, unlike most other number-like text keys in this class,
    ''' which use 20.
    ''' </summary>
    Public Property ArtikelNr As String = ""
    Public Property Grp As String = ""      ' Lieferantengruppe
    ''' <summary>
    ''' Kurztext1 and Kurztext2 are written with length argument 40. Bemerkungen, LangtextRtf,
    ''' Langtext and DimText are bound as OleDb LongVarChar and passed whole, without modAf.c_left,
    ''' and the MySQL path likewise passes them unchanged.
    ''' </summary>
    Public Property Kurztext1 As String = ""
    Public Property Kurztext2 As String = ""
    Public Property Bemerkungen As String = ""
    Public Property LangtextRtf As String = ""
    ''' <summary>
    ''' Copied independently of LangtextRtf and Langtext. Nothing in this class derives the flag
    ''' from either text or one text from the other, so a caller that edits one must set the others
    ''' itself before Insert or Update.
    ''' </summary>
    Public Property kzLangtext As Boolean = False
    Public Property Langtext As String = ""
    Public Property DimText As String = ""

    ' Verpackungseinheit Preis Einheit: Preis pro X Preis Einheiten
    Public Property PE As Integer = 0
    ' Verpackungseinheit: "Ein Paket" bzw. hier ein LEH
    Public Property VPE As Double = 0.0
    ' Preis Einheit: I.d.R. "Stück"
    Public Property pME As String = ""  ' "ME" (Masse-Einheit) ist in SQL ein reservirtes Wort

    ''' <summary>
    ''' Integer column read with modDB.Col_int. CuGewicht, CuBasis and KzCuAufschlag are stored and
    ''' written back unchanged; this class does no calculation with any of them.
    ''' </summary>
    Public Property CuRel As Integer = 0
    Public Property CuGewicht As Double = 0.0

    ' Preis
    Public Property BruttoPreis As Double = 0.0 ' vor Rabatt
    ''' <summary>
    ''' The class never computes NettoPreis from BruttoPreis and Rabatt. All three are copied as
    ''' stored, so a caller that changes one must keep the others consistent before writing.
    ''' </summary>
    Public Property Rabatt As Double = 0.0
    Public Property NettoPreis As Double = 0.0 ' nach Rabatt
    ''' <summary>
    ''' Has no initializer, so until a read fills it the value is the DateTime default. It is read
    ''' with modDB.Col_date and is the only column written through modDB.CmdPars_AddDate instead of
    ''' a typed or AddWithValue parameter.
    ''' </summary>
    Public Property Stand As DateTime

    ''' <summary>
    ''' Persisted like the other flags. It is read with Col_bool and written as a Boolean parameter,
    ''' and this class performs no automatic update based on it.
    ''' </summary>
    Public Property AutoUpdate As Boolean = False

    ''' <summary>
    ''' HWG, WG and RG are written with length arguments 3, 10 and 4.
    ''' </summary>
    Public Property HWG As String = ""
    Public Property WG As String = ""
    Public Property RG As String = ""
    ''' <summary>
    ''' Integer columns such as Kostenart, TextKennz, FormelID, BildID, ErloesGrp and LohnGrp use
    ''' Col_int on read. On write they use OleDbType.Integer or an inferred Integer with
    ''' AddWithValue.
    ''' </summary>
    Public Property Kostenart As Integer = 0
    Public Property VK1 As Double = 0.0
    Public Property VK2 As Double = 0.0
    ''' <summary>
    ''' Flags are read with modDB.Col_bool. OleDb binds them as OleDbType.Boolean, while MySQL
    ''' passes the .NET Boolean through AddWithValue and lets the connector pick the type.
    ''' </summary>
    Public Property KzFestpreis As Boolean = False
    Public Property AufschlagDM As Double = 0.0
    Public Property Aufschlag As Double = 0.0

    Public Property KzCuAufschlag As Boolean = False
    Public Property TextKennz As Integer = 0
    Public Property FormelID As Integer = 0
    Public Property BildID As Integer = 0
    Public Property BildSize As Double = 0.0
    ''' <summary>
    ''' Written with length argument 10, the same as Idx1 through idx12.
    ''' </summary>
    Public Property PosArt As String = "" ' Positionsart - für Sortierung von Positionen: Neuer Bereich, neues Gewerk, ....
    Public Property Idx1 As String = "" ' '3','A4','H07','VD200','VH120'
    Public Property Idx2 As String = ""
    Public Property Idx3 As String = ""
    Public Property Idx4 As String = ""
    Public Property Idx5 As String = ""
    Public Property Idx6 As String = ""
    Public Property Idx7 As String = ""
    Public Property Idx8 As String = ""
    Public Property Idx9 As String = ""
    Public Property Idx10 As String = ""
    ''' <summary>
    ''' idx11 and idx12 use a lower-case i in the property, in the column names read by ReadData and
    ''' in both INSERT and UPDATE column lists. Keep that spelling when editing the SQL strings.
    ''' </summary>
    Public Property idx11 As String = ""
    Public Property idx12 As String = ""

    ''' <summary>
    ''' Within this class ZusKostensatz, ZusKostenDM and EK are only read and written as stored; no
    ''' percentage is applied here.
    ''' </summary>
    Public Property ZusKostensatz As Double = 0.0 ' Automatik: ZusKostenDM als Prozent vom EK
    Public Property ZusKostenDM As Double = 0.0
    Public Property ZusKostenText As String = ""
    Public Property EK As Double = 0.0
    ''' <summary>
    ''' Kept as text, not as a number, and written with length argument 20.
    ''' </summary>
    Public Property Zeitansatz As String = ""

    ' Kasse
    Public Property VKInclMwSt As Double = 0.0
    ''' <summary>
    ''' Written with length argument 20.
    ''' </summary>
    Public Property MaschinenGrpNr As String = ""

    Public Property KzKasse As Boolean = False
    Public Property VK3 As Double = 0.0
    ''' <summary>
    ''' Double columns are read with Col_dbl and written as OleDbType.Double or an inferred Double.
    ''' None of them is truncated or rounded by this class.
    ''' </summary>
    Public Property CuBasis As Double = 0.0

    Public Property KzMitarbeiterUmsatz As Boolean = False
    Public Property LohnMin As Double = 0.0
    Public Property KzKostenintensiv As Boolean = False
    Public Property EKFremd As Double = 0.0
    Public Property EKMasch As Double = 0.0
    Public Property Hersteller As String = ""
    ''' <summary>
    ''' Neither Insert nor Update checks this value against KzKostenintensiv. Whatever string the
    ''' property holds, empty included, is written with length argument 20.
    ''' </summary>
    Public Property MaschNr As String = "" ' Zwingend für Kostenintensive Artikel
    Public Property MaschMin As Double = 0.0
    Public Property EKMaschProStd As Double = 0.0
    Public Property WerkzeugNr As String = ""
    Public Property BemerkungenIntern As String = ""
    ''' <summary>
    ''' The table column is named ErlösGrp with an umlaut. The property and both parameter names use
    ''' oe, so only the column identifiers in ReadData and in the SQL text carry the umlaut.
    ''' </summary>
    Public Property ErloesGrp As Integer = 0

    Public Property LohnGrp As Integer = 0
    Public Property VKFremd As Double = 0.0
    Public Property VKMasch As Double = 0.0
    Public Property AufschlagFremd As Double = 0.0
    Public Property AufschlagMasch As Double = 0.0
    Public Property Kz35a As Boolean = False

    Public Property EK2 As Double = 0.0
    Public Property RabattVK3 As Double = 0.0
    Public Property RabattEK2 As Double = 0.0

    ''' <summary>
    ''' Written with length argument 20, like UnterGrp and LangtextNr below.
    ''' </summary>
    Public Property GSN_LeistungNr As String = ""

    Public Property UnterGrp As String = ""
    Public Property LegrVPEDruckinfo As Double = 0.0
    Public Property LangtextNr As String = ""

    ''' <summary>
    ''' Only makes sure the database group is initialised. Property initializers run before this
    ''' body, so modDB.DB_Check_Init always receives the value "MATERIAL" here, and NoMatch starts
    ''' as False without any read having happened.
    ''' </summary>
    Sub New()
        modDB.DB_Check_Init(Me.DBGrp)
    End Sub


    ''' <summary>
    ''' Initialises the group and then loads the row whose IdentNr equals _IdentNr. A constructor
    ''' cannot return a result, so callers must test NoMatch afterwards. A missing row or a failed
    ''' query still yields an object with default or partly read values.
    ''' </summary>
    Sub New(ByVal _IdentNr As String)
        Dim errLoc As String = "Sub Tab_Artikel.new "
        Try
            modDB.DB_Check_Init(Me.DBGrp)
            Me.IdentNr = _IdentNr
            ' The key becomes a quoted literal. SqlLiteral doubles embedded quotes, so a key 12'5
            ' produces the filter IdentNr = '12''5' and the literal is not ended early.
            Dim sFilter As String = "IdentNr = '" & SqlLiteral(Me.IdentNr) & "'"
            Me.ReadByFilter(sFilter, "")

        Catch ex As Exception
            ' Set explicitly because an exception thrown before ReadByFilter resets NoMatch would
            ' otherwise leave the initial False, and the failed lookup would look like a match.
            NoMatch = True
            modSonst.msgError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads this instance from the row with the given key without calling DB_Check_Init again,
    ''' and returns True when a row was found. IdentNr is set to the argument first. On a match it
    ''' is overwritten with the stored value. On no match it keeps the argument, while all other
    ''' properties keep whatever they held before, possibly values of a different article.
    ''' </summary>
    Function Read(ByVal _IdentNr As String) As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Read "
        Try
            Me.IdentNr = _IdentNr
            Dim sFilter As String = "IdentNr = '" & SqlLiteral(Me.IdentNr) & "'"
            Me.ReadByFilter(sFilter, "")

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        ' If an exception occurs before ReadByFilter runs, NoMatch still holds the previous read's
        ' outcome and the return value reflects that.
        Return Not (Me.NoMatch)
    End Function

    ' Maskiert einen Wert für ein SQL-Stringliteral
    Private Shared Function SqlLiteral(ByVal sValue As String) As String
        ' Only escapes; the caller adds the surrounding quotes. Example: AB'C\D becomes AB''C\D
        ' for OleDb and AB''C\\D for MySQL. The two replacements cannot interfere, because neither
        ' one inserts the character the other looks for.
        Dim sResult As String = Replace(sValue, "'", "''")
        ' MySQL treats a backslash in a string literal as an escape character by default, so it is
        ' doubled there. For OleDb the backslash is an ordinary character and is left alone.
        If modGlobals.dbMaterial.IsMySQL = True Then
            sResult = Replace(sResult, "\", "\\")
        End If
        Return sResult
    End Function

#Region "DB Access"

    ''' <summary>
    ''' sFilter is a condition without the WHERE keyword, as Read shows, and goes to
    ''' modDB.SQL_getSelectStr as text. SqlLiteral is Private, so callers outside this class must
    ''' escape literals in it themselves. Only the first returned row is loaded, so sOrderBy decides
    ''' which of several matches wins. For example, with sOrderBy ArtikelNr, the first row in
    ''' ArtikelNr order is copied.
    ''' </summary>
    Public Function ReadByFilter(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim errLoc As String = "Function Tab_Artikel.ReadByFilter " & sFilter
        Try
            ' The backend is decided on each call, so a change of dbMaterial takes effect on the
            ' next read.
            If modGlobals.dbMaterial.IsMySQL = True Then
                Me.ReadByFilterMySQL(sFilter, sOrderBy)
            Else
                Me.ReadByFilterAccess(sFilter, sOrderBy)
            End If

        Catch ex As Exception
            ' Reached only for errors outside the twins' own handlers, which already catch their
            ' own failures.
            modSonst.msgError(ex, "")
        End Try
        ' The twins' Boolean result is not used; NoMatch, which they and ReadData maintain, gives
        ' the same answer.
        Return Not (Me.NoMatch)
    End Function

    ''' <summary>
    ''' Returns through NoMatch: True only if ReadData mapped a row.
    ''' </summary>
    Private Function ReadByFilterAccess(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim errLoc As String = "Function Tab_Artikel.ReadByFilterAccess " & sFilter
        Try
            ' Reset before connecting, so that every early exit yields no match. Those exits are a
            ' missing connection, a failed open, a failed query or a mapping exception.
            Me.NoMatch = True
            ' getConnOleDB may return Nothing. A Using block accepts Nothing, and the empty Then
            ' branch skips the query without any message, so the method returns False silently.
            Using conn As OleDb.OleDbConnection = modGlobals.dbMaterial.getConnOleDB
                If IsNothing(conn) Then
                Else
                    ' The select text is built from TableName, the caller's filter and order, and
                    ' fixed trailing arguments.
                    Dim sSQL As String = modDB.SQL_getSelectStr(Me.TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            ' Declared as OleDbDataReader, so the OleDb overload of ReadData is
                            ' chosen at compile time.
                            Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
                            Me.ReadData(dr)
                            ' The explicit close comes after mapping, because ReadData needs the
                            ' open reader. The Using block disposes the connection in any case.
                            conn.Close()

                        Catch ex As Exception
                            ' Errors from opening, executing or reading land here after NoMatch
                            ' was already set True, so the method reports and then returns False.
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            ' Catches failures while obtaining the connection or building the SQL.
            modSonst.msgError(ex, "")
        End Try
        Return Not (Me.NoMatch)
    End Function

    ''' <summary>
    ''' Same control flow as ReadByFilterAccess, for MySQL. A change to one usually needs the same
    ''' change in the other.
    ''' </summary>
    Private Function ReadByFilterMySQL(ByVal sFilter As String, Optional ByVal sOrderBy As String = "") As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Read "
        Try
            ' Reset first for the same reason as in the OleDb twin: every early exit must mean no
            ' match.
            Me.NoMatch = True
            ' A Nothing connection again skips the query silently and returns False.
            Using conn As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbMaterial.getConnMySQL
                If IsNothing(conn) Then
                Else
                    Dim sSQL As String = modDB.SQL_getSelectStr(Me.TableName, sFilter, sOrderBy, "", 0, 0)

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            ' The static type MySqlDataReader selects the second ReadData
                            ' overload.
                            Dim dr As MySql.Data.MySqlClient.MySqlDataReader = cmd.ExecuteReader
                            Me.ReadData(dr)
                            conn.Close()

                        Catch ex As Exception
                            ' NoMatch is True at this point, so the result is False.
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            ' Catches failures while obtaining the connection or building the SQL.
            modSonst.msgError(ex, "")
        End Try
        Return Not (Me.NoMatch)
    End Function

    ''' <summary>
    ''' Copies the first row of the reader into the properties and sets NoMatch by whether a row
    ''' existed. It calls dr.Read itself, so a reader that was already advanced loses that row.
    ''' Column names are the SQL names ME and ErlösGrp, not the property names. On an empty reader
    ''' only NoMatch changes. On an exception part-way through, properties before the failing column
    ''' hold new values and NoMatch is not cleared.
    ''' </summary>
    Function ReadData(ByVal dr As OleDb.OleDbDataReader) As Boolean
        Dim errLoc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            ' Read is called once only, so further matching rows are ignored.
            If dr.Read Then

                ' IdentNr is taken from the row, which replaces the key that Read stored before
                ' the query.
                Me.IdentNr = modDB.Col_Str(dr, "IdentNr", 0)
                Me.Matchcode = modDB.Col_Str(dr, "Matchcode", 0)
                Me.EAN = modDB.Col_Str(dr, "EAN", 0)
                Me.WerksNr = modDB.Col_Str(dr, "WerksNr", 0)
                Me.LfKennz = modDB.Col_Str(dr, "LfKennz", 0)
                Me.ArtikelNr = modDB.Col_Str(dr, "ArtikelNr", 0)
                Me.Grp = modDB.Col_Str(dr, "Grp", 0)
                Me.Kurztext1 = modDB.Col_Str(dr, "Kurztext1", 0)
                Me.Kurztext2 = modDB.Col_Str(dr, "Kurztext2", 0)
                Me.Bemerkungen = modDB.Col_Str(dr, "Bemerkungen", 0)
                Me.LangtextRtf = modDB.Col_Str(dr, "LangtextRtf", 0)
                Me.kzLangtext = modDB.Col_bool(dr, "kzLangtext")
                Me.Langtext = modDB.Col_Str(dr, "Langtext", 0)
                Me.DimText = modDB.Col_Str(dr, "DimText", 0)

                ' PE is an Integer column and VPE a Double, read with different helpers. Swapping
                ' the helpers changes how the stored value is converted.
                Me.PE = modDB.Col_int(dr, "PE")
                Me.VPE = modDB.Col_dbl(dr, "VPE")
                ' Column ME feeds property pME. Apart from ErlösGrp, it is the only column read
                ' under a name that differs from its property.
                Me.pME = modDB.Col_Str(dr, "ME", 0)
                Me.CuRel = modDB.Col_int(dr, "CuRel")
                Me.CuGewicht = modDB.Col_dbl(dr, "CuGewicht")

                Me.BruttoPreis = modDB.Col_dbl(dr, "BruttoPreis")
                Me.Rabatt = modDB.Col_dbl(dr, "Rabatt")
                Me.NettoPreis = modDB.Col_dbl(dr, "NettoPreis")
                ' The only date column, read with Col_date.
                Me.Stand = modDB.Col_date(dr, "Stand")
                Me.AutoUpdate = modDB.Col_bool(dr, "AutoUpdate")

                Me.HWG = modDB.Col_Str(dr, "HWG", 0)
                Me.WG = modDB.Col_Str(dr, "WG", 0)
                Me.RG = modDB.Col_Str(dr, "RG", 0)
                Me.Kostenart = modDB.Col_int(dr, "Kostenart")
                Me.VK1 = modDB.Col_dbl(dr, "VK1")
                Me.VK2 = modDB.Col_dbl(dr, "VK2")

                Me.KzFestpreis = modDB.Col_bool(dr, "KzFestpreis")
                Me.AufschlagDM = modDB.Col_dbl(dr, "AufschlagDM")
                Me.Aufschlag = modDB.Col_dbl(dr, "Aufschlag")
                Me.KzCuAufschlag = modDB.Col_bool(dr, "KzCuAufschlag")
                Me.TextKennz = modDB.Col_int(dr, "TextKennz")
                Me.FormelID = modDB.Col_int(dr, "FormelID")
                Me.BildID = modDB.Col_int(dr, "BildID")
                Me.BildSize = modDB.Col_dbl(dr, "BildSize")
                Me.PosArt = modDB.Col_Str(dr, "PosArt", 0)

                ' Idx1 through idx12 are read in order. The last two columns use the lower-case
                ' spelling.
                Me.Idx1 = modDB.Col_Str(dr, "Idx1", 0)
                Me.Idx2 = modDB.Col_Str(dr, "Idx2", 0)
                Me.Idx3 = modDB.Col_Str(dr, "Idx3", 0)
                Me.Idx4 = modDB.Col_Str(dr, "Idx4", 0)
                Me.Idx5 = modDB.Col_Str(dr, "Idx5", 0)
                Me.Idx6 = modDB.Col_Str(dr, "Idx6", 0)
                Me.Idx7 = modDB.Col_Str(dr, "Idx7", 0)
                Me.Idx8 = modDB.Col_Str(dr, "Idx8", 0)
                Me.Idx9 = modDB.Col_Str(dr, "Idx9", 0)
                Me.Idx10 = modDB.Col_Str(dr, "Idx10", 0)
                Me.idx11 = modDB.Col_Str(dr, "idx11", 0)
                Me.idx12 = modDB.Col_Str(dr, "idx12", 0)

                Me.ZusKostensatz = modDB.Col_dbl(dr, "ZusKostensatz")
                Me.ZusKostenDM = modDB.Col_dbl(dr, "ZusKostenDM")
                Me.ZusKostenText = modDB.Col_Str(dr, "ZusKostenText", 0)

                Me.EK = modDB.Col_dbl(dr, "EK")
                Me.Zeitansatz = modDB.Col_Str(dr, "Zeitansatz", 0)

                ' Kasse
                Me.VKInclMwSt = modDB.Col_dbl(dr, "VKInclMwSt")
                Me.MaschinenGrpNr = modDB.Col_Str(dr, "MaschinenGrpNr", 0)

                Me.KzKasse = modDB.Col_bool(dr, "KzKasse")
                Me.VK3 = modDB.Col_dbl(dr, "VK3")
                Me.CuBasis = modDB.Col_dbl(dr, "CuBasis")

                Me.KzMitarbeiterUmsatz = modDB.Col_bool(dr, "KzMitarbeiterUmsatz")
                Me.LohnMin = modDB.Col_dbl(dr, "LohnMin")
                Me.KzKostenintensiv = modDB.Col_bool(dr, "KzKostenintensiv")
                Me.EKFremd = modDB.Col_dbl(dr, "EKFremd")
                Me.EKMasch = modDB.Col_dbl(dr, "EKMasch")
                Me.Hersteller = modDB.Col_Str(dr, "Hersteller", 0)
                Me.MaschNr = modDB.Col_Str(dr, "MaschNr", 0)
                Me.MaschMin = modDB.Col_dbl(dr, "MaschMin")
                Me.EKMaschProStd = modDB.Col_dbl(dr, "EKMaschProStd")
                Me.WerkzeugNr = modDB.Col_Str(dr, "WerkzeugNr", 0)
                Me.BemerkungenIntern = modDB.Col_Str(dr, "BemerkungenIntern", 0)
                ' The string must match the table's umlaut spelling exactly, here and in both
                ' INSERT and UPDATE column lists.
                Me.ErloesGrp = modDB.Col_int(dr, "ErlösGrp")
                Me.LohnGrp = modDB.Col_int(dr, "LohnGrp")
                Me.VKFremd = modDB.Col_dbl(dr, "VKFremd")
                Me.VKMasch = modDB.Col_dbl(dr, "VKMasch")
                Me.AufschlagFremd = modDB.Col_dbl(dr, "AufschlagFremd")
                Me.AufschlagMasch = modDB.Col_dbl(dr, "AufschlagMasch")
                Me.Kz35a = modDB.Col_bool(dr, "Kz35a")

                Me.EK2 = modDB.Col_dbl(dr, "EK2")
                Me.RabattVK3 = modDB.Col_dbl(dr, "RabattVK3")
                Me.RabattEK2 = modDB.Col_dbl(dr, "RabattEK2")

                Me.GSN_LeistungNr = modDB.Col_Str(dr, "GSN_LeistungNr", 0)

                Me.UnterGrp = modDB.Col_Str(dr, "UnterGrp", 0)
                Me.LegrVPEDruckinfo = modDB.Col_dbl(dr, "LegrVPEDruckinfo")
                Me.LangtextNr = modDB.Col_Str(dr, "LangtextNr", 0)

                ' Reached only after every column above was read, so False here means the whole
                ' row mapped without an exception.
                Me.NoMatch = False
            Else
                ' No row: all other properties keep their previous values, so callers must test
                ' the return value or NoMatch, not the properties.
                Me.NoMatch = True
            End If

        Catch ex As Exception
            ' Exceptions from dr.Read or any Col_ call end here. NoMatch keeps its value from
            ' before, which is True when the call came through ReadByFilterAccess.
            modSonst.msgError(ex, "")
        End Try
        Return Not (Me.NoMatch)
    End Function

    ''' <summary>
    ''' Same mapping as the OleDb overload, column for column. Only the reader type differs, so both
    ''' bodies must be edited together when a column is added, removed or renamed.
    ''' </summary>
    Function ReadData(ByVal dr As MySql.Data.MySqlClient.MySqlDataReader) As Boolean
        Dim errLoc As String = "Function Tab_ArtikelTree.ReadData "
        Try
            If dr.Read Then

                ' As in the OleDb overload, IdentNr is overwritten with the stored key.
                Me.IdentNr = modDB.Col_Str(dr, "IdentNr", 0)
                Me.Matchcode = modDB.Col_Str(dr, "Matchcode", 0)
                Me.EAN = modDB.Col_Str(dr, "EAN", 0)
                Me.WerksNr = modDB.Col_Str(dr, "WerksNr", 0)
                Me.LfKennz = modDB.Col_Str(dr, "LfKennz", 0)
                Me.ArtikelNr = modDB.Col_Str(dr, "ArtikelNr", 0)
                Me.Grp = modDB.Col_Str(dr, "Grp", 0)
                Me.Kurztext1 = modDB.Col_Str(dr, "Kurztext1", 0)
                Me.Kurztext2 = modDB.Col_Str(dr, "Kurztext2", 0)
                Me.Bemerkungen = modDB.Col_Str(dr, "Bemerkungen", 0)
                Me.LangtextRtf = modDB.Col_Str(dr, "LangtextRtf", 0)
                Me.kzLangtext = modDB.Col_bool(dr, "kzLangtext")
                Me.Langtext = modDB.Col_Str(dr, "Langtext", 0)
                Me.DimText = modDB.Col_Str(dr, "DimText", 0)

                Me.PE = modDB.Col_int(dr, "PE")
                Me.VPE = modDB.Col_dbl(dr, "VPE")
                ' Column ME feeds pME, as in the OleDb overload.
                Me.pME = modDB.Col_Str(dr, "ME", 0)
                Me.CuRel = modDB.Col_int(dr, "CuRel")
                Me.CuGewicht = modDB.Col_dbl(dr, "CuGewicht")

                Me.BruttoPreis = modDB.Col_dbl(dr, "BruttoPreis")
                Me.Rabatt = modDB.Col_dbl(dr, "Rabatt")
                Me.NettoPreis = modDB.Col_dbl(dr, "NettoPreis")
                Me.Stand = modDB.Col_date(dr, "Stand")
                Me.AutoUpdate = modDB.Col_bool(dr, "AutoUpdate")

                Me.HWG = modDB.Col_Str(dr, "HWG", 0)
                Me.WG = modDB.Col_Str(dr, "WG", 0)
                Me.RG = modDB.Col_Str(dr, "RG", 0)
                Me.Kostenart = modDB.Col_int(dr, "Kostenart")
                Me.VK1 = modDB.Col_dbl(dr, "VK1")
                Me.VK2 = modDB.Col_dbl(dr, "VK2")

                Me.KzFestpreis = modDB.Col_bool(dr, "KzFestpreis")
                Me.AufschlagDM = modDB.Col_dbl(dr, "AufschlagDM")
                Me.Aufschlag = modDB.Col_dbl(dr, "Aufschlag")
                Me.KzCuAufschlag = modDB.Col_bool(dr, "KzCuAufschlag")
                Me.TextKennz = modDB.Col_int(dr, "TextKennz")
                Me.FormelID = modDB.Col_int(dr, "FormelID")
                Me.BildID = modDB.Col_int(dr, "BildID")
                Me.BildSize = modDB.Col_dbl(dr, "BildSize")
                Me.PosArt = modDB.Col_Str(dr, "PosArt", 0)

                Me.Idx1 = modDB.Col_Str(dr, "Idx1", 0)
                Me.Idx2 = modDB.Col_Str(dr, "Idx2", 0)
                Me.Idx3 = modDB.Col_Str(dr, "Idx3", 0)
                Me.Idx4 = modDB.Col_Str(dr, "Idx4", 0)
                Me.Idx5 = modDB.Col_Str(dr, "Idx5", 0)
                Me.Idx6 = modDB.Col_Str(dr, "Idx6", 0)
                Me.Idx7 = modDB.Col_Str(dr, "Idx7", 0)
                Me.Idx8 = modDB.Col_Str(dr, "Idx8", 0)
                Me.Idx9 = modDB.Col_Str(dr, "Idx9", 0)
                Me.Idx10 = modDB.Col_Str(dr, "Idx10", 0)
                Me.idx11 = modDB.Col_Str(dr, "idx11", 0)
                Me.idx12 = modDB.Col_Str(dr, "idx12", 0)

                Me.ZusKostensatz = modDB.Col_dbl(dr, "ZusKostensatz")
                Me.ZusKostenDM = modDB.Col_dbl(dr, "ZusKostenDM")
                Me.ZusKostenText = modDB.Col_Str(dr, "ZusKostenText", 0)

                Me.EK = modDB.Col_dbl(dr, "EK")
                Me.Zeitansatz = modDB.Col_Str(dr, "Zeitansatz", 0)

                ' Kasse
                Me.VKInclMwSt = modDB.Col_dbl(dr, "VKInclMwSt")
                Me.MaschinenGrpNr = modDB.Col_Str(dr, "MaschinenGrpNr", 0)

                Me.KzKasse = modDB.Col_bool(dr, "KzKasse")
                Me.VK3 = modDB.Col_dbl(dr, "VK3")
                Me.CuBasis = modDB.Col_dbl(dr, "CuBasis")

                Me.KzMitarbeiterUmsatz = modDB.Col_bool(dr, "KzMitarbeiterUmsatz")
                Me.LohnMin = modDB.Col_dbl(dr, "LohnMin")
                Me.KzKostenintensiv = modDB.Col_bool(dr, "KzKostenintensiv")
                Me.EKFremd = modDB.Col_dbl(dr, "EKFremd")
                Me.EKMasch = modDB.Col_dbl(dr, "EKMasch")
                Me.Hersteller = modDB.Col_Str(dr, "Hersteller", 0)
                Me.MaschNr = modDB.Col_Str(dr, "MaschNr", 0)
                Me.MaschMin = modDB.Col_dbl(dr, "MaschMin")
                Me.EKMaschProStd = modDB.Col_dbl(dr, "EKMaschProStd")
                Me.WerkzeugNr = modDB.Col_Str(dr, "WerkzeugNr", 0)
                Me.BemerkungenIntern = modDB.Col_Str(dr, "BemerkungenIntern", 0)
                ' Umlaut column name, matching the OleDb overload.
                Me.ErloesGrp = modDB.Col_int(dr, "ErlösGrp")
                Me.LohnGrp = modDB.Col_int(dr, "LohnGrp")
                Me.VKFremd = modDB.Col_dbl(dr, "VKFremd")
                Me.VKMasch = modDB.Col_dbl(dr, "VKMasch")
                Me.AufschlagFremd = modDB.Col_dbl(dr, "AufschlagFremd")
                Me.AufschlagMasch = modDB.Col_dbl(dr, "AufschlagMasch")
                Me.Kz35a = modDB.Col_bool(dr, "Kz35a")

                Me.EK2 = modDB.Col_dbl(dr, "EK2")
                Me.RabattVK3 = modDB.Col_dbl(dr, "RabattVK3")
                Me.RabattEK2 = modDB.Col_dbl(dr, "RabattEK2")

                Me.GSN_LeistungNr = modDB.Col_Str(dr, "GSN_LeistungNr", 0)

                Me.UnterGrp = modDB.Col_Str(dr, "UnterGrp", 0)
                Me.LegrVPEDruckinfo = modDB.Col_dbl(dr, "LegrVPEDruckinfo")
                Me.LangtextNr = modDB.Col_Str(dr, "LangtextNr", 0)

                ' Cleared only after the last column was copied.
                Me.NoMatch = False
            Else
                ' Empty result: nothing but NoMatch changes.
                Me.NoMatch = True
            End If

        Catch ex As Exception
            ' Called through ReadByFilterMySQL, NoMatch is True on entry, so an exception here
            ' yields False.
            modSonst.msgError(ex, "")
        End Try
        Return Not (Me.NoMatch)
    End Function


    ''' <summary>
    ''' Adds the current properties as a new row and returns True only if the statement ran without
    ''' an exception. It neither reads the row back nor touches NoMatch. It does not look up IdentNr
    ''' first, so a duplicate key is handled by the table itself; if the table rejects it, the error
    ''' is reported and False returned.
    ''' </summary>
    Public Function Insert() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Insert "
        ' Stays False unless a twin returns True, which also covers an exception thrown by the
        ' dispatch itself.
        Dim bRC As Boolean = False
        Try
            If modGlobals.dbMaterial.IsMySQL = True Then
                bRC = Me.InsertMySQL()
            Else
                bRC = Me.InsertAccess()
            End If

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    ''' <summary>
    ''' Builds one INSERT with a ? marker per column. OleDb binds ? markers by position, not by
    ''' name. The Parameters.Add calls below must therefore follow exactly the column order of the
    ''' statement; the @ names are labels only.
    ''' </summary>
    Private Function InsertAccess() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.InsertAccess "
        Dim bRC As Boolean = False
        Try
            ' A Nothing connection skips the insert silently and returns False.
            Using conn As OleDb.OleDbConnection = modGlobals.dbMaterial.getConnOleDB
                If IsNothing(conn) Then
                Else

                    ' Identifiers are in square brackets, so ME and ErlösGrp can be named
                    ' directly. The counts of listed columns, ? markers and added parameters must
                    ' be equal, or the statement fails or binds values to the wrong columns.
                    Dim sSQL As String = "INSERT INTO " & Me.TableName & " ([IdentNr], [Matchcode], [EAN], [WerksNr], [LfKennz], [ArtikelNr], [Grp], [Kurztext1], [Kurztext2], [Bemerkungen], [LangtextRtf], [kzLangtext], [Langtext], [DimText], [PE], [VPE], [ME], [CuRel], [CuGewicht], [BruttoPreis], [Rabatt], [NettoPreis], [Stand], [AutoUpdate], [HWG], [WG], [RG], [Kostenart], [VK1], [VK2], [KzFestpreis], [AufschlagDM], [Aufschlag], [KzCuAufschlag], [TextKennz], [FormelID], [BildID], [BildSize], [PosArt], [Idx1], [Idx2], [Idx3], [Idx4], [Idx5], [Idx6], [Idx7], [Idx8], [Idx9], [Idx10], [idx11], [idx12], [ZusKostensatz], [ZusKostenDM], [ZusKostenText], [EK], [Zeitansatz], [VKInclMwSt], [MaschinenGrpNr], [KzKasse], [VK3], [CuBasis], [KzMitarbeiterUmsatz], [LohnMin], [KzKostenintensiv], [EKFremd], [EKMasch], [Hersteller], [MaschNr], [MaschMin], [EKMaschProStd], [WerkzeugNr], [BemerkungenIntern], [ErlösGrp], [LohnGrp], [VKFremd], [VKMasch], [AufschlagFremd], [AufschlagMasch], [Kz35a], [EK2], [RabattVK3], [RabattEK2], [GSN_LeistungNr], [UnterGrp], [LegrVPEDruckinfo], [LangtextNr]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)
                        ' Types are given explicitly (VarChar, LongVarChar, Integer, Double,
                        ' Boolean), so OleDb does not infer them. The MySQL twin relies on
                        ' AddWithValue instead.
                        cmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.IdentNr, 20)
                        cmd.Parameters.Add("@Matchcode", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Matchcode, 20)
                        cmd.Parameters.Add("@EAN", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.EAN, 13)
                        cmd.Parameters.Add("@WerksNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WerksNr, 50)
                        cmd.Parameters.Add("@LfKennz", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.LfKennz, 4)

                        cmd.Parameters.Add("@ArtikelNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.ArtikelNr, 18)
                        cmd.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Grp, 20)
                        cmd.Parameters.Add("@Kurztext1", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Kurztext1, 40)
                        cmd.Parameters.Add("@Kurztext2", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Kurztext2, 40)
                        ' LongVarChar values are passed whole, without modAf.c_left.
                        cmd.Parameters.Add("@Bemerkungen", OleDb.OleDbType.LongVarChar).Value = (Me.Bemerkungen)

                        cmd.Parameters.Add("@LangtextRtf", OleDb.OleDbType.LongVarChar).Value = (Me.LangtextRtf)

                        cmd.Parameters.Add("@kzLangtext", OleDb.OleDbType.Boolean).Value = (Me.kzLangtext)

                        cmd.Parameters.Add("@Langtext", OleDb.OleDbType.LongVarChar).Value = (Me.Langtext)

                        cmd.Parameters.Add("@DimText", OleDb.OleDbType.LongVarChar).Value = (Me.DimText)

                        cmd.Parameters.Add("@PE", OleDb.OleDbType.Integer).Value = Me.PE
                        cmd.Parameters.Add("@VPE", OleDb.OleDbType.Double).Value = Me.VPE
                        ' Fills the [ME] slot by position; the label @pME does not take part in
                        ' binding.
                        cmd.Parameters.Add("@pME", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.pME, 4)
                        cmd.Parameters.Add("@CuRel", OleDb.OleDbType.Integer).Value = Me.CuRel
                        cmd.Parameters.Add("@CuGewicht", OleDb.OleDbType.Double).Value = Me.CuGewicht

                        cmd.Parameters.Add("@BruttoPreis", OleDb.OleDbType.Double).Value = Me.BruttoPreis
                        cmd.Parameters.Add("@Rabatt", OleDb.OleDbType.Double).Value = Me.Rabatt
                        cmd.Parameters.Add("@NettoPreis", OleDb.OleDbType.Double).Value = Me.NettoPreis
                        ' Adds the Stand value. For positional binding this call must stay between
                        ' NettoPreis and AutoUpdate, matching where [Stand] sits in the column
                        ' list.
                        modDB.CmdPars_AddDate(cmd, "Stand", Me.Stand)
                        cmd.Parameters.Add("@AutoUpdate", OleDb.OleDbType.Boolean).Value = Me.AutoUpdate

                        cmd.Parameters.Add("@HWG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.HWG, 3)
                        cmd.Parameters.Add("@WG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WG, 10)
                        cmd.Parameters.Add("@RG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.RG, 4)
                        cmd.Parameters.Add("@Kostenart", OleDb.OleDbType.Integer).Value = Me.Kostenart
                        cmd.Parameters.Add("@VK1", OleDb.OleDbType.Double).Value = Me.VK1
                        cmd.Parameters.Add("@VK2", OleDb.OleDbType.Double).Value = Me.VK2
                        cmd.Parameters.Add("@KzFestpreis", OleDb.OleDbType.Boolean).Value = Me.KzFestpreis
                        cmd.Parameters.Add("@AufschlagDM", OleDb.OleDbType.Double).Value = Me.AufschlagDM
                        cmd.Parameters.Add("@Aufschlag", OleDb.OleDbType.Double).Value = Me.Aufschlag
                        cmd.Parameters.Add("@KzCuAufschlag", OleDb.OleDbType.Boolean).Value = Me.KzCuAufschlag
                        cmd.Parameters.Add("@TextKennz", OleDb.OleDbType.Integer).Value = Me.TextKennz
                        cmd.Parameters.Add("@FormelID", OleDb.OleDbType.Integer).Value = Me.FormelID
                        cmd.Parameters.Add("@BildID", OleDb.OleDbType.Integer).Value = Me.BildID
                        cmd.Parameters.Add("@BildSize", OleDb.OleDbType.Double).Value = Me.BildSize
                        ' PosArt and the Idx values are written without Me.; with no local
                        ' variables of those names, they resolve to the same properties.
                        cmd.Parameters.Add("@PosArt", OleDb.OleDbType.VarChar).Value = modAf.c_left(PosArt, 10)
                        cmd.Parameters.Add("@Idx1", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx1, 10)
                        cmd.Parameters.Add("@Idx2", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx2, 10)
                        cmd.Parameters.Add("@Idx3", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx3, 10)
                        cmd.Parameters.Add("@Idx4", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx4, 10)
                        cmd.Parameters.Add("@Idx5", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx5, 10)
                        cmd.Parameters.Add("@Idx6", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx6, 10)
                        cmd.Parameters.Add("@Idx7", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx7, 10)
                        cmd.Parameters.Add("@Idx8", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx8, 10)
                        cmd.Parameters.Add("@Idx9", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx9, 10)
                        cmd.Parameters.Add("@Idx10", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx10, 10)
                        cmd.Parameters.Add("@idx11", OleDb.OleDbType.VarChar).Value = modAf.c_left(idx11, 10)
                        cmd.Parameters.Add("@idx12", OleDb.OleDbType.VarChar).Value = modAf.c_left(idx12, 10)

                        cmd.Parameters.Add("@ZusKostensatz", OleDb.OleDbType.Double).Value = Me.ZusKostensatz
                        cmd.Parameters.Add("@ZusKostenDM", OleDb.OleDbType.Double).Value = Me.ZusKostenDM

                        cmd.Parameters.Add("@ZusKostenText", OleDb.OleDbType.LongVarChar).Value = (Me.ZusKostenText)

                        cmd.Parameters.Add("@EK", OleDb.OleDbType.Double).Value = Me.EK
                        cmd.Parameters.Add("@Zeitansatz", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Zeitansatz, 20)

                        ' Kasse
                        cmd.Parameters.Add("@VKInclMwSt", OleDb.OleDbType.Double).Value = Me.VKInclMwSt
                        cmd.Parameters.Add("@MaschinenGrpNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.MaschinenGrpNr, 20)
                        cmd.Parameters.Add("@KzKasse", OleDb.OleDbType.Boolean).Value = Me.KzKasse
                        cmd.Parameters.Add("@VK3", OleDb.OleDbType.Double).Value = Me.VK3
                        cmd.Parameters.Add("@CuBasis", OleDb.OleDbType.Double).Value = Me.CuBasis

                        cmd.Parameters.Add("@KzMitarbeiterUmsatz", OleDb.OleDbType.Boolean).Value = Me.KzMitarbeiterUmsatz
                        cmd.Parameters.Add("@LohnMin", OleDb.OleDbType.Double).Value = Me.LohnMin
                        cmd.Parameters.Add("@KzKostenintensiv", OleDb.OleDbType.Boolean).Value = Me.KzKostenintensiv
                        cmd.Parameters.Add("@EKFremd", OleDb.OleDbType.Double).Value = Me.EKFremd
                        cmd.Parameters.Add("@EKMasch", OleDb.OleDbType.Double).Value = Me.EKMasch
                        cmd.Parameters.Add("@Hersteller", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Hersteller, 20)
                        cmd.Parameters.Add("@MaschNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.MaschNr, 20)
                        cmd.Parameters.Add("@MaschMin", OleDb.OleDbType.Double).Value = Me.MaschMin
                        cmd.Parameters.Add("@EKMaschProStd", OleDb.OleDbType.Double).Value = Me.EKMaschProStd
                        cmd.Parameters.Add("@WerkzeugNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WerkzeugNr, 20)
                        cmd.Parameters.Add("@BemerkungenIntern", OleDb.OleDbType.LongVarChar).Value = (Me.BemerkungenIntern)
                        ' @ErloesGrp fills the [ErlösGrp] slot purely by its position.
                        cmd.Parameters.Add("@ErloesGrp", OleDb.OleDbType.Integer).Value = Me.ErloesGrp
                        cmd.Parameters.Add("@LohnGrp", OleDb.OleDbType.Integer).Value = Me.LohnGrp
                        cmd.Parameters.Add("@VKFremd", OleDb.OleDbType.Double).Value = Me.VKFremd
                        cmd.Parameters.Add("@VKMasch", OleDb.OleDbType.Double).Value = Me.VKMasch
                        cmd.Parameters.Add("@AufschlagFremd", OleDb.OleDbType.Double).Value = Me.AufschlagFremd
                        cmd.Parameters.Add("@AufschlagMasch", OleDb.OleDbType.Double).Value = Me.AufschlagMasch
                        cmd.Parameters.Add("@Kz35a", OleDb.OleDbType.Boolean).Value = Me.Kz35a
                        cmd.Parameters.Add("@EK2", OleDb.OleDbType.Double).Value = Me.EK2
                        cmd.Parameters.Add("@RabattVK3", OleDb.OleDbType.Double).Value = Me.RabattVK3
                        cmd.Parameters.Add("@RabattEK2", OleDb.OleDbType.Double).Value = Me.RabattEK2

                        cmd.Parameters.Add("@GSN_LeistungNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.GSN_LeistungNr, 20)
                        cmd.Parameters.Add("@UnterGrp", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.UnterGrp, 20)
                        cmd.Parameters.Add("@LegrVPEDruckinfo", OleDb.OleDbType.Double).Value = Me.LegrVPEDruckinfo
                        cmd.Parameters.Add("@LangtextNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.LangtextNr, 20)

                        Try
                            conn.Open()
                            ' ExecuteScalar runs the INSERT. An INSERT returns no result set, so
                            ' the returned value is discarded. Success means no exception, not a
                            ' checked row count.
                            cmd.ExecuteScalar()
                            conn.Close()
                            ' Set only after execution, so a failure on Open or execute leaves
                            ' False.
                            bRC = True

                        Catch ex As Exception
                            ' Closes the connection before reporting if Open succeeded; the Using
                            ' block then disposes it.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            ' Catches failures while obtaining the connection or building the parameters.
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    Private Function InsertMySQL() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.InsertMySQL "
        Dim bRC As Boolean = False
        Try
            ' A Nothing connection skips the insert silently and returns False.
            Using conn As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbMaterial.getConnMySQL
                If IsNothing(conn) Then
                Else

                    ' Identifiers are quoted with backticks, the MySQL form of the brackets used
                    ' in the OleDb twin.
                    Dim sSQL As String = "INSERT INTO " & Me.TableName & " (`IdentNr`, `Matchcode`, `EAN`, `WerksNr`, `LfKennz`, `ArtikelNr`, `Grp`, `Kurztext1`, `Kurztext2`, `Bemerkungen`, `LangtextRtf`, `kzLangtext`, `Langtext`, `DimText`, `PE`, `VPE`, `ME`, `CuRel`, `CuGewicht`, `BruttoPreis`, `Rabatt`, `NettoPreis`, `Stand`, `AutoUpdate`, `HWG`, `WG`, `RG`, `Kostenart`, `VK1`, `VK2`, `KzFestpreis`, `AufschlagDM`, `Aufschlag`, `KzCuAufschlag`, `TextKennz`, `FormelID`, `BildID`, `BildSize`, `PosArt`, `Idx1`, `Idx2`, `Idx3`, `Idx4`, `Idx5`, `Idx6`, `Idx7`, `Idx8`, `Idx9`, `Idx10`, `idx11`, `idx12`, `ZusKostensatz`, `ZusKostenDM`, `ZusKostenText`, `EK`, `Zeitansatz`, `VKInclMwSt`, `MaschinenGrpNr`, `KzKasse`, `VK3`, `CuBasis`, `KzMitarbeiterUmsatz`, `LohnMin`, `KzKostenintensiv`, `EKFremd`, `EKMasch`, `Hersteller`, `MaschNr`, `MaschMin`, `EKMaschProStd`, `WerkzeugNr`, `BemerkungenIntern`, `ErlösGrp`, `LohnGrp`, `VKFremd`, `VKMasch`, `AufschlagFremd`, `AufschlagMasch`, `Kz35a`, `EK2`, `RabattVK3`, `RabattEK2`, `GSN_LeistungNr`, `UnterGrp`, `LegrVPEDruckinfo`, `LangtextNr`) VALUES (@IdentNr, @Matchcode, @EAN, @WerksNr, @LfKennz, @ArtikelNr, @Grp, @Kurztext1, @Kurztext2, @Bemerkungen, @LangtextRtf, @kzLangtext, @Langtext, @DimText, @PE, @VPE, @pME, @CuRel, @CuGewicht, @BruttoPreis, @Rabatt, @NettoPreis, @Stand, @AutoUpdate, @HWG, @WG, @RG, @Kostenart, @VK1, @VK2, @KzFestpreis, @AufschlagDM, @Aufschlag, @KzCuAufschlag, @TextKennz, @FormelID, @BildID, @BildSize, @PosArt, @Idx1, @Idx2, @Idx3, @Idx4, @Idx5, @Idx6, @Idx7, @Idx8, @Idx9, @Idx10, @idx11, @idx12, @ZusKostensatz, @ZusKostenDM, @ZusKostenText, @EK, @Zeitansatz, @VKInclMwSt, @MaschinenGrpNr, @KzKasse, @VK3, @CuBasis, @KzMitarbeiterUmsatz, @LohnMin, @KzKostenintensiv, @EKFremd, @EKMasch, @Hersteller, @MaschNr, @MaschMin, @EKMaschProStd, @WerkzeugNr, @BemerkungenIntern, @ErloesGrp, @LohnGrp, @VKFremd, @VKMasch, @AufschlagFremd, @AufschlagMasch, @Kz35a, @EK2, @RabattVK3, @RabattEK2, @GSN_LeistungNr, @UnterGrp, @LegrVPEDruckinfo, @LangtextNr)"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)
                        ' AddWithValue lets the connector take the type from the .NET value:
                        ' String, Integer, Double or Boolean. The length arguments to modAf.c_left
                        ' are the same as in the OleDb path.
                        cmd.Parameters.AddWithValue("@IdentNr", modAf.c_left(Me.IdentNr, 20))
                        cmd.Parameters.AddWithValue("@Matchcode", modAf.c_left(Me.Matchcode, 20))
                        cmd.Parameters.AddWithValue("@EAN", modAf.c_left(Me.EAN, 13))
                        cmd.Parameters.AddWithValue("@WerksNr", modAf.c_left(Me.WerksNr, 50))
                        cmd.Parameters.AddWithValue("@LfKennz", modAf.c_left(Me.LfKennz, 4))

                        cmd.Parameters.AddWithValue("@ArtikelNr", modAf.c_left(Me.ArtikelNr, 18))
                        cmd.Parameters.AddWithValue("@Grp", modAf.c_left(Me.Grp, 20))
                        cmd.Parameters.AddWithValue("@Kurztext1", modAf.c_left(Me.Kurztext1, 40))
                        cmd.Parameters.AddWithValue("@Kurztext2", modAf.c_left(Me.Kurztext2, 40))
                        cmd.Parameters.AddWithValue("@Bemerkungen", Me.Bemerkungen)

                        cmd.Parameters.AddWithValue("@LangtextRtf", Me.LangtextRtf)

                        cmd.Parameters.AddWithValue("@kzLangtext", Me.kzLangtext)

                        cmd.Parameters.AddWithValue("@Langtext", Me.Langtext)

                        cmd.Parameters.AddWithValue("@DimText", Me.DimText)

                        cmd.Parameters.AddWithValue("@PE", Me.PE)
                        cmd.Parameters.AddWithValue("@VPE", Me.VPE)
                        cmd.Parameters.AddWithValue("@pME", modAf.c_left(Me.pME, 4))
                        cmd.Parameters.AddWithValue("@CuRel", Me.CuRel)
                        cmd.Parameters.AddWithValue("@CuGewicht", Me.CuGewicht)

                        cmd.Parameters.AddWithValue("@BruttoPreis", Me.BruttoPreis)
                        cmd.Parameters.AddWithValue("@Rabatt", Me.Rabatt)
                        cmd.Parameters.AddWithValue("@NettoPreis", Me.NettoPreis)
                        ' The same helper as the OleDb path, here called with a MySqlCommand, so
                        ' it accepts both command types.
                        modDB.CmdPars_AddDate(cmd, "Stand", Me.Stand)
                        cmd.Parameters.AddWithValue("@AutoUpdate", Me.AutoUpdate)

                        cmd.Parameters.AddWithValue("@HWG", modAf.c_left(Me.HWG, 3))
                        cmd.Parameters.AddWithValue("@WG", modAf.c_left(Me.WG, 10))
                        cmd.Parameters.AddWithValue("@RG", modAf.c_left(Me.RG, 4))
                        cmd.Parameters.AddWithValue("@Kostenart", Me.Kostenart)
                        cmd.Parameters.AddWithValue("@VK1", Me.VK1)
                        cmd.Parameters.AddWithValue("@VK2", Me.VK2)
                        cmd.Parameters.AddWithValue("@KzFestpreis", Me.KzFestpreis)
                        cmd.Parameters.AddWithValue("@AufschlagDM", Me.AufschlagDM)
                        cmd.Parameters.AddWithValue("@Aufschlag", Me.Aufschlag)
                        cmd.Parameters.AddWithValue("@KzCuAufschlag", Me.KzCuAufschlag)
                        cmd.Parameters.AddWithValue("@TextKennz", Me.TextKennz)
                        cmd.Parameters.AddWithValue("@FormelID", Me.FormelID)
                        cmd.Parameters.AddWithValue("@BildID", Me.BildID)
                        cmd.Parameters.AddWithValue("@BildSize", Me.BildSize)
                        cmd.Parameters.AddWithValue("@PosArt", modAf.c_left(Me.PosArt, 10))
                        cmd.Parameters.AddWithValue("@Idx1", modAf.c_left(Me.Idx1, 10))
                        cmd.Parameters.AddWithValue("@Idx2", modAf.c_left(Me.Idx2, 10))
                        cmd.Parameters.AddWithValue("@Idx3", modAf.c_left(Me.Idx3, 10))
                        cmd.Parameters.AddWithValue("@Idx4", modAf.c_left(Me.Idx4, 10))
                        cmd.Parameters.AddWithValue("@Idx5", modAf.c_left(Me.Idx5, 10))
                        cmd.Parameters.AddWithValue("@Idx6", modAf.c_left(Me.Idx6, 10))
                        cmd.Parameters.AddWithValue("@Idx7", modAf.c_left(Me.Idx7, 10))
                        cmd.Parameters.AddWithValue("@Idx8", modAf.c_left(Me.Idx8, 10))
                        cmd.Parameters.AddWithValue("@Idx9", modAf.c_left(Me.Idx9, 10))
                        cmd.Parameters.AddWithValue("@Idx10", modAf.c_left(Me.Idx10, 10))
                        cmd.Parameters.AddWithValue("@idx11", modAf.c_left(Me.idx11, 10))
                        cmd.Parameters.AddWithValue("@idx12", modAf.c_left(Me.idx12, 10))

                        cmd.Parameters.AddWithValue("@ZusKostensatz", Me.ZusKostensatz)
                        cmd.Parameters.AddWithValue("@ZusKostenDM", Me.ZusKostenDM)

                        cmd.Parameters.AddWithValue("@ZusKostenText", Me.ZusKostenText)

                        cmd.Parameters.AddWithValue("@EK", Me.EK)
                        cmd.Parameters.AddWithValue("@Zeitansatz", modAf.c_left(Me.Zeitansatz, 20))

                        ' Kasse
                        cmd.Parameters.AddWithValue("@VKInclMwSt", Me.VKInclMwSt)
                        cmd.Parameters.AddWithValue("@MaschinenGrpNr", modAf.c_left(Me.MaschinenGrpNr, 20))
                        cmd.Parameters.AddWithValue("@KzKasse", Me.KzKasse)
                        cmd.Parameters.AddWithValue("@VK3", Me.VK3)
                        cmd.Parameters.AddWithValue("@CuBasis", Me.CuBasis)

                        cmd.Parameters.AddWithValue("@KzMitarbeiterUmsatz", Me.KzMitarbeiterUmsatz)
                        cmd.Parameters.AddWithValue("@LohnMin", Me.LohnMin)
                        cmd.Parameters.AddWithValue("@KzKostenintensiv", Me.KzKostenintensiv)
                        cmd.Parameters.AddWithValue("@EKFremd", Me.EKFremd)
                        cmd.Parameters.AddWithValue("@EKMasch", Me.EKMasch)
                        cmd.Parameters.AddWithValue("@Hersteller", modAf.c_left(Me.Hersteller, 20))
                        cmd.Parameters.AddWithValue("@MaschNr", modAf.c_left(Me.MaschNr, 20))
                        cmd.Parameters.AddWithValue("@MaschMin", Me.MaschMin)
                        cmd.Parameters.AddWithValue("@EKMaschProStd", Me.EKMaschProStd)
                        cmd.Parameters.AddWithValue("@WerkzeugNr", modAf.c_left(Me.WerkzeugNr, 20))
                        cmd.Parameters.AddWithValue("@BemerkungenIntern", Me.BemerkungenIntern)
                        cmd.Parameters.AddWithValue("@ErloesGrp", Me.ErloesGrp)
                        cmd.Parameters.AddWithValue("@LohnGrp", Me.LohnGrp)
                        cmd.Parameters.AddWithValue("@VKFremd", Me.VKFremd)
                        cmd.Parameters.AddWithValue("@VKMasch", Me.VKMasch)
                        cmd.Parameters.AddWithValue("@AufschlagFremd", Me.AufschlagFremd)
                        cmd.Parameters.AddWithValue("@AufschlagMasch", Me.AufschlagMasch)
                        cmd.Parameters.AddWithValue("@Kz35a", Me.Kz35a)
                        cmd.Parameters.AddWithValue("@EK2", Me.EK2)
                        cmd.Parameters.AddWithValue("@RabattVK3", Me.RabattVK3)
                        cmd.Parameters.AddWithValue("@RabattEK2", Me.RabattEK2)

                        cmd.Parameters.AddWithValue("@GSN_LeistungNr", modAf.c_left(Me.GSN_LeistungNr, 20))
                        cmd.Parameters.AddWithValue("@UnterGrp", modAf.c_left(Me.UnterGrp, 20))
                        cmd.Parameters.AddWithValue("@LegrVPEDruckinfo", Me.LegrVPEDruckinfo)
                        cmd.Parameters.AddWithValue("@LangtextNr", modAf.c_left(Me.LangtextNr, 20))

                        Try
                            conn.Open()
                            ' As in the OleDb twin, success is the absence of an exception.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRC = True

                        Catch ex As Exception
                            ' Closes before reporting if Open succeeded; the Using block disposes
                            ' the connection afterwards.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function


    ''' <summary>
    ''' Overwrites every column of the row whose IdentNr equals Me.IdentNr with the current
    ''' properties. It returns True when the statement ran without an exception, even if no row
    ''' matched. The SET value and the WHERE key of IdentNr come from the same property, so this
    ''' cannot rename a key. Load the row first, or unchanged columns are overwritten with defaults.
    ''' </summary>
    Public Function Update() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Update "
        Dim bRC As Boolean = False
        Try
            If modGlobals.dbMaterial.IsMySQL = True Then
                bRC = Me.UpdateMySQL()
            Else
                bRC = Me.UpdateAccess()
            End If

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    ''' <summary>
    ''' Public, unlike its MySQL twin. Called directly, it always uses OleDb, whatever IsMySQL says.
    ''' </summary>
    Public Function UpdateAccess() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Update "
        Dim bRC As Boolean = False
        Try
            Using conn As OleDb.OleDbConnection = modGlobals.dbMaterial.getConnOleDB
                ' A Nothing connection skips the update silently and returns False.
                If IsNothing(conn) Then
                Else
                    ' Positional binding follows the SET list in column order, then the WHERE
                    ' marker last. The parameters are added in that same order, ending with the
                    ' key.
                    Dim sSQL As String = "UPDATE " & Me.TableName & " SET  " &
               "[IdentNr] = ?, [Matchcode] = ?, [EAN] = ?, [WerksNr] = ?, [LfKennz] = ?, [ArtikelNr] = ?, [Grp] = ?, [Kurztext1] = ?, [Kurztext2] = ?, [Bemerkungen] = ?, [LangtextRtf] = ?, [kzLangtext] = ?, [Langtext] = ?, [DimText] = ?, [PE] = ?, [VPE] = ?, [ME] = ?, [CuRel] = ?, [CuGewicht] = ?, [BruttoPreis] = ?, [Rabatt] = ?, [NettoPreis] = ?, [Stand] = ?, [AutoUpdate] = ?, [HWG] = ?, [WG] = ?, [RG] = ?, [Kostenart] = ?, [VK1] = ?, [VK2] = ?, [KzFestpreis] = ?, [AufschlagDM] = ?, [Aufschlag] = ?, [KzCuAufschlag] = ?, [TextKennz] = ?, [FormelID] = ?, [BildID] = ?, [BildSize] = ?, [PosArt] = ?, [Idx1] = ?, [Idx2] = ?, [Idx3] = ?, [Idx4] = ?, [Idx5] = ?, [Idx6] = ?, [Idx7] = ?, [Idx8] = ?, [Idx9] = ?, [Idx10] = ?, [idx11] = ?, [idx12] = ?, [ZusKostensatz] = ?, [ZusKostenDM] = ?, [ZusKostenText] = ?, [EK] = ?, [Zeitansatz] = ?, [VKInclMwSt] = ?, [MaschinenGrpNr] = ?, [KzKasse] = ?, [VK3] = ?, [CuBasis] = ?, [KzMitarbeiterUmsatz] = ?, [LohnMin] = ?, [KzKostenintensiv] = ?, [EKFremd] = ?, [EKMasch] = ?, [Hersteller] = ?, [MaschNr] = ?, [MaschMin] = ?, [EKMaschProStd] = ?, [WerkzeugNr] = ?, [BemerkungenIntern] = ?, [ErlösGrp] = ?, [LohnGrp] = ?, [VKFremd] = ?, [VKMasch] = ?, [AufschlagFremd] = ?, [AufschlagMasch] = ?, [Kz35a] = ?, [EK2] = ?, [RabattVK3] = ?, [RabattEK2] = ?, [GSN_LeistungNr] = ?, [UnterGrp] = ?, [LegrVPEDruckinfo] = ?, [LangtextNr] = ? " &
               " WHERE IdentNr = ?"

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)
                        cmd.Parameters.Add("@IdentNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.IdentNr, 20)
                        cmd.Parameters.Add("@Matchcode", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Matchcode, 20)
                        cmd.Parameters.Add("@EAN", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.EAN, 13)
                        cmd.Parameters.Add("@WerksNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WerksNr, 50)
                        cmd.Parameters.Add("@LfKennz", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.LfKennz, 4)

                        cmd.Parameters.Add("@ArtikelNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.ArtikelNr, 18)
                        cmd.Parameters.Add("@Grp", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Grp, 20)
                        cmd.Parameters.Add("@Kurztext1", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Kurztext1, 40)
                        cmd.Parameters.Add("@Kurztext2", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Kurztext2, 40)
                        cmd.Parameters.Add("@Bemerkungen", OleDb.OleDbType.LongVarChar).Value = (Me.Bemerkungen)

                        cmd.Parameters.Add("@LangtextRtf", OleDb.OleDbType.LongVarChar).Value = (Me.LangtextRtf)

                        cmd.Parameters.Add("@kzLangtext", OleDb.OleDbType.Boolean).Value = (Me.kzLangtext)

                        cmd.Parameters.Add("@Langtext", OleDb.OleDbType.LongVarChar).Value = (Me.Langtext)

                        cmd.Parameters.Add("@DimText", OleDb.OleDbType.LongVarChar).Value = (Me.DimText)

                        ' From here the order matches the SET list column for column, exactly as
                        ' in InsertAccess.
                        cmd.Parameters.Add("@PE", OleDb.OleDbType.Integer).Value = Me.PE
                        cmd.Parameters.Add("@VPE", OleDb.OleDbType.Double).Value = Me.VPE
                        cmd.Parameters.Add("@pME", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.pME, 4)
                        cmd.Parameters.Add("@CuRel", OleDb.OleDbType.Integer).Value = Me.CuRel
                        cmd.Parameters.Add("@CuGewicht", OleDb.OleDbType.Double).Value = Me.CuGewicht

                        cmd.Parameters.Add("@BruttoPreis", OleDb.OleDbType.Double).Value = Me.BruttoPreis
                        cmd.Parameters.Add("@Rabatt", OleDb.OleDbType.Double).Value = Me.Rabatt
                        cmd.Parameters.Add("@NettoPreis", OleDb.OleDbType.Double).Value = Me.NettoPreis
                        ' Must stay between NettoPreis and AutoUpdate, where [Stand] = ? sits.
                        modDB.CmdPars_AddDate(cmd, "Stand", Me.Stand)
                        cmd.Parameters.Add("@AutoUpdate", OleDb.OleDbType.Boolean).Value = Me.AutoUpdate

                        cmd.Parameters.Add("@HWG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.HWG, 3)
                        cmd.Parameters.Add("@WG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WG, 10)
                        cmd.Parameters.Add("@RG", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.RG, 4)
                        cmd.Parameters.Add("@Kostenart", OleDb.OleDbType.Integer).Value = Me.Kostenart
                        cmd.Parameters.Add("@VK1", OleDb.OleDbType.Double).Value = Me.VK1
                        cmd.Parameters.Add("@VK2", OleDb.OleDbType.Double).Value = Me.VK2
                        cmd.Parameters.Add("@KzFestpreis", OleDb.OleDbType.Boolean).Value = Me.KzFestpreis
                        cmd.Parameters.Add("@AufschlagDM", OleDb.OleDbType.Double).Value = Me.AufschlagDM
                        cmd.Parameters.Add("@Aufschlag", OleDb.OleDbType.Double).Value = Me.Aufschlag
                        cmd.Parameters.Add("@KzCuAufschlag", OleDb.OleDbType.Boolean).Value = Me.KzCuAufschlag
                        cmd.Parameters.Add("@TextKennz", OleDb.OleDbType.Integer).Value = Me.TextKennz
                        cmd.Parameters.Add("@FormelID", OleDb.OleDbType.Integer).Value = Me.FormelID
                        cmd.Parameters.Add("@BildID", OleDb.OleDbType.Integer).Value = Me.BildID
                        cmd.Parameters.Add("@BildSize", OleDb.OleDbType.Double).Value = Me.BildSize
                        cmd.Parameters.Add("@PosArt", OleDb.OleDbType.VarChar).Value = modAf.c_left(PosArt, 10)
                        cmd.Parameters.Add("@Idx1", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx1, 10)
                        cmd.Parameters.Add("@Idx2", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx2, 10)
                        cmd.Parameters.Add("@Idx3", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx3, 10)
                        cmd.Parameters.Add("@Idx4", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx4, 10)
                        cmd.Parameters.Add("@Idx5", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx5, 10)
                        cmd.Parameters.Add("@Idx6", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx6, 10)
                        cmd.Parameters.Add("@Idx7", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx7, 10)
                        cmd.Parameters.Add("@Idx8", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx8, 10)
                        cmd.Parameters.Add("@Idx9", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx9, 10)
                        cmd.Parameters.Add("@Idx10", OleDb.OleDbType.VarChar).Value = modAf.c_left(Idx10, 10)
                        cmd.Parameters.Add("@idx11", OleDb.OleDbType.VarChar).Value = modAf.c_left(idx11, 10)
                        cmd.Parameters.Add("@idx12", OleDb.OleDbType.VarChar).Value = modAf.c_left(idx12, 10)

                        cmd.Parameters.Add("@ZusKostensatz", OleDb.OleDbType.Double).Value = Me.ZusKostensatz
                        cmd.Parameters.Add("@ZusKostenDM", OleDb.OleDbType.Double).Value = Me.ZusKostenDM

                        cmd.Parameters.Add("@ZusKostenText", OleDb.OleDbType.LongVarChar).Value = (Me.ZusKostenText)

                        cmd.Parameters.Add("@EK", OleDb.OleDbType.Double).Value = Me.EK
                        cmd.Parameters.Add("@Zeitansatz", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Zeitansatz, 20)

                        ' Kasse
                        cmd.Parameters.Add("@VKInclMwSt", OleDb.OleDbType.Double).Value = Me.VKInclMwSt
                        cmd.Parameters.Add("@MaschinenGrpNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.MaschinenGrpNr, 20)
                        cmd.Parameters.Add("@KzKasse", OleDb.OleDbType.Boolean).Value = Me.KzKasse
                        cmd.Parameters.Add("@VK3", OleDb.OleDbType.Double).Value = Me.VK3
                        cmd.Parameters.Add("@CuBasis", OleDb.OleDbType.Double).Value = Me.CuBasis

                        cmd.Parameters.Add("@KzMitarbeiterUmsatz", OleDb.OleDbType.Boolean).Value = Me.KzMitarbeiterUmsatz
                        cmd.Parameters.Add("@LohnMin", OleDb.OleDbType.Double).Value = Me.LohnMin
                        cmd.Parameters.Add("@KzKostenintensiv", OleDb.OleDbType.Boolean).Value = Me.KzKostenintensiv
                        cmd.Parameters.Add("@EKFremd", OleDb.OleDbType.Double).Value = Me.EKFremd
                        cmd.Parameters.Add("@EKMasch", OleDb.OleDbType.Double).Value = Me.EKMasch
                        cmd.Parameters.Add("@Hersteller", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.Hersteller, 20)
                        cmd.Parameters.Add("@MaschNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.MaschNr, 20)
                        cmd.Parameters.Add("@MaschMin", OleDb.OleDbType.Double).Value = Me.MaschMin
                        cmd.Parameters.Add("@EKMaschProStd", OleDb.OleDbType.Double).Value = Me.EKMaschProStd
                        cmd.Parameters.Add("@WerkzeugNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.WerkzeugNr, 20)
                        cmd.Parameters.Add("@BemerkungenIntern", OleDb.OleDbType.LongVarChar).Value = (Me.BemerkungenIntern)
                        cmd.Parameters.Add("@ErloesGrp", OleDb.OleDbType.Integer).Value = Me.ErloesGrp
                        cmd.Parameters.Add("@LohnGrp", OleDb.OleDbType.Integer).Value = Me.LohnGrp
                        cmd.Parameters.Add("@VKFremd", OleDb.OleDbType.Double).Value = Me.VKFremd
                        cmd.Parameters.Add("@VKMasch", OleDb.OleDbType.Double).Value = Me.VKMasch
                        cmd.Parameters.Add("@AufschlagFremd", OleDb.OleDbType.Double).Value = Me.AufschlagFremd
                        cmd.Parameters.Add("@AufschlagMasch", OleDb.OleDbType.Double).Value = Me.AufschlagMasch
                        cmd.Parameters.Add("@Kz35a", OleDb.OleDbType.Boolean).Value = Me.Kz35a
                        cmd.Parameters.Add("@EK2", OleDb.OleDbType.Double).Value = Me.EK2
                        cmd.Parameters.Add("@RabattVK3", OleDb.OleDbType.Double).Value = Me.RabattVK3
                        cmd.Parameters.Add("@RabattEK2", OleDb.OleDbType.Double).Value = Me.RabattEK2

                        cmd.Parameters.Add("@GSN_LeistungNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.GSN_LeistungNr, 20)
                        cmd.Parameters.Add("@UnterGrp", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.UnterGrp, 20)
                        cmd.Parameters.Add("@LegrVPEDruckinfo", OleDb.OleDbType.Double).Value = Me.LegrVPEDruckinfo
                        ' The next parameter, the key for WHERE, is added last because its ? is
                        ' the final marker. It is Me.IdentNr itself, or an empty string when the
                        ' property is Nothing, and does not go through modAf.c_left.
                        cmd.Parameters.Add("@LangtextNr", OleDb.OleDbType.VarChar).Value = modAf.c_left(Me.LangtextNr, 20)

                        ' WHERE
                        cmd.Parameters.Add("@WhereIdentNr", OleDb.OleDbType.VarChar).Value = If(Me.IdentNr, "")

                        Try
                            conn.Open()
                            ' ExecuteScalar does not report how many rows changed. An update that
                            ' matched no row therefore still ends with bRC = True.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRC = True

                        Catch ex As Exception
                            ' Closes before reporting if Open succeeded.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    Private Function UpdateMySQL() As Boolean
        Dim errLoc As String = "Function Tab_Artikel.Update "
        Dim bRC As Boolean = False
        Try
            ' A Nothing connection skips the update silently and returns False.
            Using conn As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbMaterial.getConnMySQL
                If IsNothing(conn) Then
                Else

                    ' The assignment `ME`=@pME ties the renamed property to its column, and
                    ' `ErlösGrp`=@ErloesGrp does the same for the umlaut column.
                    Dim sSQL As String = "UPDATE " & Me.TableName & " SET  " &
                                                                "`IdentNr`=@IdentNr, `Matchcode`=@Matchcode, `EAN`=@EAN, `WerksNr`=@WerksNr, `LfKennz`=@LfKennz, `ArtikelNr`=@ArtikelNr, `Grp`=@Grp, `Kurztext1`=@Kurztext1, `Kurztext2`=@Kurztext2, `Bemerkungen`=@Bemerkungen, `LangtextRtf`=@LangtextRtf, `kzLangtext`=@kzLangtext, `Langtext`=@Langtext, `DimText`=@DimText, `PE`=@PE, `VPE`=@VPE, `ME`=@pME, `CuRel`=@CuRel, `CuGewicht`=@CuGewicht, `BruttoPreis`=@BruttoPreis, `Rabatt`=@Rabatt, `NettoPreis`=@NettoPreis, `Stand`=@Stand, `AutoUpdate`=@AutoUpdate, `HWG`=@HWG, `WG`=@WG, `RG`=@RG, `Kostenart`=@Kostenart, `VK1`=@VK1, `VK2`=@VK2, `KzFestpreis`=@KzFestpreis, `AufschlagDM`=@AufschlagDM, `Aufschlag`=@Aufschlag, `KzCuAufschlag`=@KzCuAufschlag, `TextKennz`=@TextKennz, `FormelID`=@FormelID, `BildID`=@BildID, `BildSize`=@BildSize, `PosArt`=@PosArt, `Idx1`=@Idx1, `Idx2`=@Idx2, `Idx3`=@Idx3, `Idx4`=@Idx4, `Idx5`=@Idx5, `Idx6`=@Idx6, `Idx7`=@Idx7, `Idx8`=@Idx8, `Idx9`=@Idx9, `Idx10`=@Idx10, `idx11`=@idx11, `idx12`=@idx12, `ZusKostensatz`=@ZusKostensatz, `ZusKostenDM`=@ZusKostenDM, `ZusKostenText`=@ZusKostenText, `EK`=@EK, `Zeitansatz`=@Zeitansatz, `VKInclMwSt`=@VKInclMwSt, `MaschinenGrpNr`=@MaschinenGrpNr, `KzKasse`=@KzKasse, `VK3`=@VK3, `CuBasis`=@CuBasis, `KzMitarbeiterUmsatz`=@KzMitarbeiterUmsatz, `LohnMin`=@LohnMin, `KzKostenintensiv`=@KzKostenintensiv, `EKFremd`=@EKFremd, `EKMasch`=@EKMasch, `Hersteller`=@Hersteller, `MaschNr`=@MaschNr, `MaschMin`=@MaschMin, `EKMaschProStd`=@EKMaschProStd, `WerkzeugNr`=@WerkzeugNr, `BemerkungenIntern`=@BemerkungenIntern, `ErlösGrp`=@ErloesGrp, `LohnGrp`=@LohnGrp, `VKFremd`=@VKFremd, `VKMasch`=@VKMasch, `AufschlagFremd`=@AufschlagFremd, `AufschlagMasch`=@AufschlagMasch, `Kz35a`=@Kz35a, `EK2`=@EK2, `RabattVK3`=@RabattVK3, `RabattEK2`=@RabattEK2, `GSN_LeistungNr`=@GSN_LeistungNr, `UnterGrp`=@UnterGrp, `LegrVPEDruckinfo`=@LegrVPEDruckinfo, `LangtextNr`=@LangtextNr " &
                                                                " WHERE IdentNr = @WhereIdentNr"

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)
                        cmd.Parameters.AddWithValue("@IdentNr", modAf.c_left(Me.IdentNr, 20))
                        cmd.Parameters.AddWithValue("@Matchcode", modAf.c_left(Me.Matchcode, 20))
                        cmd.Parameters.AddWithValue("@EAN", modAf.c_left(Me.EAN, 13))
                        cmd.Parameters.AddWithValue("@WerksNr", modAf.c_left(Me.WerksNr, 50))
                        cmd.Parameters.AddWithValue("@LfKennz", modAf.c_left(Me.LfKennz, 4))

                        cmd.Parameters.AddWithValue("@ArtikelNr", modAf.c_left(Me.ArtikelNr, 18))
                        cmd.Parameters.AddWithValue("@Grp", modAf.c_left(Me.Grp, 20))
                        cmd.Parameters.AddWithValue("@Kurztext1", modAf.c_left(Me.Kurztext1, 40))
                        cmd.Parameters.AddWithValue("@Kurztext2", modAf.c_left(Me.Kurztext2, 40))
                        cmd.Parameters.AddWithValue("@Bemerkungen", Me.Bemerkungen)

                        cmd.Parameters.AddWithValue("@LangtextRtf", Me.LangtextRtf)

                        cmd.Parameters.AddWithValue("@kzLangtext", Me.kzLangtext)

                        cmd.Parameters.AddWithValue("@Langtext", Me.Langtext)

                        cmd.Parameters.AddWithValue("@DimText", Me.DimText)

                        ' Length arguments and value sources are the same as in UpdateAccess, so
                        ' both twins write identical data.
                        cmd.Parameters.AddWithValue("@PE", Me.PE)
                        cmd.Parameters.AddWithValue("@VPE", Me.VPE)
                        cmd.Parameters.AddWithValue("@pME", modAf.c_left(Me.pME, 4))
                        cmd.Parameters.AddWithValue("@CuRel", Me.CuRel)
                        cmd.Parameters.AddWithValue("@CuGewicht", Me.CuGewicht)

                        cmd.Parameters.AddWithValue("@BruttoPreis", Me.BruttoPreis)
                        cmd.Parameters.AddWithValue("@Rabatt", Me.Rabatt)
                        cmd.Parameters.AddWithValue("@NettoPreis", Me.NettoPreis)
                        modDB.CmdPars_AddDate(cmd, "Stand", Me.Stand)
                        cmd.Parameters.AddWithValue("@AutoUpdate", Me.AutoUpdate)

                        cmd.Parameters.AddWithValue("@HWG", modAf.c_left(Me.HWG, 3))
                        cmd.Parameters.AddWithValue("@WG", modAf.c_left(Me.WG, 10))
                        cmd.Parameters.AddWithValue("@RG", modAf.c_left(Me.RG, 4))
                        cmd.Parameters.AddWithValue("@Kostenart", Me.Kostenart)
                        cmd.Parameters.AddWithValue("@VK1", Me.VK1)
                        cmd.Parameters.AddWithValue("@VK2", Me.VK2)
                        cmd.Parameters.AddWithValue("@KzFestpreis", Me.KzFestpreis)
                        cmd.Parameters.AddWithValue("@AufschlagDM", Me.AufschlagDM)
                        cmd.Parameters.AddWithValue("@Aufschlag", Me.Aufschlag)
                        cmd.Parameters.AddWithValue("@KzCuAufschlag", Me.KzCuAufschlag)
                        cmd.Parameters.AddWithValue("@TextKennz", Me.TextKennz)
                        cmd.Parameters.AddWithValue("@FormelID", Me.FormelID)
                        cmd.Parameters.AddWithValue("@BildID", Me.BildID)
                        cmd.Parameters.AddWithValue("@BildSize", Me.BildSize)
                        cmd.Parameters.AddWithValue("@PosArt", modAf.c_left(Me.PosArt, 10))
                        cmd.Parameters.AddWithValue("@Idx1", modAf.c_left(Me.Idx1, 10))
                        cmd.Parameters.AddWithValue("@Idx2", modAf.c_left(Me.Idx2, 10))
                        cmd.Parameters.AddWithValue("@Idx3", modAf.c_left(Me.Idx3, 10))
                        cmd.Parameters.AddWithValue("@Idx4", modAf.c_left(Me.Idx4, 10))
                        cmd.Parameters.AddWithValue("@Idx5", modAf.c_left(Me.Idx5, 10))
                        cmd.Parameters.AddWithValue("@Idx6", modAf.c_left(Me.Idx6, 10))
                        cmd.Parameters.AddWithValue("@Idx7", modAf.c_left(Me.Idx7, 10))
                        cmd.Parameters.AddWithValue("@Idx8", modAf.c_left(Me.Idx8, 10))
                        cmd.Parameters.AddWithValue("@Idx9", modAf.c_left(Me.Idx9, 10))
                        cmd.Parameters.AddWithValue("@Idx10", modAf.c_left(Me.Idx10, 10))
                        cmd.Parameters.AddWithValue("@idx11", modAf.c_left(Me.idx11, 10))
                        cmd.Parameters.AddWithValue("@idx12", modAf.c_left(Me.idx12, 10))

                        cmd.Parameters.AddWithValue("@ZusKostensatz", Me.ZusKostensatz)
                        cmd.Parameters.AddWithValue("@ZusKostenDM", Me.ZusKostenDM)

                        cmd.Parameters.AddWithValue("@ZusKostenText", Me.ZusKostenText)

                        cmd.Parameters.AddWithValue("@EK", Me.EK)
                        cmd.Parameters.AddWithValue("@Zeitansatz", modAf.c_left(Me.Zeitansatz, 20))

                        ' Kasse
                        cmd.Parameters.AddWithValue("@VKInclMwSt", Me.VKInclMwSt)
                        cmd.Parameters.AddWithValue("@MaschinenGrpNr", modAf.c_left(Me.MaschinenGrpNr, 20))
                        cmd.Parameters.AddWithValue("@KzKasse", Me.KzKasse)
                        cmd.Parameters.AddWithValue("@VK3", Me.VK3)
                        cmd.Parameters.AddWithValue("@CuBasis", Me.CuBasis)

                        cmd.Parameters.AddWithValue("@KzMitarbeiterUmsatz", Me.KzMitarbeiterUmsatz)
                        cmd.Parameters.AddWithValue("@LohnMin", Me.LohnMin)
                        cmd.Parameters.AddWithValue("@KzKostenintensiv", Me.KzKostenintensiv)
                        cmd.Parameters.AddWithValue("@EKFremd", Me.EKFremd)
                        cmd.Parameters.AddWithValue("@EKMasch", Me.EKMasch)
                        cmd.Parameters.AddWithValue("@Hersteller", modAf.c_left(Me.Hersteller, 20))
                        cmd.Parameters.AddWithValue("@MaschNr", modAf.c_left(Me.MaschNr, 20))
                        cmd.Parameters.AddWithValue("@MaschMin", Me.MaschMin)
                        cmd.Parameters.AddWithValue("@EKMaschProStd", Me.EKMaschProStd)
                        cmd.Parameters.AddWithValue("@WerkzeugNr", modAf.c_left(Me.WerkzeugNr, 20))
                        cmd.Parameters.AddWithValue("@BemerkungenIntern", Me.BemerkungenIntern)
                        cmd.Parameters.AddWithValue("@ErloesGrp", Me.ErloesGrp)
                        cmd.Parameters.AddWithValue("@LohnGrp", Me.LohnGrp)
                        cmd.Parameters.AddWithValue("@VKFremd", Me.VKFremd)
                        cmd.Parameters.AddWithValue("@VKMasch", Me.VKMasch)
                        cmd.Parameters.AddWithValue("@AufschlagFremd", Me.AufschlagFremd)
                        cmd.Parameters.AddWithValue("@AufschlagMasch", Me.AufschlagMasch)
                        cmd.Parameters.AddWithValue("@Kz35a", Me.Kz35a)
                        cmd.Parameters.AddWithValue("@EK2", Me.EK2)
                        cmd.Parameters.AddWithValue("@RabattVK3", Me.RabattVK3)
                        cmd.Parameters.AddWithValue("@RabattEK2", Me.RabattEK2)

                        cmd.Parameters.AddWithValue("@GSN_LeistungNr", modAf.c_left(Me.GSN_LeistungNr, 20))
                        cmd.Parameters.AddWithValue("@UnterGrp", modAf.c_left(Me.UnterGrp, 20))
                        cmd.Parameters.AddWithValue("@LegrVPEDruckinfo", Me.LegrVPEDruckinfo)
                        cmd.Parameters.AddWithValue("@LangtextNr", modAf.c_left(Me.LangtextNr, 20))

                        ' WHERE
                        cmd.Parameters.AddWithValue("@WhereIdentNr", If(Me.IdentNr, ""))

                        Try
                            conn.Open()
                            ' As in the OleDb twin, zero matched rows still count as success.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRC = True

                        Catch ex As Exception
                            ' Closes before reporting if Open succeeded.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return bRC
    End Function

    ''' <summary>
    ''' Deletes every row matching sFilter, a condition without WHERE handed to modDB.SQL_GetDelStr
    ''' as text. Literals in it must be escaped by the caller, since SqlLiteral is Private. Returns
    ''' True when the statement ran, however many rows it removed, zero included. It does not reset
    ''' the properties or NoMatch of this instance.
    ''' </summary>
    Public Function DeleteByFilter(ByVal sFilter As String) As Boolean
        Dim errLoc As String = "Function Tab_Artikel.DeleteByFilter "
        Dim bRC As Boolean = False
        Try
            ' Backend chosen per call, as in the other dispatchers.
            If modGlobals.dbMaterial.IsMySQL = True Then
                bRC = Me.DeleteByFilterMySQL(sFilter)
            Else
                bRC = Me.DeleteByFilterAccess(sFilter)
            End If

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function

    ''' <summary>
    ''' Runs the generated DELETE over OleDb. The statement has no parameters, so everything depends
    ''' on the filter text.
    ''' </summary>
    Private Function DeleteByFilterAccess(ByVal sFilter As String) As Boolean
        Dim errLoc As String = "Function Tab_Artikel.DeleteByFilterMySQL "
        Dim bRC As Boolean = False
        Try
            Using conn As OleDb.OleDbConnection = modGlobals.dbMaterial.getConnOleDB
                ' A Nothing connection deletes nothing and returns False without a message.
                If IsNothing(conn) Then
                Else
                    Dim sSQL As String = modDB.SQL_GetDelStr(Me.TableName, sFilter)

                    Using cmd As New OleDb.OleDbCommand(sSQL, conn)
                        Try
                            conn.Open()
                            ' ExecuteScalar runs the DELETE; no row count is checked.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRC = True

                        Catch ex As Exception
                            ' Closes before reporting if Open succeeded.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function

    ''' <summary>
    ''' MySQL twin of DeleteByFilterAccess with the same flow and the same rule for the filter text.
    ''' </summary>
    Private Function DeleteByFilterMySQL(ByVal sFilter As String) As Boolean
        Dim errLoc As String = "Function Tab_Artikel.DeleteByFilterAccess "
        Dim bRC As Boolean = False
        Try
            Using conn As MySql.Data.MySqlClient.MySqlConnection = modGlobals.dbMaterial.getConnMySQL
                ' A Nothing connection deletes nothing and returns False without a message.
                If IsNothing(conn) Then
                Else
                    Dim sSQL As String = modDB.SQL_GetDelStr(Me.TableName, sFilter)

                    Using cmd As New MySql.Data.MySqlClient.MySqlCommand(sSQL, conn)
                        Try
                            conn.Open()
                            ' ExecuteScalar runs the DELETE; no row count is checked.
                            cmd.ExecuteScalar()
                            conn.Close()
                            bRC = True

                        Catch ex As Exception
                            ' Closes before reporting if Open succeeded.
                            If conn.State <> ConnectionState.Closed Then conn.Close()
                            modSonst.msgError(ex, "")
                        End Try
                    End Using
                End If
            End Using

        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
        Return (bRC)
    End Function
#End Region

End Class
