' Collects the values for one party to a marriage record through individual setter calls, then
' builds a ConversionStorage.Domain.MarriageParty from them in Validate. Most setters normalise or
' check their input before storing it. String setters ignore null or empty input and store what
' GlobalMethods.CheckStringForLengthError returns for the field's label and limit, passing the
' shared logs list and logTemplate to it. Numeric and date setters throw
' ArgumentOutOfRangeException or ArgumentNullException for values they reject, and several
' silently skip zero. All state lives on the instance, so setters may run in any order, but
' setType must run before Validate because PartyType starts empty.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain

Public Class MarriagePartiesValidator
    ''' <summary>
    ''' Starts at 0 rather than empty; setLicenseID only replaces it with a positive number, and
    ''' Validate unwraps it with .Value.
    ''' </summary>
    Private LicenseID? As Integer = 000000
    ''' <summary>
    ''' Starts with no value and only setType fills it, so PartyType.Value in Validate throws
    ''' InvalidOperationException until setType has been called.
    ''' </summary>
    Private PartyType As Integer? = Nothing
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private MaidenName As String = ""
    Private SSN As String = ""
    Private Street As String = ""
    Private City As String = ""
    Private State As Integer? = 0
    Private Zip As String = ""
    Private POB As Integer? = 0
    Private POBText As String = String.Empty
    ''' <summary>
    ''' DOB, DateEnded and Education stay nullable all the way into MarriageParty, so an unset value
    ''' reaches the domain object as no value rather than a default.
    ''' </summary>
    Private DOB As Date? = Nothing
    Private DateEnded As Date? = Nothing
    Private Education As Integer? = Nothing
    Private ProofTypeID As Integer? = 0
    Private College As Integer? = 0
    Private Birthplace As String = ""
    Private CourtType As String = ""
    Private EndReasonID As Integer? = 0
    Private PrevMarriageLocation As String = ""
    Private ProofDescription As String = ""
    Private BirthName As String = ""
    Private ResidenceCounty As String = ""
    Private RaceID As Integer? = 0
    Private MarriageCount As Integer? = 0
    Private AltFirstName As String = ""
    Private AltMiddleName As String = ""
    Private AltLastName As String = ""
    Private HasFelonyConviction As Boolean = False
    Private FelonyLocation As String = ""
    Private ApproximateEndDate As String = ""
    Private Suffix As String = ""
    ''' <summary>
    ''' Boolean = Nothing is False, so this and every other Boolean flag here starts False and its
    ''' setter can only turn it True.
    ''' </summary>
    Private isFirstMarriage As Boolean = Nothing
    Private previousPartner As String = String.Empty
    Private classification? As Integer = 000000
    Private gender? As Integer = 0000000
    Private proofAge? As Integer = 0000000
    Private relatedToApplicant As Boolean = False
    Private delinquentSupport As Boolean = False
    Private divorcedLast30 As Boolean = False
    Private emailAddress As String = String.Empty
    Private telephone As String = String.Empty
    Private birthCounty As String = String.Empty
    Private birthCity As String = String.Empty
    Private eitherMarried As Boolean = Nothing
    Private otherNotMarried As Boolean = Nothing
    Private voluntaryContribution As Boolean = Nothing


