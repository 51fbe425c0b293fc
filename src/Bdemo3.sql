-- Demo reference database "РСС-2008" for the Jet stand-in (stubs/OleDb): the stand-in makes
-- Bdemo3.est from this script when the file is missing.
CREATE TABLE regions (kod TINYINT PRIMARY KEY, naim VARCHAR(100));
INSERT INTO regions VALUES (50, 'Московская область');
INSERT INTO regions VALUES (65, 'Сахалинская область');
INSERT INTO regions VALUES (77, 'г. Москва');
INSERT INTO regions VALUES (78, 'г. Санкт-Петербург');
