' Builds a marriage-license validator from one source record, and converts each document's
' multi-page TIFF into one file per page, each with an Images row. ProcessMainMarriageValidator
' reads each field through the GetDataField helpers and hands it to a validator setter, most of
' which also receive the shared logsList and logTemplate; it then stamps those logs with the
' DocID, stores them and empties the list. ConvertImages walks the source images table, and
' FixMissingImages walks destination documents that have no Images row. Both pass each document to
' ProcessDocumentImages, and both stop early once the form's cancel box is checked.
Imports System.IO
Imports System.Data.SqlClient
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain


    Public Function ProcessMainMarriageValidator(ByVal dataReader As Object, ByVal iDocID As Integer, ByVal sqlDestConnection As SqlClient.SqlConnection,
                                                  ByVal logTemplate As ConversionLog, ByVal logsList As List(Of ConversionLog)) As MarriageLicensesValidator

        ' The DocID is set before any field, and the same iDocID is later stamped on every log
        ' gathered for this record.
        Dim marriageValidaor As New MarriageLicensesValidator
        marriageValidaor.setDocID(iDocID)

        marriageValidaor.setLicenseNumber(Cleaner.cleanText(GetDataField(dataReader, marriageLicenseNumberField), logsList, logTemplate))
        ' Recorded by, ceremony state, residence and mail-to state and returned by also receive
        ' sqlDestConnection. Of these, only ceremony state is read as text rather than as an
        ' integer.
        marriageValidaor.setRecordedBy(GetDataFieldAsInteger(dataReader, marriageRecordedByField, logsList, logTemplate), sqlDestConnection, logsList, logTemplate)
        marriageValidaor.setRecordedByTitle(GetDataField(dataReader, marriageRecordedByTitleField), logsList, logTemplate)
        marriageValidaor.setApplicationDate(GetDataFieldAsDate(dataReader, marriageAppDateField, logsList, logTemplate), logsList, logTemplate)
        ' The marriage date is the only date setter that is also given DEFAULT_DATE.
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
        ' The waiver and counseling flags are set without the log arguments, unlike the related
        ' flag below.
        marriageValidaor.setFiveDayWaiver(GetDataFieldAsBoolean(dataReader, marriageFiveDayWaiverField, logsList, logTemplate))
        marriageValidaor.setHadCounseling(GetDataFieldAsBoolean(dataReader, marriageHadCouncelingField, logsList, logTemplate))

        marriageValidaor.setAreApplicantsRelated(GetDataFieldAsBoolean(dataReader, marriageAreApplicantsRelatedField, logsList, logTemplate), logsList, logTemplate)
        marriageValidaor.setHowRelated(GetDataField(dataReader, marriageHowRelatedField), logsList, logTemplate)

        ' logsList belongs to the caller and is reused across records. Clearing it after storing
        ' keeps these entries from being stored again under the next record's DocID.
        If logsList.Any Then
            For Each log As ConversionLog In logsList
                log.DocID = iDocID
            Next
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If


        Return marriageValidaor
    End Function

    ''' <summary>
    ''' Converts the page images of each document listed in imagesTable. The document number read
    ''' from sImageDocumentNumField finds the converted DocID in ConversionKey; a document that was
    ''' not converted is logged and skipped.
    ''' </summary>
    Public Sub ConvertImages(conSrc As Object, sqlDestConnection As SqlConnection)
        ' The commands are typed as Object, so their members are late-bound, and conSrc must be a
        ' connection an OleDbCommand accepts.
        Dim oleSrcCommand As Object = New OleDbCommand
        Dim countSrcCommand As Object = New OleDbCommand

        oleSrcCommand.Connection = conSrc
        countSrcCommand.Connection = conSrc
        oleSrcCommand.CommandText = "SELECT * FROM " & imagesTable
        countSrcCommand.CommandText = "SELECT COUNT(*) FROM " & imagesTable

        ' Appending "" turns a null count into an empty string, which Val reads as 0. A table of
        ' 250 rows gives Status(250).
        Dim status As New Status(Val(countSrcCommand.ExecuteScalar & ""))
        ' The count runs before the reader opens, so the status total is the row count at that
        ' moment.
        Dim dataReader As OleDbDataReader = oleSrcCommand.ExecuteReader()

        ' Cancel is checked before each row is processed, so a row already read when cancel is
        ' seen is left unprocessed.
        While dataReader.Read And Not frmMain.CheckBoxCancel.Checked
            status.incrementCount()
            Dim sDocNumber As String = GetDataField(dataReader, sImageDocumentNumField)
            ' Only a positive id counts as converted. Zero or less sends the row to the log with
            ' DocID 0.
            Dim iDocID As Integer = GetKeyId(sqlDestConnection, sDocNumber)
            If iDocID > 0 Then
                ProcessDocumentImages(iDocID, sDocNumber, status)
            Else
                ' The event name has its underscores replaced by spaces, so Invalid_Entry is
                ' logged as "Invalid Entry".
                WriteConversionLog(0, sDocNumber, String.Empty, String.Empty, String.Empty, String.Empty, "Document not converted, images skipped",
                                   ConversionSections.Images.ToString(), EventType.Invalid_Entry.ToString().Replace("_", " "))
            End If
        End While
        ' Cancelling also leaves the loop normally, so the reader and both commands are released
        ' in either case.
        dataReader.Close()

        oleSrcCommand.Dispose()
        countSrcCommand.Dispose()
    End Sub

    ''' <summary>
    ''' Converts the page images of destination documents that have no Images row yet, for those
    ''' whose source image exists. conSrc is not read.
    ''' </summary>
    Public Sub FixMissingImages(conSrc As Object, sqlDestConnection As SqlConnection)
        Dim docsTable As New DataTable
        ' Read in full first, so no reader is open on the destination while Images rows are added.
        Using docsAdapter As New SqlDataAdapter("SELECT d.ID, d.DocNumber FROM Documents d LEFT JOIN Images i ON i.DocID = d.ID WHERE i.ID IS NULL", sqlDestConnection)
            docsAdapter.Fill(docsTable)
        End Using

        ' The status total is the number of documents the query found without an Images row.
        Dim status As New Status(docsTable.Rows.Count)
        For Each docRow As DataRow In docsTable.Rows
            ' Cancel is checked before each document, so the document already under way always
            ' finishes.
            If frmMain.CheckBoxCancel.Checked Then Exit For
            status.incrementCount()
            ProcessDocumentImages(docRow("ID"), docRow("DocNumber") & "", status)
        Next
    End Sub

    ''' <summary>
    ''' Splits one document's TIFF, docNumber.tif (or .tiff) in the folder of the department chosen
    ''' in cboDeptImageList under txtSrcImages, into txtDestImages\DocID\docNumber-0001.tif and on,
    ''' with one Images row a page. Pages are split into a work folder first, so radCopySkip keeps a
    ''' page file already there and adds no row for it; radCopy overwrites it and stores a row only
    ''' when the page has none, and radMove also deletes the source once it is split. A missing or
    ''' unreadable source is logged and the document skipped.
    ''' </summary>
    Public Sub ProcessDocumentImages(iDocID As Integer, sDocNumber As String, status As Status)
        ' Any department text not listed below falls back to the real property folder. For
        ' example, the birth department name selects birthSourceImageFolder.
        Dim sDeptFolder As String = realPropertySourceImageFolder
        Select Case frmMain.cboDeptImageList.Text
            Case MARRIAGE_DEPT_NAME, MARRIAGE_APP_DEPT_NAME
                sDeptFolder = marriagesSourceImageFolder
            Case BIRTH_DEPT_NAME
                sDeptFolder = birthSourceImageFolder
            Case DEATH_DEPT_NAME
                sDeptFolder = deathSourceImageFolder
        End Select
        Dim sSourceFile As String = Path.Combine(frmMain.txtSrcImages.Text, sDeptFolder, sDocNumber & ".tif")
        ' If 1234.tif is missing but 1234.tiff exists, the .tiff file is used. If neither exists,
        ' the .tif path stays and is the one logged as not found.
        If Not File.Exists(sSourceFile) AndAlso File.Exists(sSourceFile & "f") Then sSourceFile &= "f"
        ' Each DocID gets its own work folder, so the listing below sees only this document's
        ' pages.
        Dim sWorkFolder As String = Path.Combine(Path.GetTempPath(), "SolraLixImages" & iDocID)

        Try
            ' This call sits inside the Try, so any failure from here on is logged against this
            ' document instead of stopping the caller's loop.
            status.UpdateStatus("Converting images for doc# " & sDocNumber, False)
            If Not File.Exists(sSourceFile) Then
                WriteConversionLog(iDocID, sDocNumber, sSourceFile, String.Empty, String.Empty, String.Empty, "Source image not found",
                                   ConversionSections.Images.ToString(), EventType.Missing_Image.ToString().Replace("_", " "))
                Return
            End If

            ' CreateDirectory does nothing for a folder that already exists, so reruns reuse the
            ' same DocID folder.
            Dim sDestFolder As String = Path.Combine(frmMain.txtDestImages.Text, iDocID.ToString())
            Directory.CreateDirectory(sWorkFolder)
            Directory.CreateDirectory(sDestFolder)
            Dim tiffSplitter As New ElteRix.TIFFUtility
            tiffSplitter.SplitMultiPageTiff(sSourceFile, sDocNumber, sWorkFolder, Nothing)

            ' The splitter logs a file it cannot open and writes no page for it.
            Dim pageFiles() As String = Directory.GetFiles(sWorkFolder)
            ' An empty work folder means the splitter wrote no pages, which is treated as an
            ' unreadable source.
            If pageFiles.Length = 0 Then
                WriteConversionLog(iDocID, sDocNumber, sSourceFile, String.Empty, String.Empty, String.Empty, "Source image could not be read",
                                   ConversionSections.Images.ToString(), EventType.Exception.ToString())
                Return
            End If

            ' Page numbers in the names have four digits, so name order is page order.
            Array.Sort(pageFiles)
            ' The page number is the file's position after sorting. The third sorted file is
            ' stored as page 3, even if earlier pages were skipped.
            For iPage As Integer = 1 To pageFiles.Length
                Dim sFileName As String = Path.GetFileName(pageFiles(iPage - 1))
                Dim sDestFile As String = Path.Combine(sDestFolder, sFileName)
                ' File.Move fails when the target exists, so radCopy deletes the old page first.
                ' Under radCopySkip the page stays in the work folder and is removed in Finally.
                If File.Exists(sDestFile) Then
                    If frmMain.radCopySkip.Checked Then Continue For
                    File.Delete(sDestFile)
                End If
                File.Move(pageFiles(iPage - 1), sDestFile)

                Dim imagesValid As New ImagesValidator
                imagesValid.setDocID(iDocID)
                imagesValid.setFileName(sFileName)
                imagesValid.setPageNumber(iPage)
                imagesValid.setRelativePath(iDocID.ToString())
                ' The lookup by DocID and file name keeps a rerun with radCopy from adding a
                ' second row for a page that already has one.
                If DataController.Images.GetImage(iDocID, sFileName) Is Nothing Then DataController.Images.StoreImage(imagesValid.Validate())
            Next

            ' The source is deleted only after every page has been handled. An exception earlier
            ' in the loop jumps past this line and leaves the source in place.
            If frmMain.radMove.Checked Then File.Delete(sSourceFile)
        Catch ex As Exception
            ' The exception ends work on this document only. Pages already moved and rows already
            ' stored remain.
            ConversionLogWriter.LogException(iDocID, sDocNumber, ConversionSections.Images, "Exception occurred while converting images", ex, EventType.Exception)
        Finally
            ' Finally also runs after the early Returns. The Exists check covers the not-found
            ' case, where no work folder was created, and deletion removes pages left behind by
            ' radCopySkip.
            If Directory.Exists(sWorkFolder) Then Directory.Delete(sWorkFolder, True)
        End Try
    End Sub

End Module
