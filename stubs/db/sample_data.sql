-- Sample data for the database stand-in: property 100001, building 100001-001, floors -001 and -002.
SET search_path = dbo, public;
INSERT INTO fmsproject VALUES
 (1, NULL, 1, 'Landesverwaltung', 'Landesverwaltung', NULL),
 (2, 1, 2, 'Bestand Nord', 'Bestand Nord', NULL),
 (3, 2, 3, 'Verwaltungszentrum Nord', 'Verwaltungszentrum Nord, Nordstraße 1', '100001'),
 (4, 3, 4, 'Hauptgebäude', 'Hauptgebäude Nordstraße 1', '100001-001');
INSERT INTO t_liegenschaft VALUES ('100001', 'Verwaltungszentrum Nord', 'WK 12 Nord');
INSERT INTO t_objekt VALUES ('100001', '001', 'Hauptgebäude');
INSERT INTO t_items_area (rkv_id, gewerk_id, end_date, tuersnr, raumbuchnummer, nutzung, attributes) VALUES
 ('100001-001-001-001', 49, NULL, '0.01', 'RB-0001', 'Büro', 'FLAECHE=18.40;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-001-002', 49, NULL, '0.02', 'RB-0002', 'Büro', 'FLAECHE=20.10;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-001-003', 49, NULL, '0.03', 'RB-0003', 'Besprechung', 'FLAECHE=32.00;HOEHE=2.80;BODEN=Parkett'),
 ('100001-001-001-004', 49, NULL, '0.04', 'RB-0004', 'WC Damen', 'FLAECHE=9.20;HOEHE=2.50;BODEN=Fliesen'),
 ('100001-001-001-005', 49, NULL, '0.05', 'RB-0005', 'WC Herren', 'FLAECHE=9.20;HOEHE=2.50;BODEN=Fliesen'),
 ('100001-001-001-006', 49, NULL, '0.06', 'RB-0006', 'Teeküche', 'FLAECHE=7.50;HOEHE=2.50;BODEN=Fliesen'),
 ('100001-001-001-007', 49, '2023-12-31', '0.07', 'RB-0007', 'Lager', 'FLAECHE=6.00'),
 ('100001-001-002-001', 49, NULL, '1.01', 'RB-0101', 'Büro', 'FLAECHE=24.60;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-002-002', 49, NULL, '1.02', 'RB-0102', 'Büro', 'FLAECHE=24.60;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-002-003', 49, NULL, '1.03', 'RB-0103', 'Büro', 'FLAECHE=12.30;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-002-004', 49, NULL, '1.04', 'RB-0104', 'Sekretariat', 'FLAECHE=16.80;HOEHE=2.80;BODEN=Teppich'),
 ('100001-001-002-005', 49, NULL, '1.05', 'RB-0105', 'Archiv', 'FLAECHE=14.00;HOEHE=2.80;BODEN=Linoleum'),
 ('100001-001-002-006', 49, NULL, '1.06', 'RB-0106', 'Büro', 'FLAECHE=30.20;HOEHE=2.80;BODEN=Parkett');
INSERT INTO rkv.t_items_element_uid SELECT rkv_id, 'A', 49, 'A49-' || right(rkv_id, 7) FROM t_items_area;
INSERT INTO t_fm_tuer SELECT 'T' || substr(rkv_id, 8) || '-1', rkv_id, 'Tür ' || tuersnr FROM t_items_area WHERE end_date IS NULL;
INSERT INTO t_fm_tuer VALUES ('T001-003-2', '100001-001-001-003', 'Tür 0.03 Flur Ost');
INSERT INTO t_fm_raum_bt SELECT rkv_id, CASE WHEN rkv_id < '100001-001-002' THEN 'Bauteil A' ELSE 'Bauteil B' END FROM t_items_area;

