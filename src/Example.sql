-- Example configuration for the README's start: viewmode ODWEK, applikation 1 and one row a Belegart.
INSERT INTO applikation_odwek (viewmode) VALUES ('ODWEK');
INSERT INTO applikation (Applikationsnr, coldgui, coldsystem) VALUES (1, 'COLDGUI', 'COLDPROD');
INSERT INTO odwek_belegart VALUES ('HOST', 'http://localhost:8080/odwek/retrieve', 'ARCHIV1', 'ODWEK', 'Kundenoutput', '', '', '');
INSERT INTO odwek_belegart VALUES ('UVM', 'http://localhost:8080/odwek/retrieve', 'ARCHIV1', 'ODWEK', '', 'Bewegungsdaten', '', '');
INSERT INTO odwek_belegart VALUES ('ZV', 'http://localhost:8080/odwek/retrieve', 'ARCHIV2', 'ODWEK', '', '', 'Zinsverkehr', '');
INSERT INTO odwek_belegart VALUES ('EDOKA', 'http://localhost:8080/odwek/retrieve', 'EDOKA', 'ODWEK', '', '', '', 'EDOKA Archiv');
GO
