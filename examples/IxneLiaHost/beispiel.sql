-- Sample rows for the README's commands: a customer with a site, an order there, a form layout
-- for orders, and an employee with an online calendar and an appointment at the order's site.
-- Supplier 70 is cleared for the README's own LF row.
DELETE FROM LF WHERE Nr = 70;
DELETE FROM Kdn WHERE Nr = 1;
DELETE FROM KdnObj WHERE ObjID = 1;
DELETE FROM Auftrag WHERE Nr = 1;
DELETE FROM Mitarb WHERE Nr = 1;
DELETE FROM Frm WHERE ID = 1;
DELETE FROM FrmPage WHERE ID = 1;
DELETE FROM FrmFld WHERE PageID = 1;
DELETE FROM eTermin_Mitarb WHERE MitarbNr = 1 OR CalendarID = 101;
DELETE k, s FROM KalenderTermine k LEFT JOIN eTermin_Sync s ON s.KalID = k.ID WHERE k.MitarbeiterNr = 1;

INSERT INTO Kdn (Nr, Matchcode, Name1, `Straße`, `S-PLZ`, `S-Ort`) VALUES (1, 'MUELLER', 'Müller & Sohn GmbH', 'Hauptstr. 5', '10115', 'Berlin');
INSERT INTO KdnObj (ObjID, KundenNr, ObjName1, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, ObjTel1) VALUES (1, 1, 'Müller & Sohn GmbH', 'Lagerweg 2 #3', '14467', 'Potsdam', '0331 123');
INSERT INTO Auftrag (Nr, KundenNr, Name1, `Straße`, `S-PLZ`, `S-Ort`, ObjID, ObjName1, `ObjStraße`, `ObjS-PLZ`, `ObjS-Ort`, ObjTel1, MitarbNr)
  VALUES (1, 1, 'Müller & Sohn GmbH', 'Hauptstr. 5', '10115', 'Berlin', 1, 'Müller & Sohn GmbH', 'Lagerweg 2 #3', '14467', 'Potsdam', '0331 123', 1);
INSERT INTO Mitarb (Nr, Matchcode) VALUES (1, 'MEIER');

-- Form 1: two text fields (cm from the page's margins), filled from the order's columns
INSERT INTO Frm (ID, FrmName, PageLeftMargin, PageTopMargin) VALUES (1, 'Auftrag', 2, 2);
INSERT INTO FrmPage (ID, FrmID, Page) VALUES (1, 1, 1);
INSERT INTO FrmFld (PageID, FldName, ControlType, `Left`, Top, Width, Height, Controlsource, FontName, FontSize, TextAlign, Multiline, Grp) VALUES
  (1, 'Kunde', 109, 0, 3, 8, 0.8, 'Name1', 'Arial', 10, 1, 0, '0'),
  (1, 'Baustelle', 109, 0, 4, 8, 3, 'ObjKdnAdresse', 'Arial', 10, 1, 1, '0');

-- Employee 1 books in the online calendar 101; an appointment tomorrow for order 1
INSERT INTO eTermin_Mitarb (MitarbNr, CalendarID, CalendarName, SyncAktiv) VALUES (1, 101, 'Monteur Meier', 1);
INSERT INTO KalenderTermine (MitarbeiterNr, VonDatum, VonZeit, BisDatum, BisZeit, Suchbegriff, Belegart, BelegNr)
  VALUES (1, CURDATE() + INTERVAL 1 DAY, '08:00', CURDATE() + INTERVAL 1 DAY, '10:00', 'Wartung Heizung', 'Auftrag', 1);
