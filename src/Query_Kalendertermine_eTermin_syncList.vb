''' <summary>
''' Loads calendar appointments together with their matching eTermin sync rows into Items, one
''' Query_Kalendertermine_eTermin_sync object per result row. The constructor prepares the DBGrp
''' database group and calls Fill. Fill picks the MySQL or Access path from dbAdressen.IsMySQL. Each
''' path resets OK and Items, builds the SELECT through SQL_getSelectStr and hands it to its public
''' *_U method, which reads a DataTable and copies every column into a new object. The *_U methods
''' can also be called directly with custom SQL; they then append to Items without clearing it and
''' leave OK untouched.
''' </summary>
Public Class Query_Kalendertermine_eTermin_syncList
    ''' <summary>
    ''' Property initializers run before the constructor body, so the constructor always initializes
    ''' "ADRESSEN"; setting DBGrp afterwards only changes the stored value.
    ''' </summary>
    Public Property DBGrp As String = "ADRESSEN"
    ''' <summary>
    ''' Holds the result of the last Fill_MySQL or Fill_Access call; it is False while loading and
    ''' stays False if that load throws.
    ''' </summary>
    Public Property OK As Boolean = False
    Public Property Items As New List(Of Query_Kalendertermine_eTermin_sync)

    Public Sub New(ByVal sFilter As String, Optional sOrderBy As String = "")
        Try
            ' Both steps share one Try, so a failure in DB_Check_Init skips Fill and is only
            ' reported; the object is still created, with OK False and Items empty.
            Call DB_Check_Init(DBGrp)
            Fill(sFilter, sOrderBy)
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' The result is passed straight back from the chosen path; if an exception is caught here, the
    ''' function falls through and returns the Boolean default False.
    ''' </summary>
    Public Function Fill(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            If dbAdressen.IsMySQL Then
                Return Fill_MySQL(sFilter, sOrderBy)
            Else
                Return Fill_Access(sFilter, sOrderBy)
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
    Private Function Fill_MySQL(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            ' Resetting first means a failed or throwing load never leaves rows or a True flag
            ' from an earlier call.
            OK = False
            Items.Clear()
            Dim SQL As String = SQL_getSelectStr(sFilter, sOrderBy, "")
            OK = Fill_MySQL_U(SQL)
            ' OK and the return value always agree after this assignment; if an exception is
            ' caught first, both stay False.
            Fill_MySQL = OK
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when a connection exists and DT_FromSQL_MySQL reports success. An
    ''' exception partway through the loop leaves the rows already added in Items and returns False.
    ''' It does not clear Items, so repeated direct calls accumulate rows.
    ''' </summary>
    Public Function Fill_MySQL_U(ByVal SQL As String) As Boolean
        Try
            Dim dt As New DataTable
            Dim conn As MySql.Data.MySqlClient.MySqlConnection = dbAdressen.getConnMySQL()
            If Not IsNothing(conn) Then
                If DT_FromSQL_MySQL(conn, dt, SQL, "KalenderTermine") Then
                    ' Each column is read by name and converted with the c_* helpers; a column
                    ' missing from the result makes dr(...) throw, which ends the loop at the
                    ' catch below.
                    For Each dr In dt.Rows
                        Dim it As New Query_Kalendertermine_eTermin_sync
                        it.ID = c_int(dr("ID"))
                        it.ParentID = c_int(dr("ParentID"))
                        it.GUID = c_str(dr("GUID"))
                        it.MitarbeiterNr = c_int(dr("MitarbeiterNr"))
                        it.VonDatum = c_Date(dr("VonDatum"))
                        it.VonZeit = c_Time(dr("VonZeit"))
                        it.BisDatum = c_Date(dr("BisDatum"))
                        it.BisZeit = c_Time(dr("BisZeit"))
                        it.Suchbegriff = c_str(dr("Suchbegriff"))
                        it.Beschreibung = c_str(dr("Beschreibung"))
                        it.MeldeDatumZeit = c_Date(dr("MeldeDatumZeit"))
                        it.ProjektID = c_int(dr("ProjektID"))
                        it.Belegart = c_str(dr("Belegart"))
                        it.BelegNr = c_int(dr("BelegNr"))
                        it.KzErledigt = c_bool(dr("KzErledigt"))
                        it.KzAufgabe = c_bool(dr("KzAufgabe"))
                        it.MeldeDatum = c_Date(dr("MeldeDatum"))
                        it.MeldeZeit = c_Date(dr("MeldeZeit"))
                        it.AdressNr = c_int(dr("AdressNr"))
                        it.Adressart = c_str(dr("Adressart"))
                        it.MitarbeiterNrErsteller = c_int(dr("MitarbeiterNrErsteller"))
                        it.Balkenfarbe = c_int(dr("Balkenfarbe"))
                        it.OLEntryID = c_str(dr("OLEntryID"))
                        it.LastUpdated = c_Date(dr("LastUpdated"))
                        it.GoogleUID = c_str(dr("GoogleUID"))
                        it.GoogleSyncTime = c_Date(dr("GoogleSyncTime"))
                        it.GoogleSyncMaster = c_str(dr("GoogleSyncMaster"))
                        it.GoogleEditUrl = c_str(dr("GoogleEditUrl"))
                        it.IsRecurring = c_bool(dr("IsRecurring"))
                        it.TransferStatus = c_int(dr("TransferStatus"))
                        it.KzOutlookNotSync = c_bool(dr("KzOutlookNotSync"))
                        it.ParentRecurringGUID = c_str(dr("ParentRecurringGUID"))
                        it.LastUpdatedUser = c_str(dr("LastUpdatedUser"))
                        it.KalID = c_int(dr("KalID"))
                        it.eTerminID = c_str(dr("eTerminID"))
                        it.eTerminCalID = c_int(dr("eTerminCalID"))
                        it.eTerminSyncTime = c_Date(dr("eTerminSyncTime"))
                        it.eTerminSyncMaster = c_str(dr("eTerminSyncMaster"))
                        it.eTerminExternalID = c_str(dr("eTerminExternalID"))

                        Items.Add(it)
                    Next
                    ' Set only after every row has been added, so True means the whole table was
                    ' copied.
                    Fill_MySQL_U = True
                End If
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function

    Private Function Fill_Access(ByVal sFilter As String, Optional sOrderBy As String = "") As Boolean
        Try
            ' Same reset as the MySQL path, so both back ends leave OK and Items in the same state
            ' on failure.
            OK = False
            Items.Clear()
            Dim SQL As String = SQL_getSelectStr(sFilter, sOrderBy, "")
            OK = Fill_Access_U(SQL)
            Fill_Access = OK
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Mirrors Fill_MySQL_U over an OleDb connection and DT_FromSQL_Access, with the same return
    ''' rule and the same append-without-clearing behaviour.
    ''' </summary>
    Public Function Fill_Access_U(ByVal SQL As String) As Boolean
        Try
            Dim dt As New DataTable()
            Dim conn As OleDb.OleDbConnection = dbAdressen.getConnOleDB()
            If Not IsNothing(conn) Then
                If DT_FromSQL_Access(conn, dt, SQL, "KalenderTermine") Then
                    For Each dr In dt.Rows
                        Dim it As New Query_Kalendertermine_eTermin_sync
                        it.ID = c_int(dr("ID"))
                        it.ParentID = c_int(dr("ParentID"))
                        it.GUID = c_str(dr("GUID"))
                        it.MitarbeiterNr = c_int(dr("MitarbeiterNr"))
                        it.VonDatum = c_Date(dr("VonDatum"))
                        it.VonZeit = c_Time(dr("VonZeit"))
                        it.BisDatum = c_Date(dr("BisDatum"))
                        it.BisZeit = c_Time(dr("BisZeit"))
                        it.Suchbegriff = c_str(dr("Suchbegriff"))
                        it.Beschreibung = c_str(dr("Beschreibung"))
                        it.MeldeDatumZeit = c_Date(dr("MeldeDatumZeit"))
                        it.ProjektID = c_int(dr("ProjektID"))
                        it.Belegart = c_str(dr("Belegart"))
                        it.BelegNr = c_int(dr("BelegNr"))
                        it.KzErledigt = c_bool(dr("KzErledigt"))
                        it.KzAufgabe = c_bool(dr("KzAufgabe"))
                        it.MeldeDatum = c_Date(dr("MeldeDatum"))
                        it.MeldeZeit = c_Date(dr("MeldeZeit"))
                        it.AdressNr = c_int(dr("AdressNr"))
                        it.Adressart = c_str(dr("Adressart"))
                        it.MitarbeiterNrErsteller = c_int(dr("MitarbeiterNrErsteller"))
                        it.Balkenfarbe = c_int(dr("Balkenfarbe"))
                        it.OLEntryID = c_str(dr("OLEntryID"))
                        it.LastUpdated = c_Date(dr("LastUpdated"))
                        it.GoogleUID = c_str(dr("GoogleUID"))
                        it.GoogleSyncTime = c_Date(dr("GoogleSyncTime"))
                        it.GoogleSyncMaster = c_str(dr("GoogleSyncMaster"))
                        it.GoogleEditUrl = c_str(dr("GoogleEditUrl"))
                        it.IsRecurring = c_bool(dr("IsRecurring"))
                        it.TransferStatus = c_int(dr("TransferStatus"))
                        it.KzOutlookNotSync = c_bool(dr("KzOutlookNotSync"))
                        it.ParentRecurringGUID = c_str(dr("ParentRecurringGUID"))
                        it.LastUpdatedUser = c_str(dr("LastUpdatedUser"))
                        it.KalID = c_int(dr("KalID"))
                        it.eTerminID = c_str(dr("eTerminID"))
                        it.eTerminCalID = c_int(dr("eTerminCalID"))
                        it.eTerminSyncTime = c_Date(dr("eTerminSyncTime"))
                        it.eTerminSyncMaster = c_str(dr("eTerminSyncMaster"))
                        ' This one column is read through Col_Str with the row and column name,
                        ' unlike the direct dr(...) indexing used for every other field here and
                        ' in the MySQL path.
                        it.eTerminExternalID = Col_Str(dr, "eTerminExternalID")

                        Items.Add(it)
                    Next
                    ' True only when the loop finishes; a conversion error on any row returns
                    ' False with earlier rows already in Items.
                    Fill_Access_U = True
                End If
            End If
        Catch ex As Exception
            Call msgError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' The LEFT JOIN on kalendertermine.ID = etermin_sync.KalID keeps appointments that have no
    ''' sync row. An empty sFelder selects all columns of both tables. Any exception is swallowed,
    ''' so the caller gets the text built so far, or "" if it failed at once.
    ''' </summary>
    Private Function SQL_getSelectStr(ByVal sFilter As String, ByVal sOrderBy As String, Optional sFelder As String = "", Optional iLimit As Integer = 0, Optional iOffset As Integer = 0) As String
        SQL_getSelectStr = ""
        Try
            If Len(sFelder) = 0 Then
                SQL_getSelectStr = "SELECT " & "kalendertermine" & ".*, etermin_sync.* " & "FROM kalendertermine  " &
                   "Left Join etermin_sync ON kalendertermine.ID = etermin_sync.KalID"
            Else
                SQL_getSelectStr = "SELECT " & sFelder & " FROM kalendertermine  " &
                   "Left Join etermin_sync ON kalendertermine.ID = etermin_sync.KalID"
            End If

            ' Len returns an Integer here and is used as a condition, so any non-empty filter adds
            ' the WHERE clause.
            If Len(sFilter) Then
                ' Every "*" in the filter becomes "%", so the wildcard reaches the query as SQL
                ' LIKE syntax: "Suchbegriff LIKE 'Mei*'" becomes "Suchbegriff LIKE 'Mei%'". The
                ' filter is otherwise appended as written.
                sFilter = Replace(sFilter, "*", "%", , , CompareMethod.Text)
                SQL_getSelectStr = SQL_getSelectStr & " WHERE " & sFilter
            End If
            If Len(sOrderBy) Then
                SQL_getSelectStr = SQL_getSelectStr & " ORDER BY " & sOrderBy
            End If
            ' Paging applies only with a positive limit; an offset without a limit is ignored. For
            ' example, iLimit 10 and iOffset 20 append " Limit 10 Offset 20". The fill methods
            ' here pass neither value, so their queries are never paged.
            If iLimit > 0 Then
                SQL_getSelectStr = SQL_getSelectStr & " Limit " & iLimit
                If iOffset > 0 Then
                    SQL_getSelectStr = SQL_getSelectStr & " Offset " & iOffset
                End If
            End If

        Catch ex As Exception

        End Try
    End Function

End Class