INSERT INTO ixuser VALUES (1, 'tester', '10001');
INSERT INTO t_fm_version (id, ber_id, rkv_id, rkv_len, bestand, version, name, cruid, crdat) VALUES
 (1, 1, '100001', 6, 1, 1, 'Grobbelegung 2024', 1, '2024-01-15'),
 (2, 1, '100001', 6, 0, 2, 'Grobbelegung Planung 2026', 1, '2025-06-01'),
 (3, 2, '100001-001', 10, 1, 1, 'Belegung 2024', 1, '2024-01-15'),
 (4, 2, '100001-001', 10, 0, 2, 'Umzugsplanung 2026', 1, '2025-06-01'),
 (5, 3, '100001', 6, 1, 1, 'Flächen 2024', 1, '2024-01-15'),
 (6, 3, '100001', 6, 0, 2, 'Flächen Planung', 1, '2025-06-01'),
 (7, 4, '100001', 6, 1, 1, 'Kosten 2024', 1, '2024-01-15'),
 (8, 4, '100001', 6, 0, 2, 'Kosten Planung', 1, '2025-06-01'),
 (9, 17, '999', 3, 0, 1, 'Version 1', 1, '2024-01-15');
SELECT setval(pg_get_serial_sequence('t_fm_version', 'id'), 9);

INSERT INTO t_fm_abteilung VALUES
 (1, 1, 'Z1', 'Z 1', 'Abteilung Zentrale Dienste<BR>Organisation und Personal', 'Direktion Verwaltung', '100001-001'),
 (2, 1, 'Z2', 'Z 2', 'Abteilung Finanzen', 'Direktion Verwaltung', '100001-001'),
 (3, 2, 'IT1', 'IT 1', 'Referat IT-Betrieb', 'Direktion Technik<BR>und Digitalisierung', '100001-001'),
 (4, 2, 'IT2', 'IT 2', 'Referat Anwendungen', 'Direktion Technik<BR>und Digitalisierung', '100001-001'),
 (5, 3, 'L', 'L', 'Abteilung Leitung', 'Präsidialbereich', '100001-001');
-- coarse occupancy (ber 1, by department), area management (ber 3, by usage), schema 1 (ber 17)
INSERT INTO t_fm_belegflaeche (ber_id, beleg_id, rkv_id, gewerk_id, vers_id) VALUES
 (1, 1, '100001-001-001-001', 49, 1), (1, 2, '100001-001-001-002', 49, 1), (1, 1, '100001-001-001-003', 49, 1),
 (1, 2, '100001-001-001-003', 49, 1), (1, -1, '100001-001-001-004', 49, 1), (1, 3, '100001-001-002-001', 49, 1),
 (1, 4, '100001-001-002-002', 49, 1), (1, 4, '100001-001-002-003', 49, 1), (1, 5, '100001-001-002-004', 49, 1),
 (1, 1, '100001-001-002-005', 49, 1), (1, 5, '100001-001-002-006', 49, 1),
 (1, 1, '100001-001-001-001', 49, 2), (1, 1, '100001-001-001-002', 49, 2), (1, 3, '100001-001-002-001', 49, 2),
 (1, 3, '100001-001-002-002', 49, 2), (1, 4, '100001-001-002-003', 49, 2), (1, 5, '100001-001-002-004', 49, 2),
 (3, 1, '100001-001-001-001', 49, 5), (3, 1, '100001-001-001-002', 49, 5), (3, 3, '100001-001-001-003', 49, 5),
 (3, 2, '100001-001-001-004', 49, 5), (3, 2, '100001-001-001-005', 49, 5), (3, 4, '100001-001-001-006', 49, 5),
 (3, 1, '100001-001-002-001', 49, 5), (3, 1, '100001-001-002-002', 49, 5), (3, 1, '100001-001-002-003', 49, 5),
 (3, 1, '100001-001-002-004', 49, 5), (3, 4, '100001-001-002-005', 49, 5), (3, 1, '100001-001-002-006', 49, 5),
 (17, 1, '100001-001-001-001', 49, 9), (17, 1, '100001-001-001-002', 49, 9), (17, 1, '100001-001-001-003', 49, 9);
