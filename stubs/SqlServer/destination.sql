-- Stand-in for the destination SQL Server database (SQLite DDL): the tables and columns the program
-- writes or reads (ConversionKey the program creates itself), and the fixed lookup rows it reads.
-- Names that SQL Server compares without case are declared COLLATE NOCASE.
CREATE TABLE Customers (CustomerID INTEGER PRIMARY KEY, Name TEXT, Address1 TEXT, Address2 TEXT, City TEXT, State TEXT, Zip TEXT, Phone TEXT, Fax TEXT, Email TEXT, Credit INTEGER, Debit INTEGER, PrintReturnLabels INTEGER, ExternalID TEXT);
CREATE TABLE Users (UserID INTEGER PRIMARY KEY, UserName TEXT COLLATE NOCASE, FullName TEXT, Password TEXT, CashdrawerID INTEGER, Active INTEGER);
CREATE TABLE Subdivisions (SubdivisionID INTEGER PRIMARY KEY, SubdivisionName TEXT, SubCode TEXT, Condo INTEGER, JurisdictionID INTEGER);
CREATE TABLE PartyLookups (PartyLookupID INTEGER PRIMARY KEY, Code TEXT, Name TEXT);
CREATE TABLE Instruments (InstrumentID INTEGER PRIMARY KEY, Code TEXT COLLATE NOCASE, Name TEXT COLLATE NOCASE);
CREATE TABLE Receipts (ReceiptID INTEGER PRIMARY KEY, ReceiptNumber TEXT COLLATE NOCASE, ExternalID TEXT, ReceivedFrom TEXT, ReceiptDate DATETIME, Amount DECIMAL);
CREATE TABLE Documents (DocID INTEGER PRIMARY KEY, DocNumber TEXT COLLATE NOCASE, DepartmentID INTEGER, Pages INTEGER, DocumentDate DATETIME, RecordDateTime DATETIME, CustomerID INTEGER, Notes TEXT, Consideration DECIMAL, UCCDesc TEXT, ReturnTo TEXT, ReturnAdd1 TEXT, ReturnAdd2 TEXT, ReturnCity TEXT, ReturnState TEXT, ReturnZip TEXT, DateReturned DATETIME, FileNumber TEXT, CreateDateTime DATETIME, CreatorID INTEGER, LastModDateTime DATETIME, LastModID INTEGER, PrintReturnLabel INTEGER, eRecorded INTEGER, ReceiptID INTEGER);
CREATE TABLE DocInstruments (DocInstrumentID INTEGER PRIMARY KEY, DocID INTEGER, InstrumentID INTEGER, Book TEXT COLLATE NOCASE, Page TEXT COLLATE NOCASE);
CREATE TABLE ReceiptItems (ReceiptItemID INTEGER PRIMARY KEY, ReceiptID INTEGER, DocID INTEGER, InstrumentID INTEGER, ChargeTotal DECIMAL);
CREATE TABLE Transactions (TransactionID INTEGER PRIMARY KEY, ReceiptID INTEGER, ReceiptItemID INTEGER, DocID INTEGER, Amount DECIMAL, PaymentType TEXT);
CREATE TABLE EventLog (EventID INTEGER PRIMARY KEY, Title TEXT, UserID INTEGER, EventDateTime DATETIME, Details TEXT, ItemType INTEGER, ItemID INTEGER, Workstation TEXT, WorkflowTaskID INTEGER);
CREATE TABLE Parties (PartyID INTEGER PRIMARY KEY, DocID INTEGER, PartyName TEXT, PartyType INTEGER, SortOrder INTEGER);
CREATE TABLE Legals (LegalID INTEGER PRIMARY KEY, DocID INTEGER, Legal TEXT, Lot TEXT, Block TEXT, LegalSort INTEGER, Twp TEXT, Rge TEXT, Sec TEXT, SubdivisionID INTEGER, Notes TEXT);
CREATE TABLE AssessorNumbers (AssessorNumberID INTEGER PRIMARY KEY, DocID INTEGER, AssessorNumber TEXT);
CREATE TABLE RelatedDocuments (RelatedDocumentID INTEGER PRIMARY KEY, DocID INTEGER, RelatedDocID INTEGER, RelatedDocNumber TEXT, RelatedBook TEXT, RelatedPage TEXT);
CREATE TABLE MarriageApplications (MarriageApplicationID INTEGER PRIMARY KEY, DocNumber TEXT, CeremonyDate DATETIME, RecordingCountyName TEXT, CeremonyType TEXT, AreApplicantsRelated TEXT, HowRelated TEXT, GroomFirstName TEXT, GroomMiddleName TEXT, GroomLastName TEXT, BrideFirstName TEXT, BrideMiddleName TEXT, BrideLastName TEXT, BrideLastNameAtBirth TEXT, GroomSSN TEXT, BrideSSN TEXT, GroomStreetAddress TEXT, BrideStreetAddress TEXT, GroomCity TEXT, BrideCity TEXT, GroomState TEXT, BrideState TEXT, GroomZip TEXT, BrideZip TEXT, GroomPOB TEXT, BridePOB TEXT, GroomDOB DATETIME, BrideDOB DATETIME, GroomDivorceDate DATETIME, BrideDivorceDate DATETIME, GroomProofType INTEGER, BrideProofType INTEGER, GroomBirthCity TEXT, GroomBirthState TEXT, BrideBirthCity TEXT, BrideBirthState TEXT, GroomCourtType TEXT, BrideCourtType TEXT, GroomDivorcePlace TEXT, BrideDivorcePlace TEXT, GroomOtherSpecify TEXT, BrideOtherSpecify TEXT, GroomEndReasonID INTEGER, BrideEndReason INTEGER, GroomFatherName TEXT, GroomMotherName TEXT, GroomGuardianName TEXT, BrideFatherName TEXT, BrideMotherName TEXT, BrideGuardianName TEXT, GroomFatherCity TEXT, GroomFatherState TEXT, GroomMotherCity TEXT, GroomMotherState TEXT, GroomGuardianCity TEXT, GroomGuardianState TEXT, BrideFatherCity TEXT, BrideFatherState TEXT, BrideMotherCity TEXT, BrideMotherState TEXT, BrideGuardianCity TEXT, BrideGuardianState TEXT);
CREATE TABLE Options (OptionKey TEXT COLLATE NOCASE, OptionValue TEXT);
CREATE TABLE States (Abbreviation TEXT COLLATE NOCASE, Name TEXT COLLATE NOCASE);

