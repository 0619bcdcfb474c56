-- GarlaRen sample data: a few sites, two catalogs, two register definitions with site registers,
-- persons (current user: ixuser id 1, PNR 1000001) and the module captions.

-- sites and objects (100004 is abandoned)
INSERT INTO t_liegenschaft (liegid, wirtschaftskoerper, strasse, hausnr, plz, ort, objekttyp, aufgelassen) VALUES
('100001', 'Amtsgebäude Linz',       'Landstraße',   '12', '4020', 'Linz',  'Amtsgebäude',      NULL),
('100002', 'Bauhof Wels',            'Hafenstraße',  '3',  '4600', 'Wels',  'Bauhof',           NULL),
('100003', 'Straßenmeisterei Steyr', 'Ennser Str.',  '40', '4400', 'Steyr', 'Straßenmeisterei', NULL),
('100004', 'Altes Lager Enns',       'Mauthausner Str.', '7', '4470', 'Enns', 'Sonstiges',     '2020-12-31');

INSERT INTO t_objekt (liegid, objid, bez, strasse, hausnr, aufgelassendatum) VALUES
('100001', '001', 'Werkstatt',  'Landstraße',  '12a', NULL),
('100001', '002', 'Heizhaus',   'Landstraße',  '12b', NULL),
('100002', '001', 'Lagerhalle', 'Hafenstraße', '3',   NULL);

-- persons; 9000001 is a virtual (category) person
INSERT INTO t_fms_person (pnr, ident, vnam, fnam, perstype, dort, ausdat, pensdt, dstnrzk) VALUES
('1000001', 'Muster Max',    'Max',  'Muster',  1, NULL, NULL,       NULL, 'UWM'),
('1000002', 'Huber Anna',    'Anna', 'Huber',   1, NULL, NULL,       NULL, 'UWM'),
('1000003', 'Berger Karl',   'Karl', 'Berger',  1, NULL, NULL,       NULL, 'BAU'),
('1000004', 'Leitner Eva',   'Eva',  'Leitner', 1, NULL, '20231231', NULL, 'UWM'),
('9000001', 'Kategorie(Abfallbeauftragter) Objektverantwortlicher', 'Kategorie(Abfallbeauftragter)',
            'Objektverantwortlicher', 11500, NULL, NULL, NULL, NULL);

INSERT INTO ixuser (id, pnr, name, dstnrzk) VALUES
(1, '1000001', 'Max Muster', 'UWM'),
(2, '1000002', 'Anna Huber', 'UWM');

INSERT INTO t_fms_person_virtuelle (autoid, refpnr, zuwpnr, cruid) VALUES
(1, '9000001', '1000002', 1),
(2, '9000001', '1000003', 1);

INSERT INTO t_fms_person_virtuelle_automatische_anlage (autoid, kategorie, unterscheidung, lieg_id, obj_id, aktiv, refpnr, cruid) VALUES
(1, 'Abfallbeauftragter', 'Kategorie', NULL,     NULL,  1, '9000001', 1),
(2, 'Abfallbeauftragter', 'Elemente',  '100001', NULL,  1, '1000003', 1),
(3, 'Abfallbeauftragter', 'Elemente',  '100001', '001', 1, '1000002', 1);

INSERT INTO t_objekt_verantwortliche (autoid, rkvid, kategorie, beschreibung, pnr, cruid) VALUES
(1, '100001', 'Abfallbeauftragter', 'Abfallbeauftragter', '1000003;', 1);

-- definitions: catalogs (berid 2), register definitions (100), site registers (200)
INSERT INTO t_umw_definitionen (autoid, berid, name, beschreibung, catalogidref, sortierung, liegid, oeffentlich,
                                responsibles, administrators, footers, lastcheck, nextcheck, gueltigbis, jahr, status, cruid) VALUES
(1,  2,   'Abfallwirtschaft', 'Maßnahmen zur Abfallwirtschaft', NULL, '1', '100001', 1, '1000001;', '1000001;', 'Stand 2024', NULL, NULL, NULL, NULL, NULL, 1),
(2,  2,   'Energie',          'Maßnahmen zum Energieverbrauch', NULL, '2', '100002', 0, '1000002;', '1000001;', NULL,         NULL, NULL, NULL, NULL, NULL, 1),
(10, 100, 'Rechtsregister Abfall', 'Pflichten aus dem Abfallrecht', NULL, '1', NULL, NULL, NULL, NULL, 'Quelle: RIS', NULL, NULL, '31.12.2025', NULL, NULL, 1),
(11, 100, 'Rechtsregister Wasser', 'Pflichten aus dem Wasserrecht', NULL, '2', NULL, NULL, NULL, NULL, NULL,          NULL, NULL, NULL,         NULL, NULL, 1),
(20, 200, 'Rechtsregister Abfall - 2024', 'Abfall Linz',      10, '1', '100001',     NULL, '1000001;', '1000001;', 'Quelle: RIS', '01.01.2024', '31.12.2024', NULL, 2024, NULL, 1),
(21, 200, 'Rechtsregister Abfall - 2024', 'Abfall Wels',      10, '1', '100002',     NULL, '1000002;', '1000001;', NULL,          '01.01.2024', '31.12.2024', NULL, 2024, NULL, 1),
(22, 200, 'Rechtsregister Wasser - 2024', 'Wasser Werkstatt', 11, '2', '100001-001', NULL, '1000001;', '1000001;', NULL,          '01.01.2024', '31.12.2024', NULL, 2024, NULL, 1);

