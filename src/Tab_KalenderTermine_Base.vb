''' <summary>
''' Holds one row of the KalenderTermine table as public properties named like its columns, forming
''' the abstract base whose data access part maps them to and from MySQL or Access. Both
''' constructors first call modDB.DB_Check_Init for the DBGrp group, and the one taking an ID then
''' loads that row, as Read does for an existing object, with NoMatch telling whether a row was
''' found.
''' </summary>
Public MustInherit Class Tab_KalenderTermine_Base
   ' jeden Key einmal, variablenname identisch tabellenfeld

   ' common
   Public Property DBGrp As String = "ADRESSEN"
   ''' <summary>
   ''' Every SQL statement in the data access part is built with this table name.
   ''' </summary>
   Public Property TableName As String = "KalenderTermine"
   ''' <summary>
   ''' Shared state of the read methods: True after a read found no row or failed, and False after a
   ''' row was loaded.
   ''' </summary>
   Public Property NoMatch As Boolean = False

   ' spez.
   Public Property ID As Integer = 0
   Public Property ParentID As Integer = 0
   Public Property GUID As String = ""
   Public Property MitarbeiterNr As Integer = 0
   Public Property KzMitarbeiterFix As Boolean = False
   ''' <summary>
   ''' Date properties without an initializer start at the Date default until a read fills them.
   ''' </summary>
   Public Property VonDatum As Date
   Public Property VonZeit As Date
   Public Property BisDatum As Date
   Public Property BisZeit As Date
   Public Property Suchbegriff As String = ""
   Public Property Beschreibung As String = ""
   Public Property MeldeDatumZeit As Date
   Public Property ProjektID As Integer = 0
   Public Property Belegart As String = ""
   Public Property BelegNr As Integer = 0
   Public Property KzErledigt As Boolean = False
   Public Property KzAufgabe As Boolean = False
   Public Property MeldeDatum As Date
   Public Property MeldeZeit As Date
   Public Property AdressNr As Integer = 0
   Public Property Adressart As String = ""
   Public Property AdressMatchcode As String = ""
   Public Property MitarbeiterNrErsteller As Integer = 0
   Public Property Balkenfarbe As Integer = 0
   Public Property OLEntryID As String = ""
   Public Property LastUpdated As Date
   Public Property GoogleUID As String = ""
   Public Property GoogleSyncTime As Date
   Public Property GoogleSyncMaster As String = ""
   Public Property GoogleEditUrl As String = ""
   Public Property IsRecurring As Boolean = False
   Public Property TransferStatus As Integer = 0
   Public Property KzOutlookNotSync As Boolean = False
   Public Property ParentRecurringGUID As String = ""
   Public Property LastUpdatedUser As String = ""

   ''' <summary>
   ''' neues Objekt anlegen
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub New()
      ' DBGrp already holds "ADRESSEN" here, because VB runs property initializers before the
      ' constructor body.
      modDB.DB_Check_Init(DBGrp) ' create db if not exist
   End Sub

   ''' <summary>
   ''' neues Objekt anlegen und alle Daten laden
   ''' </summary>
   ''' <remarks></remarks>
   Public Sub New(_ID As Integer)
      Dim Tag As String = "Sub Tab_KalenderTermine.new "

      Try
         modDB.DB_Check_Init(DBGrp) ' create db if not exist

         ' ID is set before reading, so after a failed read it still holds _ID while NoMatch is
         ' True, and callers must check NoMatch.
         ID = _ID
         Dim sFilter As String = "ID = " & ID
         ReadByFilter(sFilter)

      Catch ex As Exception
         ' Marks the object as not loaded if initialization or the read throws.
         NoMatch = True
         modSonst.msgError(ex, "")
      End Try
   End Sub


   ''' <summary>
   ''' daten per object ID abrufen
   ''' </summary>
   ''' <param name="_ID"></param>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Public Function Read(_ID As Integer) As Boolean
      Dim Tag As String = "Function Tab_KalenderTermine.Read "

      Try
         ' As in the constructor, ID takes the requested key even when no row exists, and the
         ' return value is what tells the two cases apart.
         ID = _ID
         Dim sFilter As String = "ID = " & ID
         ReadByFilter(sFilter)

      Catch ex As Exception
         modSonst.msgError(ex, "")
      End Try

      Return Not NoMatch
   End Function
End Class