-- The folder of the destination product's resources: point it at a folder before converting images.
INSERT INTO Options (OptionKey, OptionValue) VALUES ('resource_path', '');
INSERT INTO States (Abbreviation, Name) VALUES
  ('AL', 'Alabama'),
  ('AK', 'Alaska'),
  ('AZ', 'Arizona'),
  ('AR', 'Arkansas'),
  ('CA', 'California'),
  ('CO', 'Colorado'),
  ('CT', 'Connecticut'),
  ('DE', 'Delaware'),
  ('DC', 'District of Columbia'),
  ('FL', 'Florida'),
  ('GA', 'Georgia'),
  ('HI', 'Hawaii'),
  ('ID', 'Idaho'),
  ('IL', 'Illinois'),
  ('IN', 'Indiana'),
  ('IA', 'Iowa'),
  ('KS', 'Kansas'),
  ('KY', 'Kentucky'),
  ('LA', 'Louisiana'),
  ('ME', 'Maine'),
  ('MD', 'Maryland'),
  ('MA', 'Massachusetts'),
  ('MI', 'Michigan'),
  ('MN', 'Minnesota'),
  ('MS', 'Mississippi'),
  ('MO', 'Missouri'),
  ('MT', 'Montana'),
  ('NE', 'Nebraska'),
  ('NV', 'Nevada'),
  ('NH', 'New Hampshire'),
  ('NJ', 'New Jersey'),
  ('NM', 'New Mexico'),
  ('NY', 'New York'),
  ('NC', 'North Carolina'),
  ('ND', 'North Dakota'),
  ('OH', 'Ohio'),
  ('OK', 'Oklahoma'),
  ('OR', 'Oregon'),
  ('PA', 'Pennsylvania'),
  ('RI', 'Rhode Island'),
  ('SC', 'South Carolina'),
  ('SD', 'South Dakota'),
  ('TN', 'Tennessee'),
  ('TX', 'Texas'),
  ('UT', 'Utah'),
  ('VT', 'Vermont'),
  ('VA', 'Virginia'),
  ('WA', 'Washington'),
  ('WV', 'West Virginia'),
  ('WI', 'Wisconsin'),
  ('WY', 'Wyoming');
