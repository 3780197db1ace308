Imports System.Data.SQLite
Imports System.IO.Compression
Imports IxneLia
Imports Xunit

''' <summary>The export for the mobile app (Cmd13_Exp_SQLite): SQLite files, zipped and uploaded to
''' the stand-in upload service.</summary>
Public Class ExportTests
    ''' <summary>
    ''' Customers 7001–7003 and objects for 7001 and 7003, with a plant of the type and one reading
    ''' on 7001. Articles EXP-A1 (with picture exp1), EXP-A2 and EXP-A3 under tree EXP1 &gt; EXP2;
    ''' A1 sits in both nodes, A3 only in EXP1, A2 in none. Emptying mobAndroidEinstArtikelTreeID
    ''' leaves no start nodes.
    ''' </summary>
    Private Const DATEN As String = "
DELETE FROM Kdn WHERE Nr BETWEEN 7000 AND 7999; DELETE FROM KdnObj WHERE KundenNr BETWEEN 7000 AND 7999;
DELETE FROM Anlagen WHERE GUID LIKE 'exp-%'; DELETE FROM AnlagenMesswerte WHERE GUID LIKE 'exp-%';
DELETE FROM AnlagenTypen WHERE AnlTypeBez = 'Exp Heizung';
INSERT INTO Kdn (Nr, Matchcode, Name1, `S-PLZ`, `S-Ort`, Tel4) VALUES (7001, 'HUBER', 'Huber GmbH', '80331', 'München', 'h@example.org'),
 (7002, 'MAIER', 'Maier KG', '81245', 'München', ''), (7003, 'SCHULZ', 'Schulz', '10115', 'Berlin', '');
INSERT INTO KdnObj (KundenNr, Objekt, `ObjS-PLZ`) VALUES (7001, 'Haus A', '80333'), (7003, 'Büro', '10115');
INSERT INTO AnlagenTypen (AnlTypeBez, AnlFld01, MesswFld60) VALUES ('Exp Heizung', 'Brenner', 'Abgas');
INSERT INTO Anlagen (ObjID, GUID, AnlTypeID, LetzteWartung, Anl01, Anl60) SELECT o.ObjID, 'exp-anl-1', t.AnlTypeID, '2024-05-06', 'Viessmann', '2019'
 FROM KdnObj o, AnlagenTypen t WHERE o.KundenNr = 7001 AND t.AnlTypeBez = 'Exp Heizung';
INSERT INTO AnlagenMesswerte (AnlID, GUID, Datum, MitarbeiterNr, Messw01) SELECT AnlID, 'exp-mw-1', '2024-05-06 10:30', 12, '4.2' FROM Anlagen WHERE GUID = 'exp-anl-1';
DELETE FROM Artikel WHERE IdentNr LIKE 'EXP-%'; DELETE FROM ArtikelTreeArtikel WHERE IdentNr LIKE 'EXP-%';
DELETE FROM ArtikelTree WHERE Nr LIKE 'EXP%'; DELETE FROM mobAndroidEinstArtikelTreeID; DELETE FROM Bilder WHERE BildName = 'exp1';
INSERT INTO Bilder (BildName, BildPfad, BildType) VALUES ('exp1', 'Bild2024/01-01/exp1.jpg', 'jpg');
INSERT INTO Artikel (IdentNr, ArtikelNr, Kurztext1, Kurztext2, Langtext, VPE, EK, VK2, KzKasse, BildID) VALUES
 ('EXP-A1', 'SUBW255', 'Kugelhahn', 'DN15', '<p>Messing<br />vernickelt</p>', 1, 10.5, 12.6, 1, (SELECT ID FROM Bilder WHERE BildName = 'exp1')),
 ('EXP-A2', 'CU15-100', 'Kupferrohr', '', '', 5, 8.75, 10.94, 0, 0), ('EXP-A3', 'G-100', 'Spülkasten', '', '', 1, 100, 130, 0, 0);
