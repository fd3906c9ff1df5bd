' Assigns table, column and folder names to the form's shared string members for two source
' layouts: the SetOLE methods describe one layout and the setODBC methods describe another.
' SetODBCVariables runs eleven setODBC methods in a fixed order. The layout-wide lookup, document,
' party, legal, related and image names come first, then marriage, birth, death and brand, then
' the remaining tables. Both families write the same members, so the last method to run wins. A
' member that a later method does not assign keeps the value an earlier method stored. Column
' names are plain strings, and many are set to an empty string.
Imports NewLibrary
Imports System
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Xml.XPath
Imports DocuProSecUtil


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps marriage data onto one MarriageRecords table whose columns carry Groom and Bride
    ''' prefixes. Members set to an empty string get no column name in this layout, and the
    ''' assignment also overwrites anything an earlier mapping stored in them.
    ''' </summary>
    Sub SetOLEMarriageVariables()
        marriageLicensesTable = "MarriageRecords"

        ' Doc
        marriageDocBookField = "Book"
        ' Book and Page get columns while the volume member is emptied, so this layout places a
        ' record by book and page only.
        marriageDocPageField = "Page"
        marriageDocVolField = ""
        marriageLicenseNumberField = "LicenseNumber"
        ' Application date and ceremony date come from two separate columns, and marriageDateField
        ' points at the ceremony date.
        marriageAppDateField = "ApplicationDate"
        marriageDateField = "CeremonyDate"
        marriageStatusField = ""
        marriageCeremonyCityField = "CeremonyCity"
        marriageCeremonyCountyField = "CeremonyCounty"
        marriageCeremonyStateField = ""
        marriageReturnedDateField = ""
        marriageRetunedByField = ""
        marriageRetunedByTitleField = ""
        marriageResidenceStreetField = ""
        marriageResidenceCityField = ""
        marriageResidenceStateField = ""
        marriageResidenceZipField = ""
        marriageIssuedDateField = ""
        marriageIssuedByField = ""
        marriageIssuedByCountyField = ""
        marriageIssuedByTitleField = ""
        marriageLocationField = ""
        ' The recorded date is read from DateRecorded, a different column from the DateEntered
        ' name the birth and death layouts below use.
        marriageRecordedDateField = "DateRecorded"
        marriageRecordedByField = ""
        marriageRecordedByTitleField = ""
        marriageMailtoStreetField = ""
        marriageMailToCityField = ""
        marriageMailToStateField = ""
        marriageMailToZipField = ""
        ' CeremonyPerformedBy feeds both this member and marriageOfficientNameField further down,
        ' so both carry the same source value.
        marriagePerformedByField = "CeremonyPerformedBy"
        marriageTypeField = "CeremonyType"
        marriageFiveDayWaiverField = ""
        marriageHadCouncelingField = ""
        marriageAreApplicantsRelatedField = ""
        marriageHowRelatedField = ""
        marriageDocReceivedFromField = ""
        marriageDocPagesField = ""
        marriageDocNotesField = ""

        ' Both party table names are empty, and the groom and bride columns below are all named
        ' with prefixes in the single MarriageRecords table.
        marriageBrideTable = ""
        marriageGroomTable = ""

        ' Groom
        marriagePartyFirstNameField = ""
        marriagePartyMiddleNameField = ""
        ' The whole GroomName column goes to the last-name member while the first and middle
        ' members stay empty, so no name splitting is mapped here. The ODBC layout instead splits
        ' names into Party1First, Party1Middle and Party1Last.
        marriagePartyLastNameField = "GroomName"
        marriagePartySuffixNameField = "GroomSuffix"
        marriagePartyAltFirstNameField = ""
        marriagePartyAltMiddleNameField = ""
        marriagePartyAltLastNameField = ""
        ' SSN, race and date of birth each have their own Groom column, and the proof-of-age
        ' members stay empty.
        marriagePartySSNField = "GroomSSN"
        marriagePartyProofTypeIDField = ""
        marriagePartyProofDescriptionField = ""
        marriagePartyRaceIDField = "GroomRace"
        marriagePartyDOBField = "GroomDOB"
        marriagePartyBirthNameField = ""
        marriagePartyMaidenNameField = ""
        marriagePartyPOBField = ""
        marriagePartyBirthplaceField = "GroomBirthplace"
        ' The marriage count and the previous marriage's end date and end reason are three
        ' separate Groom columns, and the approximate end date has no column.
        marriagePartyMarriageCountField = "GroomMarriageCount"
        marriagePartyPrevMarriageLocationField = ""
        marriagePartyDateEndedField = "GroomMarriageEndDate"
        marriagePartyApproximateEndDateField = ""
        marriagePartyEndReasonIDField = "GroomMarriageEndReason"
        ' The residence address, city, state and county are mapped, but zip is not.
        marriagePartyStreetField = "GroomAddress"
        marriagePartyCityField = "GroomCity"
        marriagePartyStateField = "GroomState"
        marriagePartyZipField = ""
        marriagePartyResidenceCountyField = "GroomCounty"
        ' College years and education years come from two distinct columns.
        marriagePartyCollegeField = "GroomCollegeYears"
        marriagePartyEducationField = "GroomEduYears"
        marriagePartyHasFelonyConvictionField = ""
        marriagePartyFelonyLocationField = ""
        marriagePartyCourtTypeField = ""
        marriagePartyPreviousPartnerField = ""
        marriagePartyClassificationField = ""
        marriagePartyGenderField = ""
        marriagePartyProofAgeField = ""
        marriagePartyRelatedToApplicantField = ""
        marriagePartyDelinquentSupportField = ""
        marriagePartyDivorcedLast30Field = ""
        marriagePartyEmailAddressField = ""
        marriagePartyTelephoneField = ""
        marriagePartyBirthCountyField = ""
        marriagePartyBirthCityField = ""
        marriagePartyEitherMarriedField = ""
        marriagePartyVoluntaryContributionField = ""
        marriagePartyOtherMarriedField = ""
        marriagePartyIsFirstMarriageField = ""

        ' Bride
        marriageParty2FirstNameField = ""
        marriageParty2MiddleNameField = ""
        ' The bride follows the groom pattern: BrideName fills only the last-name member, and the
        ' suffix stays empty even though the groom has GroomSuffix.
        marriageParty2LastNameField = "BrideName"
        marriageParty2SuffixNameField = ""
        marriageParty2AltFirstNameField = ""
        marriageParty2AltMiddleNameField = ""
        marriageParty2AltLastNameField = ""
        marriageParty2SSNField = "BrideSSN"
        marriageParty2ProofTypeIDField = ""
        marriageParty2ProofDescriptionField = ""
        marriageParty2RaceIDField = "BrideRace"
        marriageParty2DOBField = "BrideDOB"
        marriageParty2BirthNameField = ""
        ' Only the bride has a maiden-name column; the groom's maiden-name member was emptied
        ' above.
        marriageParty2MaidenNameField = "BrideMaidenName"
        marriageParty2POBField = ""
        marriageParty2BirthplaceField = "BrideBirthPlace"
        marriageParty2MarriageCountField = "BrideMarriageCount"
        marriageParty2PrevMarriageLocationField = ""
        marriageParty2DateEndedField = "BrideMarriageDateEnded"
        marriageParty2ApproximateEndDateField = ""
        marriageParty2EndReasonIDField = "BrideMarriageEndReason"
        marriageParty2StreetField = "BrideAddress"
        marriageParty2CityField = "BrideCity"
        marriageParty2StateField = "BrideState"
        marriageParty2ZipField = ""
        marriageParty2ResidenceCountyField = "BrideCounty"
        marriageParty2CollegeField = "BrideCollegeYears"
        marriageParty2EducationField = "BrideEduYears"
        ' Visual Basic identifiers are case-insensitive, so the capital-M spelling names the same
        ' members as the lower-case marriageParty2 prefix used on the other lines.
        MarriageParty2HasFelonyConvictionField = ""
        MarriageParty2FelonyLocationField = ""
        MarriageParty2CourtTypeField = ""
        marriageParty2PreviousPartnerField = ""
        marriageParty2ClassificationField = ""
        marriageParty2GenderField = ""
        marriageParty2ProofAgeField = ""
        marriageParty2RelatedToApplicantField = ""
        marriageParty2DelinquentSupportField = ""
        marriageParty2DivorcedLast30Field = ""
        marriageParty2EmailAddressField = ""
        marriageParty2TelephoneField = ""
        marriageParty2BirthCountyField = ""
        marriageParty2BirthCityField = ""
        marriageParty2EitherMarriedField = ""
        marriageParty2VoluntaryContributionField = ""
        marriageParty2OtherMarriedField = ""
        marriageParty2IsFirstMarriageField = ""

        ' Groom's parents
        marriagePartyMotherFullNameField = "GroomMotherName"
        marriagePartyMotherFirstNameField = ""
        marriagePartyMotherMiddleNameField = ""
        marriagePartyMotherLastNameField = ""
        marriagePartyMotherMaidenNameField = ""
        marriagePartyMotherPOBField = "GroomMotherBirthplace"
        marriagePartyMotherLocationField = ""
        marriagePartyMotherAddressField = ""
        marriagePartyMotherCityField = ""
        marriagePartyMotherStateField = ""
        marriagePartyMotherZipField = ""
        marriagePartyFatherFullNameField = "GroomFatherName"
        marriagePartyFatherFirstNameField = ""
        marriagePartyFatherMiddleNameField = ""
        marriagePartyFatherLastNameField = ""
        marriagePartyFatherMaidenNameField = ""
        marriagePartyFatherPOBField = "GroomFatherBirthplace"
        marriagePartyFatherLocationField = ""
        marriagePartyFatherAddressField = ""
        marriagePartyFatherCityField = ""
        marriagePartyFatherStateField = ""
        marriagePartyFatherZipField = ""

        ' Bride's parents
        marriageParty2MotherFullNameField = "BrideMotherName"
        marriageParty2MotherFirstNameField = ""
        marriageParty2MotherMiddleNameField = ""
        marriageParty2MotherLastNameField = ""
        marriageParty2MotherMaidenNameField = ""
        marriageParty2MotherPOBField = "BrideMotherBirthplace"
        marriageParty2MotherLocationField = ""
        marriageParty2MotherAddressField = ""
        marriageParty2MotherCityField = ""
        marriageParty2MotherStateField = ""
        marriageParty2MotherZipField = ""
        marriageParty2FatherFullNameField = "BrideFatherName"
        marriageParty2FatherFirstNameField = ""
        marriageParty2FatherMiddleNameField = ""
        marriageParty2FatherLastNameField = ""
        marriageParty2FatherMaidenNameField = ""
        marriageParty2FatherPOBField = "BrideFatherBirthPlace"
        marriageParty2FatherLocationField = ""
        marriageParty2FatherAddressField = ""
        marriageParty2FatherCityField = ""
        marriageParty2FatherStateField = ""
        marriageParty2FatherZipField = ""

        ' Witness
        marriageWitness1NameField = "Witness1Name"
        marriageWitness1FirstNameField = ""
        marriageWitness1LastNameField = ""
        marriageWitness1AddressField = ""
        marriageWitness1CityField = "Witness1City"
        marriageWitness1CountyField = ""
        marriageWitness1StateField = "Witness1State"
        marriageWitness1ZipField = ""
        marriageWitness1PhoneField = ""
        marriageWitness2NameField = "Witness2Name"
        marriageWitness2FirstNameField = ""
        marriageWitness2LastNameField = ""
        marriageWitness2AddressField = ""
        marriageWitness2CityField = "Witness2City"
        marriageWitness2CountyField = ""
        marriageWitness2StateField = "Witness2State"
        marriageWitness2ZipField = ""
        marriageWitness2PhoneField = ""

        ' Officient
        marriageOfficientNameField = "CeremonyPerformedBy"
        marriageOfficientFirstNameField = ""
        marriageOfficientFirstNameField = ""
        marriageOfficientLastNameField = ""
        marriageOfficientTitleField = "PerformedByTitle"
        marriageOfficientAddressField = "PerformedByAddress"
        marriageOfficientCityField = "PerformedByCity"
        marriageOfficientCountyField = ""
        marriageOfficientStateField = "PerformedByState"
        marriageOfficientZipField = "PerformedByZip"
        marriageOfficientCredentialsField = ""
        marriageOfficientPhoneField = ""
    End Sub

    ''' <summary>
    ''' Maps birth data onto a BirthRecords table. Unlike the marriage layout, the name is split
    ''' here into Surname, FirstName and MiddleName.
    ''' </summary>
    Sub SetOLEBirthVariables()
        birthTable = "BirthRecords"

        ' Doc
        birthKeyField = "Key"
        birthLastNameField = "Surname"
        birthFirstNameField = "FirstName"
        birthMiddleNameField = "MiddleName"
        birthDOBField = "BirthDate"
        birthFatherNameField = "FatherName"
        birthMotherNameField = "MotherName"
        birthSexField = "Sex"
        birthRaceField = "Race"
        birthAmendmentField = "Amendment"
        birthImageKeyField = "ImageKey"
        ' A birth record here carries a date of death in DeceasedDate.
        birthDODField = "DeceasedDate"

        ' Print count, image flag and the two alert members have no column in this layout.
        birthPrintCountField = ""
        ' Stolen is mapped as a column of its own.
        birthStolenField = "Stolen"
        birthImageFlagField = ""
        birthCertNumField = "CertificateNo"
        birthCountyField = "BirthCounty"
        birthCityField = "BirthCity"
        birthAlertField = ""
        birthAlertMsgField = ""
        birthRecNumField = "RecordNo"
        birthDocTypeField = "Document"
        birthDateEnteredField = "DateEntered"
        ' Book, Page and Volume are all mapped for births, unlike marriages, where the volume is
        ' empty.
        birthDocBookField = "Book"
        birthDocPageField = "Page"
        birthDocVolCertField = "Volume"
        ' The file number and every return-address member are emptied, so this layout gives no
        ' mailing data for births.
        birthDocFileNumberField = ""
        birthDocReturnDateField = ""
        birthDocReturnToField = ""
        birthDocReturnAddress1Field = ""
        birthDocReturnAddress2Field = ""
        birthDocReturnCityField = ""
        birthDocReturnStateField = ""
        birthDocReturnZipField = ""
        birthDocReceivedFromField = ""
        birthDocCommentsField = "Comments"
    End Sub

    ''' <summary>
    ''' Maps death data onto a DeathRecords table. The name is kept both split, in last, first and
    ''' middle name columns, and whole, in FullName.
    ''' </summary>
    Sub SetOLEDeathVariables()
        deathTable = "DeathRecords"

        ' Doc
        deathLastNameField = "DeceasedLastName"
        deathFirstNameField = "FirstName"
        deathMiddleNameField = "MiddleName"
        deathRecDateField = "DateEntered"
        deathSexField = "Sex"
        deathRaceField = "Race"
        deathFatherNameField = "FatherName"
        deathMotherNameField = "MotherName"
        deathImageKeyField = "ImageKey"
        deathAmendmentField = "Amendment"
        deathDODField = "DateOfDeath"
        deathSSNField = "SocialSecurityNumber"
        deathDOBField = "DateOfBirth"
        deathCertNumField = "CertificateNo"
        deathFullNameField = "FullName"
        ' Only the first image key is mapped; the two image flags and the second image key have no
        ' column.
        deathImageFlgField = ""
        deathDisinterDateField = "DisentermentDate"
        deathImageFlg2Field = ""
        deathImageKey2Field = ""
        ' Age at death spreads over four columns (Years, Month, Hours and Minutes), each in its
        ' own member.
        deathYearsField = "Years"
        deathMonthsField = "Month"
        deathHrsField = "Hours"
        deathMinsField = "Minutes"
        ' City, place and county of death are three separate columns, followed by the cemetery and
        ' plot columns.
        deathCityField = "CityOfDeath"
        deathPlaceField = "PlaceOfDeath"
        deathCountyField = "CountyOfDeath"
        deathCemetaryField = "Cemetary"
        deathPlotField = "Plot"
        deathOccupationField = "Occupation"
        deathAddressField = "Address"
        deathInformantField = "Informant"
        deathMaidenNameField = "MaidenName"
        deathDocNumField = ""
        ' Book, Page and Volume share the column names used by the birth layout, and Document
        ' gives the document type.
        deathDocBookField = "Book"
        deathDocPageField = "Page"
        deathDocVolCertField = "Volume"
        deathDocTypeField = "Document"
        deathDocFileNumberField = ""
        deathDocReturnDateField = ""
        deathDocReturnToField = ""
        deathDocReturnAddress1Field = ""
        deathDocReturnAddress2Field = ""
        deathDocReturnCityField = ""
        deathDocReturnStateField = ""
        deathDocReturnZipField = ""
        deathDocPagesField = ""
        deathDocReceivedFromField = ""
        deathCommentsField = "Comments"
    End Sub

    ''' <summary>
    ''' Every brand member is set to an empty string here, including the table name, the source
    ''' folder and all custom-field pairs. Running this after setODBCBrandVariables clears each
    ''' brand mapping that method stored.
    ''' </summary>
    Sub SetOLEBrandVariables()

        brandsTable = ""
        brandsDocNumField = ""
        brandsIdField = ""
        brandsInstrumentTypeName = ""
        brandsSourceFolder = ""

        brandsFileDateField = ""
        brandsBookField = ""
        brandsPageField = ""
        brandsVolCertField = ""
        brandsPagesField = ""
        brandsDocumentDateField = ""
        brandsValidationDateField = ""
        brandsOwnerNameField = ""
        brandsReturnToField = ""
        brandsReturnAdd1Field = ""
        brandsReturnAdd2Field = ""
        brandsReturnAdd3Field = ""
        brandsReturnCityField = ""
        brandsReturnStateField = ""
        brandsReturnZipField = ""
        brandsReturnDateField = ""
        brandsFeeField = ""
        brandsPhoneField = ""
        brandsEmailField = ""
        brandsAgentNameField = ""
        brandsCommentsField = ""
        ' Each brand attribute has a paired standard-field member and custom-field member, and
        ' both halves of each pair are empty in this layout.
        brandsCustomFieldGroupName = ""
        brandsBrandNameField = ""
        brandsNameCustomFieldName = ""
        brandsLetterFieldName = ""
        brandsLetterCustomFieldName = ""
        brandsNumbersFieldName = ""
        brandsNumberCustomFieldName = ""
        brandsCharacterFieldName = ""
        brandsCharacterCustomFieldName = ""
        brandsRanchFieldName = ""
        brandsRanchCustomFieldName = ""
        brandsTransferredToFieldName = ""
        brandsTransferredToCustomFieldName = ""
        brandsTransferredFromFieldName = ""
        brandsTransferredFromCustomFieldName = ""
        brandsFileDateCustomFieldName = ""
        brandsTransferDateField = ""
        brandsTransferDateCustomField = ""
        brandsAnimalTypeField = ""
        brandsAnimalTypeCustomField = ""
        brandsAnimalSexField = ""
        brandsAnimalSexCustomField = ""
        brandsEarMarkField = ""
        brandsEarMarkCustomField = ""
        brandsSide1Field = ""
        brandsSide1CustomField = ""
        brandsSide2Field = ""
        brandsSide2CustomField = ""
        brandsLocation1FieldName = ""
        brandsLocation1CustomFieldName = ""
        brandsLocation2FieldName = ""
        brandsLocation2CustomFieldName = ""
    End Sub

    ''' <summary>
    ''' Empties the military discharge, titles and historical index table names, together with the
    ''' six sHI column members.
    ''' </summary>
    Sub SetOLEOtherVariables()
        militaryDischargeTable = ""
        titlesTable = ""
        historicalIndexTable = ""


        sHIListingNameFromField = ""
        sHIListingNameToField = ""
        sHIImagePathField = ""
        sHIFileNameField = ""
        sHIPageNumberField = ""
        sHIParentField = ""

    End Sub

    ''' <summary>
    ''' The first six calls set layout-wide lookup, document, party, legal, related and image names.
    ''' The next four each set one record kind, and setODBCOtherVariables runs last.
    ''' </summary>
    Sub SetODBCVariables()

        setODBCLookUpVariables()
        setODBCDocumentVariables()
        setODBCPartyVariables()
        setODBCLegalVariables()
        setODBCRelatedVariables()
        setODBCImageVariables()

        setODBCMarriageVariables()
        setODBCBirthVariables()
        setODBCDeathVariables()
        setODBCBrandVariables()

        setODBCOtherVariables()

    End Sub

    ''' <summary>
    ''' Only the instrument code and description columns are named. The instruments table name and
    ''' all subdivision and customer names are empty.
    ''' </summary>
    Sub setODBCLookUpVariables()
        instrumentsTable = ""
        instrumentCodeField = "Code"
        instrumentNameField = "Description"

        subdivisionsTable = ""
        subdivNameField = ""
        subdivCodeField = ""
        subdivDescField = ""

        customersTable = ""
    End Sub

    ''' <summary>
    ''' Only defaultRecordDate and feeField1 receive values. Every other document, return-address
    ''' and note member is emptied.
    ''' </summary>
    Sub setODBCDocumentVariables()

        documentsTable = ""
        ' Doc
        docInstNameField = ""
        docInstCodeField = ""
        docBookField = ""
        docPageField = ""
        docVolField = ""
        ' This is a date literal held as a string, not a column name. Read month-first or
        ' day-first, 1/1/1800 gives January 1, 1800, so the culture used to parse it does not
        ' change the date.
        defaultRecordDate = "1/1/1800"
        sDocNumberField = ""
        sBackupDocNumberField = ""
        recordDateField = ""
        docCustomerIdField = ""
        documentDateField = ""
        createDateTimeField = ""
        modifiedDateTimeField = ""
        recordTimeField = ""
        recordTimeAorP = ""

        receiveFromField = ""

        returnToField = ""
        returnAdd1Field = ""
        returnAdd2Field = ""
        returnAdd3Field = ""
        returnCityField = ""
        returnDateField = ""
        assignmentField = ""
        fileNumberField = ""
        docTitleNumberField = ""
        releasedByField = ""
        expirationDateField = ""
        mortgageAmountField = ""
        validatedDateField = ""
        createByField = ""
        considerationField = ""
        docNotesField = ""
        docNote1Field = ""
        docNote2Field = ""
        docNote3Field = ""
        pagesField = ""
        voidField = ""

        ' Fee1 is the only document column given a name in this layout.
        feeField1 = "Fee1"
        eRecordedField = ""
    End Sub
    ''' <summary>
    ''' All three party table names and every party, grantor and grantee column member are set to an
    ''' empty string.
    ''' </summary>
    Sub setODBCPartyVariables()

        grantorsTable = ""
        granteesTable = ""
        partiesTable = ""

        sPartyTypeField = ""
        sPartyNameField = ""
        sPartySortField = ""

        ' Grantors
        sGrantorNameField = ""
        sGrantorAddress1Field = ""
        sGrantorAddress2Field = ""
        sGrantorAddress3Field = ""
        sGrantorCityField = ""
        sGrantorStateField = ""
        sGrantorZipField = ""

        ' grantees
        sGranteeNameField = ""
        sGranteeAddress1Field = ""
        sGranteeAddress2Field = ""
        sGranteeAddress3Field = ""
        sGranteeCityField = ""
        sGranteeStateField = ""
        sGranteeZipField = ""
    End Sub

    ''' <summary>
    ''' Every legal-description table and column member is set to an empty string.
    ''' </summary>
    Sub setODBCLegalVariables()
        legalSubDivTable = ""
        legalTownshipTable = ""
        legalDocKeyField = ""

        legalCityField = ""
        legalSubdivisionField = ""
        legalBlockField = ""
        legalLowLotField = ""
        legal1Field = ""
        legal2Field = ""
        legal3Field = ""
        legalPageField = ""
        legalAbstractNumberField = ""
        legalSurveyNameField = ""
        legalSortOrderField = ""
    End Sub

    ''' <summary>
    ''' Every related-document table and column member is set to an empty string.
    ''' </summary>
    Sub setODBCRelatedVariables()
        relatedDocsTable = ""
        relatedDocKeyField = ""
        relatedBook1Field = ""
        relatedDocNumField = ""
        relatedPage1Field = ""
        relatedVolField = ""
    End Sub

    ''' <summary>
    ''' The image table and its column members are emptied, and each record kind gets its own source
    ''' folder name.
    ''' </summary>
    Sub setODBCImageVariables()

        imagesTable = ""

        sImageDocumentNumField = ""
        sImageBookField = ""
        sImagePageField = ""
        sImagelocation1Field = ""
        sImageFileField = ""
        sImagePageNumberField = ""

        ' The source folder names carry no trailing separator, and Real Property contains a space
        ' inside the name.
        realPropertySourceImageFolder = "Real Property"
        birthSourceImageFolder = "Births"
        brandsSourceImageFolder = "Brands"
        ' The destination folder ends in a backslash, so appending a name such as 0001 directly
        ' gives MB\0001.
        brandsDestFolder = "MB\"
        ' This is the same file that setODBCDeathVariables assigns to deathTable, so death images
        ' and death data both name DeathData.TXT.
        deathImagesTable = "DeathData.TXT"
        deathSourceImageFolder = "Deaths"
        marriagesSourceImageFolder = "Marriages"

    End Sub

    ''' <summary>
    ''' Assigns only a subset of the marriage members. Anything it skips keeps its earlier value.
    ''' For example, after SetOLEMarriageVariables then this method, marriageCeremonyCityField still
    ''' holds CeremonyCity and marriagePartySSNField still holds GroomSSN.
    ''' </summary>
    Sub setODBCMarriageVariables()

        ' The table name is a file name ending in .TXT rather than a database table name.
        marriageLicensesTable = "MarriageData.TXT"

        ' Doc
        marriageDocBookField = ""
        marriageDocPageField = ""
        marriageDocVolField = ""
        ' The license number is read from DocNumber and the marriage date from MarriageDate.
        marriageLicenseNumberField = "DocNumber"
        marriageAppDateField = ""
        marriageDateField = "MarriageDate"
        marriageStatusField = ""

        marriageRecordedDateField = "RecordDate"
        marriageRecordedByField = ""
        marriageRecordedByTitleField = ""
        ' The mail-to address uses ReturnAddr1, ReturnCity, ReturnState and ReturnZip, the same
        ' column names the brand layout below uses for its return address.
        marriageMailtoStreetField = "ReturnAddr1"
        marriageMailToCityField = "ReturnCity"
        marriageMailToStateField = "ReturnState"
        marriageMailToZipField = "ReturnZip"
        marriagePerformedByField = ""
        marriageTypeField = "DocType"
        marriageDocReceivedFromField = ""
        marriageDocNotesField = ""
        ' Both parties' names are split into First, Middle and Last columns under Party1 and
        ' Party2 prefixes, instead of the Groom and Bride prefixes.
        marriagePartyFirstNameField = "Party1First"
        marriagePartyMiddleNameField = "Party1Middle"
        marriagePartyLastNameField = "Party1Last"
        marriageParty2FirstNameField = "Party2First"
        marriageParty2MiddleNameField = "Party2Middle"
        marriageParty2LastNameField = "Party2Last"

    End Sub

    ''' <summary>
    ''' Names only the table. Every birth column member is set to an empty string, which replaces
    ''' all the column names SetOLEBirthVariables stored.
    ''' </summary>
    Sub setODBCBirthVariables()

        ' Square brackets wrap the name so that its space is kept as part of one identifier inside
        ' a SQL statement.
        birthTable = "[Births Index_DOCS.TXT]"

        ' Doc
        birthKeyField = ""
        birthLastNameField = ""
        birthFirstNameField = ""
        birthMiddleNameField = ""
        birthDOBField = ""
        birthFatherNameField = ""
        birthMotherNameField = ""
        birthSexField = ""
        birthRaceField = ""
        birthDocBookField = ""
        birthDocPageField = ""
        birthDocVolCertField = ""
        birthAmendmentField = ""
        birthDateEnteredField = ""
        birthImageKeyField = ""
        birthDODField = ""
        birthDocCommentsField = ""
        birthPrintCountField = ""
        birthStolenField = ""
        birthDocTypeField = ""
        birthImageFlagField = ""
        birthRecNumField = ""

        birthCertNumField = ""
        birthCountyField = ""
        birthCityField = ""
        birthAlertField = ""
        birthAlertMsgField = ""
        birthRecNumField = ""
        birthDocTypeField = ""
        birthDateEnteredField = ""
        birthDocBookField = ""
        birthDocPageField = ""
        birthDocVolCertField = ""
        birthDocFileNumberField = ""
        birthDocReturnDateField = ""
        birthDocReturnToField = ""
        birthDocReturnAddress1Field = ""
        birthDocReturnAddress2Field = ""
        birthDocReturnCityField = ""
        birthDocReturnStateField = ""
        birthDocReturnZipField = ""
        birthDocReceivedFromField = ""
        birthDocCommentsField = ""

    End Sub

    ''' <summary>
    ''' Maps death data onto DeathData.TXT. Name, record date, death and birth dates, certificate
    ''' number, county, book, page, volume, type and comments get columns; the rest are emptied.
    ''' </summary>
    Sub setODBCDeathVariables()

        deathTable = "DeathData.TXT"
        deathLastNameField = "LastName"
        deathFirstNameField = "FirstName"
        deathMiddleNameField = "MiddleName"
        deathRecDateField = "RecordDate"
        deathSexField = ""
        deathRaceField = ""
        deathFatherNameField = ""
        deathMotherNameField = ""
        ' The image key here comes from ImageName, where the OLE layout used ImageKey.
        deathImageKeyField = "ImageName"
        deathAmendmentField = ""
        deathDODField = "DeathDate"
        deathSSNField = ""
        deathDOBField = "BirthDate"
        deathCertNumField = "CertNum"
        deathFullNameField = ""
        deathCountyField = "DeathCounty"
        deathCemetaryField = ""
        deathPlotField = ""
        deathOccupationField = ""
        deathAddressField = ""
        deathInformantField = ""
        deathMaidenNameField = ""
        deathDocNumField = ""
        deathDocBookField = "Book"
        deathDocPageField = "Page"
        deathDocVolCertField = "Volume"
        deathDocTypeField = "DocType"
        deathDocFileNumberField = ""
        deathDocReturnDateField = ""
        deathDocReturnToField = ""
        deathDocReturnAddress1Field = ""
        deathDocReturnAddress2Field = ""
        deathDocReturnCityField = ""
        deathDocReturnStateField = ""
        deathDocReturnZipField = ""
        deathDocPagesField = ""
        deathDocReceivedFromField = ""
        deathCommentsField = "Comments"

    End Sub

    ''' <summary>
    ''' Maps brand data onto BrandData.TXT. Owner, record date, page count, the return address and
    ''' remarks get columns, while book, page, volume and every custom-field pair stay empty.
    ''' </summary>
    Sub setODBCBrandVariables()

        brandsTable = "BrandData.TXT"

        ' DocNumber feeds both the document number member and the id member, so the two always
        ' carry the same source value.
        brandsDocNumField = "DocNumber"
        brandsIdField = "DocNumber"
        ' This member is named like a value but holds the column name DocType.
        brandsInstrumentTypeName = "DocType"
        ' Brands matches brandsSourceImageFolder set in setODBCImageVariables, though it is a
        ' separate member.
        brandsSourceFolder = "Brands"

        brandsFileDateField = "RecordDate"
        brandsBookField = ""
        brandsPageField = ""
        brandsVolCertField = ""
        ' The page count comes from NumPages, while the return-date, fee, phone, email and agent
        ' members have no column.
        brandsPagesField = "NumPages"
        brandsDocumentDateField = ""
        brandsValidationDateField = ""
        brandsOwnerNameField = "Owner"
        brandsReturnToField = "ReturnName"
        brandsReturnAdd1Field = "ReturnAddr1"
        brandsReturnAdd2Field = "ReturnAddr2"
        brandsReturnAdd3Field = ""
        brandsReturnCityField = "ReturnCity"
        brandsReturnStateField = "ReturnState"
        brandsReturnZipField = "ReturnZip"
        brandsReturnDateField = ""
        brandsFeeField = ""
        brandsPhoneField = ""
        brandsEmailField = ""
        brandsAgentNameField = ""
        brandsCommentsField = "Remarks"
        brandsCustomFieldGroupName = ""
        brandsBrandNameField = ""
        brandsNameCustomFieldName = ""
        brandsLetterFieldName = ""
        brandsLetterCustomFieldName = ""
        brandsNumbersFieldName = ""
        brandsNumberCustomFieldName = ""
        brandsCharacterFieldName = ""
        brandsCharacterCustomFieldName = ""
        brandsRanchFieldName = ""
        brandsRanchCustomFieldName = ""
        brandsTransferredToFieldName = ""
        brandsTransferredToCustomFieldName = ""
        brandsTransferredFromFieldName = ""
        brandsTransferredFromCustomFieldName = ""
        brandsFileDateCustomFieldName = ""
        brandsTransferDateField = ""
        brandsTransferDateCustomField = ""
        brandsAnimalTypeField = ""
        brandsAnimalTypeCustomField = ""
        brandsAnimalSexField = ""
        brandsAnimalSexCustomField = ""
        brandsEarMarkField = ""
        brandsEarMarkCustomField = ""
        brandsSide1Field = ""
        brandsSide1CustomField = ""
        brandsSide2Field = ""
        brandsSide2CustomField = ""
        brandsLocation1FieldName = ""
        brandsLocation1CustomFieldName = ""
        brandsLocation2FieldName = ""
        brandsLocation2CustomFieldName = ""

    End Sub

End Class
