' Converts one marriage-license source record into a destination document, its document instrument
' and a marriage license row, either adding new rows or updating existing ones depending on the
' form's conversion mode. Field values are read from the data reader and pushed through a
' DocumentsValidator and a MarriageLicensesValidator, which build the domain objects that are then
' stored. Conversion logs gathered along the way are stamped with the document ID, flushed once
' after the document is written and once more at the end. The document must be written first,
' because its ID links the license, its parties and the logs.
Imports ConversionStorage.DataController
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Reflection
Imports ConversionStorage.Domain
Imports DocuProSecUtil.DocUtil
Partial Module modMain
#Region "Constants Marriage"
#Region "Table Names Marriage"
    ''' <summary>
    ''' Department name used to look up the department ID both for the document and for finding
    ''' existing documents on update.
    ''' </summary>
    Public Const MARRIAGE_DEPT_NAME As String = "MARRIAGE"
#End Region
#Region "Validator Constants Marriage"
#End Region
#Region "Container Constants Marriage"
#End Region
#Region "Data Columns Main Marriage"
#End Region
#End Region

    ''' <summary>
    ''' Returns the ID of the stored or updated license. The parties are processed only after the
    ''' license is written, since they receive that ID.
    ''' </summary>
    Public Function ProcessMarriageLicense(dataReader As Object, sqlDestConnection As SqlClient.SqlConnection, status As Status, logsList As List(Of ConversionLog)) As String
        Dim licenseValidator As New MarriageLicensesValidator
        Dim docID As Integer = 0
        Dim log As New ConversionLog With {.ConversionSection = ConversionSections.Marriage.ToString}
        Dim docNum = String.Empty
        Dim depID As Integer = GetDepartmentID(sqlDestConnection, MARRIAGE_DEPT_NAME)
        Dim existingDocNumber As String = String.Empty
        Dim recordLicenseID As Integer?
        Dim conversionType As String = String.Empty
        If frmMain.radAddDocs.Checked Then
            conversionType = "Add Records"
        Else
            conversionType = "Update Records"
        End If
        Try
            Dim marriageDocVal = New DocumentsValidator
            Dim licenseNumber As String = GetDataField(dataReader, marriageLicenseNumberField)
            ' The cleaned license number becomes the key for everything below: the log's
            ' DocNumber, the document number, the existing-document lookup, the license lookup and
            ' the conversion key.
            licenseNumber = Cleaner.cleanText(licenseNumber, logsList, log)
            licenseValidator.setLicenseNumber(licenseNumber)
            log.DocNumber = licenseNumber
            marriageDocVal.setDocNumber(licenseNumber)
            docNum = licenseNumber
            status.UpdateStatus("Converting Marriage License" & licenseNumber, False)
            Dim recordedDate As Date = GetDataFieldAsDate(dataReader, marriageRecordedDateField, logsList, log)
            licenseValidator.setRecordedDate(recordedDate, logsList, log)
            marriageDocVal.setRecordingDateTime(GetDataFieldAsDateTime(dataReader, marriageRecordedDateField, logsList, log), DEFAULT_DATE_TIME, logsList, log)

            marriageDocVal.setDepartmentID(GetDepartmentID(sqlDestConnection, MARRIAGE_DEPT_NAME))
            marriageDocVal.setInstrumentName(sqlDestConnection, "Marriage License", logsList, log)
            Dim hasVolume As Boolean = False 'Since there's a volume number the marriage rec is printed to a volume book. If not, the marriage rec is printed to a book.
            Dim docBook As String = GetDataField(dataReader, marriageDocBookField)
            Dim docPage As String = GetDataField(dataReader, marriageDocPageField)
            Dim docVol As String = GetDataField(dataReader, marriageDocVolField)
            ' hasVolume is fixed at False, so only the Else branch runs and no volume is ever set
            ' on the document.
            If hasVolume Then
                ' In the volume branch, book, page and volume are set only when a volume or a page
                ' is present.
                If (Not String.IsNullOrEmpty(docVol)) Or (Not String.IsNullOrEmpty(docPage)) Then
                    marriageDocVal.setBook(docBook, logsList, log)
                    marriageDocVal.setPage(docPage, logsList, log)
                    marriageDocVal.setVolume(docVol, logsList, log)
                End If
            Else
                marriageDocVal.setBook(docBook, logsList, log)
                marriageDocVal.setPage(docPage, logsList, log)
            End If
            marriageDocVal.setDateReturned(GetDataFieldAsDate(dataReader, marriageReturnedDateField, logsList, log), logsList, log)
            marriageDocVal.setReturnTo(GetDataField(dataReader, marriageDocReturnToField), logsList, log)
            marriageDocVal.setReturnAdd1(GetDataField(dataReader, marriageMailtoStreetField), logsList, log)
            marriageDocVal.setReturnCity(GetDataField(dataReader, marriageMailToCityField), logsList, log)
            marriageDocVal.setReturnState(GetDataField(dataReader, marriageMailToStateField), logsList, log)
            marriageDocVal.setReturnZip(GetDataField(dataReader, marriageMailToZipField), logsList, log)
            marriageDocVal.setPages(GetDataFieldAsInteger(dataReader, marriageDocPagesField, logsList, log), logsList, log)
            existingDocNumber = licenseNumber
            Dim marrageDoc As ConversionStorage.Domain.Document
            marrageDoc = marriageDocVal.Validate(logsList)
            If conversionType = "Update Records" Then
                status.UpdateStatus("Updating existing doc " & existingDocNumber, False)
                ' If no document matches the number and department, docID stays 0 or less and
                ' nothing is updated. The license and logs below still receive that value.
                docID = GetDocID(sqlDestConnection, existingDocNumber, depID)
                If docID > 0 Then
                    Dim docInstID = GetDocInstrumentID(sqlDestConnection, docID)
                    Dim existingDoc = Documents.GetDocument(existingDocNumber, depID)
                    ' The existing document keeps its identity and takes field values from the
                    ' newly validated document before it is saved.
                    existingDoc = UpdateExistingDocFields(existingDoc, marrageDoc)
                    Documents.UpdateDocument(existingDoc)
                    Dim marriageDocInst As DocumentInstrument
                    marriageDocInst = marriageDocVal.ValidateDocInstrument(docID) 'Get document instrument
                    ' These values come from docBookField, docPageField and docVolField, not from
                    ' the marriage-prefixed fields used for the document.
                    marriageDocInst.Book = GetDataField(dataReader, docBookField)
                    marriageDocInst.Page = GetDataField(dataReader, docPageField)
                    marriageDocInst.VolCert = GetDataField(dataReader, docVolField)
                    Dim existingdocInst = DocumentInstruments.GetDocInstrument(docInstID)
                    existingdocInst = UpdateExistingDocInstrumentFields(existingdocInst, marriageDocInst)
                    DocumentInstruments.UpdateDocumentInstrument(existingdocInst)
                End If
            Else
                ' The key, instrument and event log are written only when the insert returns a
                ' positive ID.
                docID = InsertDocRecord(sqlDestConnection, marrageDoc)
                If docID > 0 Then
                    Dim convKey As New ConversionKey With {.DocID = docID, .DocumentID = licenseNumber, .Department = "Marriage", .AttachmentID = String.Empty}
                    ConversionKeyProvider.StoreConversionKey(convKey)
                    Dim docInst = marriageDocVal.ValidateDocInstrument(docID)
                    DocumentInstruments.StoreDocumentInstrument(docInst)
                    InsertEventLogs(sqlDestConnection, docID, docNum, 1, 0)
                End If
            End If
            ' useDocID is fixed at False, so the document ID always goes to setRecordedDocID.
            Dim useDocID As Boolean = False
            If useDocID Then
                licenseValidator.setDocID(docID)
            Else
                licenseValidator.setRecordedDocID(docID)
            End If
            'Store logs genarated till this point
            If logsList.Any Then
                For Each createlog As ConversionLog In logsList
                    createlog.DocID = docID
                Next
                ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If

            ' The returned validator replaces the one built above and takes over its recorded date
            ' (already logged) and recorded document; the license is validated from it.
            licenseValidator = ProcessMainMarriageValidator(dataReader, docID, sqlDestConnection, log, logsList)
            licenseValidator.setRecordedDate(recordedDate, Nothing, log)
            licenseValidator.setRecordedDocID(docID)

            Dim marriageLicns As ConversionStorage.Domain.MarriageLicense = licenseValidator.Validate()
            If (conversionType = "Update Records") Then
                ' On update, the license is found by license number alone, and its own ID is
                ' returned.
                Dim existingLicn = ConversionStorage.DataController.MarriageLicense.GetLicense(licenseNumber)
                existingLicn = UpdateExistingMarriageLicenseFields(existingLicn, marriageLicns)
                ConversionStorage.DataController.MarriageLicense.UpdateLicense(existingLicn)
                recordLicenseID = existingLicn.ID
            Else
                ConversionStorage.DataController.MarriageLicense.StoreLicense(marriageLicns)
                ' The new ID is read back from the MarriageLicenses table right after the store,
                ' so it depends on that store having just inserted the row.
                recordLicenseID = GetNewRecordID(sqlDestConnection, "MarriageLicenses")
            End If
            'main marriage partie
            ProcessMarriagePartiesFromMainData(dataReader, sqlDestConnection, docID, docNum, log, logsList, recordLicenseID, conversionType)
        Catch ex As Exception
            ' Rows written before the failure remain. The exception entry carries whatever docID
            ' and docNum held at that point; a failure while reading the license number leaves
            ' them as 0 and empty.
            Dim lg As New ConversionLog With {.DocID = docID, .DocNumber = docNum, .OriginalValue = String.Empty, .NewValue = String.Empty, .Exception = ex.Message, .InnerException = String.Empty, .Comment = "Exception occurred writing marriage license record", .ConversionSection = ConversionSections.Marriage.ToString, .Type = EventType.Exception.ToString}
            logsList.Add(lg)
        End Try

        ' Stores the logs added after the mid-point flush, including any exception entry.
        If logsList.Any Then
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
        Return recordLicenseID
    End Function
End Module
