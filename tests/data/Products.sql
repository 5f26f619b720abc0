INSERT INTO tbl_global_pflanzenschutzmittel (MittelID, Verwendbar, Typ, MittelBezeichnung, Dosierung, Einheit, Zulassungsnummer, Schadorganismus, Nebenwirkungen, Behandlungsliste) VALUES
 (1, 1, 'Fungizid', 'Alpha', 1.5, 'Ltr', '024567-00/00-001', 'Mehltau', 'Bienen', 'alpha.pdf'),
 (2, 1, 'Fungizid', 'Beta', 2, 'kg/ha', '024568-00/00-002', 'Schorf', '', ''),
 (3, 1, 'Insektizid', 'Gamma', 0.5, 'Ltr', '011111-00/00-001', 'Blattläuse', 'Nützlinge', ''),
 (4, 0, 'Herbizid', 'Delta', 3, 'Ltr', '022222-00/00-001', 'Unkraut', '', '');
INSERT INTO tbl_Wirkstoffe (WirkstoffID, Wirkstoff, WirkstoffEN, WirkstoffNr, CASNumber) VALUES (1, 'Captan', 'captan', '0815', '133-06-2'), (2, 'Folpet', 'folpet', '0816', ''), (3, 'Pirimicarb', 'pirimicarb', '0900', '');
INSERT INTO tbl_Resistenzgruppen (ResGrpID, Code, Komitee, Wirkungsweise, Farbe) VALUES (1, 'M4', 'FRAC', 'Multi-site', -256), (2, '1A', 'IRAC', 'AChE', -16711936);
INSERT INTO tbl_Mapping_MittelWirkstoffe (MittelID, WirkstoffID, Menge, Einheit) VALUES (1, 1, 500, 'g/l'), (2, 1, 800, 'g/kg'), (2, 2, 100, 'g/kg'), (3, 3, 500, 'g/kg');
INSERT INTO tbl_Mapping_Resistenzgruppen (WirkstoffID, ResGrpID) VALUES (1, 1), (2, 1), (3, 2);
INSERT INTO tbl_Kennzeichnungen (KennzeichnungID, KodeID, Kennzeichnung) VALUES (1, 'NB663', 'Bienen'), (2, 'NN410', 'Nützlinge');
INSERT INTO tbl_Mapping_Kennzeichnungen (MittelID, KennzeichnungID) VALUES (1, 1), (3, 2);
INSERT INTO tbl_Auflagen (AuflageID, Auflage, Bemerkung) VALUES (1, 'NW605', 'Abstand Gewässer');
INSERT INTO tbl_Mapping_Auflagen (WirkstoffID, AuflageID) VALUES (1, 1);
INSERT INTO tbl_Schutzausruestung (SchutzID, KodeID, Schutzausruestung) VALUES (1, 'SB001', 'Handschuhe');
INSERT INTO tbl_Mapping_Schutzausruestung (MittelID, SchutzID) VALUES (1, 1);
INSERT INTO tbl_Fristen (FristID, KodeID, Frist) VALUES (1, 'SF245', '24 Stunden');
INSERT INTO tbl_Mapping_Fristen (MittelID, FristID) VALUES (2, 1);
