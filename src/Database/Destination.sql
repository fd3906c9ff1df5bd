-- Destination recording database: the tables the conversion writes and reads, with the seed rows
-- the conversion needs (departments, the CONVERSION and Marriage License instruments, states).
-- ConversionKey, ConversionLog and ConvReviewMissingDocsDB are created by the conversion itself.

CREATE TABLE Departments (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DeptName] varchar(50)
);
GO

CREATE TABLE States (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Abbrev] varchar(2),
    [Name] varchar(50)
);
GO

CREATE TABLE Options (
    [Name] varchar(100) NOT NULL PRIMARY KEY,
    [Value] varchar(255)
);
GO

CREATE TABLE EventLogs (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocID] int,
    [DocNumber] varchar(50),
    [EventTypeID] int,
    [UserID] int,
    [EventDateTime] datetime
);
GO

CREATE TABLE ReceiptItems (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReceiptID] int,
    [DocID] int,
    [InstrumentID] int,
    [DepartmentID] int,
    [Amount] decimal(18,2)
);
GO

CREATE TABLE Transactions (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReceiptID] int,
    [DocID] int,
    [Amount] decimal(18,2),
    [TransactionDateTime] datetime
);
GO

CREATE TABLE Instruments (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] varchar(255),
    [Code] varchar(255),
    [DepartmentID] int
);
GO

CREATE TABLE Subdivisions (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [Name] varchar(255),
    [Code] varchar(255)
);
GO

CREATE TABLE Customers (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [CustName] varchar(255),
    [CustAddress1] varchar(255),
    [CustAddress2] varchar(255),
    [CustCity] varchar(255),
    [CustState] varchar(255),
    [CustZip] varchar(255),
    [CustPhone] varchar(255),
    [CustFax] varchar(255),
    [CustEmail] varchar(255),
    [CustCredit] bit,
    [CustDebit] bit,
    [CustPrintReturnLabels] bit,
    [ExternalID] varchar(255),
    [Contact] varchar(255),
    [Notes] varchar(MAX)
);
GO

CREATE TABLE Documents (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocNumber] varchar(255),
    [DocumentDate] datetime,
    [RecordDateTime] datetime,
    [DepartmentID] int,
    [CustomerID] int,
    [ReceiptID] int,
    [ReceivedFrom] varchar(255),
    [ReturnTo] varchar(255),
    [ReturnAdd1] varchar(255),
    [ReturnAdd2] varchar(255),
    [ReturnCity] varchar(255),
    [ReturnState] varchar(255),
    [ReturnZip] varchar(255),
    [DateReturned] datetime,
    [Pages] int,
    [Notes] varchar(MAX),
    [Consideration] decimal(18,2),
    [UCCDesc] varchar(255),
    [ReleasedBy] varchar(255),
    [FileNumber] varchar(255),
    [TitleNumber] varchar(255),
    [CreateDateTime] datetime,
    [CreatorID] int,
    [LastModDateTime] datetime,
    [LastModID] int,
    [ValidatedDate] datetime,
    [Paid] decimal(18,2),
    [ExpirationDate] datetime,
    [MortgageAmount] decimal(18,2),
    [eRecorded] bit,
    [Exempt] bit,
    [Charged] bit
);
GO

CREATE TABLE DocumentInstruments (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocumentId] int,
    [InstrumentId] int,
    [Book] varchar(255),
    [Page] varchar(255),
    [VolCert] varchar(255)
);
GO

CREATE TABLE Receipts (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [ReceiptNumber] varchar(255),
    [ReceiptDateTime] datetime,
    [CreateDateTime] datetime,
    [Amount] decimal(18,2)
);
GO

CREATE TABLE Parties (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocID] int,
    [Name] varchar(255),
    [PartyType] int,
    [SortOrder] int
);
GO

CREATE TABLE Legals (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocID] int,
    [AbstractNumber] int,
    [Block] varchar(255),
    [CityID] int,
    [Custom1] varchar(255),
    [Custom2] varchar(255),
    [Custom3] varchar(255),
    [Legal] varchar(MAX),
    [LegalCompare] bigint,
    [LegalSort] int,
    [Lot] varchar(255),
    [Notes] varchar(MAX),
    [Page] int,
    [Rge] varchar(255),
    [Sec] varchar(255),
    [SubdivisionID] int,
    [SurveyName] varchar(255),
    [Twp] varchar(255)
);
GO

CREATE TABLE RelatedDocuments (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocID] int,
    [RelatedDocID] int,
    [RelatedDocNumber] varchar(255),
    [RelatedBook] varchar(255),
    [RelatedPage] varchar(255)
);
GO