INSERT INTO t_flnorm VALUES (1, 'DIN 277-2:2016'), (2, 'DIN 277:2005');
INSERT INTO t_flnutz VALUES (1, 1, 'NUF 2 Büroarbeit'), (2, 1, 'NUF 7 Sanitärräume'), (3, 1, 'NUF 2 Besprechung'),
 (4, 1, 'NUF 4 Lagern'), (1, 2, 'HNF 2 Büroräume'), (2, 2, 'NNF Sanitärräume'), (3, 2, 'HNF 2 Besprechungsräume'),
 (4, 2, 'HNF 4 Lagerräume');

INSERT INTO t_fms_person (pnr, dvernr, perstype, vnam, fnam, geschl, orgbez, orgbezz, akgrk, akgrl, atitk, atitl,
  btitk, btitl, ftitk, ftitl) VALUES
 ('10001', 1, 10, 'Anna', 'Berger', 'W', 'Zentrale Dienste', 'Z 1', 'ORRin', 'Oberregierungsrätin', 'Dr.', 'Doktorin', NULL, NULL, 'AL', 'Abteilungsleiterin'),
 ('10002', 1, 10, 'Bernd', 'Huber', 'M', 'Zentrale Dienste', 'Z 1', 'RAmtm', 'Regierungsamtmann', NULL, NULL, NULL, NULL, NULL, NULL),
 ('10003', 1, 10, 'Carla', 'Schmidt', 'W', 'Finanzen', 'Z 2', 'RDin', 'Regierungsdirektorin', 'Prof. Dr.', 'Professorin', NULL, NULL, 'AL', 'Abteilungsleiterin'),
 ('10004', 1, 10, 'Dieter', 'Wagner', 'M', 'IT-Betrieb', 'IT 1', NULL, NULL, NULL, NULL, 'Dipl.-Ing.', 'Diplom-Ingenieur', 'RL', 'Referatsleiter'),
 ('10005', 1, 10, 'Eva', 'Müller', 'W', 'IT-Betrieb', 'IT 1', NULL, NULL, NULL, NULL, 'M.Sc.', 'Master of Science', NULL, NULL),
 ('10006', 1, 10, 'Frank', 'Neumann', 'M', 'Anwendungen', 'IT 2', NULL, NULL, 'Dr.', 'Doktor', NULL, NULL, 'RL', 'Referatsleiter'),
 ('10007', 1, 10, 'Gabi', 'Fischer', 'W', 'Leitung', 'L', NULL, NULL, NULL, NULL, NULL, NULL, NULL, 'Sekretariat'),
 ('10008', 1, 10, 'Hans', 'Keller', 'M', 'Leitung', 'L', NULL, NULL, 'Dr.', 'Doktor', NULL, NULL, 'P', 'Präsident'),
 ('10009', 1, 10, 'Klara', 'Vogel', 'W', 'Finanzen', 'Z 2', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL),
 ('10010', 1, 10, 'Lukas', 'Zimmer', 'M', 'Anwendungen', 'IT 2', NULL, NULL, NULL, NULL, 'B.Sc.', 'Bachelor of Science', NULL, NULL),
 ('90001', 1, 20, 'Ingrid', 'Lang', 'W', 'Fa. Netzwerk Consult', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 'Beraterin'),
 ('90002', 1, 30, 'Jonas', 'Roth', 'M', 'Praktikum', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 'Praktikant');
INSERT INTO t_fms_person_extended VALUES ('10008', 1, '\x89504e470d0a1a0a0000000d4948445200000001000000010802000000907753de0000000c49444154789c63602838000001a4013142537d350000000049454e44ae426082');
INSERT INTO t_fms_person_virtuelle VALUES ('10007', '10008'), ('10006', '10010');
INSERT INTO t_fms_person_titel_to_liegid VALUES ('100001', 'FTITL', 'Präsident', 'Präsident des Landesamts');

