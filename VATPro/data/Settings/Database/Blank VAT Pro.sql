-- The blank VAT Pro database at schema version 21, from which the install step makes
-- "Blank VAT Pro.mdb" (a SQLite file read through the Access stand-in in stubs/OleDb).
-- The column types keep what Jet gives back: DATE/DATETIME read as dates, BIT as Yes/No
-- (new rows No), CURRENCY as Decimal, LONG as whole numbers; text compares ignoring case.
CREATE TABLE Version (Number LONG);
CREATE TABLE DataInitialised (IsInit BIT DEFAULT 0);
CREATE TABLE AddIns (aiID INTEGER PRIMARY KEY AUTOINCREMENT, addInRef TEXT(255) COLLATE NOCASE);
CREATE TABLE Senders (sndrID INTEGER PRIMARY KEY AUTOINCREMENT, SenderName TEXT(255) COLLATE NOCASE, HMRCAuth BIT DEFAULT 0,
  EncSenderPassword TEXT COLLATE NOCASE, EncSenderID TEXT(255) COLLATE NOCASE, EncSenderType TEXT(255) COLLATE NOCASE,
  EncAccessToken TEXT COLLATE NOCASE, EncRefreshToken TEXT COLLATE NOCASE, EncExpDateUTC TEXT(255) COLLATE NOCASE,
  IsDeleted BIT DEFAULT 0, AuthDate DATE, ExtRef TEXT(50) COLLATE NOCASE, EncARN TEXT(50) COLLATE NOCASE);
CREATE TABLE VatRegs (vrID INTEGER PRIMARY KEY AUTOINCREMENT, CompanyName TEXT(255) COLLATE NOCASE,
  EncContactTtl TEXT(255) COLLATE NOCASE, EncContactFore1 TEXT(255) COLLATE NOCASE, EncContactFore2 TEXT(255) COLLATE NOCASE,
  EncContactSur TEXT(255) COLLATE NOCASE, EnccontactTelNo TEXT(255) COLLATE NOCASE,
  EncCompanyAddress1 TEXT(255) COLLATE NOCASE, EncCompanyAddress2 TEXT(255) COLLATE NOCASE, EncCompanyAddress3 TEXT(255) COLLATE NOCASE,
  EncCompanyAddress4 TEXT(255) COLLATE NOCASE, EncCompanyPostcode TEXT(255) COLLATE NOCASE,
  EncBranchCode TEXT(255) COLLATE NOCASE, EncBranchPostCode TEXT(255) COLLATE NOCASE,
  VRN TEXT(50) COLLATE NOCASE, ImpFileLoc TEXT(255) COLLATE NOCASE, DoNotSubmit TEXT(50) COLLATE NOCASE, encPrincPlaceOfBus TEXT(255) COLLATE NOCASE,
  flatRate BIT DEFAULT 0, cashAcc BIT DEFAULT 0, retailSchm BIT DEFAULT 0, marginSchm BIT DEFAULT 0, partialExmpt BIT DEFAULT 0, goldSpecAccShm BIT DEFAULT 0,
  sndrID LONG, InActive BIT DEFAULT 0, ReportPeriod TEXT(50) COLLATE NOCASE, StartMonth LONG, LastMissInvNo LONG,
  EncVatRegDate TEXT(50) COLLATE NOCASE, ClientType TEXT(1) COLLATE NOCASE, EncInvID TEXT(200) COLLATE NOCASE);
