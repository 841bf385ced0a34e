-- Sample company "Firma Demo": payroll lists (one closed), pay types, employees, their payments.
INSERT INTO CDN.ListyPlac VALUES (1, 'EPP/11/2026', 1, '2026-11-01'), (2, 'EPP/12/2026', 0, '2026-12-01'), (3, 'UCP/12/2026', NULL, '2026-12-01');
INSERT INTO CDN.TypWyplata VALUES (1, 'Premia uznaniowa'), (2, 'Delegacja'), (3, 'Dyżur'), (4, 'Premia_za_dyspozycyjność'), (5, 'Nagroda');
INSERT INTO CDN.Pracownicy VALUES (1, 'KOWALSKI', 'Kowalski', 'Jan', '80051712345'), (2, 'NOWAK', 'Nowak', 'Anna', '85120354321'), (3, 'WISNIEWSKI', 'Wiśniewski', 'Piotr', '90010111111');
INSERT INTO CDN.PracEtaty VALUES (1, 1, '1980-05-17'), (2, 2, '1985-12-03'), (3, 3, '1990-01-01');
INSERT INTO CDN.Wyplaty VALUES (1, 2, 1, '2026-12-01'), (2, 2, 2, '2026-12-01'), (3, 1, 1, '2026-11-01'), (4, 3, 3, '2026-12-01');
