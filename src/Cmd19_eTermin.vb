' Synchronises local calendar entries with a remote appointment REST API in both directions. The
' constructor loads the keys, the base URL and the day window from stored settings. The shared
' entry points eTermin_Sync and eTermin_SyncByToken then go through every calendar-to-employee
' mapping with SyncAktiv set. For each one they push new and changed local entries
' (Exp_Appointment) and entries marked 'D' (Exp_Appointment_Del), then pull remote appointments,
' either per calendar by start date or once for all calendars by sync token. Each request goes
' through a RestApi_* method that signs a fresh random salt with HMAC-SHA256 and hands back the
' body or the error text in an apiResult. The sync-master column records which side last wrote a
' row, and exports pick only rows where it is Null or 'D'.
Option Compare Text

Imports System.Net
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net.Http
Imports Newtonsoft
Imports Newtonsoft.Json
Imports IxneLia.eTermin

Public Class Cmd19_eTermin

    ''' <summary>
    ''' Sent unchanged as the publickey header on every request; it is decrypted from stored
    ''' settings in the constructor.
    ''' </summary>
    Private _publicKey As String = ""
    ''' <summary>
    ''' Key for the HMAC-SHA256 request signature. The key itself is never sent, only the Base64
    ''' signature derived from it and the salt.
    ''' </summary>
    Private _privateKey As String = ""
    ''' <summary>
    ''' Prefix of every request URL. The action name and query string are appended to it directly,
    ''' with no separator inserted.
    ''' </summary>
    Private _BasisUrl As String = ""
    Private _SyncInterval As Integer = 0
    Private _SyncAktiv As Boolean = False
    ''' <summary>
    ''' Number of days before today from which local entries are exported. The default is 7, and the
    ''' constructor raises any stored value below 7 to 7.
    ''' </summary>
    Private _SyncTage As Integer = 7
    ''' <summary>
    ''' Earliest appointment start accepted by the imports: Imp_Appointment_Get sends it as the
    ''' start parameter, and the token import skips inserts and updates for appointments that start
    ''' before it.
    ''' </summary>
    Private _StartDate As Date = Date.MinValue

    ''' <summary>
    ''' When True, the RestApi_* methods write each request URL, response body and any non-empty
    ''' request body as files in the temp folder.
    ''' </summary>
    Private _debugInfos As Boolean = False

    Private Const KriptKey As String = "<encryption-key>"

    ''' <summary>
    ''' Reads all settings in order. An exception stops the reading at that point and is swallowed,
    ''' so the fields assigned so far keep their values and the rest keep their declared defaults.
    ''' </summary>
    Public Sub New()
        Try
            _publicKey = modAf.str_Entschluesseln(Tab_Stdrdwerte.getWert("eTermin_publicKey"), KriptKey)
            _privateKey = modAf.str_Entschluesseln(Tab_Stdrdwerte.getWert("eTermin_privateKey"), KriptKey)
            _BasisUrl = Tab_Stdrdwerte.getWert("eTermin_BasisUrl")
            _SyncInterval = modAf.c_int(Tab_Stdrdwerte.getWert("eTermin_SyncInterval"))
            _SyncAktiv = modAf.c_bool(Tab_Stdrdwerte.getWert("eTermin_SyncAktiv"))
            _SyncTage = modAf.c_int(Tab_Stdrdwerte.getWert("eTermin_SyncTage"))
            ' _StartDate is taken from the day count as read, before the minimum is applied. With
            ' a stored value of 3, _StartDate is 3 days before today, while _SyncTage becomes 7
            ' for the export filters.
            _StartDate = Date.Today.AddDays(_SyncTage * -1)
            If _SyncTage < 7 Then
                _SyncTage = 7
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Loads the remote calendar list (all calendars when calendarid is 0) into the local calendar
    ''' table. Debug output is switched on, so the request URL and the response are written to the
    ''' temp folder.
    ''' </summary>
    Public Shared Function eTermin_CalendarGet(calendarid As Integer) As ixneLiaResult
        Dim result As New ixneLiaResult
        Dim Autoj As String = ""
        Dim BodyJson As String = ""
        Try
            Dim obj As New Cmd19_eTermin
            obj._debugInfos = True
            result = obj.Imp_Calender_Get(calendarid)
        Catch ex As Exception
            ' Only errors in creating the object or in the call itself reach here;
            ' Imp_Calender_Get catches its own errors and reports them in its result.
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Full sync by date window. For each active calendar mapping it exports changes, sends pending
    ''' deletes and then reads that calendar's appointments from _StartDate on, optionally selected
    ''' by creation date.
    ''' </summary>
    Public Shared Function eTermin_Sync(bycreationdate As Boolean, DebugInfos As Boolean) As ixneLiaResult
        Dim result As New ixneLiaResult
        Dim Autoj As String = ""
        Dim BodyJson As String = ""
        Try
            Tab_Log.start("eTermin_Sync", False)
            Dim obj As New Cmd19_eTermin
            obj._debugInfos = DebugInfos
            ' Only mappings with SyncAktiv set are processed. With an empty result the loop does
            ' nothing and the method still reports success.
            Dim calList As New Tab_eTermin_MitarbList("SyncAktiv <> 0", "")
            For Each item In calList.Items
                ' The three calls run in this order for each calendar, and each result replaces
                ' the previous one. Errors inside them are shown by the called methods themselves,
                ' so one failing calendar does not stop the loop.
                result = obj.Exp_Appointment(item.CalendarID, item.CalendarName, item.MitarbNr)
                result = obj.Exp_Appointment_Del(item.MitarbNr)
                result = obj.Imp_Appointment_Get(item.MitarbNr, CStr(item.CalendarID), bycreationdate)
            Next
            ' Set to True whatever the last call returned. Only an exception escaping the loop
            ' leaves the result without isOK set.
            result.isOK = True
            Tab_Log.Ende(result)
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Incremental sync. It exports local changes and deletes for every active calendar, then makes
    ''' one sync-token import that covers all calendars together.
    ''' </summary>
    Public Shared Function eTermin_SyncByToken(Optional Synctoken As String = "last", Optional DebugInfos As Boolean = False) As ixneLiaResult
        Dim result As New ixneLiaResult
        Dim Autorisierung As String = ""

        Try
            Tab_Log.start("eTermin_SyncByToken", False)
            If Synctoken = "last" Then
                ' The stored token is read as a number and turned back into text, so a missing or
                ' non-numeric setting becomes the text of whatever number c_lng returns for it.
                Synctoken = CStr(modAf.c_lng(Tab_Stdrdwerte.getWert("eTermin_LastSyncToken")))
                ' This is a text comparison, not a numeric one: "0" sorts below "1" and is
                ' replaced by "1", while "25" is kept.
                If Synctoken < "1" Then Synctoken = "1"
            End If
            Dim obj As New Cmd19_eTermin
            obj._debugInfos = DebugInfos
            Dim calList As New Tab_eTermin_MitarbList("SyncAktiv <> 0", "")
            For Each item In calList.Items
                result = obj.Exp_Appointment(item.CalendarID, item.CalendarName, item.MitarbNr)
                result = obj.Exp_Appointment_Del(item.MitarbNr)
            Next
            ' Runs once after the export loop. The token response header that RestApi_Get stores
            ' becomes the starting point for the next call that uses "last".
            result = obj.Imp_AppointmentSync_Get(Synctoken)
            result.isOK = True
            Tab_Log.Ende(result)
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends local entries for one employee that have no sync master (eTerminSyncMaster is Null)
    ''' and start within the last _SyncTage days. Entries without a remote ID are created by POST;
    ''' the others are updated by PUT with their remote external ID.
    ''' </summary>
    Public Function Exp_Appointment(iCalendarID As Integer, sCalendarName As String, mitarbNr As Integer) As ixneLiaResult
        Dim result As New ixneLiaResult
        Try
            Dim action As String
            action = "appointment"
            Dim filter As String
            ' The two branches differ only in how the date literal is written for the database in
            ' use.
            If dbAdressen.IsMySQL Then
                filter = "MitarbeiterNr = " & mitarbNr & " and eTerminSyncMaster is Null and vonDatum >= " & modAf.c_MySQLDate(Date.Today.AddDays(_SyncTage * -1))
            Else
                filter = "MitarbeiterNr = " & mitarbNr & " and eTerminSyncMaster is Null and vonDatum >= " & modAf.c_sqlDate(Date.Today.AddDays(_SyncTage * -1))
            End If
            Dim calList As New Query_Kalendertermine_eTermin_syncList(filter, "")
            For Each item In calList.Items
                ' An empty eTerminID means the entry has never been created remotely.
                If item.eTerminID = "" Then
                    Dim post As New Appointment_Post
                    ' Each field is URI-encoded here because Exp_Appointment_Post joins the fields
                    ' into the query string unchanged. For example, a start at 9:05 is formatted
                    ' as "yyyy-MM-dd 09:05" before encoding.
                    post.start = modAf.c_UriStr(c_ExpDateTime(item.VonDatum, modAf.c_Time(item.VonZeit).Value))
                    post.end = modAf.c_UriStr(c_ExpDateTime(item.BisDatum, modAf.c_Time(item.BisZeit).Value))
                    post.calendarid = iCalendarID
                    post.calendarname = modAf.c_UriStr(sCalendarName)
                    post.notes = modAf.c_UriStr(modAf.str_sNLs(item.Suchbegriff, item.Beschreibung, 0))
                    ' Option Compare Text makes these document-type checks ignore case. Address,
                    ' name and phone are added only when a document number is present and the
                    ' document is found; otherwise those fields stay empty.
                    If (item.Belegart = "Auftrag" Or item.Belegart = "Wabericht") And item.BelegNr <> 0 Then
                        Dim auftrag As New Tab_Auftrag(item.Belegart, item.BelegNr)
                        If Not auftrag.NoMatch Then
                            post.street = modAf.c_UriStr(auftrag.ObjStrasse)
                            post.zip = modAf.c_UriStr(auftrag.ObjSPLZ)
                            post.city = modAf.c_UriStr(auftrag.ObjSOrt)
                            post.lastname = modAf.c_UriStr(auftrag.ObjName1)
                            post.phone = modAf.c_UriStr(auftrag.ObjTel1)
                        End If
                    End If
                    result = Exp_Appointment_Post(item, post)
                Else
                    ' An update addresses the remote entry by its external ID and keeps the
                    ' calendar ID stored on the row, not the iCalendarID passed in. The calendar
                    ' ID is used only if the update falls back to a create.
                    Dim put As New Appointment_Put
                    put.id = item.eTerminExternalID
                    put.start = modAf.c_UriStr(c_ExpDateTime(item.VonDatum, modAf.c_Time(item.VonZeit).Value))
                    put.end = modAf.c_UriStr(c_ExpDateTime(item.BisDatum, modAf.c_Time(item.BisZeit).Value))
                    put.calendarid = item.eTerminCalID
                    put.calendarname = modAf.c_UriStr(sCalendarName)
                    put.notes = modAf.c_UriStr(modAf.str_sNLs(item.Suchbegriff, item.Beschreibung, 0))
                    If (item.Belegart = "Auftrag" Or item.Belegart = "Wabericht") And item.BelegNr <> 0 Then
                        Dim auftrag As New Tab_Auftrag(item.Belegart, item.BelegNr)
                        If Not auftrag.NoMatch Then
                            put.street = modAf.c_UriStr(auftrag.ObjStrasse)
                            put.zip = modAf.c_UriStr(auftrag.ObjSPLZ)
                            put.city = modAf.c_UriStr(auftrag.ObjSOrt)
                            put.lastname = modAf.c_UriStr(auftrag.ObjName1)
                            put.phone = modAf.c_UriStr(auftrag.ObjTel1)
                        End If
                    End If
                    result = Exp_Appointment_Put(item, put)
                End If
            Next
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Creates one remote appointment from query parameters with an empty body. It then records the
    ''' returned IDs on the local sync row and saves it, so the Null filter in Exp_Appointment no
    ''' longer selects that row.
    ''' </summary>
    Public Function Exp_Appointment_Post(termin As Query_Kalendertermine_eTermin_sync,
                                         post As Appointment_Post) As ixneLiaResult
        Dim result As New ixneLiaResult
        Try
            Dim action = "appointment"
            ' All values are expected to be URI-encoded already; an unencoded "&" in the notes
            ' would split the parameter.
            Dim para = "?start=" & post.start & "&end=" & post.end & "&calendarid=" & post.calendarid & "&calendarname=" & post.calendarname & "&notes=" & post.notes & "&street=" & post.street & "&zip=" & post.zip & "&city=" & post.city & "&lastname=" & post.lastname & "&phone=" & post.phone
            Dim api As apiResult = RestApi_Post(action, para, "")
            ' If the request failed, api.sJson was never set; what FromJson then does decides
            ' whether the method stops here through the catch.
            Dim retJson As Appointment_Post_Resp = Appointment_Post_Resp.FromJson(api.sJson)
            ' Links the sync row to its calendar row by the local ID before saving.
            termin.KalID = termin.ID
            ' The response's ID becomes the external ID used by later PUT requests, and its IID
            ' becomes the eTerminID used by DELETE requests and by the import lookups.
            termin.eTerminExternalID = retJson.ID
            termin.eTerminID = retJson.IID
            termin.eTerminSyncMaster = "ZENDAVIO"
            termin.eTerminSyncTime = Date.Now
            termin.eTerminCalID = post.calendarid
            termin.SaveSync()
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Updates one remote appointment. When the remote side answers 404 the entry is recreated by
    ''' POST, which replaces the stored remote IDs; any other error is shown in a message box and
    ''' the row stays unsynced, so it is selected again on the next run.
    ''' </summary>
    Public Function Exp_Appointment_Put(termin As Query_Kalendertermine_eTermin_sync,
                                        put As Appointment_Put) As ixneLiaResult
        Dim result As New ixneLiaResult
        Try
            Dim action = "appointment"
            ' The calendar ID and name are not sent on update; they only travel to the POST
            ' fallback.
            Dim para = "?id=" & put.id & "&start=" & put.start & "&end=" & put.end & "&notes=" & put.notes & "&street=" & put.street & "&zip=" & put.zip & "&city=" & put.city & "&lastname=" & put.lastname & "&phone=" & put.phone
            Dim api As apiResult = RestApi_Put(action, para, "")
            Dim retJson As Appointment_Put_Resp = Appointment_Put_Resp.FromJson(api.sJson)
            ' WebClient throws on a non-success status, so an HTTP error reaches here as exception
            ' text in ErrorMsg, such as a message that contains "(404)".
            If modAf.c_len(api.ErrorMsg) <> 0 Then
                If api.ErrorMsg Like "*(404)*" Or retJson.Status = 404 Then
                    Dim post As New Appointment_Post
                    post.start = put.start
                    post.end = put.end
                    post.calendarid = put.calendarid
                    post.calendarname = put.calendarname
                    post.notes = put.notes
                    post.street = put.street
                    post.zip = put.zip
                    post.city = put.city
                    post.lastname = put.lastname
                    post.phone = put.phone
                    result = Exp_Appointment_Post(termin, post)
                Else
                    ' Opens a modal box and waits for the user, so an unattended sync stops here
                    ' until the box is closed.
                    MsgBox(api.ErrorMsg)
                End If
            Else
                ' Marks the row as written by this side and saves only the sync columns. The
                ' remote IDs stay as they were.
                termin.eTerminSyncMaster = "ZENDAVIO"
                termin.eTerminSyncTime = Date.Now
                termin.eTerminCalID = put.calendarid
                termin.UpdateSync()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends a DELETE for each of the employee's rows marked 'D' that has a remote ID. Rows never
    ''' created remotely (empty eTerminID) are skipped and keep their mark.
    ''' </summary>
    Public Function Exp_Appointment_Del(mitarbNr As Integer) As ixneLiaResult
        Dim result As New ixneLiaResult
        Try
            Dim action As String = "appointment"
            ' Deleted entries have their dates moved back 100 years (see Appointm2Termin_Delete),
            ' so the lower bound must reach that far. With _SyncTage at 7 it lies 100 years and 7
            ' days before today.
            Dim vondate As Date = Date.Today.AddYears(-100)
            vondate = vondate.AddDays(_SyncTage * -1)

            Dim filter As String = ""
            If dbAdressen.IsMySQL Then
                filter = "MitarbeiterNr = " & mitarbNr & " And eTerminSyncMaster = 'D' and vonDatum >= " & modAf.c_MySQLDate(vondate)
            Else
                filter = "MitarbeiterNr = " & mitarbNr & " And eTerminSyncMaster = 'D' and vonDatum >= " & modAf.c_sqlDate(vondate)
            End If

            Dim list As New Query_Kalendertermine_eTermin_syncList(filter, "")
            For Each item In list.Items
                If item.eTerminID <> "" Then
                    ' The remote entry is addressed by eTerminID, the IID returned when it was
                    ' created, not by the external ID.
                    Dim para As String = "?appid=" & item.eTerminID
                    Dim api As apiResult = RestApi_Delete(action, para)
                    Dim retJson As Appointment_Post_Resp = If(api.sJson Is Nothing, New Appointment_Post_Resp, Appointment_Post_Resp.FromJson(api.sJson))
                    ' Only a 200 status clears the 'D' mark. Any other answer, or a failed request,
                    ' leaves it in place, so the delete is tried again on the next run, and the
                    ' remaining rows are still sent.
                    If retJson.Status = "200" Then
                        item.eTerminSyncMaster = "ZENDAVIO"
                        item.eTerminSyncTime = Now
                        item.SaveSync()
                    End If
                End If
            Next
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    Public Function zExp_AppointmentSync(iCalendarID As Integer, mitarbNr As Integer) As ixneLiaResult
        Dim result As New ixneLiaResult
        Try
            Dim action As String = "appointmentsync"
            Dim filter As String = ""
            If dbAdressen.IsMySQL Then
                filter = "MitarbeiterNr = " & mitarbNr & " and eTerminSyncMaster is Null and vonDatum >= " & modAf.c_MySQLDate(Date.Today.AddDays(_SyncTage * -1))
            Else
                filter = "MitarbeiterNr = " & mitarbNr & " and eTerminSyncMaster is Null and vonDatum >= " & modAf.c_sqlDate(Date.Today.AddDays(_SyncTage * -1))
            End If
            Dim calList As New Query_Kalendertermine_eTermin_syncList(filter, "")
            For Each item In calList.Items
                Select Case item.eTerminID
                    Case Is = ""
                        Dim post As New AppointmentSync_Post
                        post.calendarid = item.eTerminCalID
                    Case Else
                        Dim put As New AppointmentSync_Put
                        put.calendarid = item.eTerminCalID
                End Select
            Next
            calList = New Query_Kalendertermine_eTermin_syncList("MitarbeiterNr = " & mitarbNr & " and eTerminSyncMaster = 'D'", "")

        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Imports the remote changes since a sync token for all calendars in one request. Each
    ''' appointment is mapped to an employee through its calendar ID. Inserts and updates ("I", "U")
    ''' are applied only to active calendars and only when the appointment starts on or after
    ''' _StartDate; deletes ("D") are applied to active calendars regardless of date.
    ''' </summary>
    Public Function Imp_AppointmentSync_Get(Synctoken As String) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            Dim action = "appointmentsync"
            Dim para = "?synctoken=" & Synctoken
            Dim api As apiResult = RestApi_Get(action, para, "")
            Dim retJson As AppointmentList = AppointmentList.FromJson(api.sJson)
            For Each appointm In retJson.Items
                Dim Mitarb As New Tab_eTermin_Mitarb
                ' When no mapping matches, SyncAktiv is expected to read False, so appointments of
                ' unknown calendars are skipped.
                Mitarb.ReadByFilter("CalendarID = " & appointm.CalendarID, "")
                If Mitarb.SyncAktiv Then
                    ' Looks up the local sync row by the remote appointment ID; NoMatch then
                    ' chooses between insert and update.
                    Dim termin As New Query_Kalendertermine_eTermin_sync(modAf.c_str(appointm.ID))
                    Dim mitarbNr As Integer = Mitarb.MitarbNr
                    Select Case appointm.SyncStatus
                        Case Is = "I", "U"
                            If termin.NoMatch Then
                                ' CDate parses the API's date text with the current culture, so
                                ' the start string has to be in a format that culture accepts.
                                If CDate(appointm.StartDateTime) >= _StartDate Then
                                    Appointm2Termin_Insert(mitarbNr, termin, appointm)
                                End If
                            Else
                                If CDate(appointm.StartDateTime) >= _StartDate Then
                                    Appointm2Termin_Update(mitarbNr, termin, appointm)
                                End If
                            End If
                        ' A delete is applied only if the local row exists; Appointm2Termin_Delete
                        ' checks NoMatch itself.
                        Case Is = "D"
                            Appointm2Termin_Delete(termin, appointm)
                    End Select
                End If
            Next

        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Inserts or updates one remote appointment without the date-window or SyncAktiv checks used
    ''' by the token import. Calendars that do not give a positive employee number are ignored.
    ''' </summary>
    Public Function Imp_AppointmentSync_Get_IU(appointm As Appointment) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            Dim mitarbNr = Tab_eTermin_Mitarb.getMitarbNr(appointm.CalendarID)
            If mitarbNr > 0 Then
                Dim termin As New Query_Kalendertermine_eTermin_sync(modAf.c_str(appointm.ID))
                If termin.NoMatch Then
                    Appointm2Termin_Insert(mitarbNr, termin, appointm)
                Else
                    Appointm2Termin_Update(mitarbNr, termin, appointm)
                End If
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Soft-deletes the local entry of one remote appointment with the same steps as
    ''' Appointm2Termin_Delete; nothing happens when no local row has that remote ID.
    ''' </summary>
    Public Function Imp_AppointmentSync_Get_D(appointm As Appointment) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            Dim termin As New Query_Kalendertermine_eTermin_sync(modAf.c_str(appointm.ID))
            If Not termin.NoMatch Then
                Dim Beschreibung = "Gelöscht " & Format(Date.Now, "dd.MM.yyyy hh:mm:ss") & " von eTermin Sync"
                termin.Beschreibung = Beschreibung & vbCrLf & vbCrLf & termin.Beschreibung
                termin.Belegart = ""
                termin.MeldeDatumZeit = modAf.getDBNullDate
                termin.MeldeDatum = modAf.getDBNullDate
                termin.MeldeZeit = modAf.getDBNullDate

                ' Dates less than 90 years old are moved 100 years back, while a date moved
                ' already is left as it is, so applying the delete twice does not push it further
                ' back.
                If termin.VonDatum > Date.Now.AddYears(-90) Then
                    termin.VonDatum = termin.VonDatum.AddYears(-100)
                End If
                If termin.BisDatum > Date.Now.AddYears(-90) Then
                    termin.BisDatum = termin.BisDatum.AddYears(-100)
                End If
                termin.TransferStatus = 0
                termin.LastUpdated = Now
                termin.UpdateKal()
                ' Recurring entries also lose their series rows (by calendar ID) and their
                ' exception rows (by GUID).
                If termin.IsRecurring Then
                    termin.IsRecurring = False
                    Dim seriDat As New Tab_KalenderTermineSerie
                    seriDat.DeleteByFilter("KalID = " & termin.ID)
                    Dim dateEx As New Tab_KalenderTermineSerieExceptions
                    dateEx.DeleteByFilter("KalGUID = '" & modAf.c_GUID2Str(termin.GUID) & "'")
                End If
                termin.eTerminCalID = CInt(modAf.c_str(appointm.CalendarID))
                termin.eTerminSyncMaster = "eTermin"
                termin.eTerminSyncTime = Date.Now
                termin.UpdateSync()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads one calendar's appointments from _StartDate on and inserts or updates each one locally
    ''' by its remote ID. With bycreationdate set, the request adds a flag that asks for selection
    ''' by creation date.
    ''' </summary>
    Public Function Imp_Appointment_Get(mitarbNr As Integer, calendarid As String, bycreationdate As Boolean) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            Dim action = "appointment"
            ' The date is formatted as yyyy-MM-dd before encoding, whatever the current culture.
            Dim vonDate As String = _StartDate.ToString("yyyy-MM-dd")
            Dim para = "?calendarid=" & calendarid & "&start=" & modAf.c_UriStr(vonDate)
            If bycreationdate Then para &= "&bycreationdate=true"
            ' The employee number is passed as a file-name suffix, so debug files from different
            ' employees do not overwrite each other.
            Dim api As apiResult = RestApi_Get(action, para, modAf.c_str(mitarbNr))
            Dim retJson As AppointmentList = AppointmentList.FromJson(api.sJson)
            For Each appointm In retJson.Items
                Dim termin As New Query_Kalendertermine_eTermin_sync(modAf.c_str(appointm.ID))
                If termin.NoMatch Then
                    Appointm2Termin_Insert(mitarbNr, termin, appointm)
                Else
                    Appointm2Termin_Update(mitarbNr, termin, appointm)
                End If
            Next
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Creates a local calendar entry and its sync row from a remote appointment. With mitarbNr 0
    ''' nothing is written, and the result reports no error.
    ''' </summary>
    Public Function Appointm2Termin_Insert(mitarbNr As Integer, termin As Query_Kalendertermine_eTermin_sync, appointm As Appointment) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            If mitarbNr <> 0 Then
                termin.MitarbeiterNr = mitarbNr
                termin.KzAufgabe = False
                termin.LastUpdatedUser = "eTermin sync"
                ' The local last-updated time is taken from the remote creation time, rounded to
                ' whole seconds.
                termin.LastUpdated = modAf.c_DateRoundSec(appointm.CreationDate)
                termin.VonDatum = modAf.c_DateOnly(CDate(appointm.StartDateTime))
                termin.VonZeit = modAf.c_Time(CDate(appointm.StartDateTime)).Value
                termin.BisDatum = modAf.c_DateOnly(CDate(appointm.EndDateTime))
                termin.BisZeit = modAf.c_Time(CDate(appointm.EndDateTime)).Value
                ' The first 50 characters of the notes become the search term; the full notes
                ' become the description only when they are longer than that. Notes of 60
                ' characters therefore appear in both fields.
                termin.Suchbegriff = Left(appointm.Notes, 50)
                If Len(appointm.Notes) > 50 Then termin.Beschreibung = appointm.Notes
                ' The appointment's address is then combined with the description through
                ' str_sNLNLs.
                termin.Beschreibung = modAf.str_sNLNLs(termin.Beschreibung, appointm.GetAdresse(), 0)
                ' The calendar row must be inserted first: its new ID is copied into KalID, which
                ' links the sync row inserted afterwards.
                termin.InsertKal()
                termin.KalID = termin.ID
                termin.eTerminCalID = CInt(modAf.c_str(appointm.CalendarID))
                ' Marking the row as written by the remote side keeps the export filter (sync
                ' master is Null) from sending it straight back.
                termin.eTerminSyncMaster = "eTermin"
                termin.eTerminSyncTime = Date.Now
                termin.eTerminID = CStr(appointm.ID)
                termin.eTerminExternalID = appointm.ExternalID
                termin.InsertSync()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Overwrites times, search term, employee and possibly the description of an existing local
    ''' entry from the remote appointment, then saves its sync columns. Unlike the insert, it does
    ''' not append the address, leaves eTerminID unchanged and does not check mitarbNr.
    ''' </summary>
    Public Function Appointm2Termin_Update(mitarbNr As Integer, termin As Query_Kalendertermine_eTermin_sync, appointm As Appointment) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            termin.LastUpdatedUser = "eTermin sync"
            termin.LastUpdated = modAf.c_DateRoundSec(appointm.CreationDate)
            termin.VonDatum = modAf.c_DateOnly(CDate(appointm.StartDateTime))
            termin.VonZeit = modAf.c_Time(CDate(appointm.StartDateTime)).Value
            termin.BisDatum = modAf.c_DateOnly(CDate(appointm.EndDateTime))
            termin.BisZeit = modAf.c_Time(CDate(appointm.EndDateTime)).Value
            termin.Suchbegriff = Left(appointm.Notes, 50)
            ' Notes of up to 50 characters leave the current description unchanged, so a shortened
            ' remote note does not clear a longer local text.
            If Len(appointm.Notes) > 50 Then termin.Beschreibung = appointm.Notes
            termin.MitarbeiterNr = mitarbNr
            termin.UpdateKal()
            Dim kalID As Integer = termin.ID
            termin.eTerminCalID = CInt(modAf.c_str(appointm.CalendarID))
            termin.eTerminSyncMaster = "eTermin"
            termin.eTerminSyncTime = Date.Now
            termin.eTerminExternalID = appointm.ExternalID
            termin.UpdateSync()
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Soft-deletes a local entry in answer to a remote delete. The row is kept, a deletion note is
    ''' put in front of the description, the document type and Melde* fields are cleared, the dates
    ''' are moved 100 years back and the transfer status is reset. The sync master is then set to
    ''' the remote side so the row is not exported again.
    ''' </summary>
    Public Function Appointm2Termin_Delete(termin As Query_Kalendertermine_eTermin_sync, appointm As Appointment) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            If termin.NoMatch = False Then
                ' Format's "hh" is the 12-hour clock and no AM/PM mark is added, so 14:30 and 2:30
                ' both appear as 02:30.
                Dim Beschreibung = "Gelöscht " & Format(Date.Now, "dd.MM.yyyy hh:mm:ss") & " von eTermin Sync"
                termin.Beschreibung = Beschreibung & vbCrLf & vbCrLf & termin.Beschreibung
                termin.Belegart = ""
                termin.MeldeDatumZeit = modAf.getDBNullDate
                termin.MeldeDatum = modAf.getDBNullDate
                termin.MeldeZeit = modAf.getDBNullDate

                ' An entry dated 30 days from now moves to 100 years before that date; one already
                ' older than 90 years stays where it is.
                If termin.VonDatum > Date.Now.AddYears(-90) Then
                    termin.VonDatum = termin.VonDatum.AddYears(-100)
                End If
                If termin.BisDatum > Date.Now.AddYears(-90) Then
                    termin.BisDatum = termin.BisDatum.AddYears(-100)
                End If
                termin.TransferStatus = 0
                termin.LastUpdated = Now
                termin.UpdateKal()
                ' IsRecurring is set to False only after UpdateKal has run; the series and
                ' exception rows are removed directly by filter.
                If termin.IsRecurring Then
                    termin.IsRecurring = False
                    Dim seriDat As New Tab_KalenderTermineSerie
                    seriDat.DeleteByFilter("KalID = " & termin.ID)
                    Dim dateEx As New Tab_KalenderTermineSerieExceptions
                    dateEx.DeleteByFilter("KalGUID = '" & modAf.c_GUID2Str(termin.GUID) & "'")
                End If
                termin.eTerminCalID = CInt(modAf.c_str(appointm.CalendarID))
                termin.eTerminSyncMaster = "eTermin"
                termin.eTerminSyncTime = Date.Now
                termin.UpdateSync()
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Fetches one remote calendar, or all of them when calendarid is 0, and mirrors ID and name
    ''' into the local calendar table. isOK becomes True only when at least one calendar was
    ''' received and stored without error.
    ''' </summary>
    Public Function Imp_Calender_Get(calendarid As Integer) As ixneLiaResult
        Dim result As New ixneLiaResult

        Try
            Dim action = "calendar"
            Dim para = ""
            If calendarid <> 0 Then
                para = para & "?calendarid=" & calendarid
            End If
            Dim api As apiResult = RestApi_Get(action, para, "")
            Dim apList As New List(Of Calender_Get_Resp.CalendarItem)
            ' This uses System.Text.Json, not Newtonsoft like the other responses, so the mapping
            ' from JSON property names follows the attributes that type defines for
            ' Calender_Get_Resp.CalendarItem.
            apList = System.Text.Json.JsonSerializer.Deserialize(Of List(Of Calender_Get_Resp.CalendarItem))(api.sJson)
            ' An empty list leaves the stored calendars unchanged. Otherwise a read of all
            ' calendars (ID 0) clears the whole table and rebuilds it from the response, while a
            ' read of one calendar updates or adds that one only. A failed request leaves no JSON
            ' to parse; the deserializer throws, and isOK stays False.
            If apList.Count <> 0 Then
                Dim term As New Tab_eTermin_Calendar
                If calendarid = 0 Then term.DeleteByFilter("")
                For Each calendar As Calender_Get_Resp.CalendarItem In apList
                    ' Each calendar is looked up by its ID. After a full clear every lookup
                    ' misses, so all calendars are inserted again.
                    Dim termin As New Tab_eTermin_Calendar(calendar.CalendarID)
                    If termin.NoMatch Then
                        termin.CalendarID = calendar.CalendarID
                        termin.CalendarName = calendar.CalendarName
                        termin.Insert()
                    Else
                        termin.CalendarName = calendar.CalendarName
                        termin.Update()
                    End If
                Next
                result.isOK = True
            End If
        Catch ex As Exception
            modSonst.msgError(ex, "")
            result.ErrorMsg = ex.Message
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Sends a signed GET and returns the body, or the exception text when the request fails.
    ''' sFileZus only changes the names of the debug files. A successful call also stores the
    ''' response's SyncToken header as the last sync token.
    ''' </summary>
    Public Function RestApi_Get(sAction As String, sPar As String, Optional sFileZus As String = "") As apiResult
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            ' A new GUID for each request serves as the salt, and only the salt is signed: the
            ' signature is the Base64 HMAC-SHA256 of the salt's UTF-8 bytes, keyed by the private
            ' key, and covers neither the URL nor the body.
            Dim salt = Guid.NewGuid().ToString()
            Dim encoding As New UTF8Encoding
            Dim bKey As Byte() = encoding.GetBytes(_privateKey)
            Dim bMsg As Byte() = encoding.GetBytes(salt)
            Dim hashmaker As New HMACSHA256(bKey)
            Dim bSignature As Byte() = hashmaker.ComputeHash(bMsg)
            Dim signature As String = Convert.ToBase64String(bSignature)

            ' The three authentication headers are added fresh on each new WebClient, so nothing
            ' carries over between requests.
            Using request As New WebClient()
                request.Encoding = System.Text.Encoding.UTF8
                request.Headers(HttpRequestHeader.ContentType) = "application/json"
                request.Headers(HttpRequestHeader.Accept) = "application/json"
                request.Headers.Add("publickey", _publicKey)
                request.Headers.Add("salt", salt)
                request.Headers.Add("signature", signature)
                ' DownloadString throws on a non-success status. The catch then leaves sJson unset
                ' and the stored sync token unchanged.
                api.sJson = request.DownloadString(uri)
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get" & sFileZus & "_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get" & sFileZus & "_Resp.json", api.sJson, False)
                End If
                ' Runs for every successful GET, including calendar and per-calendar appointment
                ' reads, so the stored token always comes from the most recent successful GET
                ' through this method.
                Dim synctoken = modAf.c_str(request.ResponseHeaders.Item("SyncToken"))
                Tab_Stdrdwerte.setWert("eTermin_LastSynctoken", synctoken)
            End Using
        Catch ex As Exception
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' Signed POST with the same header scheme as RestApi_Get. The callers send an empty body and
    ''' put all data in the query string.
    ''' </summary>
    Public Function RestApi_Post(sAction As String, sPar As String,
                                 sJson As String) As apiResult
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim encoding As New UTF8Encoding
            Dim bKey As Byte() = encoding.GetBytes(_privateKey)
            Dim bMsg As Byte() = encoding.GetBytes(salt)
            Dim hashmaker As New HMACSHA256(bKey)
            Dim bSignature As Byte() = hashmaker.ComputeHash(bMsg)
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using request As New WebClient()
                request.Encoding = System.Text.Encoding.UTF8
                request.Headers(HttpRequestHeader.ContentType) = "application/json"
                request.Headers(HttpRequestHeader.Accept) = "application/json"
                request.Headers.Add("publickey", _publicKey)
                request.Headers.Add("salt", salt)
                request.Headers.Add("signature", signature)
                ' UploadString throws on a non-success status; the message then lands in ErrorMsg
                ' and sJson stays unset.
                Dim Resp As String = request.UploadString(uri, "POST", sJson)
                api.sJson = Resp
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_post_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_post_Resp.json", api.sJson, False)
                    ' Len returns an Integer, and any non-zero length counts as True, so the
                    ' request file is written only for a non-empty body.
                    If Len(sJson) Then modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_post_Req.json", sJson, False)
                End If
            End Using
        Catch ex As Exception
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' Signed PUT with the same header scheme as RestApi_Get. The body defaults to empty, as in
    ''' Exp_Appointment_Put.
    ''' </summary>
    Public Function RestApi_Put(sAction As String, sPar As String,
                                 Optional sJson As String = "") As apiResult
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim encoding As New UTF8Encoding
            Dim bKey As Byte() = encoding.GetBytes(_privateKey)
            Dim bMsg As Byte() = encoding.GetBytes(salt)
            Dim hashmaker As New HMACSHA256(bKey)
            Dim bSignature As Byte() = hashmaker.ComputeHash(bMsg)
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using request As New WebClient()
                request.Encoding = System.Text.Encoding.UTF8
                request.Headers(HttpRequestHeader.ContentType) = "application/json"
                request.Headers(HttpRequestHeader.Accept) = "application/json"
                request.Headers.Add("publickey", _publicKey)
                request.Headers.Add("salt", salt)
                request.Headers.Add("signature", signature)
                Dim Resp As String = request.UploadString(uri, "PUT", sJson)
                api.sJson = Resp
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_put_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_put_Resp.json", api.sJson, False)
                    If Len(sJson) Then modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_put_Req.json", sJson, False)
                End If
            End Using
        Catch ex As Exception
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function
    ''' <summary>
    ''' Signed DELETE. It is sent through UploadString with an empty body so the response text can
    ''' be read back into sJson.
    ''' </summary>
    Public Function RestApi_Delete(sAction As String, sPar As String) As apiResult
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim encoding As New UTF8Encoding
            Dim bKey As Byte() = encoding.GetBytes(_privateKey)
            Dim bMsg As Byte() = encoding.GetBytes(salt)
            Dim hashmaker As New HMACSHA256(bKey)
            Dim bSignature As Byte() = hashmaker.ComputeHash(bMsg)
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using request As New WebClient()
                request.Encoding = System.Text.Encoding.UTF8
                request.Headers(HttpRequestHeader.ContentType) = "application/json"
                request.Headers(HttpRequestHeader.Accept) = "application/json"
                request.Headers.Add("publickey", _publicKey)
                request.Headers.Add("salt", salt)
                request.Headers.Add("signature", signature)
                Dim Resp As String = request.UploadString(uri, "DELETE", "")
                api.sJson = Resp
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_del_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_del_Resp.json", api.sJson, False)
                End If
            End Using
        Catch ex As Exception
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' Formats a date as yyyy-MM-dd and appends the time as 24-hour HH:mm when one is given; a time
    ''' of 17:45 gives "yyyy-MM-dd 17:45". If formatting throws, the function returns Nothing.
    ''' </summary>
    Public Function c_ExpDateTime(dDate As Date, Optional dTime As Date = Nothing) As String
        Try
            ' An omitted time is the default Date value, so a time equal to that default also
            ' gives the date alone.
            If dTime = Nothing Then
                c_ExpDateTime = dDate.ToString("yyyy-MM-dd")
            Else
                c_ExpDateTime = dDate.ToString("yyyy-MM-dd") & " " & dTime.ToString("HH:mm")
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' HttpClient version of RestApi_Get. Unlike the WebClient methods, it does not throw on a
    ''' non-success status, so an error body is returned in sJson with ErrorMsg empty. It also
    ''' reports caught exceptions through msgError.
    ''' </summary>
    Public Async Function zRestApi_GetAsync(sAction As String, sPar As String) As Task(Of apiResult)
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(_privateKey))
            Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using httpClient As New HttpClient()
                httpClient.DefaultRequestHeaders.Accept.Clear()
                httpClient.DefaultRequestHeaders.Accept.Add(New Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                httpClient.DefaultRequestHeaders.Add("publickey", _publicKey)
                httpClient.DefaultRequestHeaders.Add("salt", salt)
                httpClient.DefaultRequestHeaders.Add("signature", signature)

                Dim response As HttpResponseMessage = Await httpClient.GetAsync(uri)
                api.sJson = Await response.Content.ReadAsStringAsync()
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_Resp.json", api.sJson, False)
                End If
                Dim synctoken As IEnumerable(Of String) = Nothing
                ' HTTP header lookup ignores case, so "Synctoken" matches a SyncToken header. When
                ' several values are present, only the first is stored.
                If response.Headers.TryGetValues("Synctoken", synctoken) Then
                    Tab_Stdrdwerte.setWert("eTermin_LastSynctoken", synctoken.First)
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' HttpClient POST that sends sJson as a UTF-8 JSON body. A non-success status is returned as
    ''' body text, not as an error.
    ''' </summary>
    Public Async Function zRestApi_PostAsync(sAction As String, sPar As String, sJson As String) As Task(Of apiResult)
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(_privateKey))
            Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using httpClient As New HttpClient()
                httpClient.DefaultRequestHeaders.Accept.Clear()
                httpClient.DefaultRequestHeaders.Accept.Add(New Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                httpClient.DefaultRequestHeaders.Add("publickey", _publicKey)
                httpClient.DefaultRequestHeaders.Add("salt", salt)
                httpClient.DefaultRequestHeaders.Add("signature", signature)
                Using content As New StringContent(sJson, System.Text.Encoding.UTF8, "application/json")
                    Dim response As HttpResponseMessage = Await httpClient.PostAsync(uri, content)
                    api.sJson = Await response.Content.ReadAsStringAsync()
                    If _debugInfos Then
                        modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_url.txt", uri, False)
                        modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_Resp.json", api.sJson, False)
                    End If
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' HttpClient PUT that sends sJson as a UTF-8 JSON body; its status is handled the same way as
    ''' in zRestApi_PostAsync.
    ''' </summary>
    Public Async Function zRestApi_PutAsync(sAction As String, sPar As String, sJson As String) As Task(Of apiResult)
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(_privateKey))
            Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using httpClient As New HttpClient()
                httpClient.DefaultRequestHeaders.Accept.Clear()
                httpClient.DefaultRequestHeaders.Accept.Add(New Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                httpClient.DefaultRequestHeaders.Add("publickey", _publicKey)
                httpClient.DefaultRequestHeaders.Add("salt", salt)
                httpClient.DefaultRequestHeaders.Add("signature", signature)
                Using content As New StringContent(sJson, System.Text.Encoding.UTF8, "application/json")
                    Dim response As HttpResponseMessage = Await httpClient.PutAsync(uri, content)
                    api.sJson = Await response.Content.ReadAsStringAsync()
                    If _debugInfos Then
                        modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_put_url.txt", uri, False)
                        modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_put_Resp.json", api.sJson, False)
                    End If
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' HttpClient DELETE without a body. The response body is read whatever the status code.
    ''' </summary>
    Public Async Function zRestApi_DeleteAsync(sAction As String, sPar As String) As Task(Of apiResult)
        Dim api As New apiResult
        Try
            Dim uri As String = _BasisUrl & sAction & sPar
            Dim salt = Guid.NewGuid().ToString()

            Dim hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(_privateKey))
            Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            Dim signature As String = Convert.ToBase64String(bSignature)

            Using httpClient As New HttpClient()
                httpClient.DefaultRequestHeaders.Accept.Clear()
                httpClient.DefaultRequestHeaders.Accept.Add(New Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))
                httpClient.DefaultRequestHeaders.Add("publickey", _publicKey)
                httpClient.DefaultRequestHeaders.Add("salt", salt)
                httpClient.DefaultRequestHeaders.Add("signature", signature)

                Dim response As HttpResponseMessage = Await httpClient.DeleteAsync(uri)
                api.sJson = Await response.Content.ReadAsStringAsync()
                If _debugInfos Then
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_url.txt", uri, False)
                    modAf.File_WriteAllText(cEinst.PathTemp & "\etermin_" & sAction & "_get_Resp.json", api.sJson, False)
                End If
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
            api.ErrorMsg = ex.Message
        End Try
        Return api
    End Function

    ''' <summary>
    ''' Sends a signed sync-token GET and decodes the response bytes as UTF-8 text. Any failure,
    ''' including a non-success status, is reported through msgError and not returned to the caller.
    ''' </summary>
    Public Async Function Test_AppointmentSync_Get_async(sSyncToken As String, sBodyJson As String) As Task
        Try
            Dim uri As String = _BasisUrl & "appointmentsync" & "?synctoken=" & sSyncToken
            Dim salt = Guid.NewGuid().ToString()

            Using hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(_privateKey))
                Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
                Dim signature As String = Convert.ToBase64String(bSignature)
                Dim response As HttpResponseMessage

                Using client = New HttpClient()
                    client.DefaultRequestHeaders.Add("publickey", _publicKey)
                    client.DefaultRequestHeaders.Add("salt", salt)
                    client.DefaultRequestHeaders.Add("signature", signature)
                    response = Await client.GetAsync(uri, HttpCompletionOption.ResponseContentRead)

                    ' Throws HttpRequestException on a non-2xx status, which the outer catch
                    ' reports.
                    response.EnsureSuccessStatusCode()
                    Dim bytes As Byte() = Await response.Content.ReadAsByteArrayAsync
                    Dim responseContentDecoded As String = System.Text.Encoding.UTF8.GetString(bytes)
                End Using
            End Using
        Catch ex As Exception
            modSonst.msgError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Sends a GET with a bearer token to a fixed base address and writes the outcome to the
    ''' console.
    ''' </summary>
    Public Async Function Test_HoleDatenVonApi() As Task
        Using client As New HttpClient()
            ' API-Basis-URL
            client.BaseAddress = New Uri("https://beispiel.de")

            ' Akzeptierten Datentyp festlegen, zB JSON
            client.DefaultRequestHeaders.Accept.Clear()
            client.DefaultRequestHeaders.Accept.Add(New Net.Http.Headers.MediaTypeWithQualityHeaderValue("application/json"))

            ' Ihren API-Token hinzufügen
            client.DefaultRequestHeaders.Add("Authorization", "Bearer Ihr-API-Token")

            ' Only HttpRequestException is caught here; any other exception faults the returned
            ' Task.
            Try
                ' GET Request senden
                Dim response As HttpResponseMessage = Await client.GetAsync("endpoint")

                ' Response auf Erfolg prüfen
                If response.IsSuccessStatusCode Then
                    ' Antwort als String abrufen
                    Dim responseBody As String = Await response.Content.ReadAsStringAsync()

                    Console.WriteLine("Erfolgreich! Antwort: " & responseBody)
                Else
                    Console.WriteLine("Fehler! Statuscode: " & response.StatusCode)
                End If
            Catch ex As HttpRequestException
                Console.WriteLine("Netzwerkfehler: " & ex.Message)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Posts three form fields, signed with the same salt and HMAC scheme as the RestApi_* methods
    ''' but using the keys defined locally in this method.
    ''' </summary>
    Public Async Function Test_SendContactAsync() As Task
        Dim companyguid As String = "<company-guid>"
        Dim privateKey As String = "<private-key>"
        Dim salt As String = Guid.NewGuid().ToString

        Using hashmaker As New HMACSHA256(System.Text.Encoding.UTF8.GetBytes(privateKey))
            Dim bSignature As Byte() = hashmaker.ComputeHash(System.Text.Encoding.UTF8.GetBytes(salt))
            Dim signature As String = Convert.ToBase64String(bSignature)
            ' Erstelle ein HttpClient-Objekt
            Using client As New HttpClient()
                client.DefaultRequestHeaders.Add("publickey", companyguid)
                client.DefaultRequestHeaders.Add("salt", salt)
                client.DefaultRequestHeaders.Add("signature", signature)
                Dim values As New Dictionary(Of String, String)
                values.Add("email", "email@example.com")
                values.Add("firstname", "Erika")
                values.Add("lastname", "Beispiel")
                ' FormUrlEncodedContent sends the values as application/x-www-form-urlencoded,
                ' unlike the JSON bodies of the other methods.
                Dim content = New FormUrlEncodedContent(values)
                ' Anfrage senden und auf Antwort warten
                Dim response As HttpResponseMessage = Await client.PostAsync("https://etermin.net", content)
                ' There is no catch here, so a non-success status faults the returned Task and the
                ' exception reaches whoever awaits it.
                response.EnsureSuccessStatusCode()
                Dim bytes As Byte() = Await response.Content.ReadAsByteArrayAsync
                Dim responseContentDecoded As String = System.Text.Encoding.UTF8.GetString(bytes)

            End Using
        End Using
    End Function

End Class
