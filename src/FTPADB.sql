-- Schema of FTPADB.mdb, the data file the electronic-invoice forms (FatturePA12, FatturePR12,
-- FatturePAFast, VisualFattura) open from the program folder, for the Jet stand-in (an SQLite file). The
-- build runs this script through sqlite3 when the output folder has no FTPADB.mdb; an existing file is
-- never touched.

BEGIN;

-- Scratch table: the summary lines of the invoice being built, grouped by rate.
CREATE TABLE DatiRiepilogoLinee (
  ID_Riga LONG, ID_Fattura LONG, NumLinea LONG, IVA DOUBLE, Natura TEXT(255) COLLATE NOCASE,
  SpeseAccessorie DOUBLE, Arrotondamento DOUBLE, Imponibile DOUBLE, Imposta DOUBLE,
  EsigibilitaIVA TEXT(255) COLLATE NOCASE, RifNormativa TEXT(255) COLLATE NOCASE
);

-- Countries: code and name.
CREATE TABLE ISO31661ALPHA2 (
  codice TEXT(255) COLLATE NOCASE, stato TEXT(255) COLLATE NOCASE
);

-- Currencies: code and name.
CREATE TABLE ISO4217ALPHA3 (
  Codice TEXT(255) COLLATE NOCASE, Valuta TEXT(255) COLLATE NOCASE
);

-- Payment reasons of a withholding.
CREATE TABLE Modello770S (
  CODICE TEXT(255) COLLATE NOCASE, DESCRIZIONE TEXT(255) COLLATE NOCASE
);

-- Rows a job needs: Italy and the euro (the forms look the country up by the seller's Stato and
-- default to IT and EUR), and the usual payment reason of a withholding on self-employed work.
INSERT INTO ISO31661ALPHA2 (codice, stato) VALUES ('IT', 'ITALIA');
INSERT INTO ISO4217ALPHA3 (Codice, Valuta) VALUES ('EUR', 'Euro');
INSERT INTO Modello770S (CODICE, DESCRIZIONE) VALUES ('A', 'Prestazioni di lavoro autonomo rientranti nell''esercizio di arte o professione abituale');

COMMIT;
