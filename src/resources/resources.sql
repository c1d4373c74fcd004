-- Tables of the page-text harvest (clsResourcesDB). The harvest runs only while resources.mdb
-- exists: sqlite3 src/resources/resources.mdb < src/resources/resources.sql
CREATE TABLE Sprachen (Sprache varchar(10) PRIMARY KEY, SpracheBeschreibung varchar(100));
CREATE TABLE texte (FeldID varchar(255) NOT NULL, Sprache varchar(10) NOT NULL, Wert text,
  PRIMARY KEY (FeldID, Sprache));
CREATE TABLE vorkommen (FeldID varchar(255) NOT NULL, Pfad varchar(255) NOT NULL,
  Seite varchar(255) NOT NULL, PRIMARY KEY (FeldID, Pfad, Seite));
