-- Datenbank db/meltenor.mdb für die Jet-Attrappe (stubs/OleDb.vb): eine SQLite-Datei.
-- Der Build legt sie mit "sqlite3 -bail db/meltenor.mdb < db/meltenor.sql" an, wenn sie fehlt.
-- Tabellen und Sichten (Access-Abfragen) nach clsDBAdapterAccess2002/clsDbAdapter; die Datei hat
-- zu Beginn kein Kennwort (die Installation verdichtet sie mit einem neuen: verschluesseln).
-- Text, den Jet ohne Rücksicht auf Groß-/Kleinschreibung vergleicht, ist COLLATE NOCASE.
-- IDs kommen aus Ident ('RID' für alle Objekte, 'BID', 'OSID'); RID 0 ist die Beispielfirma.

PRAGMA foreign_keys = OFF;   -- the code deletes in an order that does not always respect FKs

-- -------------------------------------------------------------------------------------
-- Ident: ID counter.  getID(id): UPDATE ident SET ident=ident+1 WHERE Tabelle=? ;
--        SELECT Ident FROM Ident WHERE Tabelle=?   (Access2002.vb:221,227)
-- callers: getID("RID") clsDbAdapter.vb:710 (import), getID("rid") Access2002.vb:2267,2366,
--          getID("bid") :1081,1141, getID("OSID") :442
-- -------------------------------------------------------------------------------------
CREATE TABLE Ident (
    Tabelle  TEXT NOT NULL COLLATE NOCASE PRIMARY KEY,   -- 'RID' | 'BID' | 'OSID'
    Ident    INT  NOT NULL DEFAULT 0                     -- last value handed out
);

-- -------------------------------------------------------------------------------------
-- Benutzer: users. Access2002 login/loginAendern/createAdmin/addBenutzer/speicherBenutzer/
-- getBenutzer/getBenutzerListe/setBenutzerSprache/deleteBenutzer; clsDbAdapter
-- transferRowToBenutzer (:206-239) / transferBenutzerToRow (:244-271);
-- listebenutzer.aspx.vb, alteimbaimport.aspx.vb (BID, BenutzerID, Vorname, Zuname,
-- Institution, LetzterLogin)
-- -------------------------------------------------------------------------------------
CREATE TABLE Benutzer (
    BID                 INT     NOT NULL PRIMARY KEY,          -- from Ident('BID')
    BenutzerID          TEXT    NOT NULL COLLATE NOCASE UNIQUE,-- login name; WHERE BenutzerID=?
    AdminID             TEXT,                                  -- BenutzerID of the licence admin
    Kennwort            TEXT    NOT NULL,                      -- Hash des Kennworts (clsVerschluesselteString)
    SystemUserID        TEXT,                                  -- read only, never written by Access adapter
    Sprache             TEXT,                                  -- 'de' default (nz(...,"de"))
    Zuname              TEXT,
    Vorname             TEXT,
    Institution         TEXT,
    LizenzMELTENOR      TEXT,
    LizenzSoftware      TEXT,                                  -- licence hash, checked at login
    Admin               BOOLEAN NOT NULL DEFAULT 0,            -- Jet Yes/No
    Status              INT     NOT NULL DEFAULT 0,            -- 255 = gesperrt (locked); read with CType, no nz
    AnzahlLoginFehl     INT     NOT NULL DEFAULT 0,            -- read with CInt, no nz; >=5 blocks for the day
    LetzterLoginVersuch DATETIME,
    LetzterLogin        DATETIME,
    GueltigBis          DATETIME,                              -- NULL = unlimited
    AngelegtAm          DATETIME,
    GeaendertAm         DATETIME
);

-- -------------------------------------------------------------------------------------
-- Rechte: per-object, per-user right. RID = any object ID (Firma/Klient/Anforderung/
-- Faehigkeit/Vergleich, shared ID space), Recht = ObjektRecht: 1 lesen, 2 schreiben,
-- 3 loeschen, 4 besitzer (0 = kein, normally no row).  RID 0 = example firm.
-- Access2002 addRecht_T/deleteRecht_T/saveRecht_T/getRecht_T/anzahlRecht_T/
-- setRechteBeispielprofile(_T)/getRechtverwaltung_T/deleteBenutzer/getOrdner/saveOrdner/delete
-- -------------------------------------------------------------------------------------
CREATE TABLE Rechte (
    RID    INT NOT NULL,
    BID    INT NOT NULL,          -- -> Benutzer.BID
    Recht  INT NOT NULL,
    PRIMARY KEY (RID, BID)
);
CREATE INDEX Rechte_BID ON Rechte(BID);

