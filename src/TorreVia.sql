-- The office database that the add-in files into, as plain SQLite DDL: the tables and columns
-- the add-in reads and writes. Make it with: sqlite3 TorreVia.db < TorreVia.sql
-- Numbers that the code pads with zeros (systems, accounts, files, documents, pages) are TEXT.
-- Dates are stored as yyyy-MM-dd (the ADODB stand-in converts the dd/MM/yyyy text the forms write).

-- Parameters of each system; the add-in reads the row whose ID is the current system (dcfn).
CREATE TABLE TPA020 (
    ID              TEXT PRIMARY KEY,
    Word_Dir        TEXT,     -- root folder of the filed documents
    Simuchin        TEXT,     -- reference mode '1'..'7'
    Office_Name     TEXT,
    New020_3        TEXT,     -- '1': locations are under win4groupdir
    Compatibale     TEXT,
    DocCount        TEXT,     -- document numbering: '1' office-wide, '2' per customer, '3' per customer and file
    MustDocType     INTEGER,  -- 1: the field must be filled
    MustSubject     INTEGER,
    MustSubsubject  INTEGER,
    MustDescription INTEGER,
    MustOfficeName  INTEGER,
    Mehiron_B_M     TEXT      -- default price list (TLA019_Price.Counter)
);

-- Accounts: customers (Tax_Year '0002') and employees (Tax_Year '0001').
CREATE TABLE THA001_Av (
    Tax_Year        TEXT,
    System_No       TEXT,
    Account_No      TEXT,
    FrmtAccountNo   TEXT,
    Name_009        TEXT,
    Prcnt_Price     REAL,
    Prcnt_Price_ch  TEXT,
    Prcnt_Price_1   REAL,
    Prcnt_Price_2   REAL,
    PRIMARY KEY (Tax_Year, System_No, Account_No)
);

-- Case files; a sub-file is a file whose MainFile_No names its main file.
CREATE TABLE TLA011_File (
    File_No         TEXT,
    System_No_001   TEXT,
    Account_No_001  TEXT,     -- the customer
    FrmtFileNo      TEXT,
    Description     TEXT,
    Prcnt_Price     REAL,
    Currency        INTEGER,
    MainFile_No     TEXT,     -- empty for a main file
    Closed          INTEGER DEFAULT 0,
    CivilCase_No    TEXT,     -- the court's civil case number
    Policy_No       TEXT,
    Claim_No        TEXT,
    PRIMARY KEY (System_No_001, File_No)
);

-- Filed documents: one row per saved mail or attachment.
CREATE TABLE TLB035_Word_doc (
    System_No       TEXT,
    Tax_Year_001    TEXT,
    Account_No_001  TEXT,
    File_No         TEXT,
    Doc_No          TEXT,
    VersionNo       INTEGER,
    Doc_Date        DATETIME,
    Doc_Author      TEXT,
    Doc_Description TEXT,
    Location        TEXT,
    SavedBy         TEXT,
    Typed_By        TEXT,
    ToWhomOffice    TEXT,
    AttorneyName    TEXT,
    ToWhom          TEXT,
    DocType         TEXT,
    DoC_Subject     TEXT,
    DocSubsubject   TEXT,
    Simuchin        TEXT,
    LastSaved       DATETIME,
    extantion       TEXT,
    CreationPlace   INTEGER,
    InsSimuchin     TEXT
);

-- Document-number marker rows.
CREATE TABLE TLB035_Help (
    Account_No_35   TEXT,
    file_no_35      TEXT,
    Doc_No_35       TEXT,
    UNIQUE (Account_No_35, file_no_35, Doc_No_35)
);

-- The office-wide document counter (DocCount '1'), one row.
CREATE TABLE glblawyer999 (
    Credit          TEXT
);

-- Lists of the document forms.
CREATE TABLE DocType (
    Description     TEXT
);

CREATE TABLE DocSubject (
    TableCode       TEXT PRIMARY KEY,
    Description     TEXT
);

CREATE TABLE DocSubSubject (
    TableCode       TEXT,     -- the subject
    SubDescription  TEXT
);

-- Phone book and the contacts of customers and files.
CREATE TABLE TLB026A_Phn_Details (
    Account_no_phone TEXT,
    File_No_Phone    TEXT,
    system_no        TEXT,
    Att_No           TEXT,
    type             TEXT,
    LastFirst_Name   TEXT,
    Phone_1          TEXT,
    code_1           TEXT,
    LastFirst_Nosaf  TEXT,
    Address          TEXT,
    City             TEXT,
    Zip              TEXT,
    Country          TEXT,
    POBox            TEXT,
    Fax              TEXT,
    Fax_1            TEXT,
    Cellular_Phone   TEXT,
    Phone_2          TEXT,
    Code_2           TEXT,
    Phone_3          TEXT,
    Code_3           TEXT,
    Phone_4          TEXT,
    Code_4           TEXT,
    Phone_5          TEXT,
    Code_5           TEXT,
    E_mail           TEXT,
    UNIQUE (system_no, Account_no_phone, File_No_Phone, LastFirst_Name)
);

-- Billed time.
CREATE TABLE Tlb018 (
    Year_017         TEXT,
    Month_017        TEXT,
    Day              TEXT,
    Date_18          DATETIME,
    Page_No          TEXT,
    Line_No          TEXT,
    L_Tax_Year_001   TEXT,
    L_System_No_001  TEXT,
    L_Account_No_001 TEXT,
    C_Tax_Year_001   TEXT,
    C_System_No_001  TEXT,
    C_Account_No_001 TEXT,
    Hiuv_Account_No  TEXT,
    Status           TEXT,
    File_No          TEXT,
    Unit_Price       REAL,
    Currency         INTEGER,
    Amount_Total     TEXT,
    Amount_Pay       TEXT,
    Lehiuv           TEXT,
    Dayofweek        TEXT,
    CalculatedTotal  INTEGER,
    CalculatedPay    INTEGER,
    PayMoney         REAL,
    incmaam          TEXT,
    Price_Type       TEXT,
    price_counter    TEXT,
    Remarks          TEXT,
    asmahta_no_pro   TEXT,
    MyDate           DATETIME
);

-- Price lists; account_no holds the pricing model '1', '2' or '3'.
CREATE TABLE TLA019_Price (
    SystemNo19      TEXT,
    Counter         TEXT,
    Description     TEXT,
    account_no      TEXT,
    Price           REAL,
    Currency        INTEGER
);

-- Setting lines: line 12 lists files by number, line 77 customers by number (descr '1').
CREATE TABLE TPA023 (
    systemnop23     TEXT,
    wrkr            TEXT,
    line_no         INTEGER,
    descr           TEXT
);

-- Employee's rate on a file.
CREATE TABLE tlb015 (
    file_no_011     TEXT,
    tax_year_001    TEXT,
    system_no_001   TEXT,
    account_no_001  TEXT,
    Prcnt_Price015  REAL
);

-- Rate of a customer with an employee (or a group).
CREATE TABLE tlb016 (
    tax_year_a_001   TEXT,
    system_no_a_001  TEXT,
    account_no_a_001 TEXT,
    account_no_b_001 TEXT,
    Prcnt_Price016   REAL
);

-- Code tables (TableType 'C': customer groups).
CREATE TABLE tpa099_tables (
    TableType       TEXT,
    TableCode       TEXT,
    Description     TEXT,
    EDescription    TEXT,
    SystemNoP99     TEXT
);
