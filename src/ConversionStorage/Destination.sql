-- Destination database of the conversion: every table and column that the program's SQL and the
-- ConversionStorage providers use, and the lookup rows the program reads but never writes.
-- ConversionKey, ConversionLog and ConvReviewMissingDocsDB are not here: the program creates them
-- itself when they are missing (frmMain.Convert.vb). Text widths follow the validators' length checks.

-- Settings and lookups
CREATE TABLE Options ([OptionID] int IDENTITY(1,1) PRIMARY KEY, [OptionKey] varchar(100), [OptionValue] varchar(1000));
CREATE TABLE Departments ([DeptID] int IDENTITY(1,1) PRIMARY KEY, [DeptName] varchar(50), [DocNumberFormat] varchar(50));
CREATE TABLE Instruments ([InstrumentID] int IDENTITY(1,1) PRIMARY KEY, [Code] varchar(15), [Name] varchar(50));
CREATE TABLE DeptInstruments ([DeptID] int, [InstrumentID] int);
CREATE TABLE States ([StateID] int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(50), [Abbreviation] varchar(2));
CREATE TABLE ZipCodes ([Zip] varchar(10), [City] varchar(50), [State] varchar(2));
CREATE TABLE Cities ([CityID] int IDENTITY(1,1) PRIMARY KEY, [CityName] varchar(50), [CityCode] varchar(10));
CREATE TABLE Users ([UserID] int IDENTITY(1,1) PRIMARY KEY, [UserName] varchar(50), [fullName] varchar(100));
CREATE TABLE BookTypes ([BookTypeID] int IDENTITY(1,1) PRIMARY KEY, [TypeName] varchar(50));
CREATE TABLE BookVault ([BookVaultID] int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(100), [ParentID] int);
CREATE TABLE HistoricalIndexListings ([HistoricalIndexListingID] int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(100), [ParentID] int);
CREATE TABLE FeeStructures ([FeeStructureID] int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(50));
CREATE TABLE CustomFieldGroups ([FieldGroupID] int IDENTITY(1,1) PRIMARY KEY, [GroupName] varchar(100));
CREATE TABLE CustomFields ([FieldID] int IDENTITY(1,1) PRIMARY KEY, [FieldGroupID] int, [FieldName] varchar(100));
CREATE TABLE MarriageProofTypes ([ProofTypeID] int IDENTITY(1,1) PRIMARY KEY, [Proof] varchar(50));
CREATE TABLE MarriageRaces ([RaceID] int IDENTITY(1,1) PRIMARY KEY, [Race] varchar(50));
CREATE TABLE MarriageEndReasons ([ReasonID] int IDENTITY(1,1) PRIMARY KEY, [Reason] varchar(50));
CREATE TABLE Titles ([TitleID] int IDENTITY(1,1) PRIMARY KEY, [IssueDate] datetime, [Cancelled] bit);
CREATE TABLE TitleLiens ([TitleLienID] int IDENTITY(1,1) PRIMARY KEY);

-- Records
CREATE TABLE Customers ([CustomerID] int IDENTITY(1,1) PRIMARY KEY, [Name] varchar(100), [Address1] varchar(100), [Address2] varchar(100),
    [City] varchar(50), [State] varchar(50), [Zip] varchar(20), [Phone] varchar(50), [Fax] varchar(50), [EMail] varchar(100), [Contact] varchar(100),
    [Credit] bit, [Debit] bit, [ExternalID] varchar(50));