#Region "Set Methods"
    ''' <summary>
    ''' Accepts only positive numbers: 42 is stored, while 0 or -5 throws
    ''' ArgumentOutOfRangeException and leaves the previous LicenseID in place.
    ''' </summary>
    Public Sub setLicenseID(iLicenseID As Integer)
        If Not IsNothing(iLicenseID) Then
            If iLicenseID <= 0 Then Throw New ArgumentOutOfRangeException("LicenseID", "LicensedID must be a positive number") Else LicenseID = iLicenseID
        Else
            Throw New ArgumentNullException
        End If
    End Sub

    ''' <summary>
    ''' Comparing an enum to Nothing tests it against 0, and Type has no member with value 0, so
    ''' only a raw cast such as CType(0, Type) is rejected. Otherwise the enum's underlying number,
    ''' 1 for Groom or 2 for Bride, is stored.
    ''' </summary>
    Public Sub setType(type As Type)
        If type = Nothing Then
            Throw New ArgumentNullException
        End If
        PartyType = type
    End Sub

    ''' <summary>
    ''' Null or empty input leaves the field as it was (initially empty), so these setters can never
    ''' clear a value. Non-empty text goes through CheckStringForLengthError with a log label and a
    ''' maximum length, 250 here, and its return value is stored, with the logs list and template
    ''' handed through to it. The other string setters follow this pattern with their own labels and
    ''' limits.
    ''' </summary>
    Public Sub setFirstName(sFirstName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sFirstName) Then
            FirstName = GlobalMethods.CheckStringForLengthError(sFirstName, "FirstName", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setMiddleName(sMiddleName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sMiddleName) Then
            MiddleName = GlobalMethods.CheckStringForLengthError(sMiddleName, "MiddleName", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setLastName(sLastName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sLastName) Then
            LastName = GlobalMethods.CheckStringForLengthError(sLastName, "LastName", 250, logs, logTemplate)
        End If
    End Sub
    Public Sub setMaidenName(sMaidenName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sMaidenName) Then
            MaidenName = GlobalMethods.CheckStringForLengthError(sMaidenName, "MaidenName", 250, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Hyphens are removed before the 50-character check, so an 11-character dashed number becomes
    ''' 9 characters. The checked value is then encrypted with the security utility's Encrypt, but
    ''' only when it is not blank. As a result, the SSN field and the MarriageParty built from it
    ''' hold the encrypted form rather than the digits.
    ''' </summary>
    Public Sub setSSN(sSSN As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sSSN) Then
            sSSN = sSSN.Replace("-", "")
            SSN = GlobalMethods.CheckStringForLengthError(sSSN, "SSN", 50, logs, logTemplate)
            Dim mySecu As New DocuProSecUtil.Security
            If Not String.IsNullOrWhiteSpace(SSN) Then
                SSN = mySecu.Encrypt(SSN, "ENCRYPTION_KEY_PLACEHOLDER")
            End If
        End If
    End Sub

    Public Sub setStreet(sStreet As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sStreet) Then
            Street = GlobalMethods.CheckStringForLengthError(sStreet, "Street", 150, logs, logTemplate)
        End If
    End Sub
    Public Sub setCity(sCity As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sCity) Then
            City = GlobalMethods.CheckStringForLengthError(sCity, "City", 150, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Stores the state code as given; unlike the string setPOB overload, no lookup is made over
    ''' the connection.
    ''' </summary>
    Public Sub setState(iState As Integer, con As SqlConnection, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(iState) Then
            State = iState
        End If
    End Sub

    Public Sub setZip(sZip As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sZip) Then
            Zip = GlobalMethods.CheckStringForLengthError(sZip, "Zip", 50, logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' Stores the given place-of-birth code directly, with no lookup.
    ''' </summary>
    Public Sub setPOB(iPOB As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(iPOB) Then
            POB = iPOB
        Else
            POB = Nothing
        End If
    End Sub

    ''' <summary>
    ''' This overload has no null or empty guard. The text is cleaned by Cleaner.cleanText, which
    ''' also receives the logs and template. It is then resolved with GlobalMethods.GetStateAbbrev
    ''' over the given connection, and the result is converted with CInt, so the lookup must yield
    ''' something convertible to an integer.
    ''' </summary>
    Public Sub setPOB(sPOB As String, con As SqlConnection, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        POB = CInt(GlobalMethods.GetStateAbbrev(con, Cleaner.cleanText(sPOB, logs, logTemplate)))
    End Sub

    ''' <summary>
    ''' Nothing leaves DOB unchanged; any date, however early, is accepted here, unlike
    ''' setDateEnded.
    ''' </summary>
    Public Sub setDOB(dDOB As Date?)
        If Not IsNothing(dDOB) Then
            DOB = dDOB
        End If
    End Sub

    ''' <summary>
    ''' Zero is ignored, so MarriageCount keeps its earlier value, 0 by default; any other number,
    ''' including a negative one, replaces it.
    ''' </summary>
    Public Sub setMarriageCount(iMarriageCount As Integer)
        If iMarriageCount <> 0 Then
            MarriageCount = iMarriageCount
        End If
    End Sub

    ''' <summary>
    ''' Nothing leaves DateEnded unchanged. A date before 1/1/1753, the lowest value SQL Server's
    ''' datetime type holds, throws ArgumentOutOfRangeException. That literal reads as the same day
    ''' whether the culture puts month or day first.
    ''' </summary>
    Public Sub setDateEnded(dDateEnded As Date?)
        If Not IsNothing(dDateEnded) Then
            If IsDate(dDateEnded) AndAlso dDateEnded >= DateValue("1/1/1753") Then
                DateEnded = dDateEnded
            Else
                Throw New ArgumentOutOfRangeException("DateEnded", "Invalid marriage end date")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Comparing an Integer to Nothing tests it against 0, so 0 is ignored and Education stays
    ''' Nothing, reaching MarriageParty as no value. setCollege, setEndReasonID and setRaceID skip 0
    ''' the same way, but their fields start at 0.
    ''' </summary>
    Public Sub setEducation(iEducation As Integer)
        If iEducation <> Nothing Then
            Education = iEducation
        End If
    End Sub

    Public Sub setCollege(iCollege As Integer)
        If iCollege <> Nothing Then
            College = iCollege
        End If
    End Sub

    Public Sub setEndReasonID(iEndReasonID As Integer)
        If iEndReasonID <> Nothing Then
            EndReasonID = iEndReasonID
        End If
    End Sub

    ''' <summary>
    ''' Parses the text with GlobalMethods.ParseInteger, passing the label EndReasonID and the logs,
    ''' then hands the number to the Integer overload, so a parsed 0 is ignored too.
    ''' </summary>
    Public Sub setEndReasonID(sEndReasonID As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        setEndReasonID(GlobalMethods.ParseInteger(sEndReasonID, "EndReasonID", logs, logTemplate).Value)
    End Sub

    Public Sub setRaceID(iRaceID As Integer)
        If iRaceID <> Nothing Then
            RaceID = iRaceID
        End If
    End Sub

    ''' <summary>
    ''' Three cases: a positive ID such as 3 is stored, 0 is silently ignored, and a negative one
    ''' such as -1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub setProofTypeID(iProofTypeID As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If iProofTypeID <> Nothing AndAlso iProofTypeID >= 0 Then
            ProofTypeID = iProofTypeID
        Else
            If iProofTypeID < 0 Then
                Throw New ArgumentOutOfRangeException("ProofTypeID", "ProofTypeID cannot be negative")
            End If
        End If
    End Sub

    Public Sub setBirthplace(sBirthplace As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sBirthplace) Then
            Birthplace = GlobalMethods.CheckStringForLengthError(sBirthplace, "Birthplace", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setCourtType(sCourtType As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sCourtType) Then
            CourtType = GlobalMethods.CheckStringForLengthError(sCourtType, "CourtType", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setPrevMarriageLocation(sPrevMarriageLocation As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sPrevMarriageLocation) Then
            PrevMarriageLocation = GlobalMethods.CheckStringForLengthError(sPrevMarriageLocation, "PrevMarriageLocation", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setResidenceCounty(sCounty As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sCounty) Then
            ResidenceCounty = GlobalMethods.CheckStringForLengthError(sCounty, "ResCounty", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setProofDescription(sProofDescription As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sProofDescription) Then
            ProofDescription = GlobalMethods.CheckStringForLengthError(sProofDescription, "ProofDescription", 250, logs, logTemplate)
        End If
    End Sub

    Public Sub setBirthName(sBirthName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sBirthName) Then
            BirthName = GlobalMethods.CheckStringForLengthError(sBirthName, "BirthName", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setAltFirstName(sAltFirstName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sAltFirstName) Then
            AltFirstName = GlobalMethods.CheckStringForLengthError(sAltFirstName, "AltFirstName", 250, logs, logTemplate)
        End If
    End Sub
    Public Sub setAltMiddleName(sAltMiddleName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sAltMiddleName) Then
            AltMiddleName = GlobalMethods.CheckStringForLengthError(sAltMiddleName, "AltMiddleName", 150, logs, logTemplate)
        End If
    End Sub
    Public Sub setAltLastName(sAltLastName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sAltLastName) Then
            AltLastName = GlobalMethods.CheckStringForLengthError(sAltLastName, "AltLastName", 150, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Flags are one-way: True sets the field and False does nothing, so calling with True and then
    ''' False leaves it True. The Boolean setters below behave the same way.
    ''' </summary>
    Public Sub setHasFelonyConviction(bHasFelonyConviction As Boolean)
        If bHasFelonyConviction Then
            HasFelonyConviction = True
        End If
    End Sub

    Public Sub setFelonyLocation(sFelonyLocation As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sFelonyLocation) Then
            FelonyLocation = GlobalMethods.CheckStringForLengthError(sFelonyLocation, "FelonyLocation", 250, logs, logTemplate)
        End If
    End Sub
    ''' <summary>
    ''' The approximate end date is kept as free text of up to 50 characters with no date parsing,
    ''' under the log label ApproxEndDate.
    ''' </summary>
    Public Sub setApproximateEndDate(sApproximateEndDate As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sApproximateEndDate) Then
            ApproximateEndDate = GlobalMethods.CheckStringForLengthError(sApproximateEndDate, "ApproxEndDate", 50, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Suffix has the shortest limit in this class, 25 characters.
    ''' </summary>
    Public Sub setSuffix(sSuffix As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sSuffix) Then
            Suffix = GlobalMethods.CheckStringForLengthError(sSuffix, "Suffix", 25, logs, logTemplate)
        End If
    End Sub
    Public Sub setIsFirstMarriage(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            isFirstMarriage = True
        End If
    End Sub
    Public Sub setOtherNotMarried(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            otherNotMarried = True
        End If
    End Sub
    Public Sub setVoluntaryContribution(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            voluntaryContribution = True
        End If
    End Sub
    Public Sub setEitherMarried(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            eitherMarried = True
        End If
    End Sub
    Public Sub setRelatedToApplicant(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            relatedToApplicant = True
        End If
    End Sub
    Public Sub setDelinquentSupport(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            delinquentSupport = True
        End If
    End Sub
    Public Sub setDivorcedLast30(value As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If value Then
            divorcedLast30 = True
        End If
    End Sub

    Public Sub setBirthCounty(county As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(county) Then
            birthCounty = GlobalMethods.CheckStringForLengthError(county, "Birth County", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setBirthCity(city As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(city) Then
            birthCity = GlobalMethods.CheckStringForLengthError(city, "Birth City", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setEmailAddress(email As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(email) Then
            emailAddress = GlobalMethods.CheckStringForLengthError(email, "Email Address", 100, logs, logTemplate)
        End If
    End Sub

    Public Sub setTelephoneNumber(phone As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(phone) Then
            telephone = GlobalMethods.CheckStringForLengthError(phone, "Telephone Number", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setPreviousPartner(partner As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(partner) Then
            previousPartner = GlobalMethods.CheckStringForLengthError(partner, "Previous Partner", 250, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Any integer, including 0, is stored, unlike setEducation or setRaceID. setClassification and
    ''' setProofAge work the same way.
    ''' </summary>
    Public Sub setGender(iGender As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(iGender) Then
            gender = iGender
        End If
    End Sub

    Public Sub setClassification(iClassification As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(iClassification) Then
            classification = iClassification
        End If
    End Sub

    Public Sub setProofAge(iProofAge As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not IsNothing(iProofAge) Then
            proofAge = iProofAge
        End If
    End Sub


#End Region

#Region "Validate"
    ''' <summary>
    ''' Only LicenseID is checked up front; every other field is then copied onto a new
    ''' MarriageParty, with nullable fields unwrapped by .Value. The validator keeps its state, so a
    ''' second call returns another object with the same values.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.MarriageParty
        If IsNothing(LicenseID) Then
            Throw New NullReferenceException("The LicenseID cannot be null")
        End If

        Dim party As New ConversionStorage.Domain.MarriageParty
        party.LicenseID = LicenseID.Value
        party.Type = PartyType.Value
        party.FirstName = FirstName
        party.MiddleName = MiddleName
        party.LastName = LastName
        party.MaidenName = MaidenName
        ' SSN already holds the encrypted text produced by setSSN, or an empty string if none was
        ' set.
        party.SSN = SSN
        party.Street = Street
        party.City = City
        party.State = State.Value
        party.Zip = Zip
        party.POB = POB.Value
        party.DOB = DOB
        party.MarrigeCount = MarriageCount.Value
        party.DateEnded = DateEnded
        party.Education = Education
        party.College = College
        party.EndReasonID = EndReasonID.Value
        party.RaceID = RaceID.Value
        party.ProofTypeID = ProofTypeID.Value
        party.BirthPlace = Birthplace
        party.CourtType = CourtType
        party.PreviousMarriageLocation = PrevMarriageLocation
        party.ResidenceCounty = ResidenceCounty
        party.ProofDescription = ProofDescription
        party.BirthName = BirthName
        party.AltFirstName = AltFirstName
        party.AltMiddleName = AltMiddleName
        party.AltLastName = AltLastName
        party.HasFelonyConviction = HasFelonyConviction
        party.FelonyLocation = FelonyLocation
        party.ApproximateEndDate = ApproximateEndDate
        party.IsFirstMarriage = isFirstMarriage
        party.PreviousPartner = previousPartner
        party.Classification = classification.Value
        party.Gender = gender.Value
        party.ProofAge = proofAge.Value
        party.RelatedToApplicant = relatedToApplicant
        party.DelinquentSupport = delinquentSupport
        party.DivorcedLast30 = divorcedLast30
        party.EmailAddress = emailAddress
        party.Telephone = telephone
        party.BirthCounty = birthCounty
        party.BirthCity = birthCity
        party.EitherMarried = eitherMarried
        party.OtherNotMarried = otherNotMarried
        party.VoluntaryContribution = voluntaryContribution
        party.Suffix = Suffix
        Return party
    End Function

    ''' <summary>
    ''' Groom is 1 and Bride is 2; no member has value 0, which setType relies on to reject an unset
    ''' value.
    ''' </summary>
    Public Enum Type
        Bride = 2
        Groom = 1
    End Enum

#End Region

End Class