-- -------------------------------------------------------------------------------------
-- Param: key/value store. Parameter(Name, Default) property, Access2002.vb:2869-2942
-- known keys: DoppelteAnmeldung, AlteDatenImportiert ("True"/"False"), AltImportHash
-- -------------------------------------------------------------------------------------
CREATE TABLE Param (
    PName  TEXT NOT NULL COLLATE NOCASE PRIMARY KEY,
    PWert  TEXT
);

-- -------------------------------------------------------------------------------------
-- Branchen: industry list. getDTBranchen (Access2002.vb:195) "SELECT Branche FROM Branchen
-- ORDER BY Branche"; clsAltImport.brancheExists; translateBrancheDT (clsOrdnerverwaltung_BV)
-- -------------------------------------------------------------------------------------
CREATE TABLE Branchen (
    Branche TEXT NOT NULL COLLATE NOCASE PRIMARY KEY
);

-- -------------------------------------------------------------------------------------
-- Merkmale: catalogue of characteristics (tree via VaterMID).  "select * from Merkmale"
-- (Access2002.vb:2152), sorted by VaterMID, read in clsDbAdapter.getLMerkmaleTemplate
-- (:1155-1259).
-- -------------------------------------------------------------------------------------
CREATE TABLE Merkmale (
    MID              INT  NOT NULL PRIMARY KEY,   -- read with CInt, no nz
    VaterMID         INT  NOT NULL DEFAULT 0,     -- 0 = top level (FindRows(0)); else parent MID
    Typ              TEXT NOT NULL,               -- 'zahl' | 'jn' | 'text' (compared LCase)
    Min              INT,                         -- required (CInt, no nz) when Typ='zahl'
    Max              INT,                         -- required (CInt, no nz) when Typ='zahl'
    Beschriftung     TEXT,                        -- labels: 'zahl' ':'-separated, 'jn'/'text' ';'-separated
    Bogen            TEXT NOT NULL DEFAULT 'AP',  -- 'AP' (Hauptbogen) | 'DA1'..'DA4' (Detailanalyse 1-4)
    Lfdnr            INT,                         -- position on its Bogen (CInt(nz(..)) -> NULL=0)
    MelbaLfdNr       INT,                         -- position on the Melba view, NULL -> -1 (= not shown)
    Gruppe           TEXT,                        -- group caption; empty -> parent's name
    MelbaGruppe      TEXT,
    GruppeHelpID     TEXT,                        -- anchor in the help page
    Merkmalname      TEXT,
    MerkmalnameMelba TEXT
);
CREATE INDEX Merkmale_VaterMID ON Merkmale(VaterMID);

-- -------------------------------------------------------------------------------------
-- Firmen (profile owner "Firma"). FIID 0 = Beispielfirma (createBeispielfirma, clsDbAdapter:169).
-- write: transferProfilBesitzerToRow/transferFirmaToRow (clsDbAdapter:281-331), add/save
-- (Access2002.vb:2343-2466, table name spelled "firmen"); read via FirmenVSel (getLFirmen :1405)
-- -------------------------------------------------------------------------------------
CREATE TABLE Firmen (
    FIID            INT  NOT NULL PRIMARY KEY,    -- from Ident('RID'); 0 = example firm
    FirmaAbteilung  TEXT,
    Strasse         TEXT,
    NPlz            TEXT,
    PLZ             TEXT,
    Ort             TEXT,
    Telefon         TEXT,
    Branche         TEXT,                         -- value of Branchen.Branche
    BrancheDetail   TEXT,
    Betriebsgroesse TEXT,                         -- '' | Kleinstbetriebe | kleineBetriebe | mittlereBetriebe | Grossbetriebe
    Bemerkung       TEXT,                         -- Memo
    Lizenzimba      TEXT,                         -- written as "Lizenzimba", read as LizenzMELTENOR via the views
    Stand           DATETIME,
    ErstelltVon     TEXT,
    ErstelltAm      DATETIME,
    GeaendertVon    TEXT,
    GeaendertAm     DATETIME
);

