' Collects the fields of one marriage license record through separate set methods, checks each
' value as it arrives, and then builds a Domain.MarriageLicense from the accepted values in
' Validate. Each setter writes only its own private field, so parsers can call them in any order.
' A field that is never set, or that is given empty text, reaches the output with its declared
' default. Text goes through GlobalMethods.CheckStringForLengthError with a per-column limit, and
' dates are accepted only from 1/1/1753 onward. Depending on the setter, a bad value is either
' written to the shared logs list through ConversionLogWriter or raised as
' ArgumentOutOfRangeException. Validate only reads the fields, so it reflects whatever the most
' recent setter calls left behind.
Imports System.Data.SqlClient
Imports ConversionStorage

''' <summary>
''' One instance holds one record, because no method resets the fields. Reusing an instance for a
''' second record carries over every field the second record does not set, including text fields
''' whose setters ignore empty input.
''' </summary>
Public Class MarriageLicensesValidator

    'Default values set for non-nullable database fields
    Private sLicenseNumber As String = String.Empty
    ''' <summary>
    ''' The nullable dates stay Nothing until a setter accepts a value. Validate therefore passes
    ''' Nothing through for a date that was never supplied, or that its setter rejected without a
    ''' fallback.
    ''' </summary>
    Private dtApplicationDate As Date? = Nothing
    Private dtMarriageDate As Date? = Nothing
    ''' <summary>
    ''' No method in this class assigns iIssuedBy, so every license built by Validate carries 1 in
    ''' IssuedBy.
    ''' </summary>
    Private iIssuedBy As Integer = 1 'FK to BPO by user table 
    Private sIssuedByTitle As String = String.Empty
    Private iPrintStats As Integer = 0
    Private iDocID As Integer = 0
    Private iReceiptID As Integer = 0
    Private sMaritalStatus As String = String.Empty
    Private sHowRelated As String = String.Empty
    Private sCeremonyCity As String = String.Empty
    Private sCeremonyCounty As String = String.Empty
    Private sIssuedByCounty As String = String.Empty
    Private iRecordedDocID As Integer = 0

    'FK to dbo state table, original code does not have a state table use the ConversionStorage Mapping table
    'to store static or lookup entries.
    Private defaultCeremonyState As Integer = 0
    Private sCeremonyState As String = String.Empty
    ''' <summary>
    ''' Field initialisers run top to bottom, so defaultCeremonyState must stay declared above this
    ''' line for iCeremonyState to start at its value. The same ordering holds for the
    ''' residence-state, recorded-by and mail-to-state pairs below.
    ''' </summary>
    Private iCeremonyState As Integer = defaultCeremonyState

    Private dtReturnedDate As Date? = Nothing

    'FK to BPO by user table 
    Private iReturnedBy As Integer = 0
    Private sReturnedByTitle As String = String.Empty
    Private sResidenceStreet As String = String.Empty
    Private sResidenceCity As String = String.Empty

    'FK to dbo state table, original code does not have a state table use the ConversionStorage Mapping table
    'to store static or lookup entries.
    Private defaultResidenceState As Integer = 0
    Private sResidenceState As String = String.Empty
    Private iResidenceState As Integer = defaultResidenceState

    Private sResidenceZip As String = String.Empty
    Private dtIssueDate As Date? = Nothing
    Private sMarriageLocation As String = String.Empty
    Private dtRecordedDate As Date? = Nothing

    'FK to BPO by user table 
    Private defaultRecordedBy As Integer = 0

    Private sRecordedBy As String = String.Empty
    Private iRecordedBy As Integer = defaultRecordedBy
    Private sRecordedByTitle As String = String.Empty
    Private sMailToStreet As String = String.Empty
    Private sMailToCity As String = String.Empty

    'FK to dbo state table, original code does not have a state table use the ConversionStorage Mapping table
    'to store static or lookup entries.
    Private defaultMailToState As Integer = 0

    Private sMailToState As String = String.Empty
    Private iMailToState As Integer = defaultMailToState
    Private sMailToZip As String = String.Empty
    Private sCeremonyPerformedBy As String = String.Empty
    Private iMarrigeType As Integer = 0
    Private sMarrigeType As String = String.Empty
    Private bAreApplicantsRelated As Boolean = False
    Private bHadCounseling As Boolean = False
    Private bFiveDayWaiver As Boolean = False
    Private bThreeDayWaiver As Boolean = False
    Private bIsResident As Boolean = False
    Private sMOMSApplicationID As String = String.Empty
    Private sMasterControlNumber As String = String.Empty
    Private sContactEmailAddress As String = String.Empty
    ''' <summary>
    ''' Captured once when the validator is constructed, so LastModDateTime reflects when this
    ''' instance was created, not when Validate runs.
    ''' </summary>
    Private dtLastModDateTime As DateTime = Now()

    'Validation methods are called by the data specific parsers 
    'Parsers need to handle any splitting of data
    Public Sub setLicenseNumber(ByVal LicenseNumber As String)

        ' LicenseNumber must not be Nothing, because Length is read directly. A 21-character
        ' number throws instead of being logged, so the calling parser has to handle the
        ' exception.
        If LicenseNumber.Length > 20 Then
            Throw New ArgumentOutOfRangeException("LicenseNumber", "LicenseNumber must be 20 characters or fewer")
        End If

        sLicenseNumber = LicenseNumber

    End Sub

    Public Sub setApplicationDate(ByVal inputAppDate As Date?, ByVal logs As List(Of Domain.ConversionLog), ByVal logTemplate As Domain.ConversionLog)

        If Not IsNothing(inputAppDate) Then
            ' IsDate is True for any Date? that has a value, so the bound does the real filtering;
            ' it matches the earliest value SQL Server's datetime type accepts. For example,
            ' 12/31/1752 is logged and dtApplicationDate keeps its previous value, while 1/1/1753
            ' is stored. A Nothing input skips both branches without logging.
            If IsDate(inputAppDate) AndAlso inputAppDate >= DateValue("1/1/1753") Then
                dtApplicationDate = inputAppDate
            Else
                ConversionLogWriter.logErrorMessages(
                    sColumn:="ApplicationDate",
                    sEventType:=GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "),
                    sEventDescription:="Invalid ApplicationDate",
                    sEventResolution:="ApplicationDate must be must be a valid date and > 1/1/1753, the value will not be set",
                    sEventDetails:=CStr(inputAppDate.Value),
                    realData:="",
                    logs:=logs, logTemplate:=logTemplate)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the application date, an out-of-range marriage date is replaced by the caller's
    ''' defaultDate rather than left unset, and the original value is still logged. A Nothing input
    ''' leaves dtMarriageDate unchanged. logs and logTemplate are optional here, so an omitted list
    ''' reaches the log writer as Nothing.
    ''' </summary>
    Public Sub setMarrigeDate(ByVal inputMarriageDate As Date?, ByVal defaultDate As DateTime, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not IsNothing(inputMarriageDate) Then
            If IsDate(inputMarriageDate) AndAlso inputMarriageDate >= DateValue("1/1/1753") Then
                dtMarriageDate = inputMarriageDate
            Else
                'For Unknown Marrige Dates use default date
                dtMarriageDate = defaultDate
                ' The event details record the rejected input via CStr, not the substituted
                ' defaultDate, so the log shows what the source actually held.
                ConversionLogWriter.logErrorMessages(
                    sColumn:="MarriageDate",
                    sEventType:=GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "),
                    sEventDescription:="Invalid MarriageDate",
                    sEventResolution:="MarriageDate must be must be a valid date and > 1/1/1753, the value will not be set",
                    sEventDetails:=CStr(inputMarriageDate.Value),
                    realData:="",
                    logs:=logs, logTemplate:=logTemplate)
            End If
        End If
    End Sub

    Public Sub setIssuedByTitle(ByVal Title As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Unlike most text setters, this one does not screen out Nothing or empty input, so
        ' CheckStringForLengthError alone decides what is stored against the 100-character limit.
        sIssuedByTitle = GlobalMethods.CheckStringForLengthError(Title, "IssuedByTitle", 100, logs, logTemplate)

    End Sub

    Public Sub setIssuedByCounty(ByVal County As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Same pattern as the title: no empty-input guard, 100-character limit, and the checked
        ' result replaces the field.
        sIssuedByCounty = GlobalMethods.CheckStringForLengthError(County, "IssuedByCounty", 100, logs, logTemplate)

    End Sub

    Public Sub setDocID(ByVal DocID As Integer)

        ' Zero is allowed and is also the default, so a stored 0 cannot be told apart from a DocID
        ' that was never set; only negative values throw.
        If DocID < 0 Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than or equal to zero")
        End If
        iDocID = DocID

    End Sub
    Public Sub setRecordedDocID(ByVal iRecDocID As Integer)

        ' Same rule as DocID: negatives throw ArgumentOutOfRangeException, while zero and above
        ' are stored unchanged.
        If iRecDocID < 0 Then
            Throw New ArgumentOutOfRangeException("RecordedDocID", "RecordedDocID must be greater than or equal to zero")
        End If
        iRecordedDocID = iRecDocID

    End Sub
    Public Sub setAreApplicantsRelated(ByVal boolValue As Boolean, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        bAreApplicantsRelated = boolValue

    End Sub

    Public Sub setMaritalStatus(ByVal Status As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Nothing or empty input keeps the current value (String.Empty unless set earlier) and
        ' skips the length check. Otherwise the checked result for a 50-character column is
        ' stored.
        If Not String.IsNullOrEmpty(Status) Then sMaritalStatus = GlobalMethods.CheckStringForLengthError(Status, "Marital Status", 50, logs, logTemplate)

    End Sub

    Public Sub setHowRelated(ByVal HowRel As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not String.IsNullOrEmpty(HowRel) Then
            ' HowRelated follows the marital status pattern: 50 characters, and empty input is
            ' ignored.
            sHowRelated = GlobalMethods.CheckStringForLengthError(HowRel, "HowRelated", 50, logs, logTemplate)
        End If

    End Sub

    Public Sub setCeremonyCity(ByVal City As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Ceremony city and county both allow 100 characters and keep their previous value when
        ' the input is empty.
        If Not String.IsNullOrEmpty(City) Then sCeremonyCity = GlobalMethods.CheckStringForLengthError(City, "CeremonyCity", 100, logs, logTemplate)

    End Sub

    Public Sub setCeremonyCounty(ByVal County As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not String.IsNullOrEmpty(County) Then sCeremonyCounty = GlobalMethods.CheckStringForLengthError(County, "CeremonyCounty", 100, logs, logTemplate)

    End Sub

    ''' <summary>
    ''' Turns a state name into a numeric ID. Blank or whitespace-only input gives
    ''' defaultCeremonyState, and so does a missing connection. Otherwise the text is cleaned by
    ''' Cleaner.cleanText and looked up with GlobalMethods.GetStateID on conDest, and whatever ID
    ''' comes back is stored as is. This setter tests IsNullOrWhiteSpace, whereas the text setters
    ''' test only IsNullOrEmpty.
    ''' </summary>
    Public Sub setCeremonyState(ByVal State As String, ByVal conDest As SqlClient.SqlConnection, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)

        If String.IsNullOrWhiteSpace(State) Then
            'If no value supplied, use the default value
            iCeremonyState = defaultCeremonyState
        Else
            If conDest Is Nothing Then
                'This condition is for testing only where a destination connection is not available
                iCeremonyState = defaultCeremonyState
            Else
                iCeremonyState = GlobalMethods.GetStateID(conDest, Cleaner.cleanText(State, logs, logTemplate))

            End If


        End If

    End Sub

    Public Sub setReturnedDate(ByVal inputReturnDate As Date?, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)

        If Not IsNothing(inputReturnDate) Then
            ' Same 1/1/1753 bound as the application date, but a failure throws
            ' ArgumentOutOfRangeException instead of logging, so the caller must catch it. A
            ' Nothing input is ignored.
            If IsDate(inputReturnDate) AndAlso inputReturnDate >= DateValue("1/1/1753") Then
                dtReturnedDate = inputReturnDate
            Else
                Throw New ArgumentOutOfRangeException("ReturnDate", "Invalid Return date")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the given ID directly, with no lookup or range check against conDest, so the parser
    ''' must already hold the numeric user key.
    ''' </summary>
    Public Sub setReturnedBy(ByVal ReturnedBy As Integer, ByVal conDest As SqlClient.SqlConnection, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)
        If Not IsNothing(ReturnedBy) Then
            iReturnedBy = ReturnedBy
        End If

    End Sub

    Public Sub setReturnedByTitle(ByVal Title As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Limit of 150 characters. The string passed to the check is the column label it reports,
        ' which need not match the field name.
        If Not String.IsNullOrEmpty(Title) Then sReturnedByTitle = GlobalMethods.CheckStringForLengthError(Title, "ReturnedByTiele", 150, logs, logTemplate)

    End Sub

    Public Sub setResidenceStreet(ByVal Street As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Residence street and city each allow 250 characters and keep their previous value when
        ' the input is empty.
        If Not String.IsNullOrEmpty(Street) Then sResidenceStreet = GlobalMethods.CheckStringForLengthError(Street, "ResStreet", 250, logs, logTemplate)

    End Sub

    Public Sub setResidenceCity(ByVal City As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not String.IsNullOrEmpty(City) Then sResidenceCity = GlobalMethods.CheckStringForLengthError(City, "ResCity", 250, logs, logTemplate)

    End Sub

    ''' <summary>
    ''' Takes a state ID the caller has already resolved, unlike setCeremonyState, which looks one
    ''' up from text. The value is stored as given, including 0.
    ''' </summary>
    Public Sub setResidenceState(ByVal iState As Integer, ByVal conDest As SqlClient.SqlConnection, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)
        If Not IsNothing(iState) Then
            iResidenceState = iState
        Else
            iResidenceState = defaultResidenceState
        End If

    End Sub

    Public Sub setResidenceZip(ByVal Zip As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Zip codes are limited to 20 characters, and empty input leaves the field unchanged.
        If Not String.IsNullOrEmpty(Zip) Then sResidenceZip = GlobalMethods.CheckStringForLengthError(Zip, "ResZip", 20, logs, logTemplate)

    End Sub

    Public Sub setHadCounseling(ByVal boolValue As Boolean)

        ' Stored as given; Validate copies it to the HadCounciling property.
        bHadCounseling = boolValue

    End Sub

    Public Sub setIssueDate(ByVal IssueDate As Date?, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)

        If Not IsNothing(IssueDate) Then
            ' Same rule as the returned date: dates before 1/1/1753 throw instead of being logged,
            ' and Nothing is ignored.
            If IsDate(IssueDate) AndAlso IssueDate >= DateValue("1/1/1753") Then
                dtIssueDate = IssueDate
            Else
                Throw New ArgumentOutOfRangeException("IssueDate", "Invalid Issue date")
            End If
        End If


    End Sub

    Public Sub setMarriageLocation(ByVal Location As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Marriage location allows 100 characters; empty input leaves the previous value.
        If Not String.IsNullOrEmpty(Location) Then sMarriageLocation = GlobalMethods.CheckStringForLengthError(Location, "MarrLocation", 100, logs, logTemplate)

    End Sub


    ''' <summary>
    ''' Takes a plain Date rather than Date?, so the caller must always supply a value. An
    ''' out-of-range date is logged, and dtRecordedDate keeps its current value (Nothing unless set
    ''' earlier), which is how Validate ends up reporting no recorded date.
    ''' </summary>
    Public Sub setRecordedDate(ByVal inputRecordedDate As Date, ByRef logsList As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)

        If Not IsNothing(inputRecordedDate) Then
            If IsDate(inputRecordedDate) AndAlso inputRecordedDate >= DateValue("1/1/1753") Then
                dtRecordedDate = inputRecordedDate
            Else
                ' The resolution text says the document date will not be set, which matches this
                ' branch leaving dtRecordedDate untouched.
                ConversionLogWriter.logErrorMessages(
                   sColumn:="RecordedDate",
                   sEventType:=GlobalMethods.EventType.Invalid_Date.ToString().Replace("_", " "),
                   sEventDescription:="Invalid RecordedDate",
                   sEventResolution:="RecordedDate is an invalid format or prior to 1/1/1753, document date will not be set",
                   sEventDetails:=inputRecordedDate.ToString,
                   realData:="",
                   logs:=logsList, logTemplate:=logTemplate)
            End If
        End If

    End Sub
    Public Sub setRecordedBy(ByVal RecordedBy As Integer, ByVal conDest As SqlClient.SqlConnection, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)
        ' Stores the recorder's ID as given; like setReturnedBy, it makes no lookup through
        ' conDest.
        If Not IsNothing(RecordedBy) Then
            iRecordedBy = RecordedBy
        Else
            iRecordedBy = defaultRecordedBy
        End If

    End Sub

    Public Sub setRecordedByTitle(ByVal Title As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not String.IsNullOrEmpty(Title) Then
            ' Limit of 150 characters; "Title" is the column label reported by the check for this
            ' field.
            sRecordedByTitle = GlobalMethods.CheckStringForLengthError(Title, "Title", 150, logs, logTemplate)
        End If

    End Sub

    Public Sub setMailToStreet(ByVal Street As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Mailing street and city each allow 250 characters and ignore empty input, like the
        ' residence fields.
        If Not String.IsNullOrEmpty(Street) Then sMailToStreet = GlobalMethods.CheckStringForLengthError(Street, "MailToStreet", 250, logs, logTemplate)

    End Sub

    Public Sub setMailToCity(ByVal City As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        If Not String.IsNullOrEmpty(City) Then sMailToCity = GlobalMethods.CheckStringForLengthError(City, "MailToCity", 250, logs, logTemplate)

    End Sub

    Public Sub setMailToState(ByVal iState As Integer, ByVal conDest As SqlClient.SqlConnection, ByRef logs As List(Of Domain.ConversionLog), logTemplate As Domain.ConversionLog)
        ' Stores an already resolved state ID directly, like setResidenceState.
        If Not IsNothing(iState) Then
            iMailToState = iState
        Else
            iMailToState = defaultMailToState
        End If

    End Sub

    Public Sub setMailToZip(ByVal Zip As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Mailing zip allows 20 characters; empty input keeps the previous value.
        If Not String.IsNullOrEmpty(Zip) Then sMailToZip = GlobalMethods.CheckStringForLengthError(Zip, "MailToZip", 20, logs, logTemplate)

    End Sub

    Public Sub setCeremonyPerformedBy(ByVal PerformedBy As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Officiant text allows 150 characters; empty input is ignored.
        If Not String.IsNullOrEmpty(PerformedBy) Then sCeremonyPerformedBy = GlobalMethods.CheckStringForLengthError(PerformedBy, "PerformedBy", 150, logs, logTemplate)

    End Sub

    Public Sub setMarriageType(ByVal Type As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Fills sMarrigeType, which Validate copies to the CeremonyType property; 50-character
        ' limit, and empty input is ignored.
        If Not String.IsNullOrEmpty(Type) Then sMarrigeType = GlobalMethods.CheckStringForLengthError(Type, "MarrType", 50, logs, logTemplate)

    End Sub

    Public Sub setFiveDayWaiver(ByVal boolValue As Boolean)

        ' The waiver and residency flags accept any Boolean and stay False if never set.
        bFiveDayWaiver = boolValue

    End Sub

    Public Sub setThreeDayWaiver(ByVal boolValue As Boolean)

        bThreeDayWaiver = boolValue

    End Sub

    Public Sub setIsResident(ByVal boolValue As Boolean)

        bIsResident = boolValue

    End Sub

    Public Sub setMOMSApplicationID(ByVal value As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' No empty-input guard, so CheckStringForLengthError handles Nothing and empty values
        ' itself; the limit is 25 characters.
        sMOMSApplicationID = GlobalMethods.CheckStringForLengthError(value, "MOMSApplicantID", 25, logs, logTemplate)

    End Sub

    Public Sub setMasterControlNumber(ByVal value As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)

        ' Same unguarded pattern with a 50-character limit.
        sMasterControlNumber = GlobalMethods.CheckStringForLengthError(value, "MasterControlNumber", 50, logs, logTemplate)

    End Sub

    Public Sub setContactEmailAddress(ByVal value As String, Optional ByRef logs As List(Of Domain.ConversionLog) = Nothing, Optional logTemplate As Domain.ConversionLog = Nothing)
        ' Same unguarded pattern with a 100-character limit; the address format is not checked
        ' here, only its length.
        sContactEmailAddress = GlobalMethods.CheckStringForLengthError(value, "ContactEmailAddress", 100, logs, logTemplate)

    End Sub

    ''' <summary>
    ''' Builds a new MarriageLicense from the current field values on every call. It applies no
    ''' checks of its own, so every rule is enforced by the setters. Fields never set arrive with
    ''' their declared defaults, for example IssuedBy 1, state IDs 0, empty strings and Nothing
    ''' dates.
    ''' </summary>
    Public Function Validate() As Domain.MarriageLicense

        'Create a validated account object, this will be a blueprint for all other object model that we want to make deposit ready
        Dim validatedobj = New Domain.MarriageLicense() With
            {
                .LicenseNumber = sLicenseNumber,
                .DocID = iDocID,
                .RecordedDocID = iRecordedDocID,
                .ApplicationDate = dtApplicationDate,
                .MarriageDate = dtMarriageDate,
                .IssuedBy = iIssuedBy,
                .IssuedByTitle = sIssuedByTitle,
                .IssuedByCounty = sIssuedByCounty,
                .CeremonyType = sMarrigeType,
                .AreApplicantsRelated = bAreApplicantsRelated,
                .MaritalStatus = sMaritalStatus,
                .HowRelated = sHowRelated,
                .CeremonyCity = sCeremonyCity,
                .CeremonyCounty = sCeremonyCounty,
                .CeremonyState = iCeremonyState,
                .ReturnedDate = dtReturnedDate,
                .ReturnedBy = iReturnedBy,
                .ReturnedByTitle = sReturnedByTitle,
                .ResidenceStreet = sResidenceStreet,
                .ResidenceCity = sResidenceCity,
                .ResidenceState = iResidenceState,
                .ResidenceZip = sResidenceZip,
                .HadCounciling = bHadCounseling,
                .IssueDate = dtIssueDate,
                .MarriageLocation = sMarriageLocation,
                .RecordedDate = dtRecordedDate,
                .RecordedBy = iRecordedBy,
                .RecordeByTitle = sRecordedByTitle,
                .FiveDayWaiver = bFiveDayWaiver,
                .ThreeDayWaiver = bThreeDayWaiver,
                .CeremonyPerformedBy = sCeremonyPerformedBy,
                .MailToStreet = sMailToStreet,
                .MailToCity = sMailToCity,
                .MailToState = iMailToState,
                .MailToZip = sMailToZip,
                .IsResident = bIsResident,
                .MOMSApplicationID = sMOMSApplicationID,
                .MasterControlNumber = sMasterControlNumber,
                .ContactEmailAddress = sContactEmailAddress,
                .LastModDateTime = dtLastModDateTime
            }

        ' The returned object holds copies of value fields and references to immutable strings, so
        ' later setter calls on this validator do not change it.
        Return validatedobj

    End Function

End Class
