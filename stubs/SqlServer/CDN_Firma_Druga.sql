-- Sample company "Firma Druga".
INSERT INTO CDN.ListyPlac VALUES (1, 'EPP/12/2026/F2', 0, '2026-12-01');
INSERT INTO CDN.TypWyplata VALUES (1, 'Premia uznaniowa'), (2, 'Nagroda');
INSERT INTO CDN.Pracownicy VALUES (1, 'ZIELINSKA', 'Zielińska', 'Ewa', '75070712345');
INSERT INTO CDN.PracEtaty VALUES (1, 1, '1975-07-07');
INSERT INTO CDN.Wyplaty VALUES (1, 1, 1, '2026-12-01');