-- -------------------------------------------------------------------------------------
-- Klienten (profile owner "Klient"). transferKlientToRow (clsDbAdapter:333-361),
-- getLKlienten (Access2002.vb:1679-1808)
-- -------------------------------------------------------------------------------------
CREATE TABLE Klienten (
    KID             INT  NOT NULL PRIMARY KEY,    -- from Ident('RID')
    Anrede          TEXT,
    Titel           TEXT,
    Zuname          TEXT,
    Vorname         TEXT,
    Geburtsdatum    DATETIME,
    GDB_Behinderung TEXT,                         -- Grad der Behinderung, digits as text
    Schwerbehindert INT,                          -- 0/1
    Strasse         TEXT,
    NPlz            TEXT,
    PLZ             TEXT,
    Ort             TEXT,
    Telefon         TEXT,
    Familienstand   TEXT,
    AnzahlKinder    INT,
    Taetigkeit      TEXT,
    Status          INT,                          -- drpStatus 1..6 (clsMeldungen: 1 arbeitslos .. 6 keine Angabe)
    Arbeitsunfaehig INT,                          -- 0/1
    Arzt            TEXT,
    ICD_Diagnose    TEXT,
    Hauptdiagnose   TEXT,
    Diagnose        TEXT,                         -- Memo
    RehaMassnahmen  TEXT,                         -- Memo
    Berufsanamnese  TEXT,                         -- Memo
    Bemerkung       TEXT,                         -- Memo
    Lizenzimba      TEXT,
    Stand           DATETIME,
    ErstelltVon     TEXT,
    ErstelltAm      DATETIME,
    GeaendertVon    TEXT,
    GeaendertAm     DATETIME
);

-- -------------------------------------------------------------------------------------
-- Anforderungen (requirement profile, owned by a Firma).  transferAnforderungToRow
-- (clsDbAdapter:363-386), add (Access2002.vb:2256-2337), getLAnforderungen (:1515-1671)
-- -------------------------------------------------------------------------------------
CREATE TABLE Anforderungen (
    AID                       INT  NOT NULL PRIMARY KEY,   -- from Ident('RID')
    FIID                      INT  NOT NULL,               -- -> Firmen.FIID (0 = example profiles)
    FirmaAbteilung            TEXT,
    Telefon                   TEXT,
    Branche                   TEXT,
    BrancheDetail             TEXT,
    Betriebsgroesse           TEXT,
    Ansprechpartner           TEXT,
    Taetigkeit                TEXT,                        -- display name of the profile
    Beruf                     TEXT,
    Fachrichtung              TEXT,
    Arbeitsaufgabe            TEXT,
    Arbeitsorte               TEXT,
    Arbeitsmarkt              TEXT,                        -- '' | '1'..'4' (drpArbeitsmarkt)
    EinzelneAufgaben          TEXT,                        -- Memo
    NotwendigeQualifikationen TEXT,                        -- '' | angelernteTaetigkeit | Ausbildungsberuf | TechnikerMeister | akademischeAusbildung
    NotQualDetail             TEXT,
    FormaleQualifikationen    TEXT,
    LohnGehalt                TEXT,
    Arbeitsmittel             TEXT,                        -- Memo
    BemerkungDatenerhebung    TEXT,                        -- Memo
    Bemerkung                 TEXT,                        -- Memo
    Lizenzimba                TEXT,
    Stand                     DATETIME,
    ErstelltVon               TEXT,
    ErstelltAm                DATETIME,
    GeaendertVon              TEXT,
    GeaendertAm               DATETIME
);
CREATE INDEX Anforderungen_FIID ON Anforderungen(FIID);

