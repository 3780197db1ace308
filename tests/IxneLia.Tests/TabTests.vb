Imports IxneLia
Imports Xunit

''' <summary>
''' The public shared helpers of the Tab classes, one test each, then the rules the jobs rest on.
''' Rows use keys 99xxxx / "T3D-…" so that other tests on the same database are left alone.
''' </summary>
Public Class TabTests

    <Fact>
    Public Sub Read_AnlTypeBez_gives_the_name_of_the_type()
        ' The type row is deleted before it is inserted, so a rerun on the same database starts
        ' from the same state; 990102 is never inserted, so the second lookup must fall back to an
        ' empty string.
        Sql("DELETE FROM AnlagenTypen WHERE AnlTypeID = 990101")
        Sql("INSERT INTO AnlagenTypen (AnlTypeID, AnlTypeBez) VALUES (990101, 'Wärmepumpe')")
        Assert.Equal("Wärmepumpe", Tab_AnlagenTypen.Read_AnlTypeBez(990101))
        Assert.Equal("", Tab_AnlagenTypen.Read_AnlTypeBez(990102))
    End Sub

    <Fact>
    Public Sub SetKzStandard_marks_one_picture_and_clears_the_others()
        Sql("DELETE FROM ArtikelBilder WHERE IdentNr = 'T3D-KZ'")
        Sql("INSERT INTO ArtikelBilder (IdentNr, BildID, KzStandard) VALUES ('T3D-KZ', 1, 1), ('T3D-KZ', 2, 0)")
        Assert.True(Tab_ArtikelBilder.SetKzStandard("T3D-KZ", 2))
        ' GROUP_CONCAT lists every BildID still marked, so "2" shows both that picture 2 is set
        ' and that picture 1 was cleared; had the old mark stayed, the result would be "1,2".
        Assert.Equal("2", CStr(Sql("SELECT GROUP_CONCAT(BildID) FROM ArtikelBilder WHERE IdentNr = 'T3D-KZ' AND KzStandard <> 0")))
    End Sub

    <Fact>
    Public Sub GetDefaultPic_prefers_DT_over_S_over_other_types()
        Sql("DELETE FROM ArtikelOMDPictures WHERE IdentNr = 'T3D-DP'")
        Sql("INSERT INTO ArtikelOMDPictures (GUID, IdentNr, type, BildID) VALUES ('t3d-dp-1', 'T3D-DP', 'S_', 7), ('t3d-dp-2', 'T3D-DP', 'X', 9), ('t3d-dp-3', 'T3D-DP', 'DT', 4)")
        ' Among S_ (7), X (9) and DT (4), the DT row wins with 4.
        Assert.Equal(4, Tab_ArtikelOMDPictures.GetDefaultPic("T3D-DP"))
        Sql("INSERT INTO ArtikelOMDPictures (GUID, IdentNr, type, BildID) VALUES ('t3d-dp-4', 'T3D-DP', 'B_', 5)")
        ' With a B_ row (5) added, the result becomes 5, so B_ ranks above DT in the order this
        ' test expects.
        Assert.Equal(5, Tab_ArtikelOMDPictures.GetDefaultPic("T3D-DP"))
    End Sub

    <Fact>
    Public Sub GetMatchcode_gives_the_matchcode_or_empty()
        Sql("DELETE FROM Mitarb WHERE Nr = 990101")
        Sql("INSERT INTO Mitarb (Nr, Matchcode) VALUES (990101, 'HUBER')")
        Assert.Equal("HUBER", Tab_Mitarb.GetMatchcode(990101))
        Assert.Equal("", Tab_Mitarb.GetMatchcode(990102))
    End Sub

    <Fact>
    Public Sub getMitarbNr_finds_the_employee_of_a_calendar()
        Sql("DELETE FROM eTermin_Mitarb WHERE MitarbNr = 990101")
        Sql("INSERT INTO eTermin_Mitarb (MitarbNr, CalendarID) VALUES (990101, 770101)")
        Assert.Equal(990101, Tab_eTermin_Mitarb.getMitarbNr(770101))
        ' A calendar with no employee row gives 0, not an error.
        Assert.Equal(0, Tab_eTermin_Mitarb.getMitarbNr(770102))
    End Sub

    <Fact>
    Public Sub Kdn_GetCount_counts_the_filtered_customers()
        Sql("DELETE FROM Kdn WHERE Nr IN (990101, 990102)")
        Sql("INSERT INTO Kdn (Nr, Matchcode) VALUES (990101, 'T3DCOUNT'), (990102, 'T3DCOUNT')")
        ' The count of 2 assumes that no other Kdn row has the matchcode T3DCOUNT, since only
        ' these two numbers are deleted first.
        Assert.Equal(2, Tab_Kdn.GetCount("Matchcode = 'T3DCOUNT'"))
    End Sub

    <Fact>
    Public Sub Address_blocks_use_CRLF_and_ObjektAdresse_is_empty_without_object()
        Sql("DELETE FROM Auftrag WHERE Nr = 990101")
        Sql("INSERT INTO Auftrag (Nr, Name1, Name3, `Straße`, `S-PLZ`, `S-Ort`) VALUES (990101, 'Maier KG', 'Lager', 'Ring 2', '10115', 'Berlin')")
        Dim a As New Tab_Auftrag("Auftrag", 990101)
        ' Name2 is not set and gets no empty line; the last line joins PLZ and Ort with a space.
        Assert.Equal("Maier KG" & vbCrLf & "Lager" & vbCrLf & "Ring 2" & vbCrLf & "10115 Berlin", a.KundenAdresse)
        Assert.Equal("", a.ObjektAdresse)
        Sql("UPDATE Auftrag SET ObjName1 = 'Baustelle', `ObjS-Ort` = 'Potsdam' WHERE Nr = 990101")
        ' A new object is read because the UPDATE went straight to the table and the object a
        ' still holds the values it loaded; with no PLZ, the line is just "Potsdam", with no
        ' leading space.
        Assert.Equal("Baustelle" & vbCrLf & "Potsdam", New Tab_Auftrag("Auftrag", 990101).ObjektAdresse)
    End Sub

    <Fact>
    Public Sub Open_IfNothing_loads_a_new_empty_object_and_Nothing()
        Sql("DELETE FROM Kdn WHERE Nr = 990103")
        Sql("INSERT INTO Kdn (Nr, Tel4) VALUES (990103, 'k@example.org')")
        Dim k As New Tab_Kdn
        Tab_Kdn.Open_IfNothing(k, 990103)
        Assert.Equal("k@example.org", k.Tel4)
        Dim k2 As Tab_Kdn = Nothing
        ' k2 is filled in even though it starts as Nothing, so Open_IfNothing must take its object
        ' ByRef.
        Tab_Kdn.Open_IfNothing(k2, 990103)
        Assert.Equal("k@example.org", k2.Tel4)
        ' The INSERT gives no result set, so ExecuteScalar returns LAST_INSERT_ID, the new ObjID.
        Dim oID = CInt(Sql("INSERT INTO KdnObj (KundenNr, ObjTel4) VALUES (990103, 'o@example.org'); SELECT LAST_INSERT_ID()"))
        Dim o As New Tab_KdnObj
        Tab_KdnObj.Open_IfNothing(o, oID)
        Assert.Equal("o@example.org", o.ObjTel4)
        Sql("DELETE FROM KdnObj WHERE ObjID = @p0", oID)
    End Sub

    <Fact>
    Public Sub Tab_Auftrag_reads_from_the_table_of_its_Belegart()
        Sql("DELETE FROM Angebot WHERE Nr = 990101")
        Sql("DELETE FROM Rechnung WHERE Nr = 990101")
        Sql("INSERT INTO Angebot (Nr, Name1) VALUES (990101, 'aus Angebot')")
        Sql("INSERT INTO Rechnung (Nr, Name1) VALUES (990101, 'aus Rechnung')")
        Assert.Equal("aus Rechnung", New Tab_Auftrag("Rechnung", 990101).Name1)
        Assert.Equal("aus Angebot", New Tab_Auftrag("Angebot", 990101).Name1)
        ' No Gutschrift row is inserted for 990101, so NoMatch is expected; this relies on no such
        ' row being left in that table.
        Assert.True(New Tab_Auftrag("Gutschrift", 990101).NoMatch)
    End Sub

    ''' <summary>The OMD job maps the supplier's units through ff_ME.</summary>
    <Fact>
    Public Sub ff_ME_Update_changes_the_unit()
        Sql("DELETE FROM ff_ME WHERE DN_ME = 'T3D'")
        Assert.True(New Tab_ff_ME With {.DN_ME = "T3D", .pME = "Stk"}.Insert())
        Dim m As New Tab_ff_ME("T3D") With {.pME = "Paar"}
        ' m was loaded by its key through the constructor, so Update writes to that row; reading
        ' it again below proves the change was stored.
        Assert.True(m.Update())
        Assert.Equal("Paar", New Tab_ff_ME("T3D").pME)
    End Sub

    <Fact>
    Public Sub Log_date_left_unset_is_NULL_until_Ende_writes_it()
        ' A new Vorgang for each run, so the SELECT below finds only this run's row.
        Dim sVorgang = "T3D_" & Guid.NewGuid().ToString("N").Substring(0, 20)
        Tab_Log.start(sVorgang, False)
        Dim sGUID = CStr(Sql("SELECT PNGUID FROM Log WHERE Vorgang = @p0 AND EndeDateTime IS NULL", sVorgang))
        Dim L As New Tab_Log(sGUID)
        Assert.False(L.NoMatch)
        ' A NULL end date reads as Date.MinValue.
        Assert.Equal(Date.MinValue, L.EndeDateTime)
        Tab_Log.Ende(New ixneLiaResult)
        ' Ende writes the end time of the log that start opened, which must not be earlier than
        ' the start time.
        Assert.True(New Tab_Log(sGUID).EndeDateTime >= L.StartDateTime)
        Sql("DELETE FROM Log WHERE PNGUID = @p0", sGUID)
    End Sub

End Class
