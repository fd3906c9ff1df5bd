' Exercises the conversion rules in two ways. One shared fixture runs a full conversion of a
' legacy catalog into the "Rules" destination, and ConversionRuleTests reads the stored rows and
' logs back with SQL. RuleTests calls the validators, parsers, cleaners and the balancing report
' directly, with a list of ConversionLog collecting what each call logs, and asserts both the
' returned values and the log types in call order. The fixture has to finish before any
' ConversionRuleTests test runs, because those tests only query.
Imports System.IO
Imports ConversionStorage
Imports ConversionStorage.Domain

''' <summary>
''' One conversion, through the window, of the sample legacy catalog with the rows the rules below
''' turn on: an empty instrument mapping, record times, a row that logs and then fails, a row
''' without a number, city texts, a lot range without lots and related-document texts.
''' </summary>
Public Class RulesConversion
    ''' <summary>
    ''' Every test in ConversionRuleTests queries this destination name, so all of them read the
    ''' output of the single conversion run by this fixture.
    ''' </summary>
    Public Const Destination As String = "Rules"

    Public Sub New()
        OnUi(Sub()
                 ' Each inserted row sets up one rule: DOC_TYPE 5 has an empty mapping code, the
                 ' REC_TIME values cover the hour cases, 2020013 has a 51-character DELIVER_TO and
                 ' a book with a leading zero, one DOC_TRAN row has no number, the CUST rows hold
                 ' city texts in several shapes, and the ASSIGN rows hold related-document texts.
                 Dim main = OpenMain(NewDestination(Destination), NewCatalog("Rules-legacy", "stubs/SqlServer/Legacy.sql",
                     "INSERT INTO [DOC_TYPE] VALUES (5, '', 'Unmapped');
                      INSERT INTO [DOC_TRAN] ([DOC_NUMB], [DOC_TYPE], [REC_DATE], [REC_TIME]) VALUES (2020010, 5, '2020-03-02', 530);
                      INSERT INTO [DOC_TRAN] ([DOC_NUMB], [DOC_TYPE], [REC_DATE], [REC_TIME]) VALUES (2020011, 1, '2020-03-03', 45);
                      INSERT INTO [DOC_TRAN] ([DOC_NUMB], [DOC_TYPE], [REC_DATE], [REC_TIME]) VALUES (2020012, 1, '2020-03-04', 1200);
                      INSERT INTO [DOC_TRAN] ([DOC_NUMB], [DOC_TYPE], [REC_DATE], [DELIVER_TO], [DOC_BOOK]) VALUES (2020013, 1, '2020-03-03', '" & New String("R"c, 51) & "', '0103');
                      INSERT INTO [DOC_TRAN] ([DOC_TYPE], [REC_DATE]) VALUES (1, '2020-03-05');
                      INSERT INTO [CUST] VALUES ('C300', 'Salt Lake Title', '', '', 'SALT LAKE CITY UT 84101');
                      INSERT INTO [CUST] VALUES ('C400', 'Springfield Abstract', '', '', 'SPRINGFIELD IL 62701-1234');
                      INSERT INTO [CUST] VALUES ('C500', 'Des Moines Agent', '', '', 'DES  MOINES IA 50309');
                      INSERT INTO [CUST] VALUES ('C600', 'Big City Co', '', '', 'NEW YORK CITY NY');
                      INSERT INTO [CUST] VALUES ('C700', 'Ames Office', '', '', 'AMES');
                      INSERT INTO [SUBBROW] VALUES (2020004, 'OAK', '', 0, 0, '', '');
                      INSERT INTO [ASSIGN] VALUES (2020010, '2020001 BK 4 PG 7');
                      INSERT INTO [ASSIGN] VALUES (2020011, 'BK 4 #2020002');
                      INSERT INTO [ASSIGN] VALUES (2020012, 'SEE BOOK 12 PAGE 345 OF MISC RECORDS')"))
                 ' Every section checkbox is passed, so a single run fills documents, legals,
                 ' customers and related documents for all the tests below.
                 ConvertWith(main, main.chkInst, main.chkSubdiv, main.chkCust, main.chkDocs, main.chkSubDivLegal, main.chkRelated)
             End Sub)
    End Sub
End Class

''' <summary>
''' The rules the conversion sections rest on, read from the one conversion above.
''' </summary>
Public Class ConversionRuleTests
    Implements IClassFixture(Of RulesConversion)

    ''' <summary>
    ''' This is the catalog written by the RulesConversion fixture.
    ''' </summary>
    Private Const Rules As String = RulesConversion.Destination

    ''' <summary>
    ''' The parameter is never used, but taking it makes xUnit build the shared fixture before these
    ''' tests query its results.
    ''' </summary>
    Public Sub New(conversion As RulesConversion)
    End Sub

    <Fact>
    Public Sub DocumentWithLeadingZeroBookIsLoggedNotStoredAndKeepsItsOwnLogs()
        ' Neither book-failure document is stored. 2020005 comes from the sample script and
        ' 2020013 from the inserts above.
        Assert.Equal("0", Query(Rules, "SELECT COUNT(*) FROM Documents WHERE DocNumber IN (@p0, @p1)", "2020005", "2020013"))
        Assert.Contains("Book have(has) leading zeroes", Query(Rules, "SELECT Exception FROM ConversionLog WHERE DocNumber = @p0 AND Comment = @p1", "2020005", "Exception occurred creating document record"))
        ' The truncation of the 51-character DELIVER_TO is logged before the book check fails, and
        ' the expected DocID of 0 shows that this log entry is kept without a stored document.
        Assert.Equal("0", Query(Rules, "SELECT DocID FROM ConversionLog WHERE DocNumber = @p0 AND Type = @p1", "2020013", "Truncation"))
    End Sub

    <Fact>
    Public Sub DocumentWithoutNumberIsStoredAsUnknown()
        ' The row with no DOC_NUMB is stored as "Unknown", and the query confirms that no "0" row
        ' exists beside it.
        Assert.Equal("Unknown", Query(Rules, "SELECT DocNumber FROM Documents WHERE DocNumber IN (@p0, @p1)", "0", "Unknown"))
    End Sub

    <Fact>
    Public Sub DocumentWithEmptyInstrumentMappingIsFiledUnderConversion()
        ' DOC_TYPE 5 maps to an empty code, so the test expects instrument CONVERSION and
        ' department 1.
        Assert.Equal("CONVERSION,1", Query(Rules, "SELECT i.Code, d.DepartmentID FROM Documents d JOIN DocumentInstruments di ON di.DocumentId = d.ID JOIN Instruments i ON i.ID = di.InstrumentId WHERE d.DocNumber = @p0", "2020010"))
    End Sub

    <Fact>
    Public Sub PaidDocumentGetsReceiptItemAndTransactionAndUnpaidNone()
        ' The expected values are receipt number CO000002, receipt amount 7, instrument REL, item
        ' department 1, item amount 7 and transaction amount 7. The receipt, item and transaction
        ' must all join on the same document.
        Assert.Equal("CO000002,7,REL,1,7,7",
                     Query(Rules, "SELECT r.ReceiptNumber, CAST(r.Amount AS float), i.Code, ri.DepartmentID, CAST(ri.Amount AS float), CAST(t.Amount AS float)
                                   FROM Documents d JOIN Receipts r ON r.ID = d.ReceiptID JOIN ReceiptItems ri ON ri.ReceiptID = r.ID AND ri.DocID = d.ID
                                   JOIN Instruments i ON i.ID = ri.InstrumentID JOIN Transactions t ON t.ReceiptID = r.ID AND t.DocID = d.ID WHERE d.DocNumber = @p0", "2020004"))
        ' An unpaid document keeps ReceiptID 0 and has no receipt items.
        Assert.Equal("0,0", Query(Rules, "SELECT d.ReceiptID, (SELECT COUNT(*) FROM ReceiptItems ri WHERE ri.DocID = d.ID) FROM Documents d WHERE d.DocNumber = @p0", "2020002"))
    End Sub

    <Theory>
    <InlineData("2020001", "09:30")>
    <InlineData("2020010", "17:30")>
    <InlineData("2020012", "12:00")>
    <InlineData("2020011", "00:00")>
    Public Sub RecordTimeAddsHoursAndMinutesAmBefore12AndFrom6(docNumber As String, time As String)
        ' Hours below 6 are moved to the afternoon: REC_TIME 530 becomes 5:30 and is expected as
        ' 17:30, while 1200 stays 12:00. REC_TIME 45 is expected to read 00:00.
        Assert.Equal(time, CDate(Rows(Rules, "SELECT RecordDateTime FROM Documents WHERE DocNumber = @p0", docNumber).Single()(0)).ToString("HH:mm"))
    End Sub

    <Fact>
    Public Sub LotRangeReversedIsLoggedAndNoLotGivesOneLegal()
        ' The lots are ordered by legal ID so that several rows for one document come back in
        ' insert order.
        Dim lots = Function(docNumber As String) Query(Rules, "SELECT l.Lot FROM Legals l JOIN Documents d ON d.ID = l.DocID WHERE d.DocNumber = @p0 ORDER BY l.ID", docNumber)
        ' 2020002 has a reversed range, low 7 and high 2, so only the low lot is stored.
        Assert.Equal("7", lots("2020002"))
        ' The reversed range is the only "Invalid HighLot" entry, and it records both ends.
        Assert.Equal("2020002,Low: 7,High: 2", Query(Rules, "SELECT DocNumber, OriginalValue, NewValue FROM ConversionLog WHERE Type = @p0", "Invalid HighLot"))
        ' 2020004's SUBBROW row has lots 0 and 0, so the test expects one legal with an empty Lot.
        Assert.Equal("", lots("2020004"))
    End Sub

    <Theory>
    <InlineData("2020011", "2020002")>
    <InlineData("2020010", "2020001")>
    Public Sub RelatedTextFindsTheConvertedDocumentAfterHashOrBeforeTheFirstSpace(docNumber As String, relatedNumber As String)
        ' "BK 4 #2020002" resolves through the digits after "#", and "2020001 BK 4 PG 7" through
        ' the text before the first space. When the match is found, RelatedDocNumber is expected
        ' to be empty.
        Assert.Equal(relatedNumber & ",", Query(Rules, "SELECT rd.DocNumber, r.RelatedDocNumber FROM RelatedDocuments r JOIN Documents d ON d.ID = r.DocID JOIN Documents rd ON rd.ID = r.RelatedDocID WHERE d.DocNumber = @p0", docNumber))
    End Sub

    <Fact>
    Public Sub RelatedTextNotFoundIsKeptCutTo20AndLogged()
        ' When no document is found, RelatedDocID stays 0 and the text is cut to 20 characters, so
        ' "SEE BOOK 12 PAGE 345 OF MISC RECORDS" becomes "SEE BOOK 12 PAGE 345".
        Assert.Equal("0,SEE BOOK 12 PAGE 345", Query(Rules, "SELECT r.RelatedDocID, r.RelatedDocNumber FROM RelatedDocuments r JOIN Documents d ON d.ID = r.DocID WHERE d.DocNumber = @p0", "2020012"))
        Assert.Equal("SEE BOOK 12 PAGE 345 OF MISC RECORDS,Truncation", Query(Rules, "SELECT OriginalValue, Type FROM ConversionLog WHERE DocNumber = @p0 AND ConversionSection = @p1", "2020012", "Related"))
    End Sub

    <Theory>
    <InlineData("Salt Lake Title", "SALT LAKE CITY", "UT", "84101")>
    <InlineData("Springfield Abstract", "SPRINGFIELD", "IL", "62701-1234")>
    <InlineData("Des Moines Agent", "DES MOINES", "IA", "50309")>
    <InlineData("Big City Co", "NEW YORK CITY NY", "", "")>
    <InlineData("Ames Office", "AMES", "", "")>
    Public Sub CustomerCityTextSplitsIntoCityStateAndZip(name As String, city As String, state As String, zip As String)
        ' The expected splits are: a trailing five-digit or ZIP+4 code becomes the zip, the two
        ' letters before it become the state, and the double space in "DES  MOINES" is collapsed.
        ' Texts with no zip, such as "NEW YORK CITY NY" and "AMES", stay whole in the city.
        Assert.Equal(String.Join(",", city, state, zip), Query(Rules, "SELECT CustCity, CustState, CustZip FROM Customers WHERE CustName = @p0", name))
    End Sub
End Class

''' <summary>
''' Validators, parsing, cleaning and the balancing report, called as the sections call them.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub DocumentsValidatorDropsAndLogsDatesBefore1753AndNegativeFeesAndPages()
        Dim logs As New List(Of ConversionLog)
        Dim validator As New DocumentsValidator()
        ' A 21-character document number throws, so 20 is the longest accepted.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() validator.setDocNumber(New String("9"c, 21)))
        validator.setDocNumber("77")
        ' The first date falls before the cutoff, so the second argument is expected as
        ' RecordDateTime.
        validator.setRecordingDateTime(#12/31/1752#, #1/1/1800#, logs, Nothing)
        validator.setDocumentDate(#12/31/1752#, logs, Nothing)
        ' This date is exactly the cutoff and is kept. The day before it is dropped in the two
        ' lines above.
        validator.setDateReturned(#1/1/1753#, logs, Nothing)
        ' A negative fee leaves Paid as Nothing, and negative pages become 0. Each of these adds
        ' an "Invalid Entry" log.
        validator.setFilingFee(-1D, logs, Nothing)
        validator.setPages(-2, logs, Nothing)
        Dim doc = validator.Validate(logs)
        Assert.Equal((#1/1/1800#, #1/1/1753#), (doc.RecordDateTime, doc.DateReturned.Value))
        Assert.True(doc.DocumentDate Is Nothing AndAlso doc.Paid Is Nothing AndAlso doc.Pages = 0)
        ' The logs appear in the order the setters were called. The recording date that fell back
        ' to its second argument still logs one "Invalid Date".
        Assert.Equal({"Invalid Date", "Invalid Date", "Invalid Entry", "Invalid Entry"}, logs.Select(Function(l) l.Type))
    End Sub

    <Fact>
    Public Sub LegalsValidatorRefusesRangeAndTownshipNotStartingWithANumberAndPadsSection()
        Dim logs As New List(Of ConversionLog)
        Dim validator As New LegalsValidator()
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() validator.setDocID(0))
        ' Validate throws when no DocID has been set, and a DocID of 0 is refused above.
        Assert.Throws(Of ArgumentException)(Sub() validator.Validate())
        validator.setDocID(5)
        ' "W12" and "N3" do not start with a digit, so they are refused and logged. The later
        ' valid calls overwrite nothing that was stored.
        validator.setRange("W12", logs, Nothing)
        validator.setTwp("N3", logs, Nothing)
        ' A nine-digit range is cut to seven digits and logged as "Truncation". The section "123"
        ' is cut in the same way, and the later "7" is padded to "07".
        validator.setRange("123456789", logs, Nothing)
        validator.setTwp("12N", logs, Nothing)
        validator.setSection("123", logs, Nothing)
        validator.setSection("7", logs, Nothing)
        Dim legal = validator.Validate()
        Assert.Equal(("1234567", "12N", "07"), (legal.Rge, legal.Twp, legal.Sec))
        Assert.Equal({"Invalid Range", "Invalid Township", "Truncation", "Truncation"}, logs.Select(Function(l) l.Type))
    End Sub

    <Fact>
    Public Sub MarriageValidatorsRequireTheirKeys()
        Dim license As New MarriageLicensesValidator()
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() license.setLicenseNumber(New String("1"c, 21)))
        Dim party As New MarriagePartiesValidator()
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() party.setLicenseID(0))
        party.setLicenseID(3)
        ' A party needs both a license and a type before it validates. Bride is expected to store
        ' Type 2.
        Assert.Throws(Of InvalidOperationException)(Sub() party.Validate())
        party.setType(MarriagePartiesValidator.Type.Bride)
        Assert.Equal((3, 2), (party.Validate().LicenseID, party.Validate().Type))
        Dim parent As New MarriagePartyParentsValidator()
        ' The parent and witness checks pin the exception types these validators throw now. A
        ' witness with nothing set validates to Nothing.
        Assert.Throws(Of ArgumentNullException)(Sub() parent.setPartyID(0))
        Assert.Throws(Of NullReferenceException)(Sub() parent.Validate())
        Dim witness As New MarriageWitnessesValidator()
        Assert.Null(witness.Validate())
        witness.setFullName("ANN LEE", Nothing, Nothing)
        Assert.Throws(Of NullReferenceException)(Sub() witness.Validate())
        witness.setLicenseID(3)
        Assert.Equal("ANN LEE", witness.Validate().Name)
    End Sub

    <Fact>
    Public Sub ParsersReturnNothingAndLogWhatTheyCannotRead()
        Dim logs As New List(Of ConversionLog)
        ' Each log entry copies DocNumber and ConversionSection from this template, as the last
        ' assertion checks.
        Dim template As New ConversionLog With {.DocNumber = "77", .ConversionSection = "Documents"}
        Assert.Equal(12.5D, ParseDecimal("12.5", "Fee", logs, template).Value)
        ' A blank value returns Nothing without logging. Only "12x", "2.5" and the impossible date
        ' add entries.
        Assert.Null(ParseDecimal(" ", "Fee", logs, template))
        Assert.Null(ParseDecimal("12x", "Fee", logs, template))
        Assert.Null(ParseInteger("2.5", "Pages", logs, template))
        Assert.Null(ParseDateTime("2020-13-45", "RecDate", logs, template))
        ' When a format is given, "yyyyMMdd" text is parsed exactly.
        Assert.Equal(#3/4/2020#, ParseDateTime("20200304", "RecDate", logs, template, "yyyyMMdd").Value)
        Assert.Equal({"Invalid Entry,77,Documents", "Invalid Entry,77,Documents", "Invalid Date,77,Documents"}, logs.Select(Function(l) String.Join(",", l.Type, l.DocNumber, l.ConversionSection)))
    End Sub

    <Fact>
    Public Sub GetDataFieldTrimsAndReadsFlags()
        Dim reader As New Dictionary(Of String, Object) From {{"Name", "  SMITH  "}, {"Empty", DBNull.Value}, {"Flag", "y"}, {"Count", "0"}}
        ' Values are trimmed, DBNull reads as an empty string, and an empty field name also gives
        ' an empty string.
        Assert.Equal(("SMITH", "", ""), (GetDataField(reader, "Name"), GetDataField(reader, "Empty"), GetDataField(reader, "")))
        ' "y" reads as True and "0" as False.
        Assert.Equal((True, False), (GetDataFieldAsBoolean(reader, "Flag", Nothing, Nothing), GetDataFieldAsBoolean(reader, "Count", Nothing, Nothing)))
    End Sub

    <Fact>
    Public Sub CheckStringForLengthErrorCutsAndLogsTheCut()
        Dim logs As New List(Of ConversionLog)
        ' Only "abcdef" exceeds the limit of 3, so exactly one log is expected. A value of equal
        ' length passes unchanged, and Nothing becomes an empty string.
        Assert.Equal(("abc", "abc", ""), (CheckStringForLengthError("abcdef", "Book", 3, logs, Nothing), CheckStringForLengthError("abc", "Book", 3, logs, Nothing), CheckStringForLengthError(Nothing, "Book", 3, logs, Nothing)))
        Dim cut = Assert.Single(logs)
        Assert.Equal(("Truncation", "abcdef", "abc"), (cut.Type, cut.OriginalValue, cut.NewValue))
    End Sub

    <Fact>
    Public Sub CleanerDropsCharactersVarcharCannotHoldAndLogsOnlyThat()
        Dim logs As New List(Of ConversionLog)
        ' Trimming alone is not logged. In the third text the tab and the euro sign are dropped
        ' while "é" is kept, which produces the single "Invalid Entry".
        Assert.Equal(("SMITH JOHN", "", "ANNé"), (cleanText("  SMITH JOHN ", logs, Nothing), cleanText(Nothing, logs, Nothing), cleanText("AN" & vbTab & "Né€", logs, Nothing)))
        Dim log = Assert.Single(logs)
        Assert.Equal(("Invalid Entry", "AN" & vbTab & "Né€", "ANNé"), (log.Type, log.OriginalValue, log.NewValue))
    End Sub

    <Fact>
    Public Sub BalancingReportKeepsPaddingCountsEachDocumentOnceAndReplacesGaps()
        ' Document 1 has two instrument rows, "A-1" is not numeric, and department 2 has a gap
        ' from 7 to 9.
        Dim catalog = NewDestination("Gaps", "CREATE TABLE ConvReviewMissingDocsDB ([ID] int IDENTITY(1,1) NOT NULL PRIMARY KEY, [DocNumber] varchar(20), [ExpectedNextDocNumber] varchar(20),
                [NextDocNumber] varchar(20), [Book] varchar(30), [Page] varchar(10), [VolCert] varchar(10), [DocID] int, [DepartmentID] int, [RecordingDate] datetime);
            INSERT INTO Documents (DocNumber, DepartmentID) VALUES ('000123', 1);
            INSERT INTO Documents (DocNumber, DepartmentID) VALUES ('000126', 1);
            INSERT INTO Documents (DocNumber, DepartmentID) VALUES ('A-1', 1);
            INSERT INTO Documents (DocNumber, DepartmentID) VALUES ('7', 2);
            INSERT INTO Documents (DocNumber, DepartmentID) VALUES ('9', 2);
            INSERT INTO DocumentInstruments (DocumentId, InstrumentId, Book) VALUES (1, 1, 'B1');
            INSERT INTO DocumentInstruments (DocumentId, InstrumentId, Book) VALUES (1, 1, 'B2')")
        Dim folder = NewFolder("Gaps-log")
        OnUi(Sub()
                 Using con = Connect(catalog)
                     ' The report runs twice on the same catalog, so the gap table must be
                     ' replaced on each run rather than appended to.
                     ConversionReview.DoConversionReport(con, folder, New Status(0))
                     ConversionReview.DoConversionReport(con, folder, New Status(0))
                 End Using
             End Sub)
        ' There is exactly one gap row per department. Padding is kept in "000124", and the book
        ' comes from document 1's first instrument row.
        Assert.Equal("000123,000124,000126,B1,1|7,8,9,,2", Query(catalog, "SELECT DocNumber, ExpectedNextDocNumber, NextDocNumber, Book, DepartmentID FROM ConvReviewMissingDocsDB ORDER BY DepartmentID"))
        Dim lines = File.ReadAllLines(Path.Combine(folder, "BalancingReport.csv"))
        ' The count of 3 for RECORDER shows that document 1 is counted once despite its two
        ' instrument rows.
        Assert.Contains("RECORDER,3,1,000123,000126,1,2", lines)
        Assert.Contains("MARRIAGE,2,0,7,9,1,1", lines)
    End Sub
End Class