CREATE TABLE VATReturns (vatRetID INTEGER PRIMARY KEY AUTOINCREMENT, vatRegistrationID LONG,
  periodStartDate DATE, periodEndDate DATE, returnDueDate DATE, encnotes TEXT COLLATE NOCASE,
  encVATSales TEXT(255) COLLATE NOCASE, encVATAquisitions TEXT(255) COLLATE NOCASE, encVATTotal TEXT(255) COLLATE NOCASE,
  encVATPurchases TEXT(255) COLLATE NOCASE, encVATNet TEXT(255) COLLATE NOCASE, enctotalSales TEXT(255) COLLATE NOCASE,
  enctotalPurchases TEXT(255) COLLATE NOCASE, enctotalSupplies TEXT(255) COLLATE NOCASE, enctotalAquisitions TEXT(255) COLLATE NOCASE,
  encAdjVATSales TEXT(255) COLLATE NOCASE, encAdjVATPurchases TEXT(255) COLLATE NOCASE,
  encAdjTotalSales TEXT(255) COLLATE NOCASE, encAdjTotalPurchases TEXT(255) COLLATE NOCASE,
  encActVATSales TEXT(255) COLLATE NOCASE, encActVATPurchases TEXT(255) COLLATE NOCASE,
  encActTotalSales TEXT(255) COLLATE NOCASE, encActTotalPurchases TEXT(255) COLLATE NOCASE,
  submittedDate DATE, calcVatTots BIT DEFAULT 0, IsSubmitted BIT DEFAULT 0, processingDate DATE,
  PaymentIndicator TEXT(50) COLLATE NOCASE, formBundleNumber TEXT(50) COLLATE NOCASE, chargeRefNumber TEXT(50) COLLATE NOCASE,
  PeriodKey TEXT(50) COLLATE NOCASE, Status TEXT(50) COLLATE NOCASE,
  IsMTDSub BIT DEFAULT 0, PaytDueDate DATE, VATDecRef TEXT(50) COLLATE NOCASE, PaytNotNarr TEXT COLLATE NOCASE, NetVATDue CURRENCY,
  NilPaytInd BIT DEFAULT 0, RepaytInd BIT DEFAULT 0, DDColDate DATE, DDInstrStat TEXT(255) COLLATE NOCASE, AASBalPayt CURRENCY,
  InfNotNarr TEXT COLLATE NOCASE, ImportID LONG, EncAdjReason TEXT COLLATE NOCASE);
CREATE TABLE Sales (salesID INTEGER PRIMARY KEY AUTOINCREMENT, vatRegID LONG, vatRetID LONG, InvoiceNo TEXT(255) COLLATE NOCASE,
  encsalesDesc TEXT COLLATE NOCASE, invDate DATE, encnetAmt TEXT(255) COLLATE NOCASE, encvatAmt TEXT(255) COLLATE NOCASE,
  encgrossAmt TEXT(255) COLLATE NOCASE, vatRate DOUBLE, encsalesNotes TEXT COLLATE NOCASE, toECMbrState BIT DEFAULT 0,
  PaytDate DATETIME, ImportID LONG, TxnCode TEXT(10) COLLATE NOCASE);
CREATE TABLE Purchases (purchaseID INTEGER PRIMARY KEY AUTOINCREMENT, vatRegID LONG, vatRetID LONG, InvoiceNo TEXT(255) COLLATE NOCASE,
  encpurchaseDesc TEXT COLLATE NOCASE, invDate DATE, encnetAmt TEXT(255) COLLATE NOCASE, encgrossAmt TEXT(255) COLLATE NOCASE,
  vatRate DOUBLE, encpurchaseNotes TEXT COLLATE NOCASE, toECMbrState BIT DEFAULT 0,
  encRecVAT TEXT(255) COLLATE NOCASE, encNonRecVAT TEXT(255) COLLATE NOCASE, OverSeasServTxn BIT DEFAULT 0,
  PaytDate DATETIME, ImportID LONG, TxnCode TEXT(10) COLLATE NOCASE);