INSERT INTO ArtikelTree (Nr, ParentID, Text) VALUES ('EXP1', 0, 'Exp Armaturen');
INSERT INTO ArtikelTree (Nr, ParentID, Text) SELECT 'EXP2', ID, 'Exp Hähne' FROM ArtikelTree WHERE Nr = 'EXP1';
INSERT INTO ArtikelTreeArtikel (NodeID, IdentNr, Sort) SELECT ID, 'EXP-A1', 1 FROM ArtikelTree WHERE Nr IN ('EXP1', 'EXP2');
INSERT INTO ArtikelTreeArtikel (NodeID, IdentNr, Sort) SELECT ID, 'EXP-A3', 2 FROM ArtikelTree WHERE Nr = 'EXP1';"

    Public Sub New()
        Sql(DATEN)
        Tab_Stdrdwerte.setWert("Android_WSURL", ServicesUrl & "upload/")
        Tab_Stdrdwerte.setWert("Android_WSBenutzer", "android")
        Tab_Stdrdwerte.setWert("Android_WSPasswort", "up-pass")
    End Sub

    ''' <summary>Runs the job and returns what it reported on standard error (msgError).</summary>
    Private Shared Function Fehler(job As Action) As String
        ' Finally puts the old Console.Error back even when the job throws.
        Dim w As New IO.StringWriter, alt As IO.TextWriter = Console.Error
        Console.SetError(w)
        Try
            job()
        Finally
            Console.SetError(alt)
        End Try
        Return w.ToString()
    End Function

    ''' <summary>The rows of a query on the SQLite file: columns joined by "|", rows by ";".</summary>
    Private Shared Function Lite(sDatei As String, sSQL As String) As String
        Dim l As New List(Of String)
        ' Opens the file the export left in PathTemp.
        Using conn As New SQLiteConnection("Data Source=" & cEinst.PathTemp & sDatei)
            conn.Open()
            Using dr = New SQLiteCommand(sSQL, conn).ExecuteReader()
                While dr.Read()
                    ' Invariant culture writes decimals with a point, e.g. 12.6.
                    l.Add(String.Join("|", Enumerable.Range(0, dr.FieldCount).Select(Function(i) Convert.ToString(dr(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return String.Join(";", l)
    End Function

    Private Shared Function ZipInhalt(sZip As String) As String
        Using z = ZipFile.OpenRead(cEinst.PathTemp & sZip)
            ' Each entry is given as name|uncompressed length.
            Return String.Join(";", z.Entries.Select(Function(e) e.FullName & "|" & e.Length))
        End Using
    End Function

    <Fact>
    Public Sub Adressen_ohne_Filter_exportiert_alle_Kunden_mit_Objekten_Anlagen_Messwerten_Typen()
        ' An empty filter exports all customers, and the job writes nothing to standard error.
        Assert.Equal("", Fehler(Sub() Cmd13_Exp_SQLite.Exp_SQLite_Adressen("")))
        Assert.Equal(CStr(Sql("SELECT COUNT(*) FROM Kdn")), Lite("adressen.db", "SELECT COUNT(*) FROM Kdn"))
        ' Columns are renamed for the app, e.g. Nr to KdnNr and Tel4 to KdnMail.
        Assert.Equal("7001|Huber GmbH|80331|h@example.org;7002|Maier KG|81245|;7003|Schulz|10115|", Lite("adressen.db", "SELECT KdnNr, KdnName1, KdnPLZ, KdnMail FROM Kdn WHERE KdnNr BETWEEN 7000 AND 7999"))
        Assert.Equal("7001|Haus A|80333;7003|Büro|10115", Lite("adressen.db", "SELECT ObjKdnNr, Objekt, ObjPLZ FROM KdnObj WHERE ObjKdnNr BETWEEN 7000 AND 7999"))
        ' Each plant carries its type name, customer number and object. Anl02 has no value and
        ' comes out empty, and the date is stored with a time.
        Assert.Equal("Exp Heizung|7001|Haus A|2024-05-06 00:00:00|Viessmann||2019", Lite("adressen.db", "SELECT AnlTypeBez, AnlKdnNr, AnlObjekt, CAST(AnlLetzteWartung AS TEXT), Anl01, Anl02, Anl60 FROM Anlagen WHERE AnlGUID = 'exp-anl-1'"))
        Assert.Equal("exp-anl-1|2024-05-06 10:30:00|12|4.2", Lite("adressen.db", "SELECT MesswAnlGUID, CAST(MesswDatum AS TEXT), MesswMitarbeiterNr, Messw01 FROM AnlagenMesswerte WHERE MesswGUID = 'exp-mw-1'"))
        Assert.Equal("Brenner||Abgas", Lite("adressen.db", "SELECT AnlFld01, MesswFld01, MesswFld60 FROM AnlagenTypen WHERE AnlTypeBez = 'Exp Heizung'"))
        ' The zip holds exactly one entry, adressen.db, at the length of the file on disk.
        Assert.Equal("adressen.db|" & New IO.FileInfo(cEinst.PathTemp & "adressen.db").Length, ZipInhalt("adressen.zip"))
    End Sub

    <Fact>
    Public Sub Material_exportiert_Filter_und_Baum_jeden_Artikel_einmal_mit_Volltextsuche()
        ' The bracketed filter selects EXP-A2, and the tree adds the others.
        Assert.Equal("", Fehler(Sub() Cmd13_Exp_SQLite.Exp_SQLite_Material("[IdentNr] = 'EXP-A2'", False)))
        ' EXP-A2 through the filter, EXP-A1 (in two nodes) and EXP-A3 through the tree
        Assert.Equal("EXP-A1|Kugelhahn" & vbCrLf & "DN15|Messing" & vbCrLf & "vernickelt|12.6|1;EXP-A2|Kupferrohr||10.94|0;EXP-A3|Spülkasten||130|0",
                     Lite("material.db", "SELECT IdentNr, Kurztext, Langtext, VK, KzStandard FROM Artikel WHERE IdentNr LIKE 'EXP-%' ORDER BY IdentNr"))
        ' Each node has its parent's text (0 at the top) and its articles in Sort order. EXP-A1
        ' sits in two nodes but appears once in Artikel.
        Assert.Equal("Exp Armaturen|0|EXP-A1,EXP-A3;Exp Hähne|Exp Armaturen|EXP-A1", Lite("material.db",
            "SELECT t.Text, COALESCE(p.Text, t.ParentID), (SELECT GROUP_CONCAT(IdentNr) FROM (SELECT IdentNr FROM ArtikelTreeArtikel WHERE ArtikelTreeID = t.ID ORDER BY Sort)) FROM ArtikelTree t LEFT JOIN ArtikelTree p ON p.ID = t.ParentID WHERE t.Text LIKE 'Exp %' ORDER BY t.Text"))
        ' The full-text table finds words from Langtext and, regardless of case, from Kurztext
        ' ("kupferrohr").
        Assert.Equal("EXP-A1", Lite("material.db", "SELECT IdentNr FROM fts_artikel WHERE fts_artikel MATCH 'vernickelt'"))
        Assert.Equal("EXP-A2", Lite("material.db", "SELECT IdentNr FROM fts_artikel WHERE fts_artikel MATCH 'kupferrohr'"))
        Assert.StartsWith("material.db|", ZipInhalt("material.zip"))
    End Sub

    <Fact>
    Public Sub Filter_in_Klammerform_gilt_auf_MariaDB()
        ' The bracketed names, [S-PLZ] with its hyphen included, must work on MariaDB. LIKE '8%'
        ' matches 7001 (80331) and 7002 (81245).
        Cmd13_Exp_SQLite.Exp_SQLite_Adressen("[S-PLZ] LIKE '8%' AND [Nr] BETWEEN 7000 AND 7999")
        Assert.Equal("7001;7002", Lite("adressen.db", "SELECT KdnNr FROM Kdn"))
        ' Only objects of exported customers are exported, and 7002 has none.
        Assert.Equal("7001", Lite("adressen.db", "SELECT ObjKdnNr FROM KdnObj"))
    End Sub

    <Fact>
    Public Sub Eingestellte_Startknoten_begrenzen_den_Baum_und_Thumbnails_werden_gezippt()
        ' Start node EXP2 limits the tree to "Exp Hähne". EXP-A3, which sits only in EXP1, drops
        ' out.
        Sql("INSERT INTO mobAndroidEinstArtikelTreeID SELECT ID FROM ArtikelTree WHERE Nr = 'EXP2'")
        ' The thumbnail sits under Datenpfad & "Bilder/" with _th before the picture's extension.
        Dim sTh As String = cEinst.Datenpfad & "Bilder/Bild2024/01-01/exp1_th.jpg"
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTh))
        IO.File.WriteAllBytes(sTh, {1, 2, 3})
        Assert.Equal("", Fehler(Sub() Cmd13_Exp_SQLite.Exp_SQLite_Material("[IdentNr] = 'EXP-A2'", True)))
        Assert.Equal("Exp Hähne", Lite("material.db", "SELECT Text FROM ArtikelTree"))
        Assert.Equal("EXP-A1;EXP-A2", Lite("material.db", "SELECT IdentNr FROM Artikel ORDER BY IdentNr"))
        ' In the zip it is named after the IdentNr with the extension, and its 3 bytes are kept.
        Assert.Equal("EXP-A1.jpg|3", ZipInhalt("thumbnails.zip"))
    End Sub

    <Fact>
    Public Sub Upload_mit_falschem_Passwort_wird_abgewiesen_die_Datei_bleibt()
        Tab_Stdrdwerte.setWert("Android_WSPasswort", "falsch")
        Assert.Contains("401", Fehler(Sub() Cmd13_Exp_SQLite.Exp_SQLite_Adressen("[Nr] = 7003")))
        ' The SQLite file and the zip stay in PathTemp after the failed upload.
        Assert.Equal("7003", Lite("adressen.db", "SELECT KdnNr FROM Kdn"))
        Assert.StartsWith("adressen.db|", ZipInhalt("adressen.zip"))
    End Sub
End Class