-- -------------------------------------------------------------------------------------
-- Faehigkeiten (ability profile, owned by a Klient). transferFaehigkeitToRow (clsDbAdapter:388-400)
-- -------------------------------------------------------------------------------------
CREATE TABLE Faehigkeiten (
    FID                    INT  NOT NULL PRIMARY KEY,      -- from Ident('RID')
    KID                    INT  NOT NULL,                  -- -> Klienten.KID
    Auftraggeber           TEXT,
    Kostentraeger          TEXT,
    ICD_Diagnose           TEXT,
    Hauptdiagnose          TEXT,
    Diagnose               TEXT,                           -- Memo
    Untersuchungsgrund     TEXT,                           -- Memo
    BemerkungDatenerhebung TEXT,                           -- Memo
    Bemerkung              TEXT,                           -- Memo
    Lizenzimba             TEXT,
    Stand                  DATETIME,
    ErstelltVon            TEXT,
    ErstelltAm             DATETIME,
    GeaendertVon           TEXT,
    GeaendertAm            DATETIME
);
CREATE INDEX Faehigkeiten_KID ON Faehigkeiten(KID);

-- -------------------------------------------------------------------------------------
-- Vergleiche (comparison of two profiles). transferVergleichToRow (clsDbAdapter:402-432),
-- getLVergleiche (Access2002.vb:1939-2100)
-- -------------------------------------------------------------------------------------
CREATE TABLE Vergleiche (
    VID                INT  NOT NULL PRIMARY KEY,   -- from Ident('RID')
    LProfil            INT,                         -- AID or FID of the left profile (-100 = not found at old import)
    RProfil            INT,
    ProfilVergleichTyp INT,                         -- clsVergleich.pvTyp 1..6
    LAnzeige           TEXT,
    RAnzeige           TEXT,
    AnzHM              INT,
    AnzHMUeber         INT,
    AnzHMUnter         INT,
    AnzDM              INT,
    AnzDMUeber         INT,
    AnzDMUnter         INT,
    LLizenz            TEXT,
    RLizenz            TEXT,
    LStand             DATETIME,
    RStand             DATETIME,
    LProfilTyp         INT,                         -- clsProfil.ProfilTyp 0 Anforderung, 1 Faehigkeit
    RProfilTyp         INT,
    LBearbeiter        TEXT,
    RBearbeiter        TEXT,
    LGeaendertAm       DATETIME,
    RGeaendertAm       DATETIME,
    Bemerkung          TEXT,                        -- Memo
    Lizenzimba         TEXT,
    Stand              DATETIME,
    ErstelltVon        TEXT,
    ErstelltAm         DATETIME,
    GeaendertVon       TEXT,
    GeaendertAm        DATETIME
);

-- -------------------------------------------------------------------------------------
-- Value tables ("BLOB Tabellen"): one row per profile and Merkmal.
-- add_T (Access2002.vb:2202-2250), save_T (:2542-2633), deleteProfilXMWerte_T (:2736),
-- export (clsDbAdapter:466,485,505).  Key columns first, in this order (Rows.Find(Key)).
-- BModus: '' | 'K' keine Beurteilung | 'A' | 'B' | 'T' (profiles) ; '' | 'H' (comparisons)
-- -------------------------------------------------------------------------------------
CREATE TABLE AMWerte (
    AID        INT NOT NULL,      -- -> Anforderungen.AID
    MID        INT NOT NULL,      -- -> Merkmale.MID
    BModus     TEXT,
    Wert       INT,               -- 'zahl'/'jn' value; -100 = not set (NullWert)
    TextWert   TEXT,              -- 'text' value
    Bemerkung  TEXT,              -- Memo
    PRIMARY KEY (AID, MID)
);
CREATE TABLE FMWerte (
    FID        INT NOT NULL,      -- -> Faehigkeiten.FID
    MID        INT NOT NULL,
    BModus     TEXT,
    Wert       INT,
    TextWert   TEXT,
    Bemerkung  TEXT,
    PRIMARY KEY (FID, MID)
);
CREATE TABLE VMWerte (
    VID         INT NOT NULL,     -- -> Vergleiche.VID
    MID         INT NOT NULL,
    BModus      TEXT,
    Wert        INT,              -- difference value (may be negative)
    TextWert    TEXT,
    LWert       TEXT,             -- left value as text
    RWert       TEXT,             -- right value as text
    Bemerkung   TEXT,
    BemerkungPV TEXT,             -- remark on the comparison
    PRIMARY KEY (VID, MID)
);
-- SMWerte: the saved search profile of a user. Bereich = clsProfil.ProfilTyp (0,1,2).
-- getLMerkmale (Access2002.vb:2127), save_T (:2560), deleteBenutzer (:1252).
-- TextWert holds the selected search values, comma separated ("2,5").
CREATE TABLE SMWerte (
    BID         INT NOT NULL,
    Bereich     INT NOT NULL,
    MID         INT NOT NULL,
    BModus      TEXT,
    Wert        INT,
    TextWert    TEXT,
    Bemerkung   TEXT,
    BemerkungPV TEXT,             -- read for comparison Merkmale (clsDbAdapter:1101-1121)
    PRIMARY KEY (BID, Bereich, MID)
);

