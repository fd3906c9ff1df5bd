' Holds the module-wide settings for converting a source database into the destination store:
' bracketed source table names, the source column that feeds each destination property, department
' names and default dates. It also runs the instrument conversion. ConvertInstruments queries the
' instrument table over OLE DB, sizes a Status progress object from the row count and, when the
' database option is selected on frmMain, passes each row to ProcessInstruments. That routine
' reads the columns named by instrumentNameField and instrumentCodeField, runs them through an
' InstrumentsValidator, stores the resulting Instrument through InsertInstrument and saves any
' logs the row produced. The settings are public module fields, so any code in the program can
' read or change them between conversions.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.Domain.Enums
Imports sec = DocuPro.Utils

Partial Module modMain
    ' Select the conversion option from the main UI form
    ' The conversion option will set which option to use
    '   for instance, convert with the text file import
    '   or convert with a source database

    Public Const USE_SOURCE_TEXT_FILE = True

    ''' <summary>
    ''' Derived from USE_SOURCE_TEXT_FILE, so exactly one of the two constants is True; with the
    ''' text-file constant set to True, this one is False. ConvertInstruments does not read either
    ''' constant: it picks its branch at run time from frmMain.radDb.
    ''' </summary>
    Public Const USE_SOURCE_DATABASE = Not USE_SOURCE_TEXT_FILE

    Public Const DATE_FORMAT As String = ""
    Public Const DATE_FORMAT_TIME As String = ""

    ''' <summary>
    ''' Constants declared without As take the type of their literal, so these department names are
    ''' String constants usable wherever a compile-time string is required.
    ''' </summary>
    Public Const LAND_DEPT_NAME = "RECORDER"
    Public Const MARRIAGE_APP_DEPT_NAME = "MARRIAGE APPLICATIONS"
    Public Const UCC_DEPT_NAME = "UCC"
    Public Const VITALS_DEPT_NAME = "VITALS"
    Public Const BIRTH_DEPT_NAME = "BIRTH"
    Public Const DEATH_DEPT_NAME = "DEATH"
    Public Const MILITART_DISCH_DEPT_NAME = "MILITARY DISCHARGE"
    Public Const BRANDS_DEPT_NAME = "BRANDS"
    ''' <summary>
    ''' Holds the text "1", not a number, so anything compared with it is compared as a string.
    ''' </summary>
    Public Const DOCUMENT_DEFAULT_DEPT_NAME = "1"

    ''' <summary>
    ''' Public and writable by any code in the program; like every module field it is set to False
    ''' once, when the module is first used, and is not reset by the code shown here.
    ''' </summary>
    Public bImageFileSplitFailed As Boolean = False

    ''' <summary>
    ''' DateValue parses with the current culture, but day and month are both 01 here, so the result
    ''' is January 1, 1800 whether the culture puts the month or the day first. These are fields,
    ''' not constants, so they can be reassigned at run time.
    ''' </summary>
    Public DEFAULT_DATE As Date = DateValue("01/01/1800")
    ''' <summary>
    ''' Same value as DEFAULT_DATE; DateValue returns only a date, so the time part is midnight.
    ''' </summary>
    Public DEFAULT_DATE_TIME As Date = DateValue("01/01/1800")

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Instruments table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public instrumentsTable As String = "[DOC_TYPE]"
    ''' <summary>
    ''' Both instrument names point to the same table. The square brackets quote the identifier
    ''' because ConvertInstruments concatenates this text straight after FROM in its SQL.
    ''' </summary>
    Public instrumentsMappingTable As String = "[DOC_TYPE]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Subdivision table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public subdivisionsTable As String = "[SUBDIVIS]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Customers table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public customersTable As String = "[CUST]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'documents table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public documentsTable As String = "[DOC_TRAN]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Grantors table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public grantorsTable As String = "[GRANTOR]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Grantees table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public granteesTable As String = "[GRANTEE]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Party table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public partiesTable As String = ""

    '///////////////////////////////////////////////////////////////////////////////////////////
    'Legals table information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public legalSubDivTable As String = "[SUBBROW]"
    ''' <summary>
    ''' Legal descriptions are spread over four source tables: subdivision rows, township rows,
    ''' free-text legal rows and property rows. Each name is bracketed for direct use in SQL text.
    ''' </summary>
    Public legalTownshipTable As String = "[TOWNBROW]"
    Public legalRemarksTable As String = "[LEGAL]"
    Public legalPropertyTable As String = "[PROPERTY]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Related Documents Table
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public relatedDocsTable As String = "[ASSIGN]"
    ''' <summary>
    ''' Related documents are read from two source tables, both bracketed for concatenation into
    ''' SQL.
    ''' </summary>
    Public relatedDocsTable2 As String = "[ASSIGNF]"

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Images Table
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public imagesTable As String = "[DOC_TRAN]"
    ''' <summary>
    ''' imagesTable names the same table as documentsTable, so image columns such as
    ''' sImageDocumentNumField are read from the document rows themselves.
    ''' </summary>
    Public marriageImagesTable As String = ""
    Public marriageAppsImagesTable As String = ""
    Public birthImagesTable As String = ""
    Public deathImagesTable As String = ""

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Marriage Records Information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public marriageLicensesTable As String = ""
    Public marriageBrideTable As String = ""
    Public marriageGroomTable As String = ""

    ''' <summary>
    ''' Unlike the other table names, these two have no square brackets. They work in SQL text only
    ''' while the names contain no spaces or reserved words.
    ''' </summary>
    Public birthTable As String = "BirthRecords"
    Public deathTable As String = "DeathRecords"
    Public brandsTable As String = ""

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Military Discharge Information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public militaryDischargeTable As String = ""

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Titles Information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public titlesTable As String = ""

    '///////////////////////////////////////////////////////////////////////////////////////////
    '  Historical Index Information
    '///////////////////////////////////////////////////////////////////////////////////////////
    Public historicalIndexTable As String = ""

    #Region "Instrument.Table Global Variables"
    ''' <summary>
    ''' Declared without As, so these two are Object fields that hold strings. ProcessInstruments
    ''' passes them to GetDataField as the source columns for the instrument code and description.
    ''' The ORDER BY in ConvertInstruments writes DOC_NAME literally, so changing this field does
    ''' not change the sort column.
    ''' </summary>
    Public instrumentCodeField = "DOC_NAME"
    Public instrumentNameField = "DESCRIPT"
    #End Region

    #Region "Subdivision.Table Global Variables"
    ''' <summary>
    ''' The subdivision code column SUBDIVCD has the same name as legalSubdivisionField in the legal
    ''' settings.
    ''' </summary>
    Public subdivNameField As String = "SUBDIVNA"
    Public subdivCodeField As String = "SUBDIVCD"
    Public subdivDescField As String = ""
    #End Region

    #Region "Documents.Table Global variables"

    ''' <summary>
    ''' String form of the date held by DEFAULT_DATE, written without leading zeros.
    ''' </summary>
    Public defaultRecordDate As String = "1/1/1800"
    ''' <summary>
    ''' DOC_NUMB is the document number column. sDocLinkKeyField and the key fields of the party,
    ''' legal, related-document and image settings all name this same column.
    ''' </summary>
    Public sDocNumberField As String = "DOC_NUMB"
    Public sBackupDocNumberField As String = ""
    Public sDocLinkKeyField As String = "DOC_NUMB"
    ''' <summary>
    ''' The record date and the record time come from separate columns, REC_DATE and REC_TIME.
    ''' </summary>
    Public recordDateField As String = "REC_DATE"
    Public docInstNameField As String = ""
    ''' <summary>
    ''' The instrument code column DOC_TYPE has the same name as the instrument table, whose rows
    ''' ConvertInstruments sorts by DOC_NAME. sPartyTypeField also names DOC_TYPE.
    ''' </summary>
    Public docInstCodeField As String = "DOC_TYPE"
    Public docBookField As String = "DOC_BOOK"
    Public docPageField As String = "DOC_PAGE"
    Public docVolField As String = ""
    Public recordTimeField As String = "REC_TIME"
    Public recordTimeAorP As String = ""
    Public documentDateField As String = "DOC_DATE"
    ''' <summary>
    ''' Page count of the document.
    ''' </summary>
    Public pagesField As String = "PAGE_CNT"
    Public createByField As String = ""
    ''' <summary>
    ''' DATE_POST feeds both the creation date-time and returnDateField, so both destination values
    ''' come from one source column.
    ''' </summary>
    Public createDateTimeField As String = "DATE_POST"
    Public modifiedDateTimeField As String = ""

    ''' <summary>
    ''' Each of the five fee columns is mapped on its own, from DOC_FEE1 to DOC_FEE5.
    ''' </summary>
    Public feeField1 As String = "DOC_FEE1"
    Public feeField2 As String = "DOC_FEE2"
    Public feeField3 As String = "DOC_FEE3"
    Public feeField4 As String = "DOC_FEE4"
    Public feeField5 As String = "DOC_FEE5"

    Public considerationField As String = ""
    Public mortgageAmountField As String = ""
    ''' <summary>
    ''' Declared without As, so this is an Object field, unlike the String fields around it.
    ''' </summary>
    Public docCustomerIdField = "CUST_NUMB"

    Public receiveFromField As String = ""
    ''' <summary>
    ''' Return-to name and address lines, with the city mapped separately.
    ''' </summary>
    Public returnToField As String = "DELIVER_TO"
    Public returnAdd1Field As String = "ADDRESS"
    Public returnAdd2Field As String = "ADDRESS2"
    Public returnAdd3Field As String = ""
    Public returnCityField As String = "CITY"
    Public returnDateField As String = "DATE_POST"
    Public docNotesField As String = "NOTES"
    Public docNote1Field As String = ""
    Public docNote2Field As String = ""
    Public docNote3Field As String = ""
    Public assignmentField As String = "ASSIGNMENT"

    Public fileNumberField As String = ""
    Public docTitleNumberField As String = ""
    Public releasedByField As String = ""
    Public expirationDateField As String = ""
    Public validatedDateField As String = ""
    Public voidField As String = ""
    Public eRecordedField As String = ""

    #End Region

    #Region "Party.Table Global variables"

    ''' <summary>
    ''' Party rows link to their document through DOC_NUMB. The party, grantor and grantee names all
    ''' read INDX_LINE because grantors and grantees are kept in separate tables, grantorsTable and
    ''' granteesTable, that use the same column layout.
    ''' </summary>
    Public sPartyDocKeyField As String = "DOC_NUMB"
    Public sPartyTypeField As String = "DOC_TYPE"
    Public sPartyNameField As String = "INDX_LINE"
    Public sPartySortField As String = ""

    Public sGrantorType As String = ""
    Public sGrantorNameField As String = "INDX_LINE"
    Public sGrantorAddress1Field As String = ""
    Public sGrantorAddress2Field As String = ""
    Public sGrantorAddress3Field As String = ""
    Public sGrantorCityField As String = ""
    Public sGrantorStateField As String = ""
    Public sGrantorZipField As String = ""

    Public sGranteeType As String = ""
    Public sGranteeNameField As String = "INDX_LINE"
    Public sGranteeAddress1Field As String = ""
    Public sGranteeAddress2Field As String = ""
    Public sGranteeAddress3Field As String = ""
    Public sGranteeCityField As String = ""
    Public sGranteeStateField As String = ""
    Public sGranteeZipField As String = ""

    #End Region

    #Region "Legals.Table Global variables"

    ''' <summary>
    ''' Legal rows use the same DOC_NUMB key as documents and parties.
    ''' </summary>
    Public legalDocKeyField As String = "DOC_NUMB"
    Public legalCityField As String = ""
    ''' <summary>
    ''' SUBDIVCD is the same column name as subdivCodeField.
    ''' </summary>
    Public legalSubdivisionField As String = "SUBDIVCD"
    Public legalBlockField As String = "BLOCKNO"
    ''' <summary>
    ''' A lot range is held as a low lot and a high lot column, with LOTSUB in a third column.
    ''' </summary>
    Public legalLowLotField As String = "LOTNOLOW"
    Public legalHighLotField As String = "LOTNOHIGH"
    Public legalLotSubField As String = "LOTSUB"
    ' "DESCRIPT" from LEGAL table
    Public legalSubDescField As String = "DESCRIPT"
    Public legalTownshipField As String = "TOWNSHIP"
    ''' <summary>
    ''' Township and range each pair a number column with a separate direction column.
    ''' </summary>
    Public legalTownshipDirField As String = "TOWNSHPDIR"
    Public legalRangeField As String = "RANGE"
    Public legalRangeDirField As String = "RANGEDIR"
    Public legalSectionField As String = "SECTION"
    ''' <summary>
    ''' SECTDIV1, SECTDIV2 and SECTDIV3 feed the quarter, sixteenth and sixty-fourth section fields,
    ''' in that order.
    ''' </summary>
    Public legalQuarterSectionField As String = "SECTDIV1"
    Public legalSixteenSectionField As String = "SECTDIV2"
    Public legalSixtyForthSectionField As String = "SECTDIV3"
    Public legalTractField As String = "TRACTNO"
    ' "DESCRIPT" from LEGAL table
    Public legalTownshipNotesField As String = "DESCRIPT"
    Public legal1Field As String = ""
    Public legal2Field As String = ""
    Public legal3Field As String = ""
    Public legalPageField As String = ""
    Public legalAbstractNumberField As String = ""
    Public legalSurveyNameField As String = ""
    Public legalSortOrderField As String = ""

    #End Region

    #Region "RelatedDocs.Table Global variables"

    ''' <summary>
    ''' Related-document rows link through DOC_NUMB, and their text comes from INDX_LINE, the same
    ''' column name the party settings use.
    ''' </summary>
    Public relatedDocKeyField As String = "DOC_NUMB"
    Public relatedDataField As String = "INDX_LINE"
    Public relatedDocYearField As String = ""
    Public relatedDocNumField As String = ""
    Public relatedBook1Field As String = ""
    Public relatedPage1Field As String = ""
    Public relatedVolField As String = ""

    #End Region

    ''' <summary>
    ''' Private counters. Module fields keep their values for the life of the process, so these
    ''' counters carry over from one conversion to the next unless code resets them.
    ''' </summary>
    Private filesProcessed As Integer = 0
    Private totalFileCount As Integer = 0

    #Region "Images Global Variables"

    ''' <summary>
    ''' Image rows are keyed by the document number column, like the other child tables.
    ''' </summary>
    Public sImageDocumentNumField As String = "DOC_NUMB"
    Public sImageBookField As String = ""
    Public sImagePageField As String = ""
    Public sImagelocation1Field As String = ""
    Public sImageFileField As String = ""
    Public sImagePageNumberField As String = ""

    ''' <summary>
    ''' Source image folders are plain names. brandsDestFolder ends with a backslash, so a file name
    ''' can be appended to it directly.
    ''' </summary>
    Public realPropertySourceImageFolder As String = "Real Property"
    Public birthSourceImageFolder As String = "Births Index"
    Public brandsSourceImageFolder As String = "Brands"
    Public brandsDestFolder As String = "MB\"
    Public deathSourceImageFolder As String = "Deaths Index"
    Public marriagesSourceImageFolder As String = "Marriages"

    #End Region

    #Region "Marriage Licenses Global variables"

    Public marriageLicenseNumberField As String = ""
    Public marriageAppDateField As String = ""
    Public marriageDateField As String = ""
    Public marriageStatusField As String = ""
    Public marriageCeremonyCityField As String = ""
    Public marriageCeremonyCountyField As String = ""
    Public marriageCeremonyStateField As String = ""
    Public marriageReturnedDateField As String = ""
    Public marriageRetunedByField As String = ""
    Public marriageRetunedByTitleField As String = ""
    Public marriageResidenceStreetField As String = ""
    Public marriageResidenceCityField As String = ""
    Public marriageResidenceStateField As String = ""
    Public marriageResidenceZipField As String = ""
    Public marriageIssuedDateField As String = ""
    Public marriageIssuedByField As String = ""
    Public marriageIssuedByCountyField As String = ""
    Public marriageIssuedByTitleField As String = ""
    Public marriageLocationField As String = ""
    Public marriageRecordedDateField As String = ""
    Public marriageRecordedByField As String = ""
    Public marriageRecordedByTitleField As String = ""
    Public marriageMailtoStreetField As String = ""
    Public marriageMailToCityField As String = ""
    Public marriageMailToStateField As String = ""
    Public marriageMailToZipField As String = ""
    Public marriagePerformedByField As String = ""
    Public marriageTypeField As String = ""
    Public marriageFiveDayWaiverField As String = ""
    Public marriageHadCouncelingField As String = ""
    Public marriageAreApplicantsRelatedField As String = ""
    Public marriageHowRelatedField As String = ""
    Public marriageDocRecordDateField As String = ""
    Public marriageDocReturnToField As String = ""
    Public marriageDocReceivedFromField As String = ""
    Public marriageDocBookField As String = ""
    Public marriageDocPageField As String = ""
    Public marriageDocVolField As String = ""
    Public marriageDocPagesField As String = ""
    Public marriageDocNotesField As String = ""
    Public marriagePartyFirstNameField As String = ""
    Public marriagePartyMiddleNameField As String = ""
    Public marriagePartyLastNameField As String = ""
    Public marriagePartySuffixNameField As String = ""
    Public marriagePartyAltFirstNameField As String = ""
    Public marriagePartyAltMiddleNameField As String = ""
    Public marriagePartyAltLastNameField As String = ""
    Public marriagePartySSNField As String = ""
    Public marriagePartyProofTypeIDField As String = ""
    Public marriagePartyProofDescriptionField As String = ""
    Public marriagePartyRaceIDField As String = ""
    Public marriagePartyDOBField As String = ""
    Public marriagePartyBirthNameField As String = ""
    Public marriagePartyMaidenNameField As String = ""
    Public marriagePartyPOBField As String = ""
    Public marriagePartyBirthplaceField As String = ""
    Public marriagePartyMarriageCountField As String = ""
    Public marriagePartyPrevMarriageLocationField As String = ""
    Public marriagePartyDateEndedField As String = ""
    Public marriagePartyApproximateEndDateField As String = ""
    Public marriagePartyEndReasonIDField As String = ""
    Public marriagePartyStreetField As String = ""
    Public marriagePartyCityField As String = ""
    Public marriagePartyStateField As String = ""
    Public marriagePartyZipField As String = ""
    Public marriagePartyResidenceCountyField As String = ""
    Public marriagePartyCollegeField As String = ""
    Public marriagePartyEducationField As String = ""
    Public marriagePartyHasFelonyConvictionField As String = ""
    Public marriagePartyFelonyLocationField As String = ""
    Public marriagePartyCourtTypeField As String = ""
    Public marriagePartyPreviousPartnerField As String = ""
    Public marriagePartyClassificationField As String = ""
    Public marriagePartyGenderField As String = ""
    Public marriagePartyProofAgeField As String = ""
    Public marriagePartyRelatedToApplicantField As String = ""
    Public marriagePartyDelinquentSupportField As String = ""
    Public marriagePartyDivorcedLast30Field As String = ""
    Public marriagePartyEmailAddressField As String = ""
    Public marriagePartyTelephoneField As String = ""
    Public marriagePartyBirthCountyField As String = ""
    Public marriagePartyBirthCityField As String = ""
    Public marriagePartyEitherMarriedField As String = ""
    Public marriagePartyVoluntaryContributionField As String = ""
    Public marriagePartyOtherMarriedField As String = ""
    Public marriagePartyIsFirstMarriageField As String = ""
    Public marriagePartyMotherFullNameField As String = ""
    Public marriagePartyMotherFirstNameField As String = ""
    Public marriagePartyMotherMiddleNameField As String = ""
    Public marriagePartyMotherLastNameField As String = ""
    Public marriagePartyMotherMaidenNameField As String = ""
    Public marriagePartyMotherPOBField As String = ""
    Public marriagePartyMotherLocationField As String = ""
    Public marriagePartyMotherAddressField As String = ""
    Public marriagePartyMotherCityField As String = ""
    Public marriagePartyMotherStateField As String = ""
    Public marriagePartyMotherZipField As String = ""
    Public marriagePartyFatherFullNameField As String = ""
    Public marriagePartyFatherFirstNameField As String = ""
    Public marriagePartyFatherMiddleNameField As String = ""
    Public marriagePartyFatherLastNameField As String = ""
    Public marriagePartyFatherMaidenNameField As String = ""
    Public marriagePartyFatherPOBField As String = ""
    Public marriagePartyFatherLocationField As String = ""
    Public marriagePartyFatherAddressField As String = ""
    Public marriagePartyFatherCityField As String = ""
    Public marriagePartyFatherStateField As String = ""
    Public marriagePartyFatherZipField As String = ""

    ''' <summary>
    ''' The second party has the same set of properties as the first, with a 2 in each name. Three
    ''' of them start with a capital M. VB ignores case, but a case-sensitive text search for
    ''' marriageParty2 will miss them.
    ''' </summary>
    Public marriageParty2FirstNameField As String = ""
    Public marriageParty2MiddleNameField As String = ""
    Public marriageParty2LastNameField As String = ""
    Public marriageParty2SuffixNameField As String = ""
    Public marriageParty2AltFirstNameField As String = ""
    Public marriageParty2AltMiddleNameField As String = ""
    Public marriageParty2AltLastNameField As String = ""
    Public marriageParty2SSNField As String = ""
    Public marriageParty2ProofTypeIDField As String = ""
    Public marriageParty2ProofDescriptionField As String = ""
    Public marriageParty2RaceIDField As String = ""
    Public marriageParty2DOBField As String = ""
    Public marriageParty2BirthNameField As String = ""
    Public marriageParty2MaidenNameField As String = ""
    Public marriageParty2POBField As String = ""
    Public marriageParty2BirthplaceField As String = ""
    Public marriageParty2MarriageCountField As String = ""
    Public marriageParty2PrevMarriageLocationField As String = ""
    Public marriageParty2DateEndedField As String = ""
    Public marriageParty2ApproximateEndDateField As String = ""
    Public marriageParty2EndReasonIDField As String = ""
    Public marriageParty2StreetField As String = ""
    Public marriageParty2CityField As String = ""
    Public marriageParty2StateField As String = ""
    Public marriageParty2ZipField As String = ""
    Public marriageParty2ResidenceCountyField As String = ""
    Public marriageParty2CollegeField As String = ""
    Public marriageParty2EducationField As String = ""
    ''' <summary>
    ''' Capitalised differently from its neighbours; VB treats the names alike, but case-sensitive
    ''' searches do not.
    ''' </summary>
    Public MarriageParty2HasFelonyConvictionField As String = ""
    Public MarriageParty2FelonyLocationField As String = ""
    Public MarriageParty2CourtTypeField As String = ""
    Public marriageParty2PreviousPartnerField As String = ""
    Public marriageParty2ClassificationField As String = ""
    Public marriageParty2GenderField As String = ""
    Public marriageParty2ProofAgeField As String = ""
    Public marriageParty2RelatedToApplicantField As String = ""
    Public marriageParty2DelinquentSupportField As String = ""
    Public marriageParty2DivorcedLast30Field As String = ""
    Public marriageParty2EmailAddressField As String = ""
    Public marriageParty2TelephoneField As String = ""
    Public marriageParty2BirthCountyField As String = ""
    Public marriageParty2BirthCityField As String = ""
    Public marriageParty2EitherMarriedField As String = ""
    Public marriageParty2VoluntaryContributionField As String = ""
    Public marriageParty2OtherMarriedField As String = ""
    Public marriageParty2IsFirstMarriageField As String = ""
    Public marriageParty2MotherFullNameField As String = ""
    Public marriageParty2MotherFirstNameField As String = ""
    Public marriageParty2MotherMiddleNameField As String = ""
    Public marriageParty2MotherLastNameField As String = ""
    Public marriageParty2MotherMaidenNameField As String = ""
    Public marriageParty2MotherPOBField As String = ""
    Public marriageParty2MotherLocationField As String = ""
    Public marriageParty2MotherAddressField As String = ""
    Public marriageParty2MotherCityField As String = ""
    Public marriageParty2MotherStateField As String = ""
    Public marriageParty2MotherZipField As String = ""
    Public marriageParty2FatherFullNameField As String = ""
    Public marriageParty2FatherFirstNameField As String = ""
    Public marriageParty2FatherMiddleNameField As String = ""
    Public marriageParty2FatherLastNameField As String = ""
    Public marriageParty2FatherMaidenNameField As String = ""
    Public marriageParty2FatherPOBField As String = ""
    Public marriageParty2FatherLocationField As String = ""
    Public marriageParty2FatherAddressField As String = ""
    Public marriageParty2FatherCityField As String = ""
    Public marriageParty2FatherStateField As String = ""
    Public marriageParty2FatherZipField As String = ""

    Public marriageWitness1NameField As String = ""
    Public marriageWitness1FirstNameField As String = ""
    Public marriageWitness1LastNameField As String = ""
    Public marriageWitness1AddressField As String = ""
    Public marriageWitness1CityField As String = ""
    Public marriageWitness1CountyField As String = ""
    Public marriageWitness1StateField As String = ""
    Public marriageWitness1ZipField As String = ""
    Public marriageWitness1PhoneField As String = ""

    Public marriageWitness2NameField As String = ""
    Public marriageWitness2FirstNameField As String = ""
    Public marriageWitness2LastNameField As String = ""
    Public marriageWitness2AddressField As String = ""
    Public marriageWitness2CityField As String = ""
    Public marriageWitness2CountyField As String = ""
    Public marriageWitness2StateField As String = ""
    Public marriageWitness2ZipField As String = ""
    Public marriageWitness2PhoneField As String = ""

    Public marriageOfficientNameField As String = ""
    Public marriageOfficientFirstNameField As String = ""
    Public marriageOfficientLastNameField As String = ""
    Public marriageOfficientTitleField As String = ""
    Public marriageOfficientAddressField As String = ""
    Public marriageOfficientCityField As String = ""
    Public marriageOfficientCountyField As String = ""
    Public marriageOfficientStateField As String = ""
    Public marriageOfficientZipField As String = ""
    Public marriageOfficientCredentialsField As String = ""
    Public marriageOfficientPhoneField As String = ""

    #End Region

    #Region "Historical Index (Images) Global Variables"

    Public sHIListingNameFromField As String = ""
    Public sHIListingNameToField As String = ""
    Public sHIImagePathField As String = ""
    Public sHIFileNameField As String = ""
    Public sHIPageNumberField As String = ""
    Public sHIParentField As String = ""

    #End Region

    #Region "Conversion Index File Field Information"

    #Region "Births Table Global Variables"

    Public birthKeyField As String = ""
    Public birthLastNameField As String = ""
    Public birthFirstNameField As String = ""
    Public birthMiddleNameField As String = ""
    Public birthDOBField As String = ""
    Public birthDODField As String = ""
    Public birthFatherNameField As String = ""
    Public birthMotherNameField As String = ""
    Public birthSexField As String = ""
    Public birthPrintCountField As String = ""
    Public birthStolenField As String = ""
    Public birthImageFlagField As String = ""
    Public birthCertNumField As String = ""
    Public birthCountyField As String = ""
    Public birthCityField As String = ""
    Public birthAlertField As String = ""
    Public birthAlertMsgField As String = ""
    Public birthRaceField As String = ""
    Public birthAmendmentField As String = ""
    Public birthImageKeyField As String = ""
    Public birthRecNumField As String = ""
    Public birthDateEnteredField As String = ""

    Public birthDocTypeField As String = ""
    Public birthDocBookField As String = ""
    Public birthDocPageField As String = ""
    Public birthDocVolCertField As String = ""
    Public birthDocFileNumberField As String = ""
    Public birthDocReturnDateField As String = ""
    Public birthDocReturnToField As String = ""
    Public birthDocReturnAddress1Field As String = ""
    Public birthDocReturnAddress2Field As String = ""
    Public birthDocReturnCityField As String = ""
    Public birthDocReturnStateField As String = ""
    Public birthDocReturnZipField As String = ""
    Public birthDocReceivedFromField As String = ""
    Public birthDocPagesField As String = ""
    Public birthDocCommentsField As String = ""

    #End Region

    #Region "Deaths Table Global Variables"

    Public deathLastNameField As String = ""
    Public deathFirstNameField As String = ""
    Public deathMiddleNameField As String = ""

    Public deathSexField As String = ""
    Public deathRaceField As String = ""
    Public deathFatherNameField As String = ""
    Public deathMotherNameField As String = ""
    Public deathImageKeyField As String = ""
    Public deathAmendmentField As String = ""
    Public deathDODField As String = ""
    Public deathSSNField As String = ""
    Public deathDOBField As String = ""
    Public deathCertNumField As String = ""
    Public deathFullNameField As String = ""
    Public deathImageFlgField As String = ""
    Public deathDisinterDateField As String = ""
    Public deathImageFlg2Field As String = ""
    Public deathImageKey2Field As String = ""
    Public deathYearsField As String = ""
    Public deathMonthsField As String = ""
    Public deathHrsField As String = ""
    Public deathMinsField As String = ""

    Public deathCityField As String = ""
    Public deathPlaceField As String = ""
    Public deathCountyField As String = ""
    Public deathCemetaryField As String = ""
    Public deathPlotField As String = ""
    Public deathOccupationField As String = ""
    Public deathAddressField As String = ""
    Public deathInformantField As String = ""
    Public deathMaidenNameField As String = ""
    Public deathDocNumField As String = ""
    Public deathRecDateField As String = ""

    Public deathDocTypeField As String = ""
    Public deathDocBookField As String = ""
    Public deathDocPageField As String = ""
    Public deathDocVolCertField As String = ""
    Public deathDocFileNumberField As String = ""
    Public deathDocReturnDateField As String = ""
    Public deathDocReturnToField As String = ""
    Public deathDocReturnAddress1Field As String = ""
    Public deathDocReturnAddress2Field As String = ""
    Public deathDocReturnCityField As String = ""
    Public deathDocReturnStateField As String = ""
    Public deathDocReturnZipField As String = ""
    Public deathDocReceivedFromField As String = ""
    Public deathDocPagesField As String = ""
    Public deathCommentsField As String = ""

    #End Region

    #Region "Brands table global variables"
    Public brandsDocNumField As String = ""
    Public brandsIdField As String = ""
    Public brandsInstrumentTypeName As String = ""
    Public brandsSourceFolder As String = ""
    ''' <summary>
    ''' Declared without As, so this is an Object field, unlike the String fields around it.
    ''' </summary>
    Public brandsFileDateField = ""
    'Some files for brands have a year in the file date field.
    Public brandsBookField As String = ""
    Public brandsPageField As String = ""
    Public brandsVolCertField As String = ""
    Public brandsPagesField As String = ""
    Public brandsDocumentDateField As String = ""
    Public brandsValidationDateField As String = ""

    Public brandsOwnerNameField As String = ""
    Public brandsReturnToField As String = ""
    Public brandsReturnAdd1Field As String = ""
    Public brandsReturnAdd2Field As String = ""
    Public brandsReturnAdd3Field As String = ""
    Public brandsReturnCityField As String = ""
    Public brandsReturnStateField As String = ""
    Public brandsReturnZipField As String = ""
    Public brandsReturnDateField As String = ""
    Public brandsFeeField As String = ""

    Public brandsPhoneField As String = ""
    Public brandsEmailField As String = ""
    Public brandsAgentNameField As String = ""
    Public brandsCommentsField As String = ""

    Public brandsCustomFieldGroupName As String = ""

    Public brandsBrandNameField As String = ""

    Public brandsNameCustomFieldName As String = ""
    Public brandsLetterFieldName As String = ""
    Public brandsLetterCustomFieldName As String = ""
    Public brandsNumbersFieldName As String = ""
    Public brandsNumberCustomFieldName As String = ""
    Public brandsCharacterFieldName As String = ""
    Public brandsCharacterCustomFieldName As String = ""
    Public brandsRanchFieldName As String = ""
    Public brandsRanchCustomFieldName As String = ""
    Public brandsTransferredToFieldName As String = ""
    Public brandsTransferredToCustomFieldName As String = ""
    Public brandsTransferredFromFieldName As String = ""
    Public brandsTransferredFromCustomFieldName As String = ""
    Public brandsFileDateCustomFieldName As String = ""
    Public brandsTransferDateField As String = ""
    Public brandsTransferDateCustomField As String = ""
    Public brandsAnimalTypeField As String = ""
    Public brandsAnimalTypeCustomField As String = ""
    Public brandsAnimalSexField As String = ""
    Public brandsAnimalSexCustomField As String = ""
    Public brandsEarMarkField As String = ""
    Public brandsEarMarkCustomField As String = ""
    Public brandsSide1Field As String = ""
    Public brandsSide1CustomField As String = ""
    Public brandsSide2Field As String = ""
    Public brandsSide2CustomField As String = ""
    Public brandsLocation1FieldName As String = ""
    Public brandsLocation1CustomFieldName As String = ""
    Public brandsLocation2FieldName As String = ""
    Public brandsLocation2CustomFieldName As String = ""
    #End Region

    #End Region

    #Region "Conversion routines"

    ''' <summary>
    ''' These three have no As clause and are Object fields. Together with iLastDocID and
    ''' docRecCount they are module-level state that outlives any single call.
    ''' </summary>
    Private sLastImageFile = ""
    Private sLastDocNum = ""
    Private sLastBusName = ""
    Private iLastDocID As Integer = 0

    Private docRecCount As Integer = 0