-- persons in rooms: version 3 current (Bestand), version 4 plan
INSERT INTO t_fm_belegpers_raum SELECT v, 'R' || tuersnr, rkv_id FROM t_items_area, (VALUES (3), (4)) x(v) WHERE end_date IS NULL;
INSERT INTO t_fm_belegpers (version_id, raumnr, pnr, dvernr, ident, vnam, fnam, apfrei, abt_id, uabteilung, bemerkung, kosten_id, chdat) VALUES
 (3, 'R0.01', '10001', 1, 'Anna Berger', 'Anna', 'Berger', 0, 1, 'Personal', 'Sprechzeiten Mo-Fr 9-12 Uhr', '4711', '2024-02-01'),
 (3, 'R0.01', '10002', 1, 'Bernd Huber', 'Bernd', 'Huber', 0, 1, 'Organisation', 'Sprechzeiten Mo-Fr 9-12 Uhr', '4711', '2024-02-01'),
 (3, 'R0.02', '10003', 1, 'Carla Schmidt', 'Carla', 'Schmidt', 0, 2, 'Haushalt', NULL, '4712', '2024-02-01'),
 (3, 'R0.02', '10009', 1, 'Klara Vogel', 'Klara', 'Vogel', 0, 2, 'Kasse', 'Kasse: Di und Do', '4712', '2025-09-15'),
 (3, 'R1.01', '10004', 1, 'Dieter Wagner', 'Dieter', 'Wagner', 0, 3, 'Netzwerk', 'Bitte klopfen', '5100', '2024-02-01'),
 (3, 'R1.01', '10005', 1, 'Eva Müller', 'Eva', 'Müller', 0, 3, 'Server', 'Rufbereitschaft;Tel. 1234', '5100', '2025-10-01'),
 (3, 'R1.01', '90001', 1, 'Ingrid Lang', 'Ingrid', 'Lang', 0, 3, 'Netzwerk', 'extern', '5100', '2025-10-01'),
 (3, 'R1.02', '10006', 1, 'Frank Neumann', 'Frank', 'Neumann', 0, 4, 'Fachverfahren', NULL, '5200', '2024-02-01'),
 (3, 'R1.02', '10010', 1, 'Lukas Zimmer', 'Lukas', 'Zimmer', 0, 4, 'Fachverfahren', NULL, '5200', '2024-02-01'),
 (3, 'R1.02', NULL, NULL, NULL, NULL, NULL, 1, 4, NULL, NULL, NULL, '2024-02-01'),
 (3, 'R1.03', '90002', 1, 'Jonas Roth', 'Jonas', 'Roth', 0, 4, 'Fachverfahren', 'Praktikum bis 31.03.', '5200', '2025-11-03'),
 (3, 'R1.04', '10007', 1, 'Gabi Fischer', 'Gabi', 'Fischer', 0, 5, NULL, NULL, '1000', '2024-02-01'),
 (3, 'R1.06', '10008', 1, 'Hans Keller', 'Hans', 'Keller', 0, 5, NULL, 'Termine über das Sekretariat', '1000', '2024-02-01'),
 (4, 'R0.01', '10001', 1, 'Anna Berger', 'Anna', 'Berger', 0, 1, 'Personal', NULL, '4711', '2025-06-01'),
 (4, 'R0.02', '10003', 1, 'Carla Schmidt', 'Carla', 'Schmidt', 0, 2, 'Haushalt', NULL, '4712', '2025-06-01'),
 (4, 'R0.02', '10009', 1, 'Klara Vogel', 'Klara', 'Vogel', 0, 2, 'Kasse', NULL, '4712', '2025-06-01'),
 (4, 'R0.02', '10002', 1, 'Bernd Huber', 'Bernd', 'Huber', 0, 1, 'Organisation', NULL, '4711', '2025-06-01'),
 (4, 'R1.01', '10004', 1, 'Dieter Wagner', 'Dieter', 'Wagner', 0, 3, 'Netzwerk', NULL, '5100', '2025-06-01'),
 (4, 'R1.01', '10005', 1, 'Eva Müller', 'Eva', 'Müller', 0, 3, 'Server', NULL, '5100', '2025-06-01'),
 (4, 'R1.02', '10006', 1, 'Frank Neumann', 'Frank', 'Neumann', 0, 4, 'Fachverfahren', NULL, '5200', '2025-06-01'),
 (4, 'R1.02', '10010', 1, 'Lukas Zimmer', 'Lukas', 'Zimmer', 0, 4, 'Fachverfahren', NULL, '5200', '2025-06-01'),
 (4, 'R1.02', '90001', 1, 'Ingrid Lang', 'Ingrid', 'Lang', 0, 4, 'Fachverfahren', 'extern', '5200', '2025-06-01'),
 (4, 'R1.04', '10007', 1, 'Gabi Fischer', 'Gabi', 'Fischer', 0, 5, NULL, NULL, '1000', '2025-06-01'),
 (4, 'R1.06', '10008', 1, 'Hans Keller', 'Hans', 'Keller', 0, 5, NULL, NULL, '1000', '2025-06-01');