-- -------------------------------------------------------------------------------------
-- Suche: saved search criteria per user and SuchTyp (0 Firma,1 Anforderung,2 BeispielProfile,
-- 3 Klient,4 Faehigkeit,5 Vergleich).  getSuchKriterien/save(S) Access2002.vb:2788-2866
-- -------------------------------------------------------------------------------------
CREATE TABLE Suche (
    BID           INT NOT NULL,
    Bereich       INT NOT NULL,
    Suchkriterien TEXT,           -- Memo, url-encoded criteria string (clsSuche.ToString)
    PRIMARY KEY (BID, Bereich)
);

-- -------------------------------------------------------------------------------------
-- Ordnerstruktur: per-user folder tree. getOrdner/getChildren/saveOrdner Access2002.vb:282-481;
-- exactly these 7 columns (saveOrdner inserts clsOrdnerstruktur.saveElements() rows + BID
-- through a command builder on "SELECT * FROM Ordnerstruktur").
-- -------------------------------------------------------------------------------------
CREATE TABLE Ordnerstruktur (
    OSID        INT  NOT NULL PRIMARY KEY,           -- from Ident('OSID')
    VaterOSID   INT  NOT NULL DEFAULT 0,             -- 0 = root
    Bezeichnung TEXT,
    Typ         TEXT NOT NULL COLLATE NOCASE,        -- 'O' folder | 'Fi' | 'A' | 'K' | 'F' | 'V' (Trim()med; Jet CHAR(2)?)
    ObjektID    INT  NOT NULL DEFAULT 0,             -- RID of the object, 0 for folders
    Status      INT  NOT NULL DEFAULT 0,             -- 1 = open
    BID         INT  NOT NULL                        -- -> Benutzer.BID
);
CREATE INDEX Ordnerstruktur_BID ON Ordnerstruktur(BID);

-- =====================================================================================
-- Saved queries (Access "Abfragen") used by name in the Access adapter and clsDbAdapter.
-- Same names are used by the SQL2000/Oracle adapters. Column sets inferred from the readers.
-- "VSel" = visible to the user (Recht > 0), "VOwner" = owned (Recht = 4); one row per
-- (object, user with a right) -> the code always filters "BID=<current user>".
-- Extra columns: BID, Recht, LizenzMELTENOR (alias of Lizenzimba).
-- =====================================================================================
CREATE VIEW FirmenVSel AS
    SELECT f.*, f.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Firmen f INNER JOIN Rechte r ON r.RID = f.FIID
     WHERE r.Recht > 0;
CREATE VIEW FirmenVOwner AS
    SELECT f.*, f.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Firmen f INNER JOIN Rechte r ON r.RID = f.FIID
     WHERE r.Recht = 4;

CREATE VIEW KlientenVSel AS
    SELECT k.*, k.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Klienten k INNER JOIN Rechte r ON r.RID = k.KID
     WHERE r.Recht > 0;
CREATE VIEW KlientenVOwner AS
    SELECT k.*, k.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Klienten k INNER JOIN Rechte r ON r.RID = k.KID
     WHERE r.Recht = 4;

CREATE VIEW AnforderungenVSel AS
    SELECT a.*, a.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Anforderungen a INNER JOIN Rechte r ON r.RID = a.AID
     WHERE r.Recht > 0;
CREATE VIEW AnforderungenVOwner AS
    SELECT a.*, a.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Anforderungen a INNER JOIN Rechte r ON r.RID = a.AID
     WHERE r.Recht = 4;

CREATE VIEW FaehigkeitenVSel AS
    SELECT f.*, f.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Faehigkeiten f INNER JOIN Rechte r ON r.RID = f.FID
     WHERE r.Recht > 0;
