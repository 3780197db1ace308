Imports System.Security.Cryptography
Imports System.Text
Imports IxneLia
Imports IxneLia.eTermin
Imports Xunit

''' <summary>Appointment sync (Cmd19_eTermin) with the booking stand-in of the test command (/etermin/).</summary>
Public Class ETerminTests
    ''' <summary>
    ''' Einstellen encrypts the stored keys with this value. The publickey header checked in the
    ''' last test only comes out right if Cmd19_eTermin decrypts with the same key.
    ''' </summary>
    Private Const KriptKey As String = "<encryption-key>"   ' Cmd19_eTermin's key of the stored keys
    ''' <summary>
    ''' The constructor maps employee Mitarb to calendar Kal in eTermin_Mitarb. The service lists
    ''' calendar 101 under the same name.
    ''' </summary>
    Private Const Mitarb As Integer = 9101, Kal As Integer = 101

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts with valid keys, 7 sync
    ''' days, none of the employee's appointments and one employee-to-calendar row.
    ''' </summary>
    Public Sub New()
        modDB.DB_Check_Init("ADRESSEN")                                                ' the host opens its databases first
        Einstellen("priv-key-123", 7)
        ' The multi-table DELETE uses a LEFT JOIN, so calendar rows without a sync row are removed
        ' as well.
        Sql("DELETE k, s FROM KalenderTermine k LEFT JOIN eTermin_Sync s ON s.KalID = k.ID WHERE k.MitarbeiterNr = @p0", Mitarb)
        Sql("DELETE FROM eTermin_Mitarb")
        Sql("INSERT INTO eTermin_Mitarb VALUES (@p0, @p1, 'Monteur Meier', 1)", Mitarb, Kal)
    End Sub

    ''' <summary>The settings as the program writes them: keys encrypted with Cmd19's key.</summary>
    Private Shared Sub Einstellen(sPrivKey As String, iTage As Integer, Optional sUrl As String = ServicesUrl & "etermin/")
        Tab_Stdrdwerte.setWert("eTermin_BasisUrl", sUrl)
        Tab_Stdrdwerte.setWert("eTermin_publicKey", modAf.str_Verschluesseln("pub-key-123", KriptKey))
        Tab_Stdrdwerte.setWert("eTermin_privateKey", modAf.str_Verschluesseln(sPrivKey, KriptKey))
        Tab_Stdrdwerte.setWert("eTermin_SyncTage", CStr(iTage))
    End Sub

    ''' <summary>A local appointment of the employee, one hour from dVon; with sID also its sync row.</summary>
    Private Function Termin(sText As String, dVon As Date, Optional sMaster As String = Nothing, Optional sID As String = Nothing, Optional sExtID As String = "") As Integer
        ' The start and end share one date, and the end is one hour after the start.
        ' LAST_INSERT_ID in the same batch returns the new ID.
        Dim id = CInt(Sql("INSERT INTO KalenderTermine (MitarbeiterNr, VonDatum, VonZeit, BisDatum, BisZeit, Suchbegriff) VALUES (@p0, @p1, @p2, @p1, @p3, @p4); SELECT LAST_INSERT_ID()",
                          Mitarb, dVon.Date, dVon.TimeOfDay, dVon.AddHours(1).TimeOfDay, sText))
        ' Without sID there is no sync row, so the appointment counts as never sent and
        ' Wert("KalID", id) gives DBNull. When there is no master mark, the mark column gets NULL.
        If sID IsNot Nothing Then Sql("INSERT INTO eTermin_Sync (KalID, eTerminID, eTerminCalID, eTerminSyncMaster, eTerminExternalID) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                      id, sID, Kal, If(sMaster, CObj(DBNull.Value)), sExtID)
        Return id
    End Function

    ''' <summary>A column of the calendar row joined with its sync row.</summary>
    Private Function Wert(sSpalte As String, id As Integer) As Object
        ' The LEFT JOIN makes sync columns come back as DBNull when no sync row exists. sSpalte is
        ' pasted into the SQL, and every caller here passes a fixed column name.
        Return Sql("SELECT " & sSpalte & " FROM KalenderTermine k LEFT JOIN eTermin_Sync s ON s.KalID = k.ID WHERE k.ID = @p0", id)
    End Function

    Private Shared Function Zeit(d As Date) As String
        ' The time is formatted to the minute and escaped with c_UriStr before it goes into a
        ' query string.
        Return modAf.c_UriStr(d.ToString("yyyy-MM-dd HH:mm"))
    End Function

    ''' <summary>An appointment booked online, sent through the library's own signed request.</summary>
    Private Function Online(sNotes As String, dVon As Date) As Appointment_Post_Resp
        ' Books online through the same signed RestApi_Post that Cmd19_eTermin uses: one hour on
        ' calendar Kal with escaped notes. The JSON answer is parsed so that IID and ID can be
        ' read.
        Return Appointment_Post_Resp.FromJson(New Cmd19_eTermin().RestApi_Post("appointment", "?start=" & Zeit(dVon) & "&end=" & Zeit(dVon.AddHours(1)) &
                                                                                "&calendarid=" & Kal & "&notes=" & modAf.c_UriStr(sNotes), "").sJson)
    End Function

    Private Function OnlineListe() As List(Of Appointment)
        ' Lists every appointment of calendar Kal from a start far in the past, so all of the
        ' test's appointments are included.
        Return AppointmentList.FromJson(New Cmd19_eTermin().RestApi_Get("appointment", "?calendarid=" & Kal & "&start=2000-01-01").sJson).Items
    End Function

    Private Shared Function Signatur(sKey As String, sSalt As String) As String
        ' HMAC-SHA256 over the salt, keyed with the private key and encoded as Base64. This is
        ' computed independently so the client's signature header can be checked against it.
        Return Convert.ToBase64String(New HMACSHA256(Encoding.UTF8.GetBytes(sKey)).ComputeHash(Encoding.UTF8.GetBytes(sSalt)))
    End Function

    <Fact>
    Public Sub CalendarGet_rebuilds_the_calendar_table()
        Sql("DELETE FROM eTermin_Calendar")
        ' Stale row 555 shows that a full read (argument 0) replaces the table rather than adding
        ' to it.
        Sql("INSERT INTO eTermin_Calendar VALUES (555, 'alt')")
        Assert.True(Cmd19_eTermin.eTermin_CalendarGet(0).isOK)
        ' GROUP_CONCAT puts a space between ID and name, and commas between rows ordered by ID.
        Assert.Equal("101 Monteur Meier,102 Büro", Sql("SELECT GROUP_CONCAT(CalendarID, ' ', CalendarName ORDER BY CalendarID) FROM eTermin_Calendar"))
        Sql("UPDATE eTermin_Calendar SET CalendarName = 'alt' WHERE CalendarID = @p0", Kal)
        ' Reading only calendar Kal gives it back its name and leaves row 102 alone.
        Assert.True(Cmd19_eTermin.eTermin_CalendarGet(Kal).isOK)    ' one calendar read: the others stay
        ' Unknown calendar 999 gives an empty list and not OK. The check below shows both rows
        ' unchanged.
        Assert.False(Cmd19_eTermin.eTermin_CalendarGet(999).isOK)   ' an empty list leaves the table alone
        Assert.Equal("101 Monteur Meier,102 Büro", Sql("SELECT GROUP_CONCAT(CalendarID, ' ', CalendarName ORDER BY CalendarID) FROM eTermin_Calendar"))
    End Sub

    <Fact>
    Public Sub Sync_sends_local_changes_pulls_online_ones_and_then_sends_nothing_new()
        ' Tomorrow lies inside the 7-day sync window set in the constructor.
        Dim tag = Date.Today.AddDays(1)
        Dim neu = Termin("Neu lokal", tag.AddHours(8)), alt = Termin("Alt", tag.AddHours(10)), weg = Termin("Weg", tag.AddHours(12))
        ' The first run posts all three local appointments, none of which has a sync row yet.
        Assert.True(Cmd19_eTermin.eTermin_Sync(False, False).isOK)
        For Each id In {neu, alt, weg}
            Assert.NotEqual("", CStr(Wert("eTerminID", id)))                          ' POSTed, the IDs stored
        Next
        ' a local change (the calendar clears the mark), a local delete, an online booking and change
        Sql("UPDATE KalenderTermine SET Suchbegriff = 'Alt geändert' WHERE ID = @p0", alt)
        ' A NULL master marks the row as changed locally, so the next run sends it with a PUT. 'D'
        ' marks a local deletion, so the next run sends a DELETE.
        Sql("UPDATE eTermin_Sync SET eTerminSyncMaster = NULL WHERE KalID = @p0", alt)
        Sql("UPDATE eTermin_Sync SET eTerminSyncMaster = 'D' WHERE KalID = @p0", weg)
        Dim gebucht = Online("Online gebucht", tag.AddHours(14))
        ' Moves the first appointment online to 07:00–09:00 with new notes, addressed by its
        ' stored external ID. An empty ErrorMsg means the PUT succeeded.
        Assert.Equal("", New Cmd19_eTermin().RestApi_Put("appointment", "?id=" & CStr(Wert("eTerminExternalID", neu)) & "&start=" & Zeit(tag.AddHours(7)) &
                                                        "&end=" & Zeit(tag.AddHours(9)) & "&notes=Online%20verschoben").ErrorMsg)
        ' Only finished log rows are counted, to show that the second run writes exactly one.
        Dim nLog = Sql("SELECT COUNT(*) FROM Log WHERE Vorgang = 'eTermin_Sync' AND EndeDateTime IS NOT NULL")

        Assert.True(Cmd19_eTermin.eTermin_Sync(False, False).isOK)
        Dim liste = OnlineListe()
        ' The local text change reached the online notes.
        Assert.Equal("Alt geändert", liste.Single(Function(a) CStr(a.ID) = CStr(Wert("eTerminID", alt))).Notes)
        Assert.DoesNotContain(liste, Function(a) CStr(a.ID) = CStr(Wert("eTerminID", weg)))
        ' After the online delete, the row's mark changes from 'D' to ZENDAVIO.
        Assert.Equal("ZENDAVIO", Wert("eTerminSyncMaster", weg))
        ' The online move is pulled in: the notes go into Suchbegriff and the new 07:00 start goes
        ' into VonZeit.
        Assert.Equal("Online verschoben", Wert("Suchbegriff", neu))
        Assert.Equal(TimeSpan.FromHours(7), Wert("VonZeit", neu))
        ' The online booking has become a local appointment of this employee, found through its
        ' online ID.
        Assert.Equal("Online gebucht", Sql("SELECT k.Suchbegriff FROM KalenderTermine k JOIN eTermin_Sync s ON s.KalID = k.ID WHERE s.eTerminID = @p0 AND k.MitarbeiterNr = @p1", CStr(gebucht.IID), Mitarb))
        Assert.Equal(CLng(nLog) + 1, Sql("SELECT COUNT(*) FROM Log WHERE Vorgang = 'eTermin_Sync' AND EndeDateTime IS NOT NULL"))

        ' the service's change counter (the stored SyncToken) does not move on a third run
        Dim token = Tab_Stdrdwerte.getWert("eTermin_LastSynctoken")
        ' Nothing changed since the second run, so nothing is sent and the stored token stays as
        ' it was.
        Cmd19_eTermin.eTermin_Sync(False, False)
        Assert.Equal(token, Tab_Stdrdwerte.getWert("eTermin_LastSynctoken"))
    End Sub

    <Fact>
    Public Sub SyncByToken_pulls_only_the_changes_since_the_stored_token()
        Dim tag = Date.Today.AddDays(2)
        ' Storing the current token first makes the two bookings below count as changes since that
        ' token.
        Call New Cmd19_eTermin().RestApi_Get("calendar", "")                              ' stores the current token
        Dim vorher = Online("Vorher", tag.AddHours(8)), weg = Online("Wird online gelöscht", tag.AddHours(10))
        Assert.True(Cmd19_eTermin.eTermin_SyncByToken("last", False).isOK)
        ' Keeps the local ID of the appointment that is deleted online later.
        Dim idWeg = CInt(Sql("SELECT KalID FROM eTermin_Sync WHERE eTerminID = @p0", CStr(weg.IID)))
        ' Deleting "Vorher" locally shows that the next token sync does not bring back changes
        ' older than the token.
        Sql("DELETE k, s FROM KalenderTermine k JOIN eTermin_Sync s ON s.KalID = k.ID WHERE s.eTerminID = @p0", CStr(vorher.IID))
        Dim nach = Online("Nachher", tag.AddHours(12))
        ' This online delete comes after the first token sync, so it lies within the next change
        ' list.
        Call New Cmd19_eTermin().RestApi_Delete("appointment", "?appid=" & weg.IID)

        Assert.True(Cmd19_eTermin.eTermin_SyncByToken("last", False).isOK)
        ' The booking made after the token is imported exactly once.
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM eTermin_Sync WHERE eTerminID = @p0", CStr(nach.IID)))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM eTermin_Sync WHERE eTerminID = @p0", CStr(vorher.IID)))
        ' An online delete does not remove the local row. The description gets the prefix
        ' "Gelöscht " and the date moves back 100 years, e.g. tag becomes tag.AddYears(-100), out
        ' of the calendar's range.
        Assert.StartsWith("Gelöscht ", CStr(Wert("Beschreibung", idWeg)))
        Assert.Equal(tag.AddYears(-100), Wert("VonDatum", idWeg))
    End Sub

    <Fact>
    Public Sub The_site_address_of_an_order_reaches_the_service_whole()
        Sql("DELETE FROM Auftrag WHERE Nr = 990201")
        ' The & and # in the address would split or cut a query string if they were not escaped.
        Sql("INSERT INTO Auftrag (Nr, ObjName1, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, ObjTel1) VALUES (990201, 'Müller & Sohn GmbH', 'Hauptstr. 5 #2', '10115', 'Berlin', '+49 30 1')")
        Dim id = Termin("Mit Adresse", Date.Today.AddDays(1).AddHours(8))
        Sql("UPDATE KalenderTermine SET Belegart = 'Auftrag', BelegNr = 990201 WHERE ID = @p0", id)
        Call New Cmd19_eTermin().Exp_Appointment(Kal, "Monteur Meier", Mitarb)
        Dim a = OnlineListe().Single(Function(x) CStr(x.ID) = CStr(Wert("eTerminID", id)))
        Assert.Equal("Müller & Sohn GmbH" & vbCrLf & "Hauptstr. 5 #2" & vbCrLf & "10115 Berlin" & vbCrLf & "+49 30 1", a.GetAdresse())
    End Sub

    <Fact>
    Public Sub A_wrong_private_key_gives_401_and_changes_nothing()
        Dim id = Termin("Nicht gesendet", Date.Today.AddDays(1).AddHours(8))
        Sql("DELETE FROM eTermin_Calendar")
        Einstellen("falsch", 7)
        ' The service's 401 shows in the ErrorMsg text.
        Assert.Contains("(401)", New Cmd19_eTermin().RestApi_Get("calendar", "").ErrorMsg)
        ' The result of this sync is not asserted. What is checked is that nothing was written: no
        ' sync row and an empty calendar table.
        Cmd19_eTermin.eTermin_Sync(False, False)
        Assert.False(Cmd19_eTermin.eTermin_CalendarGet(0).isOK)
        Assert.IsType(Of DBNull)(Wert("KalID", id))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM eTermin_Calendar"))
    End Sub

    <Fact>
    Public Sub A_PUT_answered_404_posts_the_appointment_again()
        Sql("DELETE FROM Auftrag WHERE Nr = 990202")
        Sql("INSERT INTO Auftrag (Nr, ObjName1, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, ObjTel1) VALUES (990202, 'Bäckerei Kunz', 'Ringstr. 1', '10115', 'Berlin', '030 2')")
        ' The sync row holds online ID 999999 and an external ID the service does not know, so the
        ' PUT is answered 404.
        Dim id = Termin("Online verschwunden", Date.Today.AddDays(1).AddHours(8), Nothing, "999999", "unbekannt")
        Sql("UPDATE KalenderTermine SET Belegart = 'Auftrag', BelegNr = 990202 WHERE ID = @p0", id)
        Call New Cmd19_eTermin().Exp_Appointment(Kal, "Monteur Meier", Mitarb)
        ' After the 404 the appointment is posted again and marked ZENDAVIO.
        Assert.Equal("ZENDAVIO", Wert("eTerminSyncMaster", id))
        ' The online entry is matched on both the new ID and the external ID stored locally.
        Dim a = OnlineListe().Single(Function(x) x.ExternalID = CStr(Wert("eTerminExternalID", id)) AndAlso CStr(x.ID) = CStr(Wert("eTerminID", id)))
        Assert.Equal("Bäckerei Kunz" & vbCrLf & "Ringstr. 1" & vbCrLf & "10115 Berlin" & vbCrLf & "030 2", a.GetAdresse())   ' the site address goes along
    End Sub

    <Fact>
    Public Sub A_failed_DELETE_keeps_its_mark_and_the_next_row_is_still_deleted()
        Dim d = Date.Today.AddDays(1).AddHours(8)
        ' The first 'D' row has an online ID the service does not know. The second row refers to a
        ' booking made just now.
        Dim schonWeg = Termin("Online schon weg", d, "D", "999999", "unbekannt")
        Dim gebucht = Online("Lokal gelöscht", d)
        Dim weg = Termin("Lokal gelöscht", d, "D", CStr(gebucht.IID), gebucht.ID)
        Call New Cmd19_eTermin().Exp_Appointment_Del(Mitarb)                             ' 999999: the service answers 404
        ' The failed row keeps 'D' so it is tried again next time, and the loop still goes on to
        ' delete the next row.
        Assert.Equal("D", Wert("eTerminSyncMaster", schonWeg))
        Assert.Equal("ZENDAVIO", Wert("eTerminSyncMaster", weg))
        Assert.DoesNotContain(OnlineListe(), Function(a) a.ID = gebucht.IID)
    End Sub

    <Fact>
    Public Sub A_failed_POST_is_not_marked_as_sent_and_goes_out_next_time()
        Dim id = Termin("Kalender unbekannt", Date.Today.AddDays(1).AddHours(8))
        ' Calendar 999 is unknown, so the POST fails and the row gets no sync row (KalID stays
        ' DBNull).
        Call New Cmd19_eTermin().Exp_Appointment(999, "Unbekannt", Mitarb)                  ' the service answers 404
        Assert.IsType(Of DBNull)(Wert("KalID", id))
        ' The next export with the right calendar sends the same row.
        Call New Cmd19_eTermin().Exp_Appointment(Kal, "Monteur Meier", Mitarb)
        Assert.Equal("ZENDAVIO", Wert("eTerminSyncMaster", id))
    End Sub

    <Fact>
    Public Sub Only_unmarked_rows_are_sent_and_a_D_without_online_ID_stays()
        Dim d = Date.Today.AddDays(1).AddHours(8)
        ' Rows marked ZENDAVIO or eTermin carry IDs the service does not know. The 'D' row has an
        ' empty online ID.
        Dim gesendet = Termin("Gesendet", d, "ZENDAVIO", "1", "x"), geholt = Termin("Geholt", d, "eTermin", "2", "y"), weg = Termin("Nie online", d, "D", "")
        Dim et As New Cmd19_eTermin
        et.Exp_Appointment(Kal, "Monteur Meier", Mitarb)                               ' a PUT of x or y would 404 and re-POST
        et.Exp_Appointment_Del(Mitarb)
        ' Unchanged IDs show that no PUT was made, since a PUT would have been answered 404 and
        ' posted again with new IDs.
        Assert.Equal("1", Wert("eTerminID", gesendet))
        Assert.Equal("2", Wert("eTerminID", geholt))
        ' A 'D' row without an online ID is not deleted and keeps its mark.
        Assert.Equal("D", Wert("eTerminSyncMaster", weg))
    End Sub

    <Fact>
    Public Sub SyncTage_sets_the_import_start_and_exports_reach_back_at_least_7_days()
        ' Three sync days set where the import begins.
        Einstellen("priv-key-123", 3)
        ' Five days back lies inside a 7-day export window, nine days back lies outside it.
        Dim vor5 = Termin("Vor 5 Tagen", Date.Today.AddDays(-5).AddHours(8)), vor9 = Termin("Vor 9 Tagen", Date.Today.AddDays(-9).AddHours(8))
        Dim gebucht = Online("Online vor 5 Tagen", Date.Today.AddDays(-5).AddHours(9))
        Cmd19_eTermin.eTermin_Sync(False, False)
        ' vor5 was exported although SyncTage is 3. The online booking from 5 days back is not
        ' imported, because the import only starts 3 days back.
        Assert.Equal("ZENDAVIO", Wert("eTerminSyncMaster", vor5))                      ' sent, and not read back (start: 3 days ago)
        ' At nine days back the appointment is outside the export window and gets no sync row.
        Assert.IsType(Of DBNull)(Wert("KalID", vor9))
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM eTermin_Sync WHERE eTerminID = @p0", CStr(gebucht.IID)))
    End Sub

    <Fact>
    Public Sub Each_request_is_signed_over_a_fresh_salt_and_stores_the_SyncToken()
        ' A listener of the test's own lets the request headers be read directly.
        Using l As New Net.HttpListener
            l.Prefixes.Add("http://127.0.0.1:18779/")
            l.Start()
            Einstellen("priv-key-123", 7, "http://127.0.0.1:18779/")
            Dim salts As New List(Of String)
            For i = 1 To 2
                ' The request runs on another thread, because GetContext blocks until the request
                ' arrives and this thread must answer it.
                Dim t = Task.Run(Function() New Cmd19_eTermin().RestApi_Get("calendar", ""))
                Dim ctx = l.GetContext()
                Dim h = ctx.Request.Headers
                Assert.Equal("pub-key-123", h("publickey"))
                ' The signature must be the HMAC of this request's own salt under the private key.
                Assert.Equal(Signatur("priv-key-123", h("salt")), h("signature"))
                salts.Add(h("salt"))
                ' Answers SyncToken "41" and then "42". The token stored at the end is the last
                ' one received.
                ctx.Response.AddHeader("SyncToken", "4" & i)
                ctx.Response.Close()
                Assert.Equal("", t.Result.ErrorMsg)
            Next
            ' Each request sends a different salt.
            Assert.NotEqual(salts(0), salts(1))
            Assert.Equal("42", Tab_Stdrdwerte.getWert("eTermin_LastSynctoken"))
        End Using
    End Sub
End Class
