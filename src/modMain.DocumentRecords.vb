' Converts one source document record into the destination database. It either inserts a new
' document with its receipt, conversion key, instrument row, event logs and fees, or updates an
' existing document found by number and department. Field names come from module-level settings,
' and each value passes through a DocumentsValidator whose validated result is then written.
' Problems found along the way collect in the caller's shared log list, which is stored and
' cleared before the routine returns.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports DocuSecPro.Data

Partial Module modMain


    ''' <summary>
    ''' Reads one record through dataReader, which is only handed on to the GlobalMethods field
    ''' readers. Each validator setter must run before validator.Validate, because the document and
    ''' its instrument row are built from what the setters stored. An exception anywhere in the body
    ''' ends only this record, so the caller can go on to the next one.
    ''' </summary>
    Public Sub ProcessDocumentRecords(ByVal dataReader As Object, ByVal sqlDestConnection As SqlConnection, ByVal cmdDest As SqlCommand, ByVal status As Status, ByVal logsList As List(Of ConversionStorage.Domain.ConversionLog), ByVal instMap As Dictionary(Of Decimal, String))
        Dim validator = New DocumentsValidator
        Dim docID As Integer
        ' Acts as the template for every log entry made for this record. DocNumber stays "Unknown"
        ' until a number is read, so anything logged before that, or when no number field is
        ' configured, carries "Unknown".
        Dim validatorLog As New ConversionStorage.Domain.ConversionLog With {.DocNumber = "Unknown", .ConversionSection = GlobalMethods.ConversionSections.Documents.ToString}
        Dim sInstrumentName As String = String.Empty
        Dim sInstrumentCode As String = String.Empty
        Dim instrumentID As Integer = 0
        Dim adFunction As String = String.Empty
        ' Only the radAddDocs choice means insert. Any other state of the form takes the update
        ' path below.
        If frmMain.radAddDocs.Checked Then
            adFunction = "Add Records"
        Else
            adFunction = "Update Records"
        End If

        Try

            ' Stays "Unknown" when sDocNumberField is empty. In that case setDocNumber is never
            ' called, and an update looks up the document by the literal "Unknown".
            Dim documentNumber As String = "Unknown"

            'Get document number
            If Not String.IsNullOrEmpty(sDocNumberField) Then
                Dim documentNumberDecimal As Decimal = GlobalMethods.GetDataFieldAsDecimal(dataReader, sDocNumberField, logsList, validatorLog)
                documentNumber = documentNumberDecimal.ToString()

                ' An empty or unreadable number reads as 0.
                If documentNumberDecimal = 0 Then
                    'Use Backup Document Number
                    documentNumber = GlobalMethods.GetDataField(dataReader, sBackupDocNumberField)
                End If

                ' The backup field can also be empty, so the placeholder is restored here.
                If String.IsNullOrEmpty(documentNumber) Then
                    documentNumber = "Unknown"
                End If


                ' Logs keep the raw number, while the cleaned number is what the validator and the
                ' later GetDocID and GetDocument lookups use.
                validatorLog.DocNumber = documentNumber
                documentNumber = Cleaner.cleanText(documentNumber, logsList, validatorLog)
                validator.setDocNumber(documentNumber)


            End If

            status.UpdateStatus("Processing doc " & documentNumber)

            ' The check runs on the cleaned number. Throwing sends the record to the outer Catch,
            ' so nothing is written for it and only the exception entry is logged.
            If documentNumber.Contains(" ") Then
                Throw New GlobalMethods.DataFormatException("Document Number has spaces in it so we know we need to fix them")
            End If




            'Retrieve instrument code
            Dim documentCodeDecimal As Decimal = GlobalMethods.GetDataFieldAsDecimal(dataReader, docInstCodeField, logsList, validatorLog)
            sInstrumentCode = ""
            ' A code that has no entry leaves sInstrumentCode Nothing, the same as a code mapped to
            ' an empty or null value.
            instMap.TryGetValue(documentCodeDecimal, sInstrumentCode)


            ' An unmapped code is not skipped. The document is filed under the instrument named
            ' "CONVERSION", and that name is also passed to GetInstIDByCode as if it were a code.
            ' sInstrumentCode stays empty, so any error log for this record shows no code.
            If String.IsNullOrEmpty(sInstrumentCode) Then
                'This is the big change, prior to 9/22/2023, it would just skip the records.  Now, they will be cast as CONVERSION documnets
                sInstrumentName = "CONVERSION"
                validator.setInstrumentName(sqlDestConnection, sInstrumentName, logsList, validatorLog)

                instrumentID = GlobalMethods.GetInstIDByCode(sqlDestConnection, sInstrumentName)
            Else
                'Set instrument code.
                validator.setInstrumentCode(sqlDestConnection, sInstrumentCode, logsList, validatorLog)
                instrumentID = GlobalMethods.GetInstIDByCode(sqlDestConnection, sInstrumentCode)

            End If

            Dim deptID As Integer = GlobalMethods.GetDepartmentIDFromInstrument(sqlDestConnection, instrumentID)
            ' A department lookup returning 0 falls back to department 1. This deptID is used
            ' again for GetDocID, GetDocument and InsertFees.
            If deptID = 0 Then deptID = 1

            validator.setDepartmentID(deptID)

            Dim recordDate As Date = GlobalMethods.GetDataFieldAsDateTime(dataReader, recordDateField, logsList, validatorLog, "")
            Dim recordTime As Decimal = GlobalMethods.GetDataFieldAsDecimal(dataReader, recordTimeField, logsList, validatorLog)
            ' The Decimal is turned into its string form here, which is never empty. The block
            ' therefore runs for every record, even when the time is 0.
            If Not String.IsNullOrEmpty(recordTime) Then
                Dim realTime As Integer

                Dim recordDateTime As String = ""


                Try
                    ' Any failure parsing the time or the combined date below lands in the inner
                    ' Catch. When that happens, recordDate keeps the value read from the date
                    ' field alone.
                    realTime = Convert.ToInt32(GlobalMethods.ParseDecimal(recordTime, "RecTime", logsList, validatorLog).Value)


                    ' A time of 99 or less, such as 0 or 45, is not combined, and recordDate stays
                    ' as read.
                    If realTime > 99 Then


                        Dim pmAmTime As String = realTime.ToString()

                        ' The date is read again as raw text, so the combined string uses the
                        ' source's own date format rather than the parsed Date.
                        Dim recDate As String = GlobalMethods.GetDataField(dataReader, recordDateField)

                        ' Only one zero is added, so 930 becomes "0930". Values of four or more
                        ' digits are left as they are.
                        If pmAmTime.Length < 4 Then
                            pmAmTime = "0" & pmAmTime
                        End If

                        ' These are string comparisons. "0930" falls between "06" and "12", giving
                        ' "09:30 AM". "1130" gives "11:30 AM". "0530" is below "06", and "1200"
                        ' and "1415" are not below "12", so they get PM, as "05:30 PM", "12:00 PM"
                        ' and "14:15 PM". The hour keeps its 24-hour digits.
                        If pmAmTime > "06" And pmAmTime < "12" Then
                            pmAmTime = pmAmTime.Substring(0, 2) & ":" & pmAmTime.Substring(2, 2) & " AM"
                        Else
                            pmAmTime = pmAmTime.Substring(0, 2) & ":" & pmAmTime.Substring(2, 2) & " PM"
                        End If

                        recordDateTime = recDate & " " & pmAmTime
                        recordDate = GlobalMethods.ParseDateTime(recordDateTime, "RecDate", logsList, validatorLog, "").Value

                    End If


                Catch ex As Exception
                    ' recordDateTime is still empty if the failure came before the combined string
                    ' was built.
                    logsList.Add(ConversionLogWriter.CreateLogEntry(validatorLog, "Invalid Rec DateTime", ex, String.Empty, recordDateTime, GlobalMethods.EventType.Invalid_Date))
                End Try
            End If
            ' The combined or plain date goes in, with DEFAULT_DATE passed alongside it.
            validator.setRecordingDateTime(recordDate, DEFAULT_DATE, logsList, validatorLog)


            validator.setDocumentDate(GlobalMethods.GetDataFieldAsDate(dataReader, documentDateField, logsList, validatorLog, ""), logsList, validatorLog)
            validator.setReceivedFrom(GlobalMethods.GetDataField(dataReader, receiveFromField), logsList, validatorLog)
            validator.setDateReturned(GlobalMethods.GetDataFieldAsDate(dataReader, returnDateField, logsList, validatorLog), logsList, validatorLog)
            validator.setReturnTo(GlobalMethods.GetDataField(dataReader, returnToField), logsList, validatorLog)
            validator.setReturnAdd1(GlobalMethods.GetDataField(dataReader, returnAdd1Field), logsList, validatorLog)
            validator.setReturnAdd2(GlobalMethods.GetDataField(dataReader, returnAdd2Field), logsList, validatorLog)

            Dim returnCity As String = GlobalMethods.GetDataField(dataReader, returnCityField)
            returnCity = Cleaner.cleanText(returnCity, logsList, validatorLog)
            ' The double-space replace is a single pass, so three spaces become two. A leftover
            ' double space then yields an empty token, which changes the split counts below.
            If Not String.IsNullOrEmpty(returnCity) Then
                returnCity = returnCity.Replace("  ", " ")
                ' These two exact values are always kept whole as the city and never split into
                ' city, state and zip.
                If returnCity.Equals("VIRGINIA CITY") Or returnCity.Equals("REAL ESTATE") Then
                    validator.setReturnCity(returnCity, logsList, validatorLog)
                Else
                    ' The state name is shortened first, so "WATERLOO IOWA 50701" splits into
                    ' three tokens.
                    returnCity = returnCity.Replace("WATERLOO IOWA", "WATERLOO IA")
                    ' With three to five tokens whose last one is numeric or contains a hyphen,
                    ' the last token is the zip, the one before it the state, and the rest the
                    ' city. For example, "CEDAR FALLS IA 50613" gives city "CEDAR FALLS", state
                    ' "IA" and zip "50613". Anything else is stored whole as the city, and state
                    ' and zip are not set.
                    Dim returnCityArray() As String = returnCity.Split(" "c)
                    If returnCityArray.Length = 3 Then
                        If IsNumeric(returnCityArray(2)) Or returnCityArray(2).Contains("-") Then
                            validator.setReturnCity(returnCityArray(0), logsList, validatorLog)
                            validator.setReturnState(returnCityArray(1), logsList, validatorLog)
                            validator.setReturnZip(returnCityArray(2), logsList, validatorLog)
                        Else
                            validator.setReturnCity(returnCity, logsList, validatorLog)
                        End If
                    ElseIf returnCityArray.Length = 4 Then
                        If IsNumeric(returnCityArray(3)) Or returnCityArray(3).Contains("-") Then
                            validator.setReturnCity(returnCityArray(0) & " " & returnCityArray(1), logsList, validatorLog)
                            validator.setReturnState(returnCityArray(2), logsList, validatorLog)
                            validator.setReturnZip(returnCityArray(3), logsList, validatorLog)
                        Else
                            validator.setReturnCity(returnCity, logsList, validatorLog)
                        End If
                    ElseIf returnCityArray.Length = 5 Then
                        If IsNumeric(returnCityArray(4)) Or returnCityArray(4).Contains("-") Then
                            validator.setReturnCity(returnCityArray(0) & " " & returnCityArray(1) & " " & returnCityArray(2), logsList, validatorLog)
                            validator.setReturnState(returnCityArray(3), logsList, validatorLog)
                            validator.setReturnZip(returnCityArray(4), logsList, validatorLog)
                        Else
                            validator.setReturnCity(returnCity, logsList, validatorLog)
                        End If
                    Else
                        validator.setReturnCity(returnCity, logsList, validatorLog)
                    End If
                End If

            End If


            Dim pages As Decimal = GlobalMethods.GetDataFieldAsDecimal(dataReader, pagesField, logsList, validatorLog)
            validator.setPages(pages, logsList, validatorLog)


            Dim aFee1, aFee2, aFee3, aFee4, aFee5 As Decimal
            aFee1 = GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField1, logsList, validatorLog)
            aFee2 = GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField2, logsList, validatorLog)
            aFee3 = GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField3, logsList, validatorLog)
            aFee4 = GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField4, logsList, validatorLog)
            aFee5 = GlobalMethods.GetDataFieldAsDecimal(dataReader, feeField5, logsList, validatorLog)
            Dim totalFees As Decimal
            ' Unreadable fee fields read as 0, so they add nothing. For example, fees of 10, 5.50,
            ' 0, 0 and 2 total 17.50.
            totalFees = aFee1 + aFee2 + aFee3 + aFee4 + aFee5

            validator.setFilingFee(totalFees, logsList, validatorLog)


            ' The source create time is set only when inserting. Updates leave the stored create
            ' time alone.
            If adFunction = "Add Records" Then
                validator.setCreateDateTime(GlobalMethods.GetDataFieldAsDateTime(dataReader, createDateTimeField, logsList, validatorLog), logsList, validatorLog)
            End If

            Dim docBook As String = GlobalMethods.GetDataField(dataReader, docBookField)
            Dim docPage As String = GlobalMethods.GetDataFieldAsDecimal(dataReader, docPageField, logsList, validatorLog)
            Dim pageParsed As String = ""
            ' docPage holds the string form of a Decimal, so it is at least "0". A page of 0 is
            ' then blanked, meaning no page.
            If docPage <> Nothing Then
                pageParsed = docPage
                If pageParsed = "0" Then
                    pageParsed = ""
                End If
            End If

            If docBook.Equals("0") Then
                docBook = ""
            End If

            If Not String.IsNullOrEmpty(docBook) Or Not String.IsNullOrEmpty(pageParsed) Then
                ' A book or page with a leading zero, such as book "0012", stops the record with
                ' "Book have(has) leading zeroes…". When both have one, the message names
                ' "Book,Page".
                If docBook.StartsWith("0") Or pageParsed.StartsWith("0") Then
                    Dim errMessage As String = ""
                    Dim sBetween As String = ""
                    If docBook.StartsWith("0") Then
                        errMessage = "Book"
                        sBetween = ","
                    End If
                    If pageParsed.StartsWith("0") Then
                        errMessage = errMessage & sBetween & "Page"
                    End If
                    errMessage = errMessage & " have(has) leading zeroes and Change Order is needed to correct this."
                    Throw New GlobalMethods.DataFormatException(errMessage)
                End If

                ' Book and page are set only when at least one of them is non-empty. When both are
                ' blank, neither setter is called.
                validator.setBook(docBook, logsList, validatorLog)
                validator.setPage(pageParsed, logsList, validatorLog)
            End If


            validator.setNotes(GlobalMethods.GetDataField(dataReader, docNotesField), logsList, validatorLog)
            ' The notes field and the assignment field both go through setNotes, in this order.
            validator.setNotes(GlobalMethods.GetDataField(dataReader, assignmentField), logsList, validatorLog)
            validator.setCustomerID(GlobalMethods.GetDataField(dataReader, docCustomerIdField), sqlDestConnection, logsList, validatorLog)

            'Insert Doc Record
            Dim validDoc = validator.Validate(logsList)

            Dim docPaymentAmount As Decimal
            ' This amount decides whether receipt, transaction and fee rows are touched at all on
            ' either path.
            docPaymentAmount = validDoc.Paid.Value
            If adFunction = "Update Records" Then
                status.UpdateStatus("Updating existing doc " & documentNumber)
                'Get doc id

                docID = GlobalMethods.GetDocID(sqlDestConnection, documentNumber, deptID)
                ' A docID of 0 means no match for this number and department.
                If docID > 0 Then
                    'Update doc information
                    Dim existingDocInstrumentID As Integer = GlobalMethods.GetDocInstrumentID(sqlDestConnection, docID)

                    ' The stored document is fetched, overlaid with the validated values, and
                    ' written back.
                    Dim existingDoc = ConversionStorage.DataController.Documents.GetDocument(documentNumber, deptID)
                    existingDoc = GlobalMethods.UpdateExistingDocFields(existingDoc, validDoc)
                    ConversionStorage.DataController.Documents.UpdateDocument(existingDoc)

                    'Update doc instrument information
                    Dim validDocInstrument = validator.ValidateDocInstrument(docID)
                    ' Book, page and volume are overwritten with raw source values. The "0"
                    ' blanking and the leading-zero check above do not apply to them.
                    validDocInstrument.Book = GlobalMethods.GetDataField(dataReader, docBookField)
                    validDocInstrument.Page = GlobalMethods.GetDataField(dataReader, docPageField)
                    validDocInstrument.VolCert = GlobalMethods.GetDataField(dataReader, docVolField)

                    Dim existingDocInstrument = ConversionStorage.DataController.DocumentInstruments.GetDocInstrument(existingDocInstrumentID)
                    existingDocInstrument = GlobalMethods.UpdateExistingDocInstrumentFields(existingDocInstrument, validDocInstrument)
                    ConversionStorage.DataController.DocumentInstruments.UpdateDocumentInstrument(existingDocInstrument)


                    ' Receipt items and transactions are updated only for a positive payment, and
                    ' they reuse the document's existing ReceiptID.
                    If docPaymentAmount > 0 Then
                        'Update receipt data
                        GlobalMethods.UpdateConvertedReceiptItems(sqlDestConnection, docID, existingDoc.ReceiptID, validDocInstrument.InstrumentId, docPaymentAmount)

                        'Update transaction information
                        GlobalMethods.UpdateConvertedTransactions(sqlDestConnection, docID, existingDoc.ReceiptID, docPaymentAmount)

                    End If
                Else
                    ' This entry is written directly rather than through logsList. docID stays 0,
                    ' so the pending logs below are stamped with 0.
                    GlobalMethods.WriteConversionLog(0, validatorLog.DocNumber, sInstrumentName, sInstrumentCode, "Unable to find existing docId", "No DocID found", "Unable to find document docId to do update", GlobalMethods.ConversionSections.Documents.ToString, GlobalMethods.EventType.Invalid_Entry.ToString)
                End If
            Else
                'Insert Doc Record
                status.UpdateStatus("Inserting new doc " & documentNumber)
                Dim receiptId As Integer = 0

                Dim receiptNumber As String = String.Empty
                If docPaymentAmount > 0 Then

                    'Create Receipt Record
                    Dim nextNumber As Integer = GlobalMethods.GetReceiptCount(sqlDestConnection) + 1
                    ' The number is the current receipt count plus one, padded to six digits. A
                    ' count of 41 gives "CO000042".
                    receiptNumber = "CO" & nextNumber.ToString.PadLeft(6, "0"c)
                    Dim receipt As New ConversionStorage.Domain.Receipt With {.ReceiptNumber = receiptNumber, .ReceiptDateTime = validDoc.RecordDateTime, .CreateDateTime = Now(), .Amount = docPaymentAmount}
                    ConversionStorage.DataController.receipt.StoreReceipt(receipt)

                    ' This must follow StoreReceipt, since it fetches the ID just assigned to the
                    ' stored receipt. The document then carries that ID into InsertDocRecord.
                    receiptId = GlobalMethods.GetNewRecordID(sqlDestConnection, "Receipts")
                    validDoc.ReceiptID = receiptId
                End If
                ' Only a positive result leads to the new document ID being fetched and the
                ' dependent rows written. Otherwise nothing more is stored, and docID stays 0.
                If InsertDocRecord(sqlDestConnection, validDoc) > 0 Then
                    'Get the new doc_id which was automatically generated from the insert.
                    docID = GlobalMethods.GetNewRecordID(sqlDestConnection, "Documents")

                    'Validate and write conversion key
                    Dim sdoclink As String = GlobalMethods.GetDataField(dataReader, sDocLinkKeyField)
                    ' Links the new document ID to the source record's link key. Department and
                    ' AttachmentID are left empty.
                    Dim conversionKey = New ConversionKey With {.DocID = docID, .DocumentID = sdoclink, .Department = String.Empty, .AttachmentID = String.Empty}

                    ConversionKeyProvider.StoreConversionKey(conversionKey)


                    'Validate and Write DocInstrument record
                    Dim validDocInstrument = validator.ValidateDocInstrument(docID)
                    DocumentInstruments.StoreDocumentInstrument(validDocInstrument)


                    'Insert event logs
                    GlobalMethods.InsertEventLogs(sqlDestConnection, docID, validatorLog.DocNumber, 1, 0)

                    'Insert fees
                    If docPaymentAmount > 0 Then
                        ' receiptId is non-zero here, because the same positive-payment condition
                        ' created the receipt above.
                        GlobalMethods.InsertFees(sqlDestConnection, receiptId, docID, validDocInstrument.InstrumentId, deptID, docPaymentAmount)
                    End If

                End If
            End If

            ' Each pending entry gets this record's docID, or 0 when no document was found or
            ' inserted. The list is cleared after storing because the caller passes the same list
            ' for every record.
            If logsList.Any Then
                For Each log As ConversionStorage.Domain.ConversionLog In logsList
                    log.DocID = docID
                Next

                ConversionLogProvider.StoreConversionLogs(logsList)
                logsList.Clear()
            End If


        Catch ex As Exception
            ' Any exception ends this record only. It is logged with the instrument name and code
            ' as far as they were set.
            GlobalMethods.WriteConversionLog(0, validatorLog.DocNumber, sInstrumentName, sInstrumentCode, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred creating document record", GlobalMethods.ConversionSections.Documents.ToString, GlobalMethods.EventType.Exception.ToString)
        End Try
        ' Logs still pending after an exception are stored with this record, not the next one.
        If logsList.Any Then
            ' Entries stored here are not stamped with docID, so they keep whatever DocID they
            ' already had.
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If

    End Sub

End Module