CREATE TABLE MarriageLicenses (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LicenseNumber] varchar(255),
    [DocID] int,
    [RecordedDocID] int,
    [ApplicationDate] datetime,
    [MarriageDate] datetime,
    [IssuedBy] int,
    [IssuedByTitle] varchar(255),
    [IssuedByCounty] varchar(255),
    [CeremonyType] varchar(255),
    [AreApplicantsRelated] bit,
    [MaritalStatus] varchar(255),
    [HowRelated] varchar(255),
    [CeremonyCity] varchar(255),
    [CeremonyCounty] varchar(255),
    [CeremonyState] int,
    [ReturnedDate] datetime,
    [ReturnedBy] int,
    [ReturnedByTitle] varchar(255),
    [ResidenceStreet] varchar(255),
    [ResidenceCity] varchar(255),
    [ResidenceState] int,
    [ResidenceZip] varchar(255),
    [HadCounciling] bit,
    [IssueDate] datetime,
    [MarriageLocation] varchar(255),
    [RecordedDate] datetime,
    [RecordedBy] int,
    [RecordeByTitle] varchar(255),
    [FiveDayWaiver] bit,
    [ThreeDayWaiver] bit,
    [CeremonyPerformedBy] varchar(255),
    [MailToStreet] varchar(255),
    [MailToCity] varchar(255),
    [MailToState] int,
    [MailToZip] varchar(255),
    [IsResident] bit,
    [MOMSApplicationID] varchar(255),
    [MasterControlNumber] varchar(255),
    [ContactEmailAddress] varchar(255),
    [LastModDateTime] datetime
);
GO

CREATE TABLE MarriageParties (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LicenseID] int,
    [Type] int,
    [FirstName] varchar(255),
    [MiddleName] varchar(255),
    [LastName] varchar(255),
    [MaidenName] varchar(255),
    [SSN] varchar(255),
    [Street] varchar(255),
    [City] varchar(255),
    [State] int,
    [Zip] varchar(255),
    [POB] int,
    [DOB] datetime,
    [MarrigeCount] int,
    [DateEnded] datetime,
    [Education] int,
    [College] int,
    [EndReasonID] int,
    [RaceID] int,
    [ProofTypeID] int,
    [BirthPlace] varchar(255),
    [CourtType] varchar(255),
    [PreviousMarriageLocation] varchar(255),
    [ResidenceCounty] varchar(255),
    [ProofDescription] varchar(255),
    [BirthName] varchar(255),
    [AltFirstName] varchar(255),
    [AltMiddleName] varchar(255),
    [AltLastName] varchar(255),
    [HasFelonyConviction] bit,
    [FelonyLocation] varchar(255),
    [ApproximateEndDate] varchar(255),
    [IsFirstMarriage] bit,
    [PreviousPartner] varchar(255),
    [Classification] int,
    [Gender] int,
    [ProofAge] int,
    [RelatedToApplicant] bit,
    [DelinquentSupport] bit,
    [DivorcedLast30] bit,
    [EmailAddress] varchar(255),
    [Telephone] varchar(255),
    [BirthCounty] varchar(255),
    [BirthCity] varchar(255),
    [EitherMarried] bit,
    [OtherNotMarried] bit,
    [VoluntaryContribution] bit,
    [Suffix] varchar(255)
);
GO

CREATE TABLE MarriagePartyParents (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PartyID] int,
    [Type] int,
    [FirstName] varchar(255),
    [MiddleName] varchar(255),
    [LastName] varchar(255),
    [FullName] varchar(255),
    [MaidenName] varchar(255),
    [POB] int,
    [Location] varchar(255),
    [Address] varchar(255),
    [City] varchar(255),
    [State] int,
    [Zip] varchar(255)
);
GO

CREATE TABLE MarriageWitnesses (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [LicenseID] int,
    [Type] int,
    [Name] varchar(255),
    [Street] varchar(255),
    [City] varchar(255),
    [State] int,
    [Zip] varchar(255),
    [Title] varchar(255)
);
GO