CREATE VIEW FaehigkeitenVOwner AS
    SELECT f.*, f.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht
      FROM Faehigkeiten f INNER JOIN Rechte r ON r.RID = f.FID
     WHERE r.Recht = 4;

-- getLVergleiche also reads LAID/LAGeaendertAm/LFID/LFGeaendertAm/RAID/... (Access2002.vb:2040-2069):
-- NULL/0 there means "linked profile no longer exists".
CREATE VIEW VergleicheVSel AS
    SELECT v.*, v.Lizenzimba AS LizenzMELTENOR, r.BID AS BID, r.Recht AS Recht,
           la.AID AS LAID, la.GeaendertAm AS LAGeaendertAm,
           lf.FID AS LFID, lf.GeaendertAm AS LFGeaendertAm,
           ra.AID AS RAID, ra.GeaendertAm AS RAGeaendertAm,
           rf.FID AS RFID, rf.GeaendertAm AS RFGeaendertAm
      FROM Vergleiche v
           INNER JOIN Rechte r ON r.RID = v.VID
           LEFT JOIN Anforderungen la ON la.AID = v.LProfil
           LEFT JOIN Faehigkeiten  lf ON lf.FID = v.LProfil
           LEFT JOIN Anforderungen ra ON ra.AID = v.RProfil
           LEFT JOIN Faehigkeiten  rf ON rf.FID = v.RProfil
     WHERE r.Recht > 0;
CREATE VIEW VergleicheVOwner AS
    SELECT * FROM VergleicheVSel WHERE Recht = 4;

-- Value views: getLMerkmale / getMerkmalWert / search joins ("m.TextWert", "m.Bemerkung",
-- "m.BemerkungPV").  The Access adapter never filters them by BID.
CREATE VIEW MerkmaleAnfVSel AS SELECT * FROM AMWerte;
CREATE VIEW MerkmaleFaeVSel AS SELECT * FROM FMWerte;
CREATE VIEW MerkmaleVerVSel AS SELECT * FROM VMWerte;

-- =====================================================================================
-- Startdaten
-- =====================================================================================
INSERT INTO Ident (Tabelle, Ident) VALUES ('RID', 0), ('BID', 0), ('OSID', 0);

INSERT INTO Param (PName, PWert) VALUES
    ('DoppelteAnmeldung',   'False'),
    ('AlteDatenImportiert', 'False'),
    ('AltImportHash',       '');

INSERT INTO Branchen (Branche) VALUES
    ('Dienstleistung'), ('Handel'), ('Handwerk'), ('Industrie'), ('Verwaltung'), ('Sonstige');

