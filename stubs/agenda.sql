-- Stand-in agenda of the accounting program Pohoda (not Pohoda's own schema): the tables that
-- SmallReader and the two stand-ins in stubs/ use, with a few sample rows. Both stand-ins make
-- <database>.db beside their .exe from this file when it is missing.

-- Stock cards (the SQL tables that the service export writes, and the stock that the XML lists
-- answer from). Sklad is the store's IDS, Cleneni the storage category within the store.
CREATE TABLE SKz (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    IDS TEXT NOT NULL,
    Nazev TEXT,
    SText TEXT,
    EAN TEXT,
    Sklad TEXT,
    Cleneni TEXT,
    CenSkup TEXT,
    RelSKzVC TEXT,
    MJ TEXT DEFAULT 'ks',
    RelDPHp TEXT DEFAULT '1',
    ProdejKc REAL DEFAULT 0,
    ProdejDPH REAL DEFAULT 0,
    Servis INTEGER DEFAULT 0
);
CREATE TABLE SKzBuf (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    RefSKz INTEGER,
    Servis INTEGER DEFAULT 0
);
-- Services (Serv) and their items (Servpol).
CREATE TABLE Serv (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Cislo TEXT,
    Datum TEXT,
    Firma TEXT,
    Popis TEXT,
    SPZ TEXT,
    Kc0 REAL DEFAULT 0,
    Kc1 REAL DEFAULT 0,
    KcDPH1 REAL DEFAULT 0,
    Kc2 REAL DEFAULT 0,
    KcDPH2 REAL DEFAULT 0,
    Kc3 REAL DEFAULT 0,
    KcDPH3 REAL DEFAULT 0,
    KcCelkem REAL DEFAULT 0,
    DatVyrizeno TEXT
);
CREATE TABLE Servpol (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    RefAg INTEGER,
    RefSKz INTEGER,
    RefSKz0 INTEGER,
    SText TEXT,
    Pozn TEXT,
    Kod TEXT,
    SKzVC TEXT,
    Mnozstvi REAL,
    Prenes INTEGER,
    MJ TEXT,
    MJKoef REAL,
    KcJedn REAL,
    Sleva REAL,
    RelSzDPH TEXT,
    Kc REAL,
    KcDPH REAL,
    DatCreate TEXT,
    DatSave TEXT,
    OrderFld INTEGER
);

-- Stores (Sklady) with their storage categories (SkladyCleneni); IDS is the code that documents
-- and stock cards name (typ:ids).
CREATE TABLE Sklady (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    IDS TEXT NOT NULL,
    Nazev TEXT
);
CREATE TABLE SkladyCleneni (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    RefSklad INTEGER,
    Nazev TEXT
);
-- Address book; documents name a partner by its ID.
CREATE TABLE Adresy (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Firma TEXT,
    Jmeno TEXT,
    Ulice TEXT,
    Obec TEXT,
    PSC TEXT,
    ICO TEXT
);
-- Centres and contracts (Uzavreno 1 = closed).
CREATE TABLE Strediska (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    IDS TEXT NOT NULL,
    Nazev TEXT
);
CREATE TABLE Zakazky (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    IDS TEXT NOT NULL,
    Nazev TEXT,
    Uzavreno INTEGER DEFAULT 0
);
-- Received orders (Vyrizeno 1 = settled) and their items.
CREATE TABLE ObjPrij (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Cislo TEXT,
    Datum TEXT,
    RefAdresa INTEGER,
    Text TEXT,
    Vyrizeno INTEGER DEFAULT 0
);
CREATE TABLE ObjPrijPol (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    RefObj INTEGER,
    RefSKz INTEGER,
    Text TEXT,
    Mnozstvi REAL DEFAULT 0,
    Dodano REAL DEFAULT 0,
    MJ TEXT DEFAULT 'ks'
);
-- Documents imported through XML (Typ: prijemka, vydejka, inventoryLists, order, prodejka,
-- prevodka; Podtyp: the order type or the payment type) and their items.
CREATE TABLE Doklady (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    Typ TEXT,
    Podtyp TEXT,
    Datum TEXT,
    RefAdresa INTEGER,
    Sklad TEXT,
    Stredisko TEXT,
    Zakazka TEXT,
    Text TEXT,
    Poznamka TEXT,
    Uzivatel TEXT
);
CREATE TABLE DokladyPol (
    ID INTEGER PRIMARY KEY AUTOINCREMENT,
    RefDoklad INTEGER,
    RefSKz INTEGER,
    Text TEXT,
    Mnozstvi REAL,
    MJ TEXT
);

INSERT INTO SKz (IDS, Nazev, SText, EAN, Sklad, Cleneni, CenSkup, MJ, RelDPHp, ProdejKc, ProdejDPH) VALUES
    ('MLEKO', 'Mléko polotučné 1 l', 'Mléko', '8590001000011', 'HLAVNI', 'Potraviny', 'Prodejní', 'ks', '1', 20, 24.2),
    ('CHLEB', 'Chléb konzumní', 'Chléb', '8590001000028', 'HLAVNI', 'Pečivo', 'Prodejní', 'ks', '1', 40, 48.4),
    ('OLEJ', 'Olej motorový 5W-30', 'Olej', '8590001000035', 'DILNA', 'Maziva', 'Prodejní', 'l', '2', 200, 230),
    ('FILTR', 'Filtr olejový', 'Filtr', '8590001000042', 'DILNA', 'Díly', 'Prodejní', 'ks', '1', 150, 181.5);
INSERT INTO SKzBuf (RefSKz, Servis) VALUES (1, 0), (2, 0), (3, 0), (4, 0);
INSERT INTO Serv (Cislo, Datum, Firma, Popis, SPZ, DatVyrizeno) VALUES
    ('S001', '2026-12-01', 'Novák s.r.o.', 'Výměna oleje', '1A2 3456', NULL),
    ('S002', '2026-12-02', 'Dvořák a syn', 'Servisní prohlídka', '2B3 4567', NULL),
    ('S003', '2026-11-20', 'Novák s.r.o.', 'Oprava brzd', '1A2 3456', '2026-11-25');
INSERT INTO Servpol (RefAg, RefSKz, RefSKz0, SText, Kod, Mnozstvi, MJ, KcJedn, RelSzDPH, Kc, KcDPH, OrderFld) VALUES
    (2, 4, 4, 'Filtr olejový', 'FILTR', 1, 'ks', 150, '1', 150, 18, 1);
INSERT INTO Sklady (IDS, Nazev) VALUES
    ('HLAVNI', 'Hlavní sklad'),
    ('DILNA', 'Sklad dílny');
INSERT INTO SkladyCleneni (RefSklad, Nazev) VALUES
    (1, 'Potraviny'), (1, 'Pečivo'), (2, 'Maziva'), (2, 'Díly');
INSERT INTO Adresy (Firma, Jmeno, Ulice, Obec, PSC, ICO) VALUES
    ('Novák s.r.o.', 'Jan Novák', 'Dlouhá 12', 'Praha', '11000', '12345678'),
    ('Dvořák a syn', 'Petr Dvořák', 'Krátká 5', 'Brno', '60200', '23456789'),
    ('Svoboda Trade a.s.', 'Eva Svobodová', 'Nádražní 30', 'Ostrava', '70200', '34567890');
INSERT INTO Strediska (IDS, Nazev) VALUES
    ('PRODEJ', 'Prodejna'),
    ('SERVIS', 'Servis');
INSERT INTO Zakazky (IDS, Nazev, Uzavreno) VALUES
    ('Z2026-01', 'Dodávka Novák', 0),
    ('Z2026-02', 'Servis vozového parku', 0),
    ('Z2025-09', 'Rekonstrukce skladu', 1);
INSERT INTO ObjPrij (Cislo, Datum, RefAdresa, Text, Vyrizeno) VALUES
    ('OP2026001', '2026-12-03', 1, 'Objednávka potravin', 0),
    ('OP2026002', '2026-11-27', 2, 'Objednávka dílů', 1);
INSERT INTO ObjPrijPol (RefObj, RefSKz, Text, Mnozstvi, Dodano, MJ) VALUES
    (1, 1, 'Mléko polotučné 1 l', 10, 0, 'ks'),
    (1, 2, 'Chléb konzumní', 5, 0, 'ks'),
    (2, 3, 'Olej motorový 5W-30', 4, 4, 'l'),
    (2, 4, 'Filtr olejový', 2, 2, 'ks');