CREATE TABLE Images (
    [ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [DocID] int,
    [FileName] varchar(255),
    [PageNumber] int,
    [RelativePath] varchar(255)
);
GO
INSERT INTO Departments (DeptName) VALUES ('RECORDER');
INSERT INTO Departments (DeptName) VALUES ('MARRIAGE');
INSERT INTO Departments (DeptName) VALUES ('MARRIAGE APPLICATIONS');
INSERT INTO Departments (DeptName) VALUES ('UCC');
INSERT INTO Departments (DeptName) VALUES ('VITALS');
INSERT INTO Departments (DeptName) VALUES ('BIRTH');
INSERT INTO Departments (DeptName) VALUES ('DEATH');
INSERT INTO Departments (DeptName) VALUES ('MILITARY DISCHARGE');
INSERT INTO Departments (DeptName) VALUES ('BRANDS');
GO

INSERT INTO Instruments (Name, Code, DepartmentID) VALUES ('CONVERSION', 'CONVERSION', 1);
INSERT INTO Instruments (Name, Code, DepartmentID) VALUES ('Marriage License', 'MARRIAGE-LICENSE', 2);
GO

INSERT INTO States (Abbrev, Name) VALUES ('AL', 'Alabama');
INSERT INTO States (Abbrev, Name) VALUES ('AK', 'Alaska');
INSERT INTO States (Abbrev, Name) VALUES ('AZ', 'Arizona');
INSERT INTO States (Abbrev, Name) VALUES ('AR', 'Arkansas');
INSERT INTO States (Abbrev, Name) VALUES ('CA', 'California');
INSERT INTO States (Abbrev, Name) VALUES ('CO', 'Colorado');
INSERT INTO States (Abbrev, Name) VALUES ('CT', 'Connecticut');
INSERT INTO States (Abbrev, Name) VALUES ('DE', 'Delaware');
INSERT INTO States (Abbrev, Name) VALUES ('FL', 'Florida');
INSERT INTO States (Abbrev, Name) VALUES ('GA', 'Georgia');
INSERT INTO States (Abbrev, Name) VALUES ('HI', 'Hawaii');
INSERT INTO States (Abbrev, Name) VALUES ('ID', 'Idaho');
INSERT INTO States (Abbrev, Name) VALUES ('IL', 'Illinois');
INSERT INTO States (Abbrev, Name) VALUES ('IN', 'Indiana');
INSERT INTO States (Abbrev, Name) VALUES ('IA', 'Iowa');
INSERT INTO States (Abbrev, Name) VALUES ('KS', 'Kansas');
INSERT INTO States (Abbrev, Name) VALUES ('KY', 'Kentucky');
INSERT INTO States (Abbrev, Name) VALUES ('LA', 'Louisiana');
INSERT INTO States (Abbrev, Name) VALUES ('ME', 'Maine');
INSERT INTO States (Abbrev, Name) VALUES ('MD', 'Maryland');
INSERT INTO States (Abbrev, Name) VALUES ('MA', 'Massachusetts');
INSERT INTO States (Abbrev, Name) VALUES ('MI', 'Michigan');
INSERT INTO States (Abbrev, Name) VALUES ('MN', 'Minnesota');
INSERT INTO States (Abbrev, Name) VALUES ('MS', 'Mississippi');
INSERT INTO States (Abbrev, Name) VALUES ('MO', 'Missouri');
INSERT INTO States (Abbrev, Name) VALUES ('MT', 'Montana');
INSERT INTO States (Abbrev, Name) VALUES ('NE', 'Nebraska');
INSERT INTO States (Abbrev, Name) VALUES ('NV', 'Nevada');
INSERT INTO States (Abbrev, Name) VALUES ('NH', 'New Hampshire');
INSERT INTO States (Abbrev, Name) VALUES ('NJ', 'New Jersey');
INSERT INTO States (Abbrev, Name) VALUES ('NM', 'New Mexico');
INSERT INTO States (Abbrev, Name) VALUES ('NY', 'New York');
INSERT INTO States (Abbrev, Name) VALUES ('NC', 'North Carolina');
INSERT INTO States (Abbrev, Name) VALUES ('ND', 'North Dakota');
INSERT INTO States (Abbrev, Name) VALUES ('OH', 'Ohio');
INSERT INTO States (Abbrev, Name) VALUES ('OK', 'Oklahoma');
INSERT INTO States (Abbrev, Name) VALUES ('OR', 'Oregon');
INSERT INTO States (Abbrev, Name) VALUES ('PA', 'Pennsylvania');
INSERT INTO States (Abbrev, Name) VALUES ('RI', 'Rhode Island');
INSERT INTO States (Abbrev, Name) VALUES ('SC', 'South Carolina');
INSERT INTO States (Abbrev, Name) VALUES ('SD', 'South Dakota');
INSERT INTO States (Abbrev, Name) VALUES ('TN', 'Tennessee');
INSERT INTO States (Abbrev, Name) VALUES ('TX', 'Texas');
INSERT INTO States (Abbrev, Name) VALUES ('UT', 'Utah');
INSERT INTO States (Abbrev, Name) VALUES ('VT', 'Vermont');
INSERT INTO States (Abbrev, Name) VALUES ('VA', 'Virginia');
INSERT INTO States (Abbrev, Name) VALUES ('WA', 'Washington');
INSERT INTO States (Abbrev, Name) VALUES ('WV', 'West Virginia');
INSERT INTO States (Abbrev, Name) VALUES ('WI', 'Wisconsin');
INSERT INTO States (Abbrev, Name) VALUES ('WY', 'Wyoming');
GO
