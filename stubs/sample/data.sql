-- Sample data: property 100001 with object 1000010001, its floors 100 (EG) and 101 (1. OG),
-- rooms, windows and window data; a second property 200002 without plans. Reloadable.
TRUNCATE fmsproject, t_liegenschaft, qrr_raum, qrr_fenster, t_items_area, t_doc_category, t_doc_word, t_doc_ext, t_ekz_fensterzusatz RESTART IDENTITY;

INSERT INTO t_liegenschaft VALUES
 ('100001', 'Verwaltung Nord', 'Hauptstraße 1', 'Musterstadt', '12345', 'Land Musterland'),
 ('200002', 'Depot Süd', 'Lagerweg 5', 'Musterstadt', '12347', 'Land Musterland');
INSERT INTO fmsproject VALUES
 ('100001', 'Verwaltung Nord'), ('1000010001', 'Verwaltungsgebäude'),
 ('10000100010100', 'Erdgeschoss'), ('10000100010101', '1. Obergeschoss'),
 ('200002', 'Depot Süd'), ('2000020001', 'Lagerhalle');
INSERT INTO t_items_area VALUES
 ('10000100010100', 61, 'GESCHOSSFLAECHE:200.00m2\nMITTLERE_GESCHOSSHOEHE:3.00 m\n', NULL),
 ('10000100010101', 61, 'GESCHOSSFLAECHE:216.00m2\nMITTLERE_GESCHOSSHOEHE:2.80 m\n', NULL),
 ('10000100010101', 61, 'GESCHOSSFLAECHE:150.00m2\nMITTLERE_GESCHOSSHOEHE:2.50 m\n', '2001-01-01');
INSERT INTO qrr_raum VALUES
 ('10000100010100R001', 'E.01', 'RB-001', 'Büro'), ('10000100010100R002', 'E.02', 'RB-002', 'Flur'),
 ('10000100010101R001', '1.01', 'RB-101', 'Büro'), ('10000100010101R002', '1.02', 'RB-102', 'Besprechung'),
 ('10000100010101R003', '1.03', 'RB-103', 'Lager');
INSERT INTO qrr_fenster VALUES
 ('10000100010100F001'), ('10000100010100F002'), ('10000100010100F003'), ('10000100010100F004'), ('10000100010100F005'), ('10000100010100F006'),
 ('10000100010101F001'), ('10000100010101F002'), ('10000100010101F003'), ('10000100010101F004'), ('10000100010101F005');
INSERT INTO t_ekz_fensterzusatz VALUES
 ('10000100010100F001', 1985, 'Isolierglas Holz'), ('10000100010100F002', 1985, 'Isolierglas Holz'),
 ('10000100010100F003', 1995, 'Isolierglas Kunststoff'), ('10000100010101F001', NULL, 'Einfachglas');
INSERT INTO t_doc_ext (categoryid, wid, rkv_id, docname) VALUES (1200, 1, '100001', 'Energieausweis 2010.pdf');
