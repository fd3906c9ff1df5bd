' Collects the values of one document row through setter calls, checks each against a column
' length, a date floor or a sign rule, and builds a Document and a DocumentInstrument from the
' result. Most setters add an entry to the caller's log list through ConversionLogWriter and keep
' the field's current value instead of throwing; setDocNumber throws instead. The customer and
' instrument setters turn codes or names into IDs with lookups on the given SqlConnection.
' Validate needs a document number and a recording date, while ValidateDocInstrument pairs the
' instrument ID with book, page and volume under a document ID supplied by the caller. Fields are
' never reset, so an instance that is reused carries over every value set earlier.
Imports ConversionStorage.Domain
Imports System.Data.SqlClient
Public Class DocumentsValidator
    Private sDocNumber As String = String.Empty
    Private iDeptID As Integer = 0
    Private sDocDate As String = String.Empty
    ''' <summary>
    ''' Stays Nothing unless setDocumentDate gets a date on or after 1/1/1753, so
    ''' Document.DocumentDate may be Nothing.
    ''' </summary>
    Private dtDocDate As Nullable(Of DateTime) = Nothing
    Private sRecDate As String = String.Empty
    Private sRecTime As String = String.Empty
    Private sRecTimeSuffix As String = String.Empty
    ''' <summary>
    ''' Has no initializer, so it starts at DateTime.MinValue, which Validate reads as "no recording
    ''' date" and then returns Nothing.
    ''' </summary>
    Private dtRecordDateTime As DateTime
    Private iCustID As Integer = 0
    Private iReceiptID As Integer = 0
    Private sReceivedFrom As String = String.Empty
    Private sReturnTo As String = String.Empty
    Private sReturnAdd1 As String = String.Empty
    Private sReturnAdd2 As String = String.Empty
    Private sReturnCity As String = String.Empty
    Private sReturnState As String = String.Empty
    Private sReturnZip As String = String.Empty
    Private dtDateReturned As Nullable(Of DateTime) = Nothing
    Private iPages As Integer = 0
    Private dPaid As Nullable(Of Decimal) = Nothing
    Private sNotes As String = String.Empty
    Private dConsideration As Nullable(Of Decimal) = Nothing
    Private sUCCDesc As String = String.Empty
    Private sReleasedBy As String = String.Empty
    Private sFileNumber As String = String.Empty
    Private bExempt As Boolean = False
    Private bCharged As Boolean = False
    Private bERecorded As Boolean = False
    Private sTitleNumber As String = String.Empty
    ''' <summary>
    ''' Taken once at construction, so every document built by this instance gets the time the
    ''' validator was created unless setCreateDateTime supplies a valid date.
    ''' </summary>
    Private dtCreateDateTime As DateTime = DateTime.Now
    ''' <summary>
    ''' Creator and last-modifier IDs default to 1 when their setters are not called.
    ''' </summary>
    Private iCreatorID As Integer = 1
    Private dtLastModDateTime As Date = DateTime.Now
    Private iLastModID As Integer = 1
    Private dtValidatedDate As Nullable(Of DateTime) = Nothing
    Private eVendorID As Integer = 0
    Private NewDeptID As Integer = 0
    Private dtExpirationDate As Nullable(Of DateTime) = Nothing
    Private dMortgageAmount As Nullable(Of Decimal) = Nothing
    Private sBook As String = String.Empty
    Private sPage As String = String.Empty
    Private sVolCert As String = String.Empty
    Private sInstName As String = String.Empty
    Private sInstCode As String = String.Empty
    ''' <summary>
    ''' Shared by setInstrumentName and setInstrumentCode; whichever runs last decides the value,
    ''' and 0 marks an instrument that was not found.
    ''' </summary>
    Private iInst As Integer = 0
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Unlike the other setters this one throws instead of logging, so the caller must catch it to
    ''' skip or report the row.
    ''' </summary>
    Public Sub setDocNumber(DocNum As String)
        Dim MaxLength As Integer = 20
        ' Both bounds are checked, so "" throws as too short and a 21-character number throws as
        ' too long, while 20 characters pass; a Nothing argument fails earlier on .Length.
        If DocNum.Length < 1 Or DocNum.Length > MaxLength Then
            Throw New ArgumentOutOfRangeException("DocNumber", "Docnumber must be between 1 and " & MaxLength & " characters")
        End If
        sDocNumber = DocNum
    End Sub
    Public Sub setDepartmentID(DepartmentID As Integer)
        iDeptID = DepartmentID
    End Sub
    ''' <summary>
    ''' A Nothing date is skipped without a log entry; a date before the floor is logged and
    ''' dtDocDate keeps its current value.
    ''' </summary>
    Public Sub setDocumentDate(DocumentDate As Nullable(Of DateTime), ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)


        If Not IsNothing(DocumentDate) Then
            ' 1/1/1753 is the earliest date the SQL Server datetime type can hold, so earlier
            ' values are logged instead of being stored.
            If IsDate(DocumentDate) AndAlso DocumentDate >= DateValue("1/1/1753") Then
                dtDocDate = DocumentDate
            Else
                ConversionLogWriter.logErrorMessages("DocumentDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "DocumentDate is an invalid format or prior to 1/1/1753, document date will not be set", DocumentDate, "", logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Never leaves the recording date unset: any value that fails the check is replaced by
    ''' defaultDate and the substitution is logged with both dates.
    ''' </summary>
    Public Sub setRecordingDateTime(ByVal dtRecDate As DateTime, ByVal defaultDate As DateTime, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(dtRecDate) Then
            If IsDate(dtRecDate) AndAlso dtRecDate >= DateValue("1/1/1753") Then
                dtRecordDateTime = dtRecDate
            Else
                ' For example, a recording date of 1/1/1700 is logged and the row is recorded
                ' under defaultDate instead.
                dtRecordDateTime = defaultDate
                ConversionLogWriter.logErrorMessages("RecordingDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "RecordingDateTime is an invalid date or prior to 1/1/1753, using default date",
                                                     dtRecDate, defaultDate, logs, logTemplate)
            End If
        Else
            dtRecordDateTime = defaultDate
            ConversionLogWriter.logErrorMessages("RecordingDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Blank Rec Date", "RecordingDateTime is not set using default date", dtRecDate, defaultDate, logs, logTemplate)
        End If
        Return
    End Sub
    ''' <summary>
    ''' A Nothing or empty code leaves iCustID at 0; otherwise the code is cleaned first, so the
    ''' lookup sees the cleaned text rather than the raw input.
    ''' </summary>
    Public Sub setCustomerID(ByVal sCustCode As String, ByVal conDest As SqlConnection, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sCustCode) Then
            sCustCode = Cleaner.cleanText(sCustCode, logs, logTemplate)
            iCustID = GlobalMethods.GetCustomerIDByCode(conDest, sCustCode)
        End If
    End Sub
    Public Sub setReceiptID(ReceiptID As Integer)
        iReceiptID = ReceiptID
    End Sub
    ''' <summary>
    ''' The field gets whatever CheckStringForLengthError returns for the value and the given limit,
    ''' here 50; the same pattern, with different limits, is used by every return-address, book,
    ''' page and text setter below.
    ''' </summary>
    Public Sub setReceivedFrom(ReceivedFrom As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReceivedFrom = GlobalMethods.CheckStringForLengthError(ReceivedFrom, "ReceivedFrom", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnTo(ReturnTo As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReturnTo = GlobalMethods.CheckStringForLengthError(ReturnTo, "ReturnTo", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnAdd1(returnAdd1 As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReturnAdd1 = GlobalMethods.CheckStringForLengthError(returnAdd1, "ReturnAdd1", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnAdd2(returnAdd2 As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReturnAdd2 = GlobalMethods.CheckStringForLengthError(returnAdd2, "ReturnAdd2", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnCity(returnCity As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReturnCity = GlobalMethods.CheckStringForLengthError(returnCity, "ReturnCity", 50, logs, logTemplate)
    End Sub
    Public Sub setReturnState(returnState As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        ' The state limit is 2 characters, matching a two-letter code.
        sReturnState = GlobalMethods.CheckStringForLengthError(returnState, "ReturnState", 2, logs, logTemplate)
    End Sub
    Public Sub setReturnZip(ReturnZip As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReturnZip = GlobalMethods.CheckStringForLengthError(ReturnZip, "ReturnZip", 10, logs, logTemplate)
    End Sub
    ''' <summary>
    ''' Same rule as setDocumentDate: Nothing is skipped without a log entry, and an early date is
    ''' logged and dtDateReturned keeps its current value.
    ''' </summary>
    Public Sub setDateReturned(DateReturned As Nullable(Of DateTime), ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(DateReturned) Then
            If IsDate(DateReturned) AndAlso DateReturned >= DateValue("1/1/1753") Then
                dtDateReturned = DateReturned
            Else
                ConversionLogWriter.logErrorMessages("DateReturned", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid Date", "DateReturned is an invalid format or prior to 1/1/1753, document date will not be set", DateReturned, "", logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zero is accepted even though the log text says "&gt; 0"; only a negative count such as -1 is
    ''' logged, and iPages keeps its current value.
    ''' </summary>
    Public Sub setPages(iPgs As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If IsNumeric(iPgs) Then
            If iPgs >= 0 Then
                iPages = iPgs
            Else
                ConversionLogWriter.logErrorMessages("Pages", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Pages", "Pages must be > 0 value will not be set", iPgs.ToString, "", logs, logTemplate)
            End If
        Else
            ConversionLogWriter.logErrorMessages("Pages", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Pages", "Pages must be must be a numeric value, the value will not be set", iPgs.ToString, "", logs, logTemplate)
        End If

    End Sub
    ''' <summary>
    ''' Blank or whitespace input is ignored, the first real value replaces the field, and later
    ''' values are appended on a new line, so "A" then "B" gives "A" &amp; NewLine &amp; "B"; each
    ''' piece is cleaned before it is added.
    ''' </summary>
    Public Sub setNotes(Notes As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrWhiteSpace(Notes) Then
            If String.IsNullOrWhiteSpace(sNotes) Then
                sNotes = Cleaner.cleanText(Notes, logs, logTemplate)
            Else
                sNotes += System.Environment.NewLine + Cleaner.cleanText(Notes, logs, logTemplate)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 0 is accepted and stored; only a negative amount is logged, leaving dConsideration Nothing
    ''' or at its earlier value.
    ''' </summary>
    Public Sub setConsideration(Consideration As Decimal, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If IsNumeric(Consideration) AndAlso Consideration >= 0 Then
            dConsideration = Consideration
        Else
            ConversionLogWriter.logErrorMessages("Consideration", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid Consideration", "Consideration must be must be numeric and > 0, the value will not be set", Consideration, "", logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Stores into dPaid, which Validate copies to Document.Paid; the rule matches
    ''' setConsideration, so 0 is kept and a negative fee is logged.
    ''' </summary>
    Public Sub setFilingFee(Paid As Decimal, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If IsNumeric(Paid) AndAlso Paid >= 0 Then
            dPaid = Paid
        Else
            ConversionLogWriter.logErrorMessages("FilingFee", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid FilingFee", "FilingFee must be must be numeric and > 0, the value will not be set", Paid, "", logs, logTemplate)
        End If
    End Sub

    Public Sub setUCCDesc(UCCDesc As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sUCCDesc = GlobalMethods.CheckStringForLengthError(UCCDesc, "UCCDesc", 40, logs, logTemplate)
    End Sub
    Public Sub setReleasedBy(ReleasedBy As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sReleasedBy = GlobalMethods.CheckStringForLengthError(ReleasedBy, "ReleasedBy", 20, logs, logTemplate)
    End Sub
    Public Sub setFileNumber(FileNumber As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sFileNumber = GlobalMethods.CheckStringForLengthError(FileNumber, "FileNumber", 20, logs, logTemplate)
    End Sub
    ''' <summary>
    ''' The boolean setters copy their value without checks and write no log entries.
    ''' </summary>
    Public Sub setExempt(Exempt As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        bExempt = Exempt
    End Sub
    Public Sub setCharged(Charged As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        bCharged = Charged
    End Sub
    Public Sub setTitleNumber(titleNumber As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sTitleNumber = GlobalMethods.CheckStringForLengthError(titleNumber, "TitleNumber", 10, logs, logTemplate)
    End Sub
    ''' <summary>
    ''' DateTime.MinValue counts as "not supplied" and is skipped without a log entry, so the
    ''' construction-time default stays; a real date before 1/1/1753 is logged.
    ''' </summary>
    Public Sub setCreateDateTime(CreateDateTime As DateTime, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not CreateDateTime.Equals(DateTime.MinValue) Then
            If IsDate(CreateDateTime) AndAlso CreateDateTime >= DateValue("1/1/1753") Then
                dtCreateDateTime = CreateDateTime
            Else
                ConversionLogWriter.logErrorMessages("CreateDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid CreateDateTime", "CreateDateTime must be must be a valid date and > 1/1/1753, the value will not be set", CreateDateTime, "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub setCreatorID(CreatorID As Integer)
        iCreatorID = CreatorID
    End Sub
    ''' <summary>
    ''' Follows the same rule as setCreateDateTime, with MinValue skipped without logging and the
    ''' default from construction kept.
    ''' </summary>
    Public Sub setLastModDateTime(LastModDateTime As DateTime, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not LastModDateTime.Equals(DateTime.MinValue) Then
            If IsDate(LastModDateTime) AndAlso LastModDateTime >= DateValue("1/1/1753") Then
                dtLastModDateTime = LastModDateTime
            Else
                ConversionLogWriter.logErrorMessages("LastModDateTime", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid LastModDateTime", "LastModDateTime must be must be a valid date and > 1/1/1753, the value will not be set", LastModDateTime, "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub setLastModID(LastModID As Integer, value As String, con As SqlConnection, d As String, ByRef logs As List(Of ConversionLog))
        iLastModID = LastModID
    End Sub
    ''' <summary>
    ''' A Nothing value leaves the validated date Nothing without a log entry.
    ''' </summary>
    Public Sub setValidatedDate(ValidatedDate As Nullable(Of DateTime), ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(ValidatedDate) Then
            If IsDate(ValidatedDate) AndAlso ValidatedDate >= DateValue("1/1/1753") Then
                dtValidatedDate = ValidatedDate
            Else
                ConversionLogWriter.logErrorMessages("ValidatedDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid ValidatedDate", "ValidatedDate must be must be a valid date and > 1/1/1753, the value will not be set", ValidatedDate, "", logs, logTemplate)
            End If
        End If
    End Sub
    Public Sub seteRecorded(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        bERecorded = value
    End Sub
    ''' <summary>
    ''' Same date rule as the other nullable dates; dtExpirationDate remains Nothing when nothing
    ''' valid is given.
    ''' </summary>
    Public Sub setExpirationDate(ExpirationDate As Nullable(Of DateTime), ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(ExpirationDate) Then
            If IsDate(ExpirationDate) AndAlso ExpirationDate >= DateValue("1/1/1753") Then
                dtExpirationDate = ExpirationDate
            Else
                ConversionLogWriter.logErrorMessages("ExpirationDate", GlobalMethods.EventType.Invalid_Date.ToString.Replace("_", " "), "Invalid ExpirationDate", "ExpirationDate must be must be a valid date and > 1/1/1753, the value will not be set", ExpirationDate, "", logs, logTemplate)
            End If
        End If
    End Sub
    ''' <summary>
    ''' There is no sign check here, unlike Consideration and FilingFee, so a negative mortgage
    ''' amount is stored as given.
    ''' </summary>
    Public Sub setMortgageAmount(MortgageAmount As Decimal, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If IsNumeric(MortgageAmount) Then
            dMortgageAmount = MortgageAmount
        Else
            ConversionLogWriter.logErrorMessages("MortgageAmount", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Invalid MortgageAmount", "MortgageAmount must be must be numeric, the value will not be set", MortgageAmount, "", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' The raw name is kept in sInstName even when the lookup fails; only iInst leaves this class,
    ''' through ValidateDocInstrument.
    ''' </summary>
    Public Sub setInstrumentName(con As SqlConnection, InstrumentName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sInstName = InstrumentName
        ' A result of 0 is taken as "not found" and logged with "Unknown (ID: 0)" as the applied
        ' value, and that 0 is still used for the instrument row.
        iInst = GlobalMethods.GetInstID(con, InstrumentName)
        If iInst = 0 Then
            ConversionLogWriter.logErrorMessages("InstName", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Unknown Instrument", "The given instrument name could not be found in the instrument table", InstrumentName, "Unknown (ID: 0)", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Overwrites iInst, so if both instrument setters are called, the code lookup replaces the
    ''' name lookup, or the other way round, by call order.
    ''' </summary>
    Public Sub setInstrumentCode(ByVal con As SqlConnection, InstrumentCode As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sInstCode = InstrumentCode
        iInst = GlobalMethods.GetInstIDByCode(con, sInstCode)
        If iInst = 0 Then
            ConversionLogWriter.logErrorMessages("InstCode", GlobalMethods.EventType.Invalid_Entry.ToString.Replace("_", " "), "Unknown Instrument", "The given instrument code could not be found in the instrument table", InstrumentCode, "Unknown (ID: 0)", logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Book allows 30 characters, while page and volume each allow 10.
    ''' </summary>
    Public Sub setBook(Book As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sBook = GlobalMethods.CheckStringForLengthError(Book, "Book", 30, logs, logTemplate)
    End Sub
    Public Sub setPage(Page As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sPage = GlobalMethods.CheckStringForLengthError(Page, "Page", 10, logs, logTemplate)
    End Sub
    Public Sub setVolume(Vol As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sVolCert = GlobalMethods.CheckStringForLengthError(Vol, "Volume", 10, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no document number or recording date was set, and the caller has to
    ''' skip that row. Fields whose setters were never called keep their defaults: empty strings, 0,
    ''' Nothing for optional dates and amounts, and the construction time for the stamps.
    ''' </summary>
    Public Function Validate(ByRef logs As List(Of ConversionLog)) As Document
        ' Instrument, book, page and volume are left out of the Document; they go into the
        ' separate DocumentInstrument built by ValidateDocInstrument.
        Dim doc As Document
        'If DocNumber or RecordDateTime is not set no doc will be created
        If Not String.IsNullOrEmpty(sDocNumber) AndAlso dtRecordDateTime <> Nothing Then
            doc = New Document With {.DocNumber = sDocNumber, .DocumentDate = dtDocDate, .RecordDateTime = dtRecordDateTime,
                                     .DepartmentID = iDeptID, .CustomerID = iCustID, .ReceivedFrom = sReceivedFrom,
                                     .ReturnTo = sReturnTo, .ReturnAdd1 = sReturnAdd1, .ReturnAdd2 = sReturnAdd2,
                                     .ReturnCity = sReturnCity, .ReturnState = sReturnState, .ReturnZip = sReturnZip,
                                     .DateReturned = dtDateReturned, .Pages = iPages, .Notes = sNotes,
                                     .Consideration = dConsideration, .UCCDesc = sUCCDesc, .ReleasedBy = sReleasedBy,
                                     .FileNumber = sFileNumber, .TitleNumber = sTitleNumber, .CreateDateTime = dtCreateDateTime,
                                     .CreatorID = iCreatorID, .LastModDateTime = dtLastModDateTime, .LastModID = iLastModID,
                                     .ValidatedDate = dtValidatedDate, .Paid = dPaid, .ExpirationDate = dtExpirationDate,
                                     .MortgageAmount = dMortgageAmount, .eRecorded = bERecorded, .Exempt = bExempt, .Charged = bCharged}
        Else
            ' Returned when the document number is empty or the recording date is still MinValue,
            ' which happens when setRecordingDateTime was never called.
            doc = Nothing
        End If
        Return doc
    End Function
    ''' <summary>
    ''' Always returns an object, even when the instrument lookup gave 0. docID is used as
    ''' DocumentId exactly as given, with no check here.
    ''' </summary>
    Public Function ValidateDocInstrument(docID As Integer) As DocumentInstrument
        ' Book, page and volume are the values stored by their setters, or empty strings when
        ' those setters were not called.
        Dim oDI As DocumentInstrument = New DocumentInstrument With {.DocumentId = docID, .InstrumentId = iInst, .Book = sBook, .Page = sPage, .VolCert = sVolCert}
        Return oDI
    End Function
End Class