-- groups: catalog groups (berid 3), top groups (110), sub groups (120)
INSERT INTO t_umw_gruppen (autoid, berid, catalogid, ogrpid, name, sortierung, status, cruid) VALUES
(1,  3,   1,  NULL, 'Abfalltrennung',             '1', NULL, 1),
(2,  3,   1,  NULL, 'Entsorgung',                 '2', NULL, 1),
(3,  3,   2,  NULL, 'Strom',                      '1', NULL, 1),
(10, 110, 10, NULL, 'Abfallrecht allgemein',      '1', NULL, 1),
(11, 110, 10, NULL, 'Gefährliche Abfälle',        '2', NULL, 1),
(12, 110, 11, NULL, 'Wasserrecht',                '1', NULL, 1),
(20, 120, 10, 10,   'AWG 2002',                   '1', NULL, 1),
(21, 120, 10, 11,   'Abfallverzeichnisverordnung','1', NULL, 1),
(22, 120, 11, 12,   'WRG 1959',                   '1', NULL, 1);

-- catalog items (berid 4)
INSERT INTO t_umw_items (autoid, berid, catalogid, catalogoid, nr, sortierung, kriterium, massnahmen, massnahmenjahr,
                         massnahmenfrei, messkriterium, verantwortungsbemerkung, verantwortung, terminbemerkung,
                         termin, erinnerung, vorkommnisse, durchgefuehrt, cruid) VALUES
(1, 4, 1, 1, '1', '1', 'Trennquote', 'Sammelbehälter je Stockwerk', '2024', '1000002;', 'Anzahl Behälter', 'Hausverwaltung', '1000001;', 'vor Jahresende', '20241130', '20241015', NULL, '', 1),
(2, 4, 1, 1, '2', '2', 'Schulung',   'Schulung der Mitarbeiter',    '2024', NULL,       'Teilnehmer',      NULL,             '1000002;', NULL,             '20240630', '20240601', NULL, '20240610', 1),
(3, 4, 1, 2, '1', '3', 'Entsorger',  'Entsorgungsvertrag prüfen',   '2025', NULL,       NULL,              NULL,             '1000001;', NULL,             '20250331', '20250301', NULL, '', 1),
(4, 4, 2, 3, '1', '1', 'Verbrauch',  'Zählerstände erfassen',       '2024', NULL,       'kWh',             NULL,             '1000002;', NULL,             '20241231', '20241201', NULL, '', 1);

-- definition items (berid 130); catalogid and catalogidref are the definition
INSERT INTO t_umw_items (autoid, berid, catalogid, catalogidref, catalogoid, cataloguid, itemdefid, nr, sortierung,
                         paragraph, relevanteverpflichtung, verpflichtungwie, verantwortungsbemerkung, verantwortung,
                         bearbeiter, termin, erinnerung, freigegeben, fromanlagen, liegid, objekttyp, itemcolor, schlagwort, cruid) VALUES
(100, 130, 10, 10, 10, 20, 100, '1', '1', '§ 15 AWG 2002', 'Abfälle getrennt sammeln', 'Trennsystem', 'Dienststelle', '1000001;', '1000002;',
      '20241130', '20240930', 1, 0, '100001,100002', 'Amtsgebäude,Bauhof', NULL, 'Wichtig', 1),
(101, 130, 10, 10, 10, 20, 101, '2', '2', '§ 17 AWG 2002', 'Aufzeichnungen führen', 'Abfallbuch', NULL, '1000001;', '1000001;1000002;',
      '20241231', '20241130', 1, 1, '100001', NULL, -256, NULL, 1),
(102, 130, 10, 10, 11, 21, 102, '3', '3', '§ 4 AVV', 'Gefährliche Abfälle kennzeichnen', NULL, NULL, '9000001;', '9000001;',
      '20240630', '20240531', 1, 1, NULL, NULL, NULL, NULL, 1),
(103, 130, 11, 11, 12, 22, 103, '1', '1', '§ 32 WRG 1959', 'Einleitung bewilligen lassen', 'Bescheid', NULL, '1000001;', '1000001;',
      '20241031', '20240930', 1, 0, '100001-001', 'Amtsgebäude', NULL, NULL, 1),
(104, 130, 11, 11, 12, 22, 104, '2', '2', '§ 134 WRG 1959', 'Überprüfung der Anlage', NULL, NULL, '1000002;', '1000002;',
      NULL, NULL, 0, 1, NULL, NULL, NULL, NULL, 1);