CREATE TABLE submission (subID INTEGER PRIMARY KEY AUTOINCREMENT, vatRetID LONG, VRN TEXT(9) COLLATE NOCASE, vatRegID LONG, sndrID LONG,
  SenderName TEXT(50) COLLATE NOCASE, encCorrID TEXT COLLATE NOCASE, encRecID TEXT COLLATE NOCASE, subTimeStamp DATE,
  subSignature TEXT COLLATE NOCASE, ErrorMsg TEXT COLLATE NOCASE, IsSuccess BIT DEFAULT 0, IsTest BIT DEFAULT 0,
  flatRate BIT DEFAULT 0, cashAcc BIT DEFAULT 0, retailSchm BIT DEFAULT 0, marginSchm BIT DEFAULT 0, partialExmpt BIT DEFAULT 0, goldSpecAccShm BIT DEFAULT 0,
  RecFile TEXT(255) COLLATE NOCASE);
CREATE TABLE Import (impID INTEGER PRIMARY KEY AUTOINCREMENT, ImpFileName TEXT(255) COLLATE NOCASE, ImpType TEXT(10) COLLATE NOCASE, ImpDate DATE);
CREATE TABLE ProcFuncs (pfID INTEGER PRIMARY KEY AUTOINCREMENT, pfRef TEXT(50) COLLATE NOCASE, pfDesc TEXT(255) COLLATE NOCASE, pfEnabled BIT DEFAULT 0);
CREATE TABLE TxnCodes (tcID INTEGER PRIMARY KEY AUTOINCREMENT, tcRef TEXT(10) COLLATE NOCASE, tcDesc TEXT(100) COLLATE NOCASE,
  tcAltRef TEXT(100) COLLATE NOCASE, tcPorS TEXT(1) COLLATE NOCASE, tcNotes TEXT(255) COLLATE NOCASE, tcVATRetEntry TEXT(255) COLLATE NOCASE);
CREATE TABLE Invitation (InvID INTEGER PRIMARY KEY AUTOINCREMENT, vatRegID LONG, SndrID LONG, InvitationID TEXT(255) COLLATE NOCASE);
INSERT INTO Version (Number) VALUES (21);
-- The transaction codes the VAT return works its boxes from (a blank code counts as SRS or SRP).
INSERT INTO TxnCodes (tcRef, tcDesc, tcPorS, tcVATRetEntry) VALUES
  ('SRS', 'Standard rated sales', 'S', 'Box 1 (VAT), Box 6 (net)'),
  ('LRS', 'Lower rated sales', 'S', 'Box 1 (VAT), Box 6 (net)'),
  ('ZRS', 'Zero rated sales', 'S', 'Box 6 (net)'),
  ('EXS', 'Exempt sales', 'S', 'Box 6 (net)'),
  ('EZS', 'Zero rated sales of services to the EC', 'S', 'Box 6 (net)'),
  ('EZG', 'Zero rated sales of goods to the EC', 'S', 'Box 6 (net), Box 8 (net)'),
  ('RCS', 'Reverse charge sales', 'S', 'Box 6 (net)'),
  ('SRP', 'Standard rated purchases', 'P', 'Box 4 (recoverable VAT), Box 7 (net)'),
  ('LRP', 'Lower rated purchases', 'P', 'Box 4 (recoverable VAT), Box 7 (net)'),
  ('ZRP', 'Zero rated purchases', 'P', 'Box 7 (net)'),
  ('EXP', 'Exempt purchases', 'P', 'Box 7 (net)'),
  ('ESP', 'Standard rated purchases of goods from the EC', 'P', 'Box 2 (all VAT), Box 4 (recoverable VAT), Box 7 (net), Box 9 (net)'),
  ('EZP', 'Zero rated purchases of goods from the EC', 'P', 'Box 7 (net), Box 9 (net)'),
  ('RCP', 'Reverse charge purchases', 'P', 'Box 1 (all VAT), Box 4 (recoverable VAT), Box 7 (net)'),
  ('RGP', 'Reverse charge purchases of goods', 'P', 'Box 1 (all VAT), Box 4 (recoverable VAT), Box 6 (net), Box 7 (net)'),
  ('RSP', 'Reverse charge purchases of services', 'P', 'Box 1 (all VAT), Box 4 (recoverable VAT), Box 6 (net), Box 7 (net)');
