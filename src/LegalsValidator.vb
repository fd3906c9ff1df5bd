''' <summary>
''' Gathers the parts of one document's legal description and turns them into a
''' ConversionStorage.Domain.Legal in Validate. String setters ignore null or empty input, so the
''' field keeps its String.Empty default or earlier value. Other input is passed with a field label
''' and a length limit to GlobalMethods.CheckStringForLengthError, which reports into the shared
''' logs list using logTemplate, and its result is stored. Range and Township must first start with
''' a character IsNumeric accepts; otherwise they are logged through ConversionLogWriter and left
''' unset. Notes accumulate across calls, and DocID is the only value Validate requires.
''' </summary>
Public Class LegalsValidator

    Private iDocID As Integer = 0
    Private iAbstractNumber As Integer = 0
    Private sBlock As String = String.Empty
    Private iCityID As Integer = 0
    Private sCustom1 As String = String.Empty
    Private sCustom2 As String = String.Empty
    Private sCustom3 As String = String.Empty
    Private sLegal As String = String.Empty
    Private lLegalCompare As Long = 0
    Private iLegalSort As Integer = 0
    Private sLot As String = String.Empty
    Private sNotes As String = String.Empty
    Private iPage As Integer = 0
    Private sRange As String = String.Empty
    Private sSection As String = String.Empty
    Private iSubdivisionID As Integer = 0
    Private sSurveyName As String = String.Empty
    Private sTowhship As String = String.Empty

    Public Sub setDocID(DocID As Integer)
        ' Zero or a negative value throws at once. The field starts at zero, which Validate treats
        ' as unset.
        If DocID <= 0 Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than zero")
        End If
        iDocID = DocID
    End Sub
    Public Sub setAbstractNumber(AbstractNumber As Integer)
        iAbstractNumber = AbstractNumber
    End Sub

    ''' <summary>
    ''' logs and logTemplate are passed on unchanged to the helper, which decides what to record.
    ''' </summary>
    Public Sub setBlock(Block As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        ' Empty input is ignored, so a later call with an empty string cannot clear a Block set
        ' earlier.
        If Not String.IsNullOrEmpty(Block) Then
            sBlock = GlobalMethods.CheckStringForLengthError(Block, "Legal Block", 4, logs, logTemplate)
        End If
    End Sub
    Public Sub setCityID(CityID As Integer)
        iCityID = CityID
    End Sub

    Public Sub setCustom1(Custom1 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom1) Then
            sCustom1 = GlobalMethods.CheckStringForLengthError(Custom1, "Legal Custom1", 20, logs, logTemplate)
        End If
    End Sub
    Public Sub setCustom2(Custom2 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom2) Then
            sCustom2 = GlobalMethods.CheckStringForLengthError(Custom2, "Legal Custom2", 20, logs, logTemplate)
        End If
    End Sub
    Public Sub setCustom3(Custom3 As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Custom3) Then
            sCustom3 = GlobalMethods.CheckStringForLengthError(Custom3, "Legal Custom3", 20, logs, logTemplate)
        End If
    End Sub

    Public Sub setLegal(Legal As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Legal) Then
            ' Legal has the widest limit, 1024. Block allows 4, Lot 10 and the custom fields 20.
            sLegal = GlobalMethods.CheckStringForLengthError(Legal, "Legal", 1024, logs, logTemplate)
        End If
    End Sub
    Public Sub setLegalCompare(LegalCompare As Long)
        lLegalCompare = LegalCompare
    End Sub
    Public Sub setLegalSort(LegalSort As Integer)
        iLegalSort = LegalSort
    End Sub

    Public Sub setLot(Lot As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Lot) Then
            sLot = GlobalMethods.CheckStringForLengthError(Lot, "Legal Lot", 10, logs, logTemplate)
        End If
    End Sub

    Public Sub setNotes(Notes As String)
        ' A newline goes between notes only when both the stored and the new text are non-empty.
        ' For example, "A", then "", then "B" gives "A", a newline and "B", with no blank line.
        If (Not String.IsNullOrEmpty(sNotes)) AndAlso Not String.IsNullOrEmpty(Notes) Then
            sNotes &= Environment.NewLine & Notes
        Else
            sNotes &= Notes
        End If
    End Sub

    Public Sub setPage(Page As Integer)
        iPage = Page
    End Sub

    Public Sub setRange(Range As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Range) Then
            Dim fieldName As String = "Legal Range"
            ' Only the first character is tested. "12W" passes, while "W12" is logged as an error
            ' and sRange keeps its previous value.
            If Not IsNumeric(Range.Substring(0, 1)) Then
                ' The event type name has its underscores turned into spaces, so Invalid_Range is
                ' logged as "Invalid Range". The rejected Range is passed along with an empty
                ' string.
                ConversionLogWriter.logErrorMessages(fieldName, GlobalMethods.EventType.Invalid_Range.ToString.Replace("_", " "), "Range Must Start with a numeric value", fieldName & " must begin with a numeric value", Range, "", logs, logTemplate)
            Else
                sRange = GlobalMethods.CheckStringForLengthError(Range, fieldName, 7, logs, logTemplate)
            End If
        End If
    End Sub

    Public Sub setSection(Section As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Section) Then
            sSection = GlobalMethods.CheckStringForLengthError(Section, "Legal Section", 2, logs, logTemplate)
            ' The test reads the original Section, not the checked result. A one-character input
            ' such as "7" is padded with leading zeros to "07".
            If (Section.Length < 2) Then
                sSection = sSection.PadLeft(2, "0"c)
            End If
        End If
    End Sub

    Public Sub setSubdivisionID(SubdivisionID As Integer)
        iSubdivisionID = SubdivisionID
    End Sub

    Public Sub setSurveyName(SurveyName As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(SurveyName) Then
            sSurveyName = GlobalMethods.CheckStringForLengthError(SurveyName, "Legal SurveyName", 256, logs, logTemplate)
        End If
    End Sub

    Public Sub setTwp(Township As String, ByRef logs As List(Of ConversionStorage.Domain.ConversionLog), logTemplate As ConversionStorage.Domain.ConversionLog)
        If Not String.IsNullOrEmpty(Township) Then
            Dim fieldName As String = "Legal Towhship"
            ' Township follows the same rule as Range, with a limit of 7, but logs an Invalid
            ' Township event on failure.
            If Not IsNumeric(Township.Substring(0, 1)) Then
                ConversionLogWriter.logErrorMessages(fieldName, GlobalMethods.EventType.Invalid_Township.ToString.Replace("_", " "), "Township Must Start with a numeric value", fieldName & " must begin with a numeric value", Township, "", logs, logTemplate)
            Else
                sTowhship = GlobalMethods.CheckStringForLengthError(Township, fieldName, 7, logs, logTemplate)
            End If
        End If
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Legal
        ' Because setDocID rejects zero, a zero here means setDocID was never called. Every other
        ' field may stay at its zero or empty default.
        If iDocID = 0 Then
            Throw New ArgumentException("DocID needs to be set!")
        End If
        ' Range, section and township map to the properties Rge, Sec and Twp.
        Dim l As New ConversionStorage.Domain.Legal With {
            .DocID = iDocID,
            .AbstractNumber = iAbstractNumber,
            .Block = sBlock,
            .CityID = iCityID,
            .Custom1 = sCustom1,
            .Custom2 = sCustom2,
            .Custom3 = sCustom3,
            .LegalCompare = lLegalCompare,
            .LegalSort = iLegalSort,
            .Lot = sLot,
            .Notes = sNotes,
            .Page = iPage,
            .Rge = sRange,
            .Sec = sSection,
            .SubdivisionID = iSubdivisionID,
            .SurveyName = sSurveyName,
            .Twp = sTowhship,
            .Legal = sLegal
        }
        Return l
    End Function

End Class