-- register items of the sites (berid 230)
INSERT INTO t_umw_items (autoid, berid, catalogid, catalogidref, catalogoid, cataloguid, itemidref, nr, sortierung,
                         paragraph, relevanteverpflichtung, verpflichtungwie, verantwortungsbemerkung, verantwortung,
                         bearbeiter, termin, erinnerung, durchgefuehrt, ueberpruefungabgeschlossen, quittiert, freigegeben,
                         bemerkung, fromanlagen, cruid) VALUES
(200, 230, 20, 10, 10, 20, 100, '1', '1', '§ 15 AWG 2002', 'Abfälle getrennt sammeln', 'Trennsystem', 'Dienststelle', '1000001;', '1000001;1000002;',
      '20241130', '20240930', NULL, '', 0, 1, NULL, 0, 1),
(201, 230, 20, 10, 10, 20, 101, '2', '2', '§ 17 AWG 2002', 'Aufzeichnungen führen', 'Abfallbuch', NULL, '1000001;', '1000002;1000004;',
      '20241231', '20241130', NULL, '', 0, 1, NULL, 1, 1),
(202, 230, 20, 10, 11, 21, 102, '3', '3', '§ 4 AVV', 'Gefährliche Abfälle kennzeichnen', NULL, NULL, '', '',
      '20240630', '20240531', NULL, '', 0, 1, NULL, 1, 1),
(203, 230, 21, 10, 10, 20, 100, '1', '1', '§ 15 AWG 2002', 'Abfälle getrennt sammeln', 'Trennsystem', 'Dienststelle', '1000002;', '1000003;',
      '20241130', '20240930', '20240315', 'Ja', 1, 1, 'erledigt', 0, 1),
(204, 230, 22, 11, 12, 22, 103, '1', '1', '§ 32 WRG 1959', 'Einleitung bewilligen lassen', 'Bescheid', NULL, '1000001;', '1000001;',
      '20241031', '20240930', NULL, '', 0, 1, NULL, 0, 1);

INSERT INTO t_umw_items_quittiert (autoid, itemautoid, pnr, cruid, crdat) VALUES
(1, 200, '1000002', 2, '2024-03-01 10:00'),
(2, 203, '1000003', 1, '2024-03-15 09:30');

INSERT INTO t_doc_schlagwort (autoid, schlagwort, unterscheidung) VALUES
(1, 'Prüfen', 'Rechtsregister'),
(2, 'Wichtig', 'Rechtsregister');

INSERT INTO t_pvadw_reg_regelwerke (alt_id, rechtsgebiet, kurztitel, nummer) VALUES
(1, 'Abfallrecht allgemein', 'AWG 2002', 'BGBl. I Nr. 102/2002'),
(2, 'Wasserrecht',           'WRG 1959', 'BGBl. Nr. 215/1959');

INSERT INTO t_pvadw_reg_pflichten (alt_id, alt_idgesetz, kurztitel, nummer, pflichtentext, erklaerung, liegname) VALUES
(1, 1, 'Getrennte Sammlung',  '§ 15', 'Abfälle sind getrennt zu sammeln.',      'Gilt für alle Standorte.', 'Pensionsversicherungsanstalt SKA Weyer'),
(2, 2, 'Einleitungsbewilligung', '§ 32', 'Einleitungen bedürfen einer Bewilligung.', NULL,                   'Pensionsversicherungsanstalt SKA Bad Ischl');

INSERT INTO t_pm_evroot (autoid, bereich, subbereich, name, beschreibung, zuid, zuidtext, erinnerung, erledigung, statusnum, params, cruid) VALUES
(1, 'UmweltmanagementRechtsregister', 'UwmErinnerung', 'Umweltmanagement Erinnerung', 'Abfälle getrennt sammeln', 200,
    '100001-C20-COG10-CUG20-ID100', '2024-09-30', '2024-11-30', 10,
    '<Termin><ZUIDText>100001-C20-COG10-CUG20-ID100</ZUIDText></Termin>', 1);

INSERT INTO t_modul_texte (modul, schluessel, text) VALUES
('Umweltmanagement', 'PlugInUeberschrift',  'Umweltmanagement'),
('Umweltmanagement', 'HeaderUeberschrift',  'Umweltmanagement'),
('Umweltmanagement', 'KatalogUeberschrift', 'Kataloge'),
('Umweltmanagement', 'KatalogSpalte2',      'Beschreibung'),
('Umweltmanagement', 'Rechtsregister',      'Rechtsregister');

INSERT INTO t_doc_kategorien (autoid, kategorie, name, sortierung) VALUES
(1, 801, 'Katalog', 1),
(2, 802, 'Rechtsregister', 1);

-- identity sequences continue after the sample ids
DO $$
DECLARE r record;
BEGIN
    FOR r IN SELECT c.table_name, c.column_name FROM information_schema.columns c
             WHERE c.table_schema = 'public' AND c.is_identity = 'YES' LOOP
        EXECUTE format('SELECT setval(pg_get_serial_sequence(%L, %L), greatest(coalesce(max(%I), 0), 1000)) FROM %I',
                       r.table_name, r.column_name, r.column_name, r.table_name);
    END LOOP;
END $$;