#End Region

    #Region "Conversion routines"

    ''' <summary>
    ''' Converts every row of instrumentsTable into a destination Instrument, one row at a time. The
    ''' caller owns both connections: this routine neither opens nor closes them.
    ''' </summary>
    Public Sub ConvertInstruments(conSrc As OleDbConnection, sqlDestConnection As SqlConnection)

        Dim sSQL As String
        ' Filled only so the row count can size the Status object. The rows actually converted
        ' come from a second, streamed run of the same command.
        Dim aDT As New DataTable
        ' Bound to the destination connection and disposed at the end.
        Dim cmd As New SqlCommand


        'create query information      
        Dim sSourceTable As String = String.Empty
        Dim iRecCount As Integer
        Dim conversionStatus As Status

        'create the database objects.
        Dim rs = New OleDbCommand
        ' Runs the SELECT once to fill aDT.
        Dim da = New OleDbDataAdapter

        sSourceTable = instrumentsTable

        rs.Connection = conSrc
        cmd.Connection = sqlDestConnection

        ' The table name is concatenated straight into the SQL text, so it must already be valid,
        ' quoted SQL. Rows come back in DOC_NAME order.
        sSQL = "SELECT * FROM " & sSourceTable & " ORDER BY DOC_NAME "

        rs.CommandText = sSQL

        da.SelectCommand = rs
        ' Fill opens conSrc if it is closed and then returns it to its earlier state.
        ' ExecuteReader below needs an open connection, so conSrc must already be open when the
        ' database option is selected.
        da.Fill(aDT)

        Dim MyDR As OleDbDataReader

        ' For example, 40 instrument rows give Status(40).
        iRecCount = aDT.Rows.Count
        conversionStatus = New Status(iRecCount)


        ' The UI radio button decides the branch. When it is not checked, no row is converted and
        ' only the counting query has run.
        If frmMain.radDb.Checked = True Then  'use the database version of the code
            ' Runs the same SELECT again on conSrc and streams the rows in DOC_NAME order.
            MyDR = rs.executeReader

            ' VB's And evaluates both operands, and Read is the left one, so a row is read before
            ' the cancel box is checked and is then skipped if cancel is set. Cancellation is only
            ' seen between rows, so a row already in ProcessInstruments always finishes.
            While MyDR.Read And Not frmMain.CheckBoxCancel.Checked
                ' The counter advances before the row is processed.
                conversionStatus.incrementCount()
                ProcessInstruments(MyDR, sqlDestConnection, conversionStatus)
            End While

            ' Closing the reader frees conSrc for other commands. The call sits inside the branch
            ' because the reader exists only there.
            MyDR.Close()


        End If

        ' Disposing the commands does not close the connections, which stay open for the caller.
        cmd.Dispose()
        rs.Dispose()
    End Sub

    ''' <summary>
    ''' Turns one source row into one stored Instrument. A new validator and a new log list are
    ''' created for each row, so messages never carry over to the next row.
    ''' </summary>
    Private Sub ProcessInstruments(dataReader As OleDbDataReader, sqlDestConnection As SqlConnection, conversionStatus As Status)

        Dim sCode As String
        Dim sDesc As String
        Dim conversionLogs As List(Of ConversionLog) = New List(Of ConversionLog)()
        Dim instrumentValidator As New InstrumentsValidator()

        ' The description is read first because both the status text and the code check below use
        ' it.
        sDesc = GetDataField(dataReader, instrumentNameField)

        instrumentValidator.setInstrumentName(sDesc, conversionLogs)
        conversionStatus.UpdateStatus("Converting Instruments: " & sDesc, False)

        sCode = GetDataField(dataReader, instrumentCodeField)
        ' Every space, including leading and trailing ones, becomes a hyphen; for example, "QC
        ' DEED" becomes "QC-DEED" before validation.
        sCode = sCode.Replace(" ", "-")
        instrumentValidator.setCode(sCode, sDesc, conversionLogs)

        ' Validate builds the Instrument from the values set above. It is inserted whatever logs
        ' were recorded, so a row with validation messages is still stored.
        Dim instrument As Instrument = instrumentValidator.Validate()
        ' InsertInstrument catches its own exceptions, so a failed store does not stop the loop,
        ' and the logs below are still saved.
        InsertInstrument(instrument)

        ' Logs are written only when the row produced at least one; an empty list causes no store
        ' call.
        If conversionLogs.Any() Then

            DataController.ConversionLogProvider.StoreConversionLogs(conversionLogs)
        End If

    End Sub

    ''' <summary>
    ''' Makes one attempt to store the instrument. Any exception is written to the conversion log
    ''' under the Instruments section with event type Exception and is not rethrown, so the caller
    ''' cannot tell that the store failed.
    ''' </summary>
    Public Sub InsertInstrument(ByVal instrument As Instrument)

        Try
            DataController.Instruments.StoreInstrument(instrument)
        Catch ex As Exception

            ' A zero id and empty strings are passed because there is no document context. The
            ' outer exception supplies only its Message, while the inner exception, when present,
            ' is logged in full through ToString.
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString(), String.Empty), "Exception occurred writing instrument", ConversionSections.Instruments.ToString(), EventType.Exception.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' A typed date such as 12182026, 121826, 12/18/26, 12-18-2026 or 2026-12-18 comes back as
    ''' 12/18/2026 (MM/dd/yyyy); text that is no such date comes back as typed.
    ''' </summary>
    Public Function AutoFormatDate(text As String) As String
        ' Receives the parsed date when one of the formats matches.
        Dim dtDate As Date
        ' TryParseExact tries these formats in order. Without separators, the digit count decides
        ' the format: 8 digits match MMddyyyy and 6 digits match MMddyy. The slash and dash forms
        ' accept one- or two-digit parts, so 1/5/2026 becomes 01/05/2026.
        Dim sFormats() As String = {"MMddyyyy", "MMddyy", "M/d/yyyy", "M/d/yy", "M-d-yyyy", "M-d-yy", "yyyy-M-d"}

        ' The invariant culture fixes the meaning of the separators and the month-first order
        ' whatever the machine's culture. DateTimeStyles.None rejects whitespace inside the text,
        ' and Trim removes only surrounding spaces. Trim of Nothing yields an empty string, which
        ' fails to parse, so Nothing comes back unchanged.
        If Date.TryParseExact(Trim(text), sFormats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtDate) Then
            ' Formatting with the invariant culture keeps "/" as a literal slash even where the
            ' machine's date separator differs.
            Return dtDate.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
        End If
        ' Input that does not parse is returned exactly as given, untrimmed. " 12/18/26 " comes
        ' back as 12/18/2026, but " 12/40/26 " keeps its spaces because day 40 fails every format.
        Return text
    End Function

#End Region

End Module