-- Merkmalkatalog, schlicht: Hauptbogen AP (VaterMID 0) mit vier Gruppen, je Gruppe ein Typ und
-- eine Skala; die Details eines Hauptmerkmals liegen auf einem Detailbogen DA1..DA4, haben Typ
-- und Skala des Vaters und keine eigene Gruppe (es gilt der Name des Vaters). Lfdnr ist je Bogen
-- eindeutig, MelbaLfdNr nur bei den Zahl-Hauptmerkmalen gesetzt (NULL = nicht in der Melba-Sicht).
-- Beschriftung: zahl mit ':' (Max-Min+1 Einträge), jn und text mit ';' (text: Eintrag 0 ist die
-- Spaltenüberschrift). Vom Code genannte IDs: 17, 22, 23, 24, 63 (Melba-Skala 1..3), 30, 40 (Name
-- mit "(...)"), 47, 157 (Text, behält die BM-Spalte).
INSERT INTO Merkmale (MID, VaterMID, Typ, Min, Max, Beschriftung, Bogen, Lfdnr, MelbaLfdNr,
                      Gruppe, MelbaGruppe, GruppeHelpID, Merkmalname, MerkmalnameMelba) VALUES
    (17,  0,   'zahl', 0, 5, NULL, 'AP', 1,  1,    'Gruppe 1', NULL, 'G1', 'Merkmal 17', NULL),
    (22,  0,   'zahl', 0, 5, NULL, 'AP', 2,  2,    'Gruppe 1', NULL, 'G1', 'Merkmal 22', NULL),
    (23,  0,   'zahl', 0, 5, NULL, 'AP', 3,  3,    'Gruppe 1', NULL, 'G1', 'Merkmal 23', NULL),
    (24,  0,   'zahl', 0, 5, NULL, 'AP', 4,  4,    'Gruppe 1', NULL, 'G1', 'Merkmal 24', NULL),
    (30,  0,   'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'AP', 5, 5, 'Gruppe 2', NULL, 'G2', 'Merkmal 30', NULL),
    (40,  0,   'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'AP', 6, 6, 'Gruppe 2', NULL, 'G2', 'Merkmal 40 (Zusatz)', NULL),
    (47,  0,   'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'AP', 7, 7, 'Gruppe 2', NULL, 'G2', 'Merkmal 47', NULL),
    (63,  0,   'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'AP', 8, 8, 'Gruppe 2', NULL, 'G2', 'Merkmal 63', NULL),
    (100, 0,   'jn',   NULL, NULL, 'nein;ja', 'AP', 9,  NULL, 'Gruppe 3', NULL, 'G3', 'Merkmal 100', NULL),
    (101, 0,   'jn',   NULL, NULL, 'nein;ja', 'AP', 10, NULL, 'Gruppe 3', NULL, 'G3', 'Merkmal 101', NULL),
    (110, 0,   'text', NULL, NULL, 'Angabe',  'AP', 11, NULL, 'Gruppe 4', NULL, 'G4', 'Merkmal 110', NULL),
    (1,   17,  'zahl', 0, 5, NULL, 'DA1', 1, NULL, NULL, NULL, NULL, 'Merkmal 1', NULL),
    (2,   17,  'zahl', 0, 5, NULL, 'DA1', 2, NULL, NULL, NULL, NULL, 'Merkmal 2', NULL),
    (3,   17,  'zahl', 0, 5, NULL, 'DA1', 3, NULL, NULL, NULL, NULL, 'Merkmal 3', NULL),
    (4,   22,  'zahl', 0, 5, NULL, 'DA1', 4, NULL, NULL, NULL, NULL, 'Merkmal 4', NULL),
    (5,   22,  'zahl', 0, 5, NULL, 'DA1', 5, NULL, NULL, NULL, NULL, 'Merkmal 5', NULL),
    (6,   23,  'zahl', 0, 5, NULL, 'DA2', 1, NULL, NULL, NULL, NULL, 'Merkmal 6', NULL),
    (7,   23,  'zahl', 0, 5, NULL, 'DA2', 2, NULL, NULL, NULL, NULL, 'Merkmal 7', NULL),
    (8,   24,  'zahl', 0, 5, NULL, 'DA2', 3, NULL, NULL, NULL, NULL, 'Merkmal 8', NULL),
    (9,   24,  'zahl', 0, 5, NULL, 'DA2', 4, NULL, NULL, NULL, NULL, 'Merkmal 9', NULL),
    (31,  30,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 1, NULL, NULL, NULL, NULL, 'Merkmal 31', NULL),
    (32,  30,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 2, NULL, NULL, NULL, NULL, 'Merkmal 32', NULL),
    (41,  40,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 3, NULL, NULL, NULL, NULL, 'Merkmal 41', NULL),
    (42,  40,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 4, NULL, NULL, NULL, NULL, 'Merkmal 42', NULL),
    (48,  47,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 5, NULL, NULL, NULL, NULL, 'Merkmal 48', NULL),
    (49,  47,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 6, NULL, NULL, NULL, NULL, 'Merkmal 49', NULL),
    (64,  63,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 7, NULL, NULL, NULL, NULL, 'Merkmal 64', NULL),
    (65,  63,  'zahl', 0, 5, 'keine:sehr gering:gering:mittel:hoch:sehr hoch', 'DA3', 8, NULL, NULL, NULL, NULL, 'Merkmal 65', NULL),
    (102, 100, 'jn',   NULL, NULL, 'nein;ja', 'DA4', 1, NULL, NULL, NULL, NULL, 'Merkmal 102', NULL),
    (103, 100, 'jn',   NULL, NULL, 'nein;ja', 'DA4', 2, NULL, NULL, NULL, NULL, 'Merkmal 103', NULL),
    (157, 110, 'text', NULL, NULL, 'Angabe',  'DA4', 3, NULL, NULL, NULL, NULL, 'Merkmal 157', NULL);
