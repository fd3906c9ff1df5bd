' Converts a marriage record's witnesses, officiant, bride and groom, and the bride's and groom's
' parents into the destination store. processWitnessData builds up to three witness records from
' one source row through MarriageWitnessesValidator, then either updates the matching stored
' records or inserts them as a batch, depending on dataMode. ProcessMarriagePartiesFromDBTable
' queries the bride and groom tables by license number. For each row, ProcessMarriageParties
' stores the party and returns an ID, which ProcessMarriagePartiesParents uses to attach the
' father and mother. Problems go into a shared ConversionLog list, which only the parties path
' writes out and clears.
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain
Imports System.Data.SqlClient
Imports ConversionStorage

Partial Module modMain

    'MARRIAGE VARIABLES

    '==================================================================================='
    ' Start of Marriage Conversion Functions ' 
    '==================================================================================='
    Public Sub processWitnessData(dataReader As Object, sqlDestConnection As SqlConnection, iDocID As Integer, docNumToLog As String, logTemplate As ConversionLog, logsList As List(Of ConversionLog), licenseId As Integer?, dataMode As String)

        ' An exception from reading, validating or storing is caught below and becomes one log
        ' entry, so it does not reach the caller; in update mode, updates made before the failure
        ' are not undone here.
        Try

            ' Holds only the people whose Validate call returned an object; a Nothing result
            ' leaves that slot out of the insert batch and the update path.
            Dim witnessCollection As New List(Of Domain.MarriageWitness)

            Dim witness1 As Domain.MarriageWitness
            ' Each person gets a fresh validator; the text setters receive the raw field plus
            ' logsList and logTemplate, so problems with a value can be logged.
            Dim witness1Validator As New MarriageWitnessesValidator
            witness1Validator.setLicenseID(licenseId)
            witness1Validator.setWitnessType(MarriageWitnessesValidator.Type.Witness)
            witness1Validator.setFullName(GetDataField(dataReader, marriageWitness1NameField), logsList, logTemplate)
            witness1Validator.setStreet(GetDataField(dataReader, marriageWitness1AddressField), logsList, logTemplate)
            witness1Validator.setCity(GetDataField(dataReader, marriageWitness1CityField), logsList, logTemplate)
            ' setState is the only witness setter that also receives the destination connection.
            witness1Validator.setState(sqlDestConnection, GetDataField(dataReader, marriageWitness1StateField), logsList, logTemplate)
            witness1Validator.setZip(GetDataField(dataReader, marriageWitness1ZipField), logsList, logTemplate)
            witness1 = witness1Validator.Validate()
            If Not IsNothing(witness1) Then
                witnessCollection.Add(witness1)
            End If

            ' The second witness repeats the first witness's steps, reading the marriageWitness2…
            ' fields instead.
            Dim witness2 As Domain.MarriageWitness
            Dim witness2Validator As New MarriageWitnessesValidator
            witness2Validator.setLicenseID(licenseId)
            witness2Validator.setWitnessType(MarriageWitnessesValidator.Type.Witness)
            witness2Validator.setFullName(GetDataField(dataReader, marriageWitness2NameField), logsList, logTemplate)
            witness2Validator.setStreet(GetDataField(dataReader, marriageWitness2AddressField), logsList, logTemplate)
            witness2Validator.setCity(GetDataField(dataReader, marriageWitness2CityField), logsList, logTemplate)
            witness2Validator.setState(sqlDestConnection, GetDataField(dataReader, marriageWitness2StateField), logsList, logTemplate)
            witness2Validator.setZip(GetDataField(dataReader, marriageWitness2ZipField), logsList, logTemplate)
            witness2 = witness2Validator.Validate()
            If Not IsNothing(witness2) Then
                witnessCollection.Add(witness2)
            End If

            Dim officient As Domain.MarriageWitness
            Dim officientValidator As New MarriageWitnessesValidator
            officientValidator.setLicenseID(licenseId)
            ' The officiant is typed Officient and is the only person here that also gets
            ' setTitle.
            officientValidator.setWitnessType(MarriageWitnessesValidator.Type.Officient)
            officientValidator.setFullName(GetDataField(dataReader, marriageOfficientNameField), logsList, logTemplate)
            officientValidator.setStreet(GetDataField(dataReader, marriageOfficientAddressField), logsList, logTemplate)
            officientValidator.setCity(GetDataField(dataReader, marriageOfficientCityField), logsList, logTemplate)
            officientValidator.setState(sqlDestConnection, GetDataField(dataReader, marriageOfficientStateField), logsList, logTemplate)
            officientValidator.setZip(GetDataField(dataReader, marriageOfficientZipField), logsList, logTemplate)
            officientValidator.setTitle(GetDataField(dataReader, marriageOfficientTitleField), logsList, logTemplate)
            officient = officientValidator.Validate()
            If Not IsNothing(officient) Then
                witnessCollection.Add(officient)
            End If

            ' If all three validators returned Nothing, nothing is written in either mode.
            If witnessCollection.Any Then

                ' Only the exact text "Update Records" selects the update path; any other value,
                ' including Nothing, inserts the whole batch.
                If dataMode = "Update Records" Then

                    If Not IsNothing(witness1) Then
                        ' The stored witness is found by license ID, validated name and type.
                        ' UpdateExistingMarriageWitnessFields then copies the new witness's fields
                        ' onto it before it is written back.
                        Dim existing_witness As Domain.MarriageWitness = DataController.MarriageWitness.GetMarriageWitness(licenseId, witness1.Name, witness1.Type)
                        existing_witness = UpdateExistingMarriageWitnessFields(existing_witness, witness1)
                        DataController.MarriageWitness.UpdateMarriageWitness(existing_witness)

                    End If


                    ' Same lookup, merge and write as for the first witness, keyed on the second
                    ' witness's name.
                    If Not IsNothing(witness2) Then
                        Dim existing_witness As Domain.MarriageWitness = DataController.MarriageWitness.GetMarriageWitness(licenseId, witness2.Name, witness2.Type)
                        existing_witness = UpdateExistingMarriageWitnessFields(existing_witness, witness2)
                        DataController.MarriageWitness.UpdateMarriageWitness(existing_witness)
                    End If

                    ' The officiant is matched with type Officient, so a witness with the same
                    ' name is not picked up here.
                    If Not IsNothing(officient) Then
                        Dim existing_witness As Domain.MarriageWitness = DataController.MarriageWitness.GetMarriageWitness(licenseId, officient.Name, officient.Type)
                        existing_witness = UpdateExistingMarriageWitnessFields(existing_witness, officient)
                        DataController.MarriageWitness.UpdateMarriageWitness(existing_witness)
                    End If

                Else

                    ' Insert path: all validated people go in one call, in the order witness 1,
                    ' witness 2, officiant.
                    DataController.MarriageWitness.StoreMarriageWitnesses(witnessCollection)

                End If

            End If


        Catch ex As Exception

            ' Only ex.Message is kept, and the inner exception is left empty. The entry is
            ' appended but not stored here, unlike ProcessMarriagePartiesFromDBTable, which writes
            ' its list out itself.
            Dim logEntry As ConversionLog = New Domain.ConversionLog With {.DocID = iDocID, .DocNumber = docNumToLog, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty, .Comment = "Exception occurred writing marriage witness data", .ConversionSection = ConversionSections.Parties.ToString(), .Type = EventType.Exception.ToString()}
            logsList.Add(logEntry)

        End Try

    End Sub

    ''' <summary>
    ''' Stores every bride row and then every groom row for the current record's license number. For
    ''' each row it stores the party first and its parents second.
    ''' </summary>
    Public Sub ProcessMarriagePartiesFromDBTable(dataReader As Object, sqlDestConnection As SqlConnection, iDocID As Integer, docNumToLog As String, logs As List(Of ConversionLog), licenseId As Integer?)

        Try

            Dim strSQL_Parties As String
            Dim partiesCommand As New Odbc.OdbcCommand
            Dim dtParties As New DataTable
            Dim readerParties As Odbc.OdbcDataReader
            Dim adapterParties As New Odbc.OdbcDataAdapter
            ' contextLog is the template for anything logged while the license number is read and
            ' cleaned.
            Dim contextLog As New ConversionLog With {.ConversionSection = ConversionSections.Marriage.ToString}
            ' The license number is read through GetDataFieldAsInteger, held as a String, then run
            ' through cleanText before it becomes the query parameter.
            Dim strLicenseNumber As String = GetDataFieldAsInteger(dataReader, marriageLicenseNumberField, logs, contextLog)

            strLicenseNumber = cleanText(strLicenseNumber, logs, contextLog)

            ' ODBC matches "?" placeholders by position, not by name. This single parameter serves
            ' both the bride query and the groom query.
            partiesCommand.Parameters.AddWithValue("LicenseNumber", strLicenseNumber)

            ' Table and field names are concatenated into the SQL; only the license number value
            ' is passed as a parameter.
            strSQL_Parties = "SELECT * FROM " & marriageBrideTable & " WHERE " & marriageLicenseNumberField & " = ?"
            partiesCommand.CommandText = strSQL_Parties
            adapterParties.SelectCommand = partiesCommand
            ' Fill is used only to count rows for the progress message; the rows themselves are
            ' read again through ExecuteReader below.
            adapterParties.Fill(dtParties)

            'total rec count
            Dim iRecCntr As Integer = dtParties.Rows.Count
            ' 1-based position of the current row, shown with iRecCntr as "n of total".
            Dim iCounter As Integer = 0

            Dim brideId As Integer
            'get bride info
            readerParties = partiesCommand.ExecuteReader
            ' The party must be stored before its parents, because its returned ID becomes their
            ' partyId.
            While readerParties.Read
                iCounter = iCounter + 1

                'get the names associated to this license id
                brideId = ProcessMarriageParties(readerParties, sqlDestConnection, iCounter, iRecCntr, logs, licenseId, MarriagePartiesValidator.Type.Bride)
                ProcessMarriagePartiesParents(readerParties, sqlDestConnection, iCounter, iRecCntr, logs, brideId)
            End While
            ' The reader is closed so the same command can be reused for the groom query.
            readerParties.Close()

            'get groom info
            strSQL_Parties = "SELECT * FROM " & marriageGroomTable & " WHERE " & marriageLicenseNumberField & " = ?"
            partiesCommand.CommandText = strSQL_Parties
            adapterParties.SelectCommand = partiesCommand
            ' Without Clear, Fill would add groom rows to the bride rows already in the table; one
            ' bride row and one groom row would then report the groom as "1 of 2".
            dtParties.Clear()
            adapterParties.Fill(dtParties)

            'total rec count
            iRecCntr = dtParties.Rows.Count
            ' Restarts the progress position for the groom rows.
            iCounter = 0

            Dim groomId As Integer
            readerParties = partiesCommand.ExecuteReader
            While readerParties.Read
                iCounter = iCounter + 1

                'get the names associated to this license id
                groomId = ProcessMarriageParties(readerParties, sqlDestConnection, iCounter, iRecCntr, logs, licenseId, MarriagePartiesValidator.Type.Groom)
                ProcessMarriagePartiesParents(readerParties, sqlDestConnection, iCounter, iRecCntr, logs, groomId)
            End While
            readerParties.Close()
            partiesCommand.Dispose()

        Catch ex As Exception
            ' Bride and groom share this one Try, so an exception during the bride rows skips
            ' every groom row.
            Dim logEntry As ConversionLog = New Domain.ConversionLog With {.DocID = iDocID, .DocNumber = docNumToLog, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty, .Comment = "Exception occurred writing marraige party record", .ConversionSection = ConversionSections.Parties.ToString, .Type = EventType.Exception.ToString}
            logs.Add(logEntry)
        End Try

        ' Runs whether or not an exception was caught. Every entry in logs, including any already
        ' there when this was called, is stored, and the caller's list is then emptied.
        If logs.Any Then

            ConversionLogProvider.StoreConversionLogs(logs)
            logs.Clear()

        End If

    End Sub

    ''' <summary>
    ''' Stores the marriage party at the bride or groom table reader's current row, read through the
    ''' marriageParty… fields, and returns its new ID. Errors go to the caller.
    ''' </summary>
    Public Function ProcessMarriageParties(dataReader As Object, sqlDestConnection As SqlConnection, iCounter As Integer, iRecCntr As Integer, logs As List(Of ConversionLog), licenseId As Integer?, partyType As MarriagePartiesValidator.Type) As Integer
        ' Each row's setters log under the Marriage section through this template.
        Dim logTemplate As New ConversionLog With {.ConversionSection = ConversionSections.Marriage.ToString}
        ' The Status is sized to the table's row count, and the message shows this row's position
        ' in it.
        Dim partyStatus As New Status(iRecCntr)

        partyStatus.UpdateMessage("Converting marriage " & partyType.ToString & " " & iCounter & " of " & iRecCntr, True)
        ' The validated party is stored at once, before the ID is read back.
        DataController.MarriageParty.StoreMarriageParty(ValidateMarriagePartyOne(dataReader, sqlDestConnection, licenseId, partyType, logs, logTemplate))

        ' GetNewRecordID is asked for the MarriageParties table after the store. The value it
        ' returns is what the caller passes on as the parents' partyId.
        Return GetNewRecordID(sqlDestConnection, "MarriageParties")
    End Function

    ''' <summary>
    ''' Stores the father and then the mother of the party partyId from the same reader row.
    ''' </summary>
    Public Sub ProcessMarriagePartiesParents(dataReader As Object, sqlDestConnection As SqlConnection, iCounter As Integer, iRecCntr As Integer, logs As List(Of ConversionLog), partyId As Integer)
        ' Both parents' setters share this template and log under the Marriage section.
        Dim logTemplate As New ConversionLog With {.ConversionSection = ConversionSections.Marriage.ToString}

        ' Both parents go to storage in one list, father first and mother second.
        DataController.MarriagePartyParent.StoreMarriagePartyParents(New List(Of MarriagePartyParent) From {
            ValidateMarriagePartyOneParent(dataReader, sqlDestConnection, partyId, MarriagePartyParentsValidator.Type.Father, logs, logTemplate),
            ValidateMarriagePartyOneParent(dataReader, sqlDestConnection, partyId, MarriagePartyParentsValidator.Type.Mother, logs, logTemplate)})
    End Sub

    ''' <summary>
    ''' Builds a party from the marriageParty… fields: the same setters as ProcessBridePartyTwoData
    ''' uses with the marriageParty2… fields.
    ''' </summary>
    Private Function ValidateMarriagePartyOne(dataReader As Object, sqlDestConnection As SqlConnection, licenseId As Integer?, partyType As MarriagePartiesValidator.Type, logsList As List(Of ConversionLog), logTemplate As ConversionLog) As MarriageParty
        ' A fresh validator per row, so values from a previous row cannot carry over.
        Dim validMarriagePartyData As New MarriagePartiesValidator()

        validMarriagePartyData.setLicenseID(licenseId)
        validMarriagePartyData.setType(partyType)
        ' Text fields reach their setters as raw values from GetDataField, each with the log list
        ' for reporting problems.
        validMarriagePartyData.setFirstName(GetDataField(dataReader, marriagePartyFirstNameField), logsList, logTemplate)
        validMarriagePartyData.setMiddleName(GetDataField(dataReader, marriagePartyMiddleNameField), logsList, logTemplate)
        validMarriagePartyData.setLastName(GetDataField(dataReader, marriagePartyLastNameField), logsList, logTemplate)
        validMarriagePartyData.setSuffix(GetDataField(dataReader, marriagePartySuffixNameField), logsList, logTemplate)
        validMarriagePartyData.setAltFirstName(GetDataField(dataReader, marriagePartyAltFirstNameField), logsList, logTemplate)
        validMarriagePartyData.setAltMiddleName(GetDataField(dataReader, marriagePartyAltMiddleNameField), logsList, logTemplate)
        validMarriagePartyData.setAltLastName(GetDataField(dataReader, marriagePartyAltLastNameField), logsList, logTemplate)
        validMarriagePartyData.setSSN(GetDataField(dataReader, marriagePartySSNField), logsList, logTemplate)
        validMarriagePartyData.setBirthName(GetDataField(dataReader, marriagePartyBirthNameField), logsList, logTemplate)
        validMarriagePartyData.setMaidenName(GetDataField(dataReader, marriagePartyMaidenNameField), logsList, logTemplate)
        validMarriagePartyData.setBirthplace(GetDataField(dataReader, marriagePartyBirthplaceField), logsList, logTemplate)
        validMarriagePartyData.setStreet(GetDataField(dataReader, marriagePartyStreetField), logsList, logTemplate)
        validMarriagePartyData.setCity(GetDataField(dataReader, marriagePartyCityField), logsList, logTemplate)
        validMarriagePartyData.setZip(GetDataField(dataReader, marriagePartyZipField), logsList, logTemplate)
        validMarriagePartyData.setResidenceCounty(GetDataField(dataReader, marriagePartyResidenceCountyField), logsList, logTemplate)
        validMarriagePartyData.setPrevMarriageLocation(GetDataField(dataReader, marriagePartyPrevMarriageLocationField), logsList, logTemplate)
        validMarriagePartyData.setApproximateEndDate(GetDataField(dataReader, marriagePartyApproximateEndDateField), logsList, logTemplate)
        validMarriagePartyData.setFelonyLocation(GetDataField(dataReader, marriagePartyFelonyLocationField), logsList, logTemplate)
        validMarriagePartyData.setCourtType(GetDataField(dataReader, marriagePartyCourtTypeField), logsList, logTemplate)
        validMarriagePartyData.setProofDescription(GetDataField(dataReader, marriagePartyProofDescriptionField), logsList, logTemplate)

        ' From here, fields are first converted by GetDataFieldAsInteger, Date or Boolean, which
        ' log their own conversion problems. setState takes the value before the connection, the
        ' reverse of the witness setState.
        validMarriagePartyData.setState(GetDataFieldAsInteger(dataReader, marriagePartyStateField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
        ' setEndReasonID, setRaceID, setMarriageCount, setCollege, setEducation, setDOB,
        ' setDateEnded and setHasFelonyConviction receive no log arguments; only the conversion
        ' call before each can log.
        validMarriagePartyData.setEndReasonID(GetDataFieldAsInteger(dataReader, marriagePartyEndReasonIDField, logsList, logTemplate))
        validMarriagePartyData.setPOB(GetDataFieldAsInteger(dataReader, marriagePartyPOBField, logsList, logTemplate), logsList, logTemplate)
        validMarriagePartyData.setProofTypeID(GetDataFieldAsInteger(dataReader, marriagePartyProofTypeIDField, logsList, logTemplate), logsList, logTemplate)
        validMarriagePartyData.setRaceID(GetDataFieldAsInteger(dataReader, marriagePartyRaceIDField, logsList, logTemplate))
        validMarriagePartyData.setMarriageCount(GetDataFieldAsInteger(dataReader, marriagePartyMarriageCountField, logsList, logTemplate))
        validMarriagePartyData.setCollege(GetDataFieldAsInteger(dataReader, marriagePartyCollegeField, logsList, logTemplate))
        validMarriagePartyData.setEducation(GetDataFieldAsInteger(dataReader, marriagePartyEducationField, logsList, logTemplate))
        validMarriagePartyData.setDOB(GetDataFieldAsDate(dataReader, marriagePartyDOBField, logsList, logTemplate))
        validMarriagePartyData.setDateEnded(GetDataFieldAsDate(dataReader, marriagePartyDateEndedField, logsList, logTemplate))
        validMarriagePartyData.setHasFelonyConviction(GetDataFieldAsBoolean(dataReader, marriagePartyHasFelonyConvictionField, logsList, logTemplate))
        ' setIsFirstMarriage receives the log list as well, unlike the boolean setter before it.
        validMarriagePartyData.setIsFirstMarriage(GetDataFieldAsBoolean(dataReader, marriagePartyIsFirstMarriageField, logsList, logTemplate), logsList, logTemplate)

        ' Whatever Validate returns is passed straight to StoreMarriageParty by
        ' ProcessMarriageParties.
        Return validMarriagePartyData.Validate()
    End Function

    ''' <summary>
    ''' Builds the party's father or mother from the marriagePartyFather… or marriagePartyMother…
    ''' full name and place of birth.
    ''' </summary>
    Private Function ValidateMarriagePartyOneParent(dataReader As Object, sqlDestConnection As SqlConnection, partyId As Integer, parentType As MarriagePartyParentsValidator.Type, logsList As List(Of ConversionLog), logTemplate As ConversionLog) As MarriagePartyParent
        Dim validMarriagePartyParentData As New MarriagePartyParentsValidator()
        ' Any type other than Father reads the mother's fields.
        Dim bFather As Boolean = (parentType = MarriagePartyParentsValidator.Type.Father)

        validMarriagePartyParentData.setPartyID(partyId)
        validMarriagePartyParentData.setType(parentType)
        validMarriagePartyParentData.setFullName(GetDataField(dataReader, If(bFather, marriagePartyFatherFullNameField, marriagePartyMotherFullNameField)), logsList, logTemplate)
        ' The parent's place of birth is read as an integer, and setPOB also receives the
        ' destination connection.
        validMarriagePartyParentData.setPOB(GetDataFieldAsInteger(dataReader, If(bFather, marriagePartyFatherPOBField, marriagePartyMotherPOBField), logsList, logTemplate), sqlDestConnection, logsList, logTemplate)

        ' The result goes straight into the list that ProcessMarriagePartiesParents stores.
        Return validMarriagePartyParentData.Validate()
    End Function

End Module
