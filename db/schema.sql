-- LORVAVEX database schema (T-SQL for SQL Server). The tables that the eBook screens and the
-- report runner use, in their plainest form. Book data tables (dbENC<n>/dbDET<n>, dbENCV<n>/dbDETV<n>)
-- are created by the programs themselves.

-- Users of the system (CLS_USUARIO). LORVAVEX is the system user used when no credentials are given.
CREATE TABLE dbUSUARIOS (
  LOGIN varchar(20) NOT NULL PRIMARY KEY,
  PASSWORD varchar(50) NULL,
  NOMBRE varchar(100) NULL,
  INICIALES varchar(10) NOT NULL
);

-- Session variables (CLS_SESS_VARS).
CREATE TABLE dbSESS_VARS (
  SESSION_ID int NOT NULL,
  VAR_NAME varchar(100) NOT NULL,
  VAR_VALUE varchar(1000) NULL
);

-- Reports run by EjecutaReportes (CLS_Report). QUERY may use @FILTRO1..@FILTRO10 and @NUM_DOC.
CREATE TABLE dbREPORTES (
  REPORT_ID int NOT NULL PRIMARY KEY,
  NOMBRE varchar(100) NOT NULL,
  QUERY varchar(4000) NOT NULL
);

-- Templates (CLS_PLANTILLA). PREFIJO starts the names of the books imported with a common template.
CREATE TABLE dbCONF_DOC (
  ID_DOC int IDENTITY(1,1) PRIMARY KEY,
  DESC_DOC varchar(100) NOT NULL,
  COMMON_TEMPLATE int NOT NULL DEFAULT 0,
  PREFIJO varchar(10) NULL
);

-- Books (CLS_BLOQUE).
CREATE TABLE dbCONF_BLOQ (
  CVE_BLOQ int IDENTITY(1,1) PRIMARY KEY,
  DES_BLOQ varchar(100) NOT NULL,
  CVE_DOC int NOT NULL,
  FOL_ACT int NOT NULL DEFAULT 0,
  EXCEL int NOT NULL DEFAULT 0,
  BOOKVIRTUAL int NOT NULL DEFAULT 0,
  PARTIALNAME1 varchar(4) NULL,
  PARTIALNAME2 varchar(4) NULL,
  PARTIALNAME3 varchar(4) NULL,
  PARTIALNAME4 varchar(4) NULL,
  PARTIALNAME5 varchar(4) NULL,
  FHA_ALTA datetime NULL
);

-- Header and detail tables of each book.
CREATE TABLE dbMAESTRA (
  CVE_BLOQ int NOT NULL PRIMARY KEY,
  ID_DOC int NOT NULL,
  TAB_ENC varchar(50) NOT NULL,
  TAB_DET varchar(50) NULL
);

-- Fields of a template (CLS_ControlBase). COLUMNA is the field's column in the book's tables;
-- TIPOSEC is E for the header section, D for the detail section.
CREATE TABLE dbCONF_CAMPOS (
  ID_CAMPO int IDENTITY(1,1) PRIMARY KEY,
  ID_DOC int NOT NULL,
  NOMBRE varchar(100) NOT NULL,
  DESCRIPCION varchar(100) NULL,
  COLUMNA varchar(100) NOT NULL,
  TIPOCAMPO varchar(20) NOT NULL,
  TIPOSEC char(1) NOT NULL DEFAULT 'E',
  LETRA varchar(5) NULL,
  ORDEN_CALCULO int NULL,
  POS_X int NULL,
  POS_Y int NULL,
  TAB_INDEX int NULL,
  ANCHO int NULL
);

-- Key columns of a virtual book and the file it is transferred from.
CREATE TABLE dbCONF_TRANSFVIRTUAL (
  UCVE_BLOQ int NOT NULL,
  UKEYCOL varchar(100) NOT NULL,
  UUSE_FILE int NOT NULL,
  UFILE_NAME varchar(500) NULL,
  UWORK_SHEET varchar(100) NULL
);

-- Saved column configuration of a virtual book (CLS_FILE_VIRTUAL_CNF): one header row and one row per column.
CREATE TABLE dbCONF_FILEVIRTUAL (
  CVE_BLOQ int NOT NULL PRIMARY KEY,
  ID_DOC int NOT NULL,
  BOOK_NAME varchar(100) NULL,
  WORK_SHEET varchar(100) NULL,
  LAST_FILE varchar(500) NULL,
  LAST_DATE datetime NULL
);
CREATE TABLE dbCONF_FILEVIRTUAL_COL (
  CVE_BLOQ int NOT NULL,
  COL_NUM int NOT NULL,
  ORIGINAL_NAME varchar(100) NULL,
  COLUMN_NAME varchar(100) NULL,
  COLUMN_TYPE char(1) NULL,
  INCLUDE_COL char(1) NULL,
  KEY_COL varchar(2) NULL,
  COLUMN_CODE int NULL
);

-- Help definitions (CLS_TAB_EST): the table to list and the column to show; the table has NUM_DOC.
CREATE TABLE dbTAB_EST (
  ID_AYUDA int IDENTITY(1,1) PRIMARY KEY,
  DESCRIPCION varchar(100) NOT NULL,
  TABLA varchar(100) NOT NULL,
  CAMPO1 varchar(100) NOT NULL
);

-- Prompts asked when a book is imported with a common template (CLS_CONFIGIMPORTEXCEL).
CREATE TABLE dbCONF_IMPORTEXCEL (
  ID_DOC int NOT NULL,
  LISTORDER int NOT NULL,
  PROMPT varchar(100) NOT NULL,
  HELPID int NOT NULL
);

-- System settings. IMPORTEXCEL_BOOK: the book that holds the Excel import configuration (absent: the
-- import screens are not configured).
CREATE TABLE dbCONF_SISTEMA (
  CLAVE varchar(50) NOT NULL PRIMARY KEY,
  VALOR varchar(255) NULL
);

INSERT INTO dbUSUARIOS (LOGIN, PASSWORD, NOMBRE, INICIALES) VALUES ('LORVAVEX', NULL, 'Usuario del sistema', 'LVX');
