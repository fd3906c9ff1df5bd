' Plain entity classes, one per destination table, whose public property names are also the column
' names for DataController's reflection-based Insert, Update and Find. String properties start as
' "", so a field never set is stored as an empty string. Nullable dates, decimals and integers
' start as Nothing and are stored as NULL. Every class but ConversionLog and ConversionKey has an
' ID the database assigns; Insert leaves it out and Update uses it as its key, while
' ConversionLog's identity is LogId. GlobalMethods' merge functions copy fields from one instance
' onto another of the same class.
Namespace Domain

    ''' <summary>
    ''' Row of the ConversionLog table: one problem or event met during a conversion run.
    ''' </summary>
    Public Class ConversionLog
        ''' <summary>
        ''' Skipped by Insert's name filter, so the database fills it; no provider reads log rows
        ''' back.
        ''' </summary>
        Public Property LogId As Integer
        Public Property DocNumber As String = ""
        Public Property ConversionSection As String = ""
        ''' <summary>
        ''' Holds either an EventType name with underscores turned into spaces, such as Invalid
        ''' Entry, or free text passed to logErrorMessages or WriteConversionLog.
        ''' StoreConversionLogs counts every value not starting with Start or End as a warning.
        ''' </summary>
        Public Property Type As String = ""
        ''' <summary>
        ''' Overwritten by StoreConversionLogs when the entry is stored, so any value set earlier is
        ''' lost.
        ''' </summary>
        Public Property EventTime As DateTime
        Public Property ActionTaken As String = ""
        Public Property Corrected As Boolean
        Public Property Comment As String = ""
        Public Property OriginalValue As String = ""
        Public Property NewValue As String = ""
        ''' <summary>
        ''' Holds only the exception's Message; InnerException below holds the whole ToString of the
        ''' inner exception, stack trace included.
        ''' </summary>
        Public Property Exception As String = ""
        Public Property InnerException As String = ""
        ''' <summary>
        ''' Stays 0 when the entry was built without a log template.
        ''' </summary>
        Public Property DocID As Integer
    End Class

    ''' <summary>
    ''' Links a converted document (DocID) to its key in the legacy source (DocumentID).
    ''' </summary>
    Public Class ConversionKey
        ''' <summary>
        ''' The converted Documents ID; GetKeyId returns the lowest DocID stored for a DocumentID,
        ''' or 0 when there is none.
        ''' </summary>
        Public Property DocID As Integer
        ''' <summary>
        ''' Compared as text by GetKeyId, so "007" and "7" are different keys.
        ''' </summary>
        Public Property DocumentID As String = ""
        Public Property Department As String = ""
        Public Property AttachmentID As String = ""
    End Class

    ''' <summary>
    ''' Row of Instruments, the document types.
    ''' </summary>
    Public Class Instrument
        ''' <summary>
        ''' Database-assigned and skipped by Insert. After storing, the value is read back through
        ''' GetInstID, GetInstIDByCode or GetNewRecordID, the last of which takes the table's
        ''' highest ID.
        ''' </summary>
        Public Property ID As Integer
        ''' <summary>
        ''' GetInstID matches on Name and GetInstIDByCode on Code, each exactly as stored.
        ''' </summary>
        Public Property Name As String = ""
        ''' <summary>
        ''' Instruments also has a DepartmentID column, read by GetDepartmentIDFromInstrument, that
        ''' this class does not carry, so StoreInstrument leaves that column to the database.
        ''' </summary>
        Public Property Code As String = ""
    End Class

    ''' <summary>
    ''' Row of Subdivisions.
    ''' </summary>
    Public Class Subdivision
        Public Property ID As Integer
        Public Property Name As String = ""
        ''' <summary>
        ''' GetSubIDByCode matches this exactly and returns the lowest ID with that code, or 0 for
        ''' none.
        ''' </summary>
        Public Property Code As String = ""
    End Class

    ''' <summary>
    ''' Row of Customers.
    ''' </summary>
    Public Class Customer
        Public Property ID As Integer
        Public Property CustName As String = ""
        Public Property CustAddress1 As String = ""
        Public Property CustAddress2 As String = ""
        Public Property CustCity As String = ""
        Public Property CustState As String = ""
        Public Property CustZip As String = ""
        Public Property CustPhone As String = ""
        Public Property CustFax As String = ""
        Public Property CustEmail As String = ""
        Public Property CustCredit As Boolean
        Public Property CustDebit As Boolean
        Public Property CustPrintReturnLabels As Boolean
        ''' <summary>
        ''' GetCustomerIDByCode matches its customerCode against this column and returns the lowest
        ''' matching ID, or 0.
        ''' </summary>
        Public Property ExternalID As String = ""
        Public Property Contact As String = ""
        Public Property Notes As String = ""
    End Class

    ''' <summary>
    ''' Row of Documents, one recorded document.
    ''' </summary>
    Public Class Document
        Public Property ID As Integer
        ''' <summary>
        ''' DocNumber and DepartmentID together identify a document for GetDocument; GetDocID called
        ''' without a department takes the lowest ID across all departments.
        ''' </summary>
        Public Property DocNumber As String = ""
        ''' <summary>
        ''' Nullable, so a missing date is stored as NULL. The non-nullable DateTime fields such as
        ''' RecordDateTime must be set, because AddWithValue sends a DateTime as SQL datetime, whose
        ''' range starts in 1753, while the default is year 1.
        ''' </summary>
        Public Property DocumentDate As Date?
        Public Property RecordDateTime As DateTime
        Public Property DepartmentID As Integer
        ''' <summary>
        ''' 0 when no customer matched; MergeFields treats 0 as not supplied, so a merge never
        ''' clears a stored customer.
        ''' </summary>
        Public Property CustomerID As Integer
        Public Property ReceiptID As Integer
        Public Property ReceivedFrom As String = ""
        Public Property ReturnTo As String = ""
        Public Property ReturnAdd1 As String = ""
        Public Property ReturnAdd2 As String = ""
        Public Property ReturnCity As String = ""
        Public Property ReturnState As String = ""
        Public Property ReturnZip As String = ""
        Public Property DateReturned As Date?
        ''' <summary>
        ''' A stored count; GetDocPages instead counts the document's Images rows.
        ''' </summary>
        Public Property Pages As Integer
        Public Property Notes As String = ""
        ''' <summary>
        ''' Nothing stores NULL and is skipped by a merge. A value of 0 boxes as a Decimal, which
        ''' MergeFields' Equals(0) test against an Integer does not match, so a merge copies that 0.
        ''' </summary>
        Public Property Consideration As Decimal?
        Public Property UCCDesc As String = ""
        Public Property ReleasedBy As String = ""
        Public Property FileNumber As String = ""
        Public Property TitleNumber As String = ""
        Public Property CreateDateTime As DateTime
        Public Property CreatorID As Integer
        Public Property LastModDateTime As DateTime
        Public Property LastModID As Integer
        Public Property ValidatedDate As Date?
        Public Property Paid As Decimal?
        Public Property ExpirationDate As Date?
        Public Property MortgageAmount As Decimal?
        ''' <summary>
        ''' MergeFields skips False, so a merge can set these flags but never clear one already
        ''' stored as True.
        ''' </summary>
        Public Property eRecorded As Boolean
        Public Property Exempt As Boolean
        Public Property Charged As Boolean
    End Class

    ''' <summary>
    ''' Row of DocumentInstruments: a document's instrument with its book, page and volume.
    ''' </summary>
    Public Class DocumentInstrument
        Public Property ID As Integer
        ''' <summary>
        ''' Spelled DocumentId; GetDocInstrumentID filters on this column and returns the lowest
        ''' matching ID.
        ''' </summary>
        Public Property DocumentId As Integer
        Public Property InstrumentId As Integer
        ''' <summary>
        ''' Book and Page are text here, while Legal.Page is an Integer.
        ''' </summary>
        Public Property Book As String = ""
        Public Property Page As String = ""
        Public Property VolCert As String = ""
    End Class

    ''' <summary>
    ''' Row of Receipts, made for a paid document.
    ''' </summary>
    Public Class Receipt
        Public Property ID As Integer
        Public Property ReceiptNumber As String = ""
        Public Property ReceiptDateTime As DateTime
        Public Property CreateDateTime As DateTime
        ''' <summary>
        ''' Not nullable, so an amount that was never set is stored as 0.
        ''' </summary>
        Public Property Amount As Decimal
    End Class

    ''' <summary>
    ''' Row of Parties: a grantor or grantee of a document, in sort order.
    ''' </summary>
    Public Class Party
        Public Property ID As Integer
        Public Property DocID As Integer
        Public Property Name As String = ""
        ''' <summary>
        ''' GetPartySort returns the highest SortOrder for the same DocID and PartyType, or 0 when
        ''' there is none.
        ''' </summary>
        Public Property PartyType As Integer
        Public Property SortOrder As Integer
    End Class

    ''' <summary>
    ''' Row of Legals: one legal description of a document.
    ''' </summary>
    Public Class Legal
        Public Property ID As Integer
        Public Property DocID As Integer
        Public Property AbstractNumber As Integer
        Public Property Block As String = ""
        Public Property CityID As Integer
        Public Property Custom1 As String = ""
        Public Property Custom2 As String = ""
        Public Property Custom3 As String = ""
        Public Property Legal As String = ""
        Public Property LegalCompare As Long
        ''' <summary>
        ''' getLegalSort returns the highest LegalSort over all of the document's legals, or 0 when
        ''' it has none.
        ''' </summary>
        Public Property LegalSort As Integer
        Public Property Lot As String = ""
        Public Property Notes As String = ""
        Public Property Page As Integer
        Public Property Rge As String = ""
        Public Property Sec As String = ""
        Public Property SubdivisionID As Integer
        Public Property SurveyName As String = ""
        Public Property Twp As String = ""
    End Class

    ''' <summary>
    ''' Row of RelatedDocuments: a reference from a document to another, by ID when it was converted.
    ''' </summary>
    Public Class RelatedDocument
        Public Property ID As Integer
        Public Property DocID As Integer
        ''' <summary>
        ''' GetDocID returns 0 when no document has the number, and RelatedDocNumber, RelatedBook
        ''' and RelatedPage still hold the reference as text.
        ''' </summary>
        Public Property RelatedDocID As Integer
        Public Property RelatedDocNumber As String = ""
        Public Property RelatedBook As String = ""
        Public Property RelatedPage As String = ""
    End Class

    ''' <summary>
    ''' Row of MarriageLicenses.
    ''' </summary>
    Public Class MarriageLicense
        Public Property ID As Integer
        ''' <summary>
        ''' GetLicense matches on this alone and takes the lowest ID when several licences share the
        ''' number.
        ''' </summary>
        Public Property LicenseNumber As String = ""
        Public Property DocID As Integer
        Public Property RecordedDocID As Integer
        Public Property ApplicationDate As Date?
        Public Property MarriageDate As Date?
        Public Property IssuedBy As Integer
        Public Property IssuedByTitle As String = ""
        Public Property IssuedByCounty As String = ""
        Public Property CeremonyType As String = ""
        Public Property AreApplicantsRelated As Boolean
        Public Property MaritalStatus As String = ""
        Public Property HowRelated As String = ""
        Public Property CeremonyCity As String = ""
        Public Property CeremonyCounty As String = ""
        ''' <summary>
        ''' State fields are Integer IDs; GetStateID and GetStateAbbrev return such an ID, or 0 when
        ''' nothing matches.
        ''' </summary>
        Public Property CeremonyState As Integer
        Public Property ReturnedDate As Date?
        Public Property ReturnedBy As Integer
        Public Property ReturnedByTitle As String = ""
        Public Property ResidenceStreet As String = ""
        Public Property ResidenceCity As String = ""
        Public Property ResidenceState As Integer
        Public Property ResidenceZip As String = ""
        ''' <summary>
        ''' HadCounciling, RecordeByTitle and names like them must match their columns letter for
        ''' letter, because Insert and Find use the property name as the column name.
        ''' </summary>
        Public Property HadCounciling As Boolean
        Public Property IssueDate As Date?
        Public Property MarriageLocation As String = ""
        Public Property RecordedDate As Date?
        Public Property RecordedBy As Integer
        Public Property RecordeByTitle As String = ""
        ''' <summary>
        ''' MergeFields skips False, so a merge never clears a waiver already stored as True.
        ''' </summary>
        Public Property FiveDayWaiver As Boolean
        Public Property ThreeDayWaiver As Boolean
        Public Property CeremonyPerformedBy As String = ""
        Public Property MailToStreet As String = ""
        Public Property MailToCity As String = ""
        Public Property MailToState As Integer
        Public Property MailToZip As String = ""
        Public Property IsResident As Boolean
        Public Property MOMSApplicationID As String = ""
        Public Property MasterControlNumber As String = ""
        Public Property ContactEmailAddress As String = ""
        ''' <summary>
        ''' Not nullable, so it must hold a date within SQL datetime's range before Insert or
        ''' Update.
        ''' </summary>
        Public Property LastModDateTime As DateTime
    End Class

    ''' <summary>
    ''' Row of MarriageParties: the groom (Type 1) or bride (Type 2) of a licence.
    ''' </summary>
    Public Class MarriageParty
        Public Property ID As Integer
        ''' <summary>
        ''' Together with Type, this is the key GetMarriageParty looks up.
        ''' </summary>
        Public Property LicenseID As Integer
        Public Property Type As Integer
        Public Property FirstName As String = ""
        Public Property MiddleName As String = ""
        Public Property LastName As String = ""
        Public Property MaidenName As String = ""
        Public Property SSN As String = ""
        Public Property Street As String = ""
        Public Property City As String = ""
        Public Property State As Integer
        Public Property Zip As String = ""
        Public Property POB As Integer
        Public Property DOB As Date?
        ''' <summary>
        ''' MarrigeCount is spelled as its column, which Insert and Find address by name.
        ''' </summary>
        Public Property MarrigeCount As Integer
        Public Property DateEnded As Date?
        ''' <summary>
        ''' Nullable Integers: Nothing stores NULL and a merge leaves the existing value. A value of
        ''' 0 is also left alone by a merge, since it boxes to an Integer equal to 0.
        ''' </summary>
        Public Property Education As Integer?
        Public Property College As Integer?
        Public Property EndReasonID As Integer
        Public Property RaceID As Integer
        Public Property ProofTypeID As Integer
        Public Property BirthPlace As String = ""
        Public Property CourtType As String = ""
        Public Property PreviousMarriageLocation As String = ""
        Public Property ResidenceCounty As String = ""
        Public Property ProofDescription As String = ""
        Public Property BirthName As String = ""
        Public Property AltFirstName As String = ""
        Public Property AltMiddleName As String = ""
        Public Property AltLastName As String = ""
        Public Property HasFelonyConviction As Boolean
        Public Property FelonyLocation As String = ""
        ''' <summary>
        ''' Text, not a Date, so whatever wording the source holds is stored unparsed.
        ''' </summary>
        Public Property ApproximateEndDate As String = ""
        ''' <summary>
        ''' In a merge these Booleans can only move from False to True.
        ''' </summary>
        Public Property IsFirstMarriage As Boolean
        Public Property PreviousPartner As String = ""
        Public Property Classification As Integer
        Public Property Gender As Integer
        Public Property ProofAge As Integer
        Public Property RelatedToApplicant As Boolean
        Public Property DelinquentSupport As Boolean
        Public Property DivorcedLast30 As Boolean
        Public Property EmailAddress As String = ""
        Public Property Telephone As String = ""
        Public Property BirthCounty As String = ""
        Public Property BirthCity As String = ""
        Public Property EitherMarried As Boolean
        Public Property OtherNotMarried As Boolean
        Public Property VoluntaryContribution As Boolean
        Public Property Suffix As String = ""
    End Class

    ''' <summary>
    ''' Row of MarriagePartyParents: a party's father (Type 1), mother (2) or guardian (3).
    ''' </summary>
    Public Class MarriagePartyParent
        Public Property ID As Integer
        ''' <summary>
        ''' The ID of a MarriageParties row; GetMarriagePartyParent matches it together with Type.
        ''' </summary>
        Public Property PartyID As Integer
        Public Property Type As Integer
        Public Property FirstName As String = ""
        Public Property MiddleName As String = ""
        Public Property LastName As String = ""
        Public Property FullName As String = ""
        Public Property MaidenName As String = ""
        Public Property POB As Integer
        Public Property Location As String = ""
        Public Property Address As String = ""
        Public Property City As String = ""
        Public Property State As Integer
        Public Property Zip As String = ""
    End Class

    ''' <summary>
    ''' Row of MarriageWitnesses: a witness (Type 1) or the officiant (Type 2) of a licence.
    ''' </summary>
    Public Class MarriageWitness
        Public Property ID As Integer
        ''' <summary>
        ''' GetMarriageWitness matches LicenseID, Name and Type, so the name as stored is part of
        ''' how a witness is found.
        ''' </summary>
        Public Property LicenseID As Integer
        Public Property Type As Integer
        Public Property Name As String = ""
        Public Property Street As String = ""
        Public Property City As String = ""
        Public Property State As Integer
        Public Property Zip As String = ""
        Public Property Title As String = ""
    End Class

    ''' <summary>
    ''' Row of Images: one page image of a document.
    ''' </summary>
    Public Class Image
        Public Property ID As Integer
        ''' <summary>
        ''' GetImage matches DocID together with FileName, while GetDocPages counts rows by DocID
        ''' alone.
        ''' </summary>
        Public Property DocID As Integer
        Public Property FileName As String = ""
        Public Property PageNumber As Integer
        Public Property RelativePath As String = ""
    End Class

End Namespace
