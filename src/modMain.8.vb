Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain


    ''' <summary>
    ''' Reads one marriage license record into a new validator and returns it. Problems found while
    ''' reading are logged against iDocID.
    ''' </summary>
    Public Function ProcessMainMarriageValidator(ByVal dataReader As Object, ByVal iDocID As Integer, ByVal sqlDestConnection As SqlClient.SqlConnection,
                                                  ByVal logTemplate As ConversionLog, ByVal logsList As List(Of ConversionLog)) As MarriageLicensesValidator

        Dim marriageValidaor As New MarriageLicensesValidator
        marriageValidaor.setDocID(iDocID)

        marriageValidaor.setLicenseNumber(GetDataField(dataReader, marriageLicenseNumberField))
        ' Setters given sqlDestConnection also use the destination database.
        marriageValidaor.setRecordedBy(GetDataFieldAsInteger(dataReader, marriageRecordedByField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
        marriageValidaor.setRecordedByTitle(GetDataField(dataReader, marriageRecordedByTitleField), logsList, logTemplate)
        marriageValidaor.setApplicationDate(GetDataFieldAsDate(dataReader, marriageAppDateField, logsList, logTemplate), logsList, logTemplate)
        marriageValidaor.setMarrigeDate(GetDataFieldAsDate(dataReader, marriageDateField, logsList, logTemplate), DEFAULT_DATE, logsList, logTemplate)
        marriageValidaor.setCeremonyPerformedBy(GetDataField(dataReader, marriagePerformedByField), logsList, logTemplate)
        marriageValidaor.setCeremonyCounty(GetDataField(dataReader, marriageCeremonyCountyField), logsList, logTemplate)
        marriageValidaor.setCeremonyCity(GetDataField(dataReader, marriageCeremonyCityField), logsList, logTemplate)


        marriageValidaor.setCeremonyState(GetDataField(dataReader, marriageCeremonyStateField), sqlDestConnection, logsList, logTemplate)

        marriageValidaor.setMarriageType(GetDataField(dataReader, marriageTypeField), logsList, logTemplate)
        marriageValidaor.setMarriageLocation(GetDataField(dataReader, marriageLocationField), logsList, logTemplate)
        marriageValidaor.setIssueDate(GetDataFieldAsDate(dataReader, marriageIssuedDateField, logsList, logTemplate), logsList, logTemplate)
        marriageValidaor.setIssuedByCounty(GetDataField(dataReader, marriageIssuedByCountyField), logsList, logTemplate)
        marriageValidaor.setIssuedByTitle(GetDataField(dataReader, marriageIssuedByTitleField), logsList, logTemplate)
        marriageValidaor.setResidenceStreet(GetDataField(dataReader, marriageResidenceStreetField), logsList, logTemplate)
        marriageValidaor.setResidenceCity(GetDataField(dataReader, marriageResidenceCityField), logsList, logTemplate)

        ' Residence and mailing state are read as integers, but ceremony state is read as text.
        marriageValidaor.setResidenceState(GetDataFieldAsInteger(dataReader, marriageResidenceStateField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)

        marriageValidaor.setResidenceZip(GetDataField(dataReader, marriageResidenceZipField), logsList, logTemplate)
        marriageValidaor.setMailToStreet(GetDataField(dataReader, marriageMailtoStreetField), logsList, logTemplate)
        marriageValidaor.setMailToCity(GetDataField(dataReader, marriageMailToCityField), logsList, logTemplate)
        marriageValidaor.setMailToState(GetDataFieldAsInteger(dataReader, marriageMailToStateField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
        marriageValidaor.setMailToZip(GetDataField(dataReader, marriageMailToZipField), logsList, logTemplate)
        marriageValidaor.setReturnedDate(GetDataFieldAsDate(dataReader, marriageReturnedDateField, logsList, logTemplate), logsList, logTemplate)
        marriageValidaor.setReturnedBy(GetDataFieldAsInteger(dataReader, marriageRetunedByField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
        marriageValidaor.setReturnedByTitle(GetDataField(dataReader, marriageRetunedByTitleField), logsList, logTemplate)
        marriageValidaor.setMaritalStatus(GetDataField(dataReader, marriageStatusField), logsList, logTemplate)
        ' These two setters get no log list, so only the read itself can log a problem for these
        ' fields.
        marriageValidaor.setFiveDayWaiver(GetDataFieldAsBoolean(dataReader, marriageFiveDayWaiverField, logsList, logTemplate))
        marriageValidaor.setHadCounseling(GetDataFieldAsBoolean(dataReader, marriageHadCouncelingField, logsList, logTemplate))

        marriageValidaor.setAreApplicantsRelated(GetDataFieldAsBoolean(dataReader, marriageAreApplicantsRelatedField, logsList, logTemplate), logsList, logTemplate)
        marriageValidaor.setHowRelated(GetDataField(dataReader, marriageHowRelatedField), logsList, logTemplate)

        ' Every problem found while reading this record was added to logsList, which the caller
        ' owns. They are written in one batch, and only when at least one exists.
        If logsList.Any Then
            For Each log As ConversionLog In logsList
                ' Each entry gets this document's ID here, whatever ID the template or a setter
                ' gave it.
                log.DocID = iDocID
            Next
            ConversionLogProvider.StoreConversionLogs(logsList)
            ' The list is emptied only after storing, so entries from this document are not stored
            ' again for the next one.
            logsList.Clear()
        End If


        Return marriageValidaor
    End Function

End Module
