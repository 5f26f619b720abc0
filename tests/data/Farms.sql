INSERT INTO tbl_global_kunden (KundeID, Aktiviert, IstMitglied, ApiKey, Betrieb, Strasse, PLZ, Ort, FTPServer, FTPPort, Protocol, FTPLogin, FTPPasswort, FTPRootDirectory) VALUES
 (1, 1, 1, 'KEY123', 'Gärtnerei Muster', 'Hauptstraße 1', 12345, 'Musterstadt', '127.0.0.1', 2121, 2, 'thebe', 'thebe', '/files/muster'),
 (2, 1, 0, 'KEY456', 'Baumschule Beispiel', 'Gartenweg 7', 54321, 'Beispielheim', NULL, 21, 2, NULL, NULL, '/'),
 (3, 0, 0, 'KEY789', 'Hof ohne Straße', '', 11111, 'Irgendwo', NULL, 21, 2, NULL, NULL, '/');
INSERT INTO tbl_global_genehmigungen (GenehmigungID, KundeID, MittelID, GueltigBis, PDFLink, Zusatztext, Verwendbar, ErstelltAm) VALUES
 (1, 1, 1, '2027-04-30', '/pdf/1.pdf', 'Erste', 1, NOW()), (2, 1, 2, '2027-04-30', '', 'Zweite', 1, NOW()),
 (3, 2, 1, '2027-04-30', '/pdf/3.pdf', 'Schon da', 1, NOW()), (4, 1, 3, '2027-04-30', '', 'Alt', 0, NOW());
INSERT INTO tbl_global_historie_kategorie (HistorieKategorieID, Kategorie, Beschreibung) VALUES (1, 'Update', 'Programmupdate'), (2, 'Info', 'Hinweis');
INSERT INTO tbl_global_historie (HistorieID, Sichtbar, DatumUhrzeit, Version, Beschreibung, AnhangLink, HistorieKategorieID) VALUES
 (1, 1, '2026-01-01', '2.1', 'Neue Version', '/pdf/anhanguploads/1.txt', 1), (2, 0, '2026-02-01', '2.2', 'Intern', '', 2);