INSERT INTO t_kosten VALUES ('4711', 'Zentrale Verwaltung'), ('4712', 'Finanzwesen'), ('5100', 'IT-Betrieb'),
 ('5200', 'IT-Anwendungen'), ('1000', 'Leitung');
INSERT INTO t_fm_belegkosten VALUES (7, '100001-001-001-001', '4711'), (7, '100001-001-001-002', '4712'),
 (7, '100001-001-001-003', '4711'), (7, '100001-001-001-003', '4712'), (7, '100001-001-002-001', '5100'),
 (7, '100001-001-002-002', '5200'), (7, '100001-001-002-003', '5200'), (7, '100001-001-002-004', '1000'),
 (7, '100001-001-002-006', '1000'), (8, '100001-001-001-002', '4711');

INSERT INTO t_fm_lookup (id, bereich, subbereich, name, value_str) VALUES
 (1, 'TS', 'ROOM_COLOR', 'Blau', '0,112,192'), (2, 'TS', 'ROOM_COLOR', 'Grün', '0,176,80'),
 (3, 'TS', 'ROOM_COLOR', 'Rot', '192,0,0'), (4, 'TS', 'ROOM_COLOR', 'Gelb transparent', '128,255,255,0'),
 (5, 'TSNR', 'RBEZ4', 'Zutritt nur für Berechtigte', NULL), (6, 'TSNR', 'RBEZ4', 'Bitte klopfen', NULL),
 (7, 'TSNR', 'RBEZ5', 'Fluchtweg freihalten', NULL), (8, 'TSNR', 'RBEZ5', 'Rauchen verboten', NULL);
SELECT setval(pg_get_serial_sequence('t_fm_lookup', 'id'), 8);
INSERT INTO t_fm_raum_bez VALUES
 ('100001-001-001-003', 'Besprechungsraum Nord', 'max. 12 Personen', NULL, 'Zutritt nur für Berechtigte', NULL, 2),
 ('100001-001-002-005', 'Archiv Zentrale Dienste', NULL, 'Bauteil B', NULL, 'Rauchen verboten', 3),
 ('100001-001-002-006', 'Büro des Präsidenten', NULL, NULL, 'Bitte klopfen', NULL, 1);

-- the plug-in's own tables
INSERT INTO t_ts_schema (schemaname) VALUES ('Erdgeschoss Büros'), ('Leitung');
INSERT INTO t_ts_liegzuweisung (tuerschildname, rkvids) VALUES ('Standard', '2;');