CREATE TABLE Receipts ([ReceiptID] int IDENTITY(1,1) PRIMARY KEY, [ReceiptNumber] varchar(20), [ReceiptDateTime] datetime, [CreateDateTime] datetime, [Amount] money);
CREATE TABLE ReceiptItems ([ReceiptItemID] int IDENTITY(1,1) PRIMARY KEY, [ReceiptID] int, [DocID] int, [InstrumentID] int, [DepartmentID] int, [Amount] money);
CREATE TABLE Transactions ([TransactionID] int IDENTITY(1,1) PRIMARY KEY, [ReceiptID] int, [DocID] int, [Amount] money, [TransactionDate] datetime);
CREATE TABLE EventLogs ([EventLogID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [DocNumber] varchar(50), [EventType] int, [EventSection] int, [EventDateTime] datetime);
-- DocNumberPadded is DocNumber zero-padded to 20 characters, written by the Documents provider.
CREATE TABLE Documents ([DocID] int IDENTITY(1,1) PRIMARY KEY, [DocNumber] varchar(20), [DocNumberPadded] varchar(20), [DocumentDate] datetime,
    [RecordDateTime] datetime, [DepartmentID] int, [CustomerID] int, [ReceiptID] int, [ReceivedFrom] varchar(50), [ReturnTo] varchar(50),
    [ReturnAdd1] varchar(50), [ReturnAdd2] varchar(50), [ReturnCity] varchar(50), [ReturnState] varchar(2), [ReturnZip] varchar(10),
    [DateReturned] datetime, [Pages] int, [Notes] varchar(MAX), [Consideration] money, [Paid] money, [MortgageAmount] money,
    [UCCDesc] varchar(40), [ReleasedBy] varchar(20), [FileNumber] varchar(20), [TitleNumber] varchar(10), [CreateDateTime] datetime,
    [CreatorID] int, [LastModDateTime] datetime, [LastModID] int, [ValidatedDate] datetime, [ExpirationDate] datetime, [eRecorded] bit);
CREATE TABLE DocInstruments ([DocInstrumentID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [InstrumentID] int, [Book] varchar(30), [Page] varchar(10), [VolCert] varchar(10));
CREATE TABLE Parties ([PartyID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [PartyName] varchar(70), [PartyType] int, [SortOrder] int);
CREATE TABLE Subdivisions ([SubdivisionID] int IDENTITY(1,1) PRIMARY KEY, [SubdivisionName] varchar(70), [SubCode] varchar(10), [Description] varchar(50), [CityID] int);
CREATE TABLE Legals ([LegalID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [Sort] int, [Legal] varchar(1024), [Notes] varchar(MAX), [Lot] varchar(10),
    [Block] varchar(4), [Twp] varchar(7), [Rge] varchar(7), [Sec] varchar(2), [SubdivisionID] int, [CityID] int, [AbstractNumber] int,
    [SurveyName] varchar(256), [Page] int, [Custom1] varchar(20), [Custom2] varchar(20), [Custom3] varchar(20), [LegalCompare] bigint);
CREATE TABLE RelatedDocs ([RelationID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [RelatedDocID] int, [RelatedDocNumber] varchar(20), [RelatedBook] varchar(30), [RelatedPage] varchar(10));
CREATE TABLE Images ([ImageID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [PageNumber] int, [FileName] varchar(30), [RelativePath] varchar(30));
CREATE TABLE CustomFieldValues ([CustomFieldValueID] int IDENTITY(1,1) PRIMARY KEY, [FieldID] int, [DocID] int, [FieldValue] varchar(MAX));
CREATE TABLE BirthAndDeath ([BirthAndDeathID] int IDENTITY(1,1) PRIMARY KEY, [DocID] int, [RecordType] varchar(10), [LastName] varchar(100),
    [FirstName] varchar(100), [MiddleName] varchar(100), [Suffix] varchar(25), [FatherName] varchar(150), [MotherName] varchar(150),
    [Gender] varchar(10), [SSN] varchar(255), [BirthDate] datetime, [DeathDate] datetime, [City] varchar(100), [County] varchar(100),
    [PlaceOfDeath] varchar(150), [Cemetery] varchar(150), [Plot] varchar(50), [Informant] varchar(150));

-- Marriage licenses, their parties (Type 1 groom, 2 bride), the parties' parents and the witnesses
-- (Type 1 witness ... 4 officiant)
CREATE TABLE MarriageLicenses ([LicenseID] int IDENTITY(1,1) PRIMARY KEY, [LicenseNumber] varchar(20), [DocID] int, [RecordedDocID] int,
    [ApplicationDate] datetime, [MarriageDate] datetime, [IssueDate] datetime, [IssuedBy] int, [IssuedByTitle] varchar(100),
    [IssuedByCounty] varchar(100), [CeremonyType] varchar(50), [AreApplicantsRelated] bit, [MaritalStatus] varchar(50), [HowRelated] varchar(50),
    [CeremonyCity] varchar(100), [CeremonyCounty] varchar(100), [CeremonyState] int, [ReturnedDate] datetime, [ReturnedBy] int,
    [ReturnedByTitle] varchar(150), [ResidenceStreet] varchar(250), [ResidenceCity] varchar(250), [ResidenceState] int, [ResidenceZip] varchar(20),
    [HadCounciling] bit, [MarriageLocation] varchar(100), [RecordedDate] datetime, [RecordedBy] int, [RecordeByTitle] varchar(150),
    [FiveDayWaiver] bit, [ThreeDayWaiver] bit, [CeremonyPerformedBy] varchar(150), [MailToStreet] varchar(250), [MailToCity] varchar(250),
    [MailToState] int, [MailToZip] varchar(20), [IsResident] bit, [MOMSApplicationID] varchar(25), [MasterControlNumber] varchar(50),
    [ContactEmailAddress] varchar(100), [LastModDateTime] datetime);
CREATE TABLE MarriageParties ([PartyID] int IDENTITY(1,1) PRIMARY KEY, [LicenseID] int, [Type] int, [FirstName] varchar(250), [MiddleName] varchar(150),
    [LastName] varchar(250), [MaidenName] varchar(250), [Suffix] varchar(25), [SSN] varchar(255), [Street] varchar(150), [City] varchar(150),
    [State] int, [Zip] varchar(50), [POB] int, [DOB] datetime, [MarrigeCount] int, [DateEnded] datetime, [Education] int, [College] int,
    [EndReasonID] int, [RaceID] int, [ProofTypeID] int, [BirthPlace] varchar(150), [CourtType] varchar(50), [PreviousMarriageLocation] varchar(150),
    [ResidenceCounty] varchar(100), [ProofDescription] varchar(250), [BirthName] varchar(50), [AltFirstName] varchar(250),
    [AltMiddleName] varchar(150), [AltLastName] varchar(150), [HasFelonyConviction] bit, [FelonyLocation] varchar(250),
    [ApproximateEndDate] varchar(50), [IsFirstMarriage] bit, [PreviousPartner] varchar(250), [Classification] int, [Gender] int, [ProofAge] int,
    [RelatedToApplicant] bit, [DelinquentSupport] bit, [DivorcedLast30] bit, [EmailAddress] varchar(100), [Telephone] varchar(20),
    [BirthCounty] varchar(150), [BirthCity] varchar(150), [EitherMarried] bit, [OtherNotMarried] bit, [VoluntaryContribution] bit);
CREATE TABLE MarriagePartyParents ([ParentID] int IDENTITY(1,1) PRIMARY KEY, [PartyID] int, [Type] int, [FirstName] varchar(50), [MiddleName] varchar(50),
    [LastName] varchar(50), [FullName] varchar(150), [MaidenName] varchar(100), [POB] int, [Location] varchar(50), [Address] varchar(150),
    [City] varchar(50), [State] int, [Zip] varchar(20));
CREATE TABLE MarriageWitnesses ([WitnessID] int IDENTITY(1,1) PRIMARY KEY, [LicenseID] int, [Type] int, [Name] varchar(100), [FirstName] varchar(100),
    [LastName] varchar(100), [Title] varchar(100), [CredentialsRecorded] varchar(100), [Street] varchar(100), [City] varchar(100), [State] int,
    [Zip] varchar(20), [County] varchar(50), [TelephoneNumber] varchar(20));

-- Lookup rows: the image root (the program appends \Images\; a folder under the working folder
-- until the county sets its own, written with ./ so that Mono maps the backslashes after it),
-- the departments of modMain.vb's *_DEPT_NAME constants, the instrument codes the sections use
-- or fall back to (DEATHCERT is left out: the Instruments section inserts it), and the states.
INSERT INTO Options ([OptionKey], [OptionValue]) VALUES ('resource_path', './Resources');
INSERT INTO Departments ([DeptName]) VALUES ('OPR'), ('MARRIAGE'), ('BIRTH'), ('DEATH'), ('MILITARY DISCHARGE'), ('BRANDS');
INSERT INTO Instruments ([Code], [Name]) VALUES ('MISC', 'MISCELLANEOUS'), ('BC', 'BIRTH CERTIFICATE'), ('MLI', 'MARRIAGE LICENSE'), ('MID', 'MILITARY DISCHARGE');
INSERT INTO States ([Name], [Abbreviation]) VALUES ('Alabama', 'AL'), ('Alaska', 'AK'), ('Arizona', 'AZ'), ('Arkansas', 'AR'),
    ('California', 'CA'), ('Colorado', 'CO'), ('Connecticut', 'CT'), ('Delaware', 'DE'), ('District of Columbia', 'DC'), ('Florida', 'FL'),
    ('Georgia', 'GA'), ('Hawaii', 'HI'), ('Idaho', 'ID'), ('Illinois', 'IL'), ('Indiana', 'IN'), ('Iowa', 'IA'), ('Kansas', 'KS'),
    ('Kentucky', 'KY'), ('Louisiana', 'LA'), ('Maine', 'ME'), ('Maryland', 'MD'), ('Massachusetts', 'MA'), ('Michigan', 'MI'),
    ('Minnesota', 'MN'), ('Mississippi', 'MS'), ('Missouri', 'MO'), ('Montana', 'MT'), ('Nebraska', 'NE'), ('Nevada', 'NV'),
    ('New Hampshire', 'NH'), ('New Jersey', 'NJ'), ('New Mexico', 'NM'), ('New York', 'NY'), ('North Carolina', 'NC'), ('North Dakota', 'ND'),
    ('Ohio', 'OH'), ('Oklahoma', 'OK'), ('Oregon', 'OR'), ('Pennsylvania', 'PA'), ('Rhode Island', 'RI'), ('South Carolina', 'SC'),
    ('South Dakota', 'SD'), ('Tennessee', 'TN'), ('Texas', 'TX'), ('Utah', 'UT'), ('Vermont', 'VT'), ('Virginia', 'VA'), ('Washington', 'WA'),
    ('West Virginia', 'WV'), ('Wisconsin', 'WI'), ('Wyoming', 'WY');
