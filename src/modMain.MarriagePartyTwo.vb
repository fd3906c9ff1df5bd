' Reads the second marriage party's columns from the current source row, validates them as the
' bride, and writes the result to the destination store. It then does the same for that party's
' father and mother. Each record is built by filling a validator one field at a time and calling
' Validate, which returns the domain object. In "Update Records" mode, existing records are
' fetched, merged with the validated values and updated; in any other mode, new records are
' stored. The party's id, obtained from whichever path ran, links the parent records, so the party
' must be written before its parents.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports SolraLix.DataLibraries.ValidateEntityLibrary
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain

    ''' <summary>
    ''' Converts one source row into a bride party and its two parents. The reader must already be
    ''' positioned on that row. Failures are recorded in logsList rather than thrown, so the caller
    ''' carries on with later rows.
    ''' </summary>
    Public Sub ProcessBridePartyTwoData(ByVal dataReader As OleDbDataReader,
                                        ByVal sqlDestConnection As SqlConnection,
                                        ByVal iDocID As Integer,
                                        ByVal docNumToLog As String,
                                        ByVal logTemplate As ConversionStorage.Domain.ConversionLog,
                                        ByVal logsList As List(Of ConversionLog),
                                        ByVal licenseId As Integer?,
                                        ByVal dataMode As String)

        ' Collects the father and mother records so the insert path can store both in a single
        ' call.
        Dim marriageParentsListToInsert As New List(Of MarriagePartyParent)

        ' Any exception from here on skips every remaining step, so a failure while writing the
        ' party means no parent records are written.
        Try
            'insert the marriage party bride data record
            Dim validMarriagePartyData As New MarriagePartiesValidator()

            ' licenseId is nullable and is passed through unchanged; the update path also uses it
            ' as the lookup key.
            validMarriagePartyData.setLicenseID(licenseId)
            ' The Bride type set here matches the type used to fetch the existing record in update
            ' mode.
            validMarriagePartyData.setType(MarriagePartiesValidator.Type.Bride)

            ' Text setters receive the shared log list and template, so each can add entries tied
            ' to this document while it checks its value.
            validMarriagePartyData.setFirstName(GetDataField(dataReader, marriageParty2FirstNameField), logsList, logTemplate)
            validMarriagePartyData.setMiddleName(GetDataField(dataReader, marriageParty2MiddleNameField), logsList, logTemplate)
            validMarriagePartyData.setLastName(GetDataField(dataReader, marriageParty2LastNameField), logsList, logTemplate)
            validMarriagePartyData.setSuffix(GetDataField(dataReader, marriageParty2SuffixNameField), logsList, logTemplate)
            validMarriagePartyData.setAltFirstName(GetDataField(dataReader, marriageParty2AltFirstNameField), logsList, logTemplate)
            validMarriagePartyData.setAltMiddleName(GetDataField(dataReader, marriageParty2AltMiddleNameField), logsList, logTemplate)
            validMarriagePartyData.setAltLastName(GetDataField(dataReader, marriageParty2AltLastNameField), logsList, logTemplate)
            validMarriagePartyData.setSSN(GetDataField(dataReader, marriageParty2SSNField), logsList, logTemplate)
            validMarriagePartyData.setBirthName(GetDataField(dataReader, marriageParty2BirthNameField), logsList, logTemplate)
            validMarriagePartyData.setMaidenName(GetDataField(dataReader, marriageParty2MaidenNameField), logsList, logTemplate)
            validMarriagePartyData.setBirthplace(GetDataField(dataReader, marriageParty2BirthplaceField), logsList, logTemplate)
            validMarriagePartyData.setStreet(GetDataField(dataReader, marriageParty2StreetField), logsList, logTemplate)
            validMarriagePartyData.setCity(GetDataField(dataReader, marriageParty2CityField), logsList, logTemplate)
            validMarriagePartyData.setZip(GetDataField(dataReader, marriageParty2ZipField), logsList, logTemplate)
            validMarriagePartyData.setResidenceCounty(GetDataField(dataReader, marriageParty2ResidenceCountyField), logsList, logTemplate)
            validMarriagePartyData.setPrevMarriageLocation(GetDataField(dataReader, marriageParty2PrevMarriageLocationField), logsList, logTemplate)
            validMarriagePartyData.setApproximateEndDate(GetDataField(dataReader, marriageParty2ApproximateEndDateField), logsList, logTemplate)
            validMarriagePartyData.setFelonyLocation(GetDataField(dataReader, MarriageParty2FelonyLocationField), logsList, logTemplate)
            validMarriagePartyData.setCourtType(GetDataField(dataReader, MarriageParty2CourtTypeField), logsList, logTemplate)
            validMarriagePartyData.setProofDescription(GetDataField(dataReader, marriageParty2ProofDescriptionField), logsList, logTemplate)

            ' setState is the only party setter that is given the destination connection. The
            ' typed readers also take the log list, so converting a raw column can itself produce
            ' log entries.
            validMarriagePartyData.setState(GetDataFieldAsInteger(dataReader, marriageParty2StateField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
            ' Unlike most other setters, this one and those for race, marriage count, college,
            ' education, both dates and the felony flag receive no log arguments.
            validMarriagePartyData.setEndReasonID(GetDataFieldAsInteger(dataReader, marriageParty2EndReasonIDField, logsList, logTemplate))
            validMarriagePartyData.setPOB(GetDataFieldAsInteger(dataReader, marriageParty2POBField, logsList, logTemplate), logsList, logTemplate)
            validMarriagePartyData.setProofTypeID(GetDataFieldAsInteger(dataReader, marriageParty2ProofTypeIDField, logsList, logTemplate), logsList, logTemplate)
            validMarriagePartyData.setRaceID(GetDataFieldAsInteger(dataReader, marriageParty2RaceIDField, logsList, logTemplate))
            validMarriagePartyData.setMarriageCount(GetDataFieldAsInteger(dataReader, marriageParty2MarriageCountField, logsList, logTemplate))
            validMarriagePartyData.setCollege(GetDataFieldAsInteger(dataReader, marriageParty2CollegeField, logsList, logTemplate))
            validMarriagePartyData.setEducation(GetDataFieldAsInteger(dataReader, marriageParty2EducationField, logsList, logTemplate))
            validMarriagePartyData.setDOB(GetDataFieldAsDate(dataReader, marriageParty2DOBField, logsList, logTemplate))
            validMarriagePartyData.setDateEnded(GetDataFieldAsDate(dataReader, marriageParty2DateEndedField, logsList, logTemplate))
            validMarriagePartyData.setHasFelonyConviction(GetDataFieldAsBoolean(dataReader, MarriageParty2HasFelonyConvictionField, logsList, logTemplate))
            ' This reads the same marriage count column as the setMarriageCount call above, but
            ' interprets it as a Boolean.
            validMarriagePartyData.setIsFirstMarriage(GetDataFieldAsBoolean(dataReader, marriageParty2MarriageCountField, logsList, logTemplate), logsList, logTemplate)

            ' The validated party object goes straight into the store or update call without a
            ' Nothing check.
            Dim marriagePartyData As ConversionStorage.Domain.MarriageParty = validMarriagePartyData.Validate()

            ' Starts at 0 and is replaced in both branches below before the parents use it.
            Dim iNewBridePartyID As Integer = 0

            ' This is an exact, case-sensitive string comparison. Any other value, including
            ' Nothing, takes the insert path. On that path, the new id is read back from the
            ' "MarriageParties" table straight after storing, so nothing else should insert there
            ' in between.
            If dataMode = "Update Records" Then
                'try to retrieve the existing party record
                Dim marriagePartyRec = ConversionStorage.DataController.MarriageParty.GetMarriageParty(licenseId, MarriagePartiesValidator.Type.Bride)

                'update the existing record
                marriagePartyRec = GlobalMethods.UpdateExistingMarriagePartyFields(marriagePartyRec, marriagePartyData)
                ' The existing record is found by license id and Bride type, and the validated
                ' fields are merged onto it. The merged record keeps its own ID, which then links
                ' the parents.
                ConversionStorage.DataController.MarriageParty.UpdateMarriageParty(marriagePartyRec)

                'get the marriage party id for the marriage party parents
                iNewBridePartyID = marriagePartyRec.ID
            Else
                'insert the marriage party data record
                ConversionStorage.DataController.MarriageParty.StoreMarriageParty(marriagePartyData)

                'get the id of the party record
                iNewBridePartyID = GlobalMethods.GetNewRecordID(sqlDestConnection, "MarriageParties")

            End If

            'insert the marriage party bride father data record
            Dim validMarriagePartyParentData As New MarriagePartyParentsValidator()

            ' Whichever branch ran, this id ties the father record to the bride party.
            validMarriagePartyParentData.setPartyID(iNewBridePartyID)
            validMarriagePartyParentData.setType(MarriagePartyParentsValidator.Type.Father)
            validMarriagePartyParentData.setFullName(GetDataField(dataReader, marriageParty2FatherFullNameField), logsList, logTemplate)
            ' The parent setPOB is given the destination connection, unlike the party's setPOB.
            validMarriagePartyParentData.setPOB(GetDataFieldAsInteger(dataReader, marriageParty2FatherPOBField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)

            ' The validated father is added to the list as-is; the update branch below checks it
            ' for Nothing before use.
            Dim marriagePartyParentBrideFatherData As ConversionStorage.Domain.MarriagePartyParent = validMarriagePartyParentData.Validate()

            'add this to the array to insert later
            marriageParentsListToInsert.Add(marriagePartyParentBrideFatherData)

            'insert the marriage party bride mother data record
            validMarriagePartyParentData = New MarriagePartyParentsValidator()

            ' A fresh validator ensures none of the father's values carry over into the mother
            ' record.
            validMarriagePartyParentData.setPartyID(iNewBridePartyID)
            validMarriagePartyParentData.setType(MarriagePartyParentsValidator.Type.Mother)
            validMarriagePartyParentData.setFullName(GetDataField(dataReader, marriageParty2MotherFullNameField), logsList, logTemplate)
            ' The mother's place of birth is read through the integer reader, just as the father's
            ' is.
            validMarriagePartyParentData.setPOB(GetDataFieldAsInteger(dataReader, marriageParty2MotherPOBField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)

            ' The validated mother becomes the second list entry, after the father.
            Dim marriagePartyParentBrideMotherData As ConversionStorage.Domain.MarriagePartyParent = validMarriagePartyParentData.Validate()

            'add this to the array to insert later
            marriageParentsListToInsert.Add(marriagePartyParentBrideMotherData)

            'insert the new marriage party parents records
            If marriageParentsListToInsert.Any() Then
                ' The update path looks up each parent by party id and type, and updates only
                ' those whose validation returned an object. The list is used only on the insert
                ' path.
                If dataMode = "Update Records" Then
                    'make sure the update only gets called with successfully validated data
                    If Not IsNothing(marriagePartyParentBrideFatherData) Then
                        'get the record based on existing ids
                        Dim marriagePartyParentRec = ConversionStorage.DataController.MarriagePartyParent.GetMarriagePartyParent(iNewBridePartyID, MarriagePartyParentsValidator.Type.Father)

                        'update the existing record
                        marriagePartyParentRec = GlobalMethods.UpdateExistingMarriagePartyParentFields(marriagePartyParentRec, marriagePartyParentBrideFatherData)
                        ' The father's stored record keeps its identity, and the freshly validated
                        ' values are copied onto it.
                        ConversionStorage.DataController.MarriagePartyParent.UpdateMarriagePartyParent(marriagePartyParentRec)
                    End If

                    'make sure the update only gets called with successfully validated data
                    If Not IsNothing(marriagePartyParentBrideMotherData) Then
                        'get the record based on existing ids
                        Dim marriagePartyParentRec = ConversionStorage.DataController.MarriagePartyParent.GetMarriagePartyParent(iNewBridePartyID, MarriagePartyParentsValidator.Type.Mother)

                        'update the existing record
                        marriagePartyParentRec = GlobalMethods.UpdateExistingMarriagePartyParentFields(marriagePartyParentRec, marriagePartyParentBrideMotherData)
                        ' The mother is handled the same way as the father, but is keyed by the
                        ' Mother type.
                        ConversionStorage.DataController.MarriagePartyParent.UpdateMarriagePartyParent(marriagePartyParentRec)
                    End If
                Else
                    ' Both parents are stored in one call, in the order they were added.
                    ConversionStorage.DataController.MarriagePartyParent.StoreMarriagePartyParents(marriageParentsListToInsert)
                End If
            End If
        Catch ex As Exception
            ' The log entry is built from scratch rather than from logTemplate; it carries only
            ' the exception message, and the original value, new value and inner exception are
            ' left empty.
            Dim logEntry As New ConversionLog() With {.DocID = iDocID, .DocNumber = docNumToLog, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty}

            ' This fixed comment is the same whichever step failed, so the exception message is
            ' the only detail that tells failures apart.
            logEntry.Comment = "Exception occurred writing marriage groom/party two record"
            ' The enum name is stored as text, so the log groups this failure under parties.
            logEntry.ConversionSection = GlobalMethods.ConversionSections.Parties.ToString
            ' The exception type is stored as the enum name, in the same way as the section.
            logEntry.Type = GlobalMethods.EventType.Exception.ToString

            'write the record
            logsList.Add(logEntry)
        End Try
    End Sub
End Module
