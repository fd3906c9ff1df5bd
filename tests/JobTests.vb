' Drives the main window through each task a user can start and checks the messages it shows, the
' rows it writes to the destination catalog, and the files in its log and image folders. Every
' test wraps its steps in OnUi so that the form is made and pumped on the one STA thread. Each
' test then opens a fresh default frmMain with OpenMain on a destination catalog named after the
' test (J01, J02, ...). Buttons are pressed through ConvertWith or Answering, whose timer reads
' and closes any modal window that would otherwise block the thread. Documents need instruments
' converted in the same run, so later sections are always ticked together with chkInst and
' chkDocs.
Imports System.IO
Imports System.Reflection

''' <summary>
''' One test per task the window offers, driving it as a user does. Each test opens a
''' new window on a destination of its own; the legacy source is stubs/SqlServer/Legacy.sql.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Documents 100, 101 and 104 (a gap of two), one with an image, two with title T9, and a marriage
    ''' license that no document or party matches.
    ''' </summary>
    Private Const ReportData As String = "INSERT INTO Instruments (Name, Code, DepartmentID) VALUES ('Deed', 'DEED', 1);
        INSERT INTO Documents (DocNumber, DepartmentID, TitleNumber) VALUES ('100', 1, 'T9');
        INSERT INTO Documents (DocNumber, DepartmentID, TitleNumber) VALUES ('101', 1, '');
        INSERT INTO Documents (DocNumber, DepartmentID, TitleNumber) VALUES ('104', 1, 'T9');
        INSERT INTO DocumentInstruments (DocumentId, InstrumentId) VALUES (1, 3);
        INSERT INTO DocumentInstruments (DocumentId, InstrumentId) VALUES (2, 3);
        INSERT INTO DocumentInstruments (DocumentId, InstrumentId) VALUES (3, 1);
        INSERT INTO Images (DocID, FileName, PageNumber, RelativePath) VALUES (1, '100-0001.tif', 1, '1');
        INSERT INTO MarriageLicenses (LicenseNumber, DocID, RecordedDocID) VALUES ('ML1', 0, 0)"

    ''' <summary>
    ''' Checks what Load shows from the settings OpenMain wrote: the title built from ProjectCounty
    ''' "Test", a version label and three lists. Each list starts with an empty entry, and the
    ''' department image list keeps its own order rather than the alphabetical one.
    ''' </summary>
    <Fact>
    Public Sub StartFillsTitleVersionAndLists()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J01"))
                 Assert.Equal("Test Data and Image Conversion", main.Text)
                 Assert.Matches("^Version \d", main.lblVersion.Text)
                 Assert.Equal({"", "BIRTH", "BRANDS", "DEATH", "MARRIAGE", "MARRIAGE APPLICATIONS", "MILITARY DISCHARGE", "RECORDER", "UCC", "VITALS"}, main.cboDepartments.Items.Cast(Of String)())
                 Assert.Equal({"", "CONVERSION", "Marriage License"}, main.cboInstruments.Items.Cast(Of String)())
                 Assert.Equal({"", "RECORDER", "MARRIAGE", "MARRIAGE APPLICATIONS", "BIRTH", "DEATH"}, main.cboDeptImageList.Items.Cast(Of String)())
             End Sub)
    End Sub

    <Fact>
    Public Sub SavedSettingsComeBackAfterRestart()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J02"))
                 Dim boxes = Function(form As frmMain) {form.txtSrcServer, form.txtSrcData, form.txtDestSql, form.txtDestDatabase, form.txtLogFolder, form.txtSrcImages,
                                                        form.txtDestImages, form.txtSrcFiles, form.txtSharedServer, form.txtDataFile, form.txtProjectCounty}
                 ' The server and catalog boxes keep the values the next Load connects with.
                 For Each box In boxes(main).Skip(4)
                     ' Appending the ticks makes each value new on every run, so a setting left
                     ' over from an earlier run can't pass for the one just saved. Skip(4) leaves
                     ' the two server boxes and the two catalog boxes holding the working values.
                     box.Text = box.Name & Now.Ticks
                 Next
                 Dim saved = boxes(main).Select(Function(box) box.Text).ToList()
                 ' Answering returns the text of every modal window opened, so this also proves
                 ' that exactly one message box appeared.
                 Assert.Equal({"Server settings were successfully saved"}, Answering(AddressOf main.SaveServerSettingsToolStripMenuItem1.PerformClick))

                 ' Clearing the default instance and calling Reload acts like a restart: the
                 ' in-memory settings are replaced by the persisted ones, and the next read of
                 ' My.Forms.frmMain builds a new form whose Load reads them.
                 Global.SolraLix.My.MyProject.Forms.frmMain = Nothing
                 Global.SolraLix.My.MySettings.Default.Reload()
                 main = Global.SolraLix.My.MyProject.Forms.frmMain
                 main.Show()
                 Assert.Equal(saved, boxes(main).Select(Function(box) box.Text))
                 ' The title follows the project county box, the last one in the list, just as
                 ' J01's "Test" gives "Test Data and Image Conversion".
                 Assert.Equal(saved.Last() & " Data and Image Conversion", main.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub BrowseFillsBoxesAndCancelLeavesThem()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J03"))
                 Dim folder = NewFolder("J03-picked")
                 Dim dataFile = Path.Combine(folder, "legacy.txt")
                 File.WriteAllText(dataFile, "")
                 ' Each tuple pairs a browse button with the text box it fills.
                 For Each pick In {(main.btnSrcBrowse, main.txtSrcFiles), (main.btnImageBrowse, main.txtSrcImages), (main.btnLog, main.txtLogFolder),
                                   (main.btnDestImage, main.txtDestImages), (main.btnFile, main.txtDataFile)}
                     ' Only btnFile opens the file dialog; the other four open dlgFolder, so the
                     ' answer has to be made differently.
                     Dim bFile = pick.Item1 Is main.btnFile
                     ' PerformClick raises Click only for a button that can be selected, and a
                     ' button on a tab page that is not shown cannot be, so its tab is selected
                     ' first.
                     main.TabControl1.SelectedTab = CType(pick.Item1.Parent, TabPage)
                     Answering(AddressOf pick.Item1.PerformClick, Sub(dialog)
                                                                      If bFile Then
                                                                          ' The file dialog offers no public way to type a
                                                                          ' name while it is open, so the text goes into its
                                                                          ' private fileNameComboBox by reflection before Open
                                                                          ' is pressed.
                                                                          CType(PrivateField(main.dlgFile, GetType(FileDialog), "fileNameComboBox"), ComboBox).Text = dataFile
                                                                      Else
                                                                          ' SelectedPath is set on the component while its
                                                                          ' dialog is open, and pressing OK then hands it back
                                                                          ' to the handler.
                                                                          main.dlgFolder.SelectedPath = folder
                                                                      End If
                                                                      Press(dialog, If(bFile, "Open", "OK"))
                                                                  End Sub)
                     ' The file pick expects only the file name in its box, while each folder pick
                     ' expects the full path NewFolder returned.
                     Assert.Equal(If(bFile, "legacy.txt", folder), pick.Item2.Text)
                     pick.Item2.Text = "kept"
                     ' After Cancel, the "kept" text must survive, so a handler that writes the
                     ' box even on Cancel fails here.
                     Answering(AddressOf pick.Item1.PerformClick, Sub(dialog) Press(dialog, "Cancel"))
                     Assert.Equal("kept", pick.Item2.Text)
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckSourceTellsWhetherTheCatalogOpens()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J04"))
                 ' The check uses the text in txtSrcData rather than the saved setting: changing
                 ' only the box turns the success message into the failure message.
                 Assert.Equal({"Successfully connected to database"}, Answering(AddressOf main.CheckSourceToolStripMenuItem1.PerformClick))
                 main.txtSrcData.Text = "NoSuchCatalog"
                 Assert.Equal({"Could not connect to database"}, Answering(AddressOf main.CheckSourceToolStripMenuItem1.PerformClick))
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckDestinationTellsWhetherTheCatalogOpens()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J05"))
                 ' As with the source check, it is the txtDestDatabase text that decides which of
                 ' the two messages appears.
                 Assert.Equal({"Successfully connected to database"}, Answering(AddressOf main.CheckDestinationToolStripMenuItem1.PerformClick))
                 main.txtDestDatabase.Text = "NoSuchCatalog"
                 Assert.Equal({"Could not connect to database"}, Answering(AddressOf main.CheckDestinationToolStripMenuItem1.PerformClick))
             End Sub)
    End Sub

    <Fact>
    Public Sub ViewConversionLogListsTheRows()
        OnUi(Sub()
                 ' The destination gets its own ConversionLog holding two rows, so the grid has
                 ' known contents to compare.
                 Dim main = OpenMain(NewDestination("J06", "CREATE TABLE ConversionLog ([LogId] int IDENTITY(1,1) NOT NULL PRIMARY KEY, [Comment] varchar(255));
                                                            INSERT INTO ConversionLog (Comment) VALUES ('first'); INSERT INTO ConversionLog (Comment) VALUES ('second')"))
                 Dim comments As IEnumerable(Of String) = Nothing
                 ' The grid is read inside the answer callback while the log window is still open,
                 ' because Answering closes it straight after the callback returns.
                 Answering(AddressOf main.ViewConversionLogToolStripMenuItem1.PerformClick,
                           Sub(dialog) comments = CType(dialog, Conversions.frmLog).dgvLog.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Comment").Value)).ToList())
                 Assert.Equal({"first", "second"}, comments)
             End Sub)
    End Sub

    <Fact>
    Public Sub SetTestValuesSetsTheMappingRadDbChooses()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J07"))
                 ' The field mapping is module state that every other test needs at its defaults again.
                 Dim mapping = GetType(modMain).GetFields(BindingFlags.Public Or BindingFlags.Static).Where(Function(f) Not f.IsLiteral AndAlso Not f.IsInitOnly).ToDictionary(Function(f) f, Function(f) f.GetValue(Nothing))
                 ' The Finally puts every captured value back even when an assertion fails, so the
                 ' test values never reach the tests that run after this one.
                 Try
                     Assert.Equal({"Conversion Variables set with testing values for OLE Connection."}, Answering(AddressOf main.btnSetTestValues.PerformClick))
                     ' With the option buttons left as Load set them, the OLE set is chosen, and
                     ' three of the table names it assigns are checked.
                     Assert.Equal(("General", "[Codes-Docs]", "MarriageRecords"), (modMain.documentsTable, modMain.instrumentsTable, modMain.marriageLicensesTable))
                     ' Ticking radTxt switches to the ODBC set, whose marriage table is a text
                     ' file name.
                     main.radTxt.Checked = True
                     Assert.Equal({"Conversion Variables set with testing values for ODBC Connection."}, Answering(AddressOf main.btnSetTestValues.PerformClick))
                     Assert.Equal("MarriageData.TXT", modMain.marriageLicensesTable)
                 Finally
                     For Each field In mapping
                         field.Key.SetValue(Nothing, field.Value)
                     Next
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertPreparesLogsDisablesTheFormAndCancels()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J08"))
                 Dim enabledDuringRun As New List(Of Boolean)
                 ' Each time the status label changes during the run, this records whether any of
                 ' the Convert button, the menu or the area group was enabled.
                 AddHandler main.lblStatus.TextChanged, Sub() enabledDuringRun.Add(main.btnConvert.Enabled OrElse main.MenuStrip1.Enabled OrElse main.grpAreas.Enabled)
                 ' With no section ticked the run still ends with "Done!", creates the three
                 ' tables checked next, writes a start row and an end row, and begins the text
                 ' log.
                 Assert.Equal({"Done!"}, ConvertWith(main))
                 Assert.Equal("3", Query("J08", "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME IN (@p0, @p1, @p2)", "ConversionKey", "ConversionLog", "ConvReviewMissingDocsDB"))
                 Assert.Equal("Start Conversion|End Conversion", Query("J08", "SELECT Type FROM ConversionLog ORDER BY LogId"))
                 Assert.Contains("Begin conversion", File.ReadAllText(Path.Combine(main.txtLogFolder.Text, "ConversionLog.txt")))
                 ' Distinct must be exactly {False}: at least one status change happened and all
                 ' three controls were disabled at every one of them.
                 Assert.Equal({False}, enabledDuringRun.Distinct())
                 Assert.True(main.btnConvert.Enabled AndAlso main.MenuStrip1.Enabled AndAlso Not main.CheckBoxCancel.Enabled)

                 ' This second handler ticks the cancel box the first time the status starts with
                 ' "Converting Instruments" and then keeps it ticked, since Checked OrElse holds
                 ' the earlier value.
                 AddHandler main.lblStatus.TextChanged, Sub() main.CheckBoxCancel.Checked = main.CheckBoxCancel.Checked OrElse main.lblStatus.Text.StartsWith("Converting Instruments")
                 Assert.Equal({"Process Canceled"}, ConvertWith(main, main.chkInst))
                 ' Three rows is fewer than the six a finished instruments section leaves in
                 ' ConvertInstruments, so the cancel stopped the section partway.
                 Assert.Equal("3", Query("J08", "SELECT COUNT(*) FROM Instruments"))

                 ' A section that throws still closes the text log and gives the form back.
                 main.txtSrcData.Text = NewCatalog("J08-empty")
                 ' A catalog made with no scripts has none of the legacy tables, so the
                 ' instruments section throws and ConvertWith lets the exception out to the test.
                 Assert.ThrowsAny(Of Exception)(Sub() ConvertWith(main, main.chkInst))
                 ' The log already holds the line the section wrote before it failed, and both the
                 ' file and the form are usable again afterwards.
                 Assert.Contains("Converting instruments", File.ReadAllText(Path.Combine(main.txtLogFolder.Text, "ConversionLog.txt")))
                 Assert.True(main.btnConvert.Enabled AndAlso main.MenuStrip1.Enabled)
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertInstruments()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J09"))
                 ' The warnings message goes with the two Truncation rows checked below; the
                 ' 50-character name of ID 3 is one of the values that was shortened.
                 Assert.Equal({"Done, but there were warnings"}, ConvertWith(main, main.chkInst))
                 ' IDs order the codes, so this also checks that the two fixed entries come before
                 ' the four converted instruments.
                 Assert.Equal("CONVERSION|MARRIAGE-LICENSE|AFFIDAVIT-OF-HE|MTG|REL|WAR-DEED", Query("J09", "SELECT Code FROM Instruments ORDER BY ID"))
                 Assert.Equal("Affidavit of Heirship and Survivorship of the Surv|Warranty Deed", Query("J09", "SELECT Name FROM Instruments WHERE ID IN (3, 6) ORDER BY ID"))
                 Assert.Equal("2", Query("J09", "SELECT COUNT(*) FROM ConversionLog WHERE Type = @p0", "Truncation"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertSubdivisions()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J10"))
                 ' The message list is ignored here; only the rows written to Subdivisions are
                 ' compared.
                 ConvertWith(main, main.chkSubdiv)
                 Assert.Equal("Oak Hills Addition,OAK|Riverside Estates,RIV", Query("J10", "SELECT Name, Code FROM Subdivisions ORDER BY ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertCustomers()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J11"))
                 ConvertWith(main, main.chkCust)
                 ' Query joins values with ",", and a null or empty value prints as nothing, so
                 ' the second customer's missing zip shows as two commas in a row.
                 Assert.Equal("First Title Company,100 Main St,CEDAR RAPIDS,IA,52401,C100|Smith Law Office,PO Box 7,WATERLOO,IA,,C200",
                              Query("J11", "SELECT CustName, CustAddress1, CustCity, CustState, CustZip, ExternalID FROM Customers ORDER BY ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertDocumentsCreatesDocumentsKeysEventsAndFees()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J12"))
                 ConvertWith(main, main.chkInst, main.chkDocs)
                 ' Documents 2020004 and 2020006 have no book or page, so those columns print
                 ' empty. ConversionKey's DocumentID holds the legacy number for each new
                 ' Documents.ID.
                 Assert.Equal("2020001,WAR-DEED,101,15,2020001|2020002,MTG,101,16,2020002|2020004,REL,,,2020004|2020006,CONVERSION,,,2020006",
                              Query("J12", "SELECT d.DocNumber, i.Code, di.Book, di.Page, k.DocumentID FROM Documents d JOIN DocumentInstruments di ON di.DocumentId = d.ID
                                            JOIN Instruments i ON i.ID = di.InstrumentId JOIN ConversionKey k ON k.DocID = d.ID ORDER BY d.ID"))
                 ' One EventLogs row is expected for each of the four documents.
                 Assert.Equal("1|2|3|4", Query("J12", "SELECT DocID FROM EventLogs ORDER BY DocID"))
                 ' Only 2020001 and 2020004 carry fees, each with its own CO receipt number
                 ' counting up from 1. The same amount lands on the receipt, the receipt item and
                 ' the transaction; the float cast prints 17.50 as 17.5.
                 Assert.Equal("2020001,CO000001,17.5,17.5,17.5|2020004,CO000002,7,7,7",
                              Query("J12", "SELECT d.DocNumber, r.ReceiptNumber, CAST(r.Amount AS float), CAST(ri.Amount AS float), CAST(t.Amount AS float) FROM Documents d
                                            JOIN Receipts r ON r.ID = d.ReceiptID JOIN ReceiptItems ri ON ri.DocID = d.ID AND ri.ReceiptID = r.ID JOIN Transactions t ON t.DocID = d.ID AND t.ReceiptID = r.ID ORDER BY d.ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertDocumentsUpdatesInPlace()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J13"))
                 ConvertWith(main, main.chkInst, main.chkDocs)
                 ' The second legacy catalog changes the page count and page of 2020001 and adds
                 ' 2020009, which was never converted.
                 main.txtSrcData.Text = NewCatalog("J13-legacy", "stubs/SqlServer/Legacy.sql", "UPDATE [DOC_TRAN] SET [PAGE_CNT] = 9, [DOC_PAGE] = 20 WHERE [DOC_NUMB] = 2020001;
                                                   INSERT INTO [DOC_TRAN] ([DOC_NUMB], [DOC_TYPE], [REC_DATE]) VALUES (2020009, 2, '2020-03-01')")
                 ' Unticking chkInst makes this run the documents section alone, in update mode.
                 main.chkInst.Checked = False
                 main.radUpdateDocs.Checked = True
                 ConvertWith(main, main.chkDocs)
                 ' The count stays at 4: the update changes 2020001 in place and adds no row for
                 ' 2020009, which is logged instead.
                 Assert.Equal("4", Query("J13", "SELECT COUNT(*) FROM Documents"))
                 Assert.Equal("9,20", Query("J13", "SELECT d.Pages, di.Page FROM Documents d JOIN DocumentInstruments di ON di.DocumentId = d.ID WHERE d.DocNumber = @p0", "2020001"))
                 Assert.Equal("2020009", Query("J13", "SELECT DocNumber FROM ConversionLog WHERE Comment = @p0", "Unable to find document docId to do update"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertPartiesInOrder()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J14"))
                 ConvertWith(main, main.chkInst, main.chkDocs, main.chkNames)
                 ' Parties come back grouped by document, then by party type, then numbered by
                 ' SortOrder within each type, so two grantors of 2020001 get 1 and 2.
                 Assert.Equal("2020001,1,1,SMITH JOHN|2020001,1,2,SMITH MARY|2020001,2,1,BROWN DAVID|2020002,1,1,JONES ROBERT|2020002,2,1,FIRST BANK",
                              Query("J14", "SELECT d.DocNumber, p.PartyType, p.SortOrder, p.Name FROM Parties p JOIN Documents d ON d.ID = p.DocID ORDER BY p.DocID, p.PartyType, p.SortOrder"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertSubDivLegalsOneRowALot()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J15"))
                 ConvertWith(main, main.chkInst, main.chkSubdiv, main.chkDocs, main.chkSubDivLegal)
                 ' Document 1 gets one Legals row per lot, lots 3 through 5 of block 4, with
                 ' LegalSort counting 1 to 3 and the same notes on each row.
                 Assert.Equal("3,4,OAK,1,Oak Hills lots|4,4,OAK,2,Oak Hills lots|5,4,OAK,3,Oak Hills lots",
                              Query("J15", "SELECT l.Lot, l.Block, s.Code, l.LegalSort, l.Notes FROM Legals l JOIN Subdivisions s ON s.ID = l.SubdivisionID WHERE l.DocID = 1 ORDER BY l.ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertTownshipLegalsOnlyRowsWithAValue()
        OnUi(Sub()
                 ' The extra TOWNBROW row gives document 2020004 the title T9 and leaves every
                 ' other field blank.
                 Dim main = OpenMain(NewDestination("J16"), NewCatalog("J16-legacy", "stubs/SqlServer/Legacy.sql", "INSERT INTO [TOWNBROW] VALUES (2020004, 'T9', '', '', '', '', '', '', '', '', '')"))
                 ConvertWith(main, main.chkInst, main.chkDocs, main.chkTownshipLegal)
                 ' That blank row still becomes a Legals row for DocID 3, with empty township,
                 ' range, section and legal fields.
                 Assert.Equal("1,12N,5W,14,T1,NESWNW,Farm parcel,1|3,,,,,,,1", Query("J16", "SELECT DocID, Twp, Rge, Sec, Custom1, Legal, Notes, LegalSort FROM Legals ORDER BY ID"))
                 ' The same row is also logged as Invalid Township under the Legals section,
                 ' carrying both the new ID and the legacy number.
                 Assert.Equal("3,2020004,Legals", Query("J16", "SELECT DocID, DocNumber, ConversionSection FROM ConversionLog WHERE Type = @p0", "Invalid Township"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertLegalRemarksAsNotesOnlyLegals()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J17"))
                 ConvertWith(main, main.chkInst, main.chkDocs, main.chkLegalRemarks)
                 ' A remark becomes the Notes of a Legals row with no township, and its LegalSort
                 ' is 1.
                 Assert.Equal("1,EXCEPT THE NORTH 10 FEET,,1", Query("J17", "SELECT DocID, Notes, Twp, LegalSort FROM Legals"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertPropertyLegalsReplacesNotes()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J18"))
                 ConvertWith(main, main.chkInst, main.chkDocs, main.chkPropLegal)
                 ' The property legal replaces the notes of the first two documents, while
                 ' documents 3 and 4 are left with empty notes.
                 Assert.Equal("Lot split|123 ELM STREET||", Query("J18", "SELECT Notes FROM Documents ORDER BY ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertRelatedDocsLinksConvertedNumbers()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J19"))
                 ConvertWith(main, main.chkInst, main.chkDocs, main.chkRelated)
                 ' A related number that matches a converted document is linked by ID with an
                 ' empty number. The one that matches nothing keeps RelatedDocID 0 and its legacy
                 ' text.
                 Assert.Equal("2,1,|3,0,1999123 BK 4 PG 7|3,2,", Query("J19", "SELECT DocID, RelatedDocID, RelatedDocNumber FROM RelatedDocuments ORDER BY ID"))
             End Sub)
    End Sub

    <Fact>
    Public Sub ConvertImagesSplitsPagesAndHonoursTheFileOption()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J20"))
                 ConvertWith(main, main.chkInst, main.chkDocs)
                 ' Source images sit under "Real Property", each named after its legacy document
                 ' number.
                 Dim sources = {Path.Combine(main.txtSrcImages.Text, "Real Property", "2020001.tif"), Path.Combine(main.txtSrcImages.Text, "Real Property", "2020002.tif")}
                 MakeTiff(sources(0), 2)
                 MakeTiff(sources(1), 1)
                 ' Unticking both boxes makes the next run convert images only.
                 main.chkInst.Checked = False
                 main.chkDocs.Checked = False
                 ConvertWith(main, main.chkImages)
                 ' Each source page becomes its own file, named after the number plus a four-digit
                 ' page. PageNumber counts the pages, and RelativePath is the destination folder,
                 ' here the DocID.
                 Assert.Equal("1,2020001-0001.tif,1,1|1,2020001-0002.tif,2,1|2,2020002-0001.tif,1,2", Query("J20", "SELECT DocID, FileName, PageNumber, RelativePath FROM Images ORDER BY ID"))
                 Using page As Drawing.Image = Drawing.Image.FromFile(Path.Combine(main.txtDestImages.Text, "1", "2020001-0002.tif"))
                     ' The split page file must hold a single frame even though its source held
                     ' two.
                     Assert.Equal(1, page.GetFrameCount(Drawing.Imaging.FrameDimension.Page))
                 End Using
                 ' Documents 2020004 and 2020006 have no source file, so they are logged as
                 ' Missing Image in LogId order.
                 Assert.Equal("2020004|2020006", Query("J20", "SELECT DocNumber FROM ConversionLog WHERE Type = @p0 ORDER BY LogId", "Missing Image"))

                 ' ConvertWith only ever sets boxes to True, so chkImages stays ticked and this
                 ' run converts the images again; the count of 3 shows that no second set of rows
                 ' was added.
                 ConvertWith(main)
                 Assert.Equal("3", Query("J20", "SELECT COUNT(*) FROM Images"))
                 Dim keptPage = Path.Combine(main.txtDestImages.Text, "2", "2020002-0001.tif")
                 ' Overwriting a converted page with text makes it visible whether the skip option
                 ' leaves existing files alone.
                 File.WriteAllText(keptPage, "kept")
                 main.radCopySkip.Checked = True
                 ConvertWith(main)
                 Assert.Equal("3", Query("J20", "SELECT COUNT(*) FROM Images"))
                 Assert.Equal("kept", File.ReadAllText(keptPage))
                 ' The copy options keep the source files, while radMove below removes them after
                 ' converting.
                 Assert.True(sources.All(AddressOf File.Exists))
                 main.radMove.Checked = True
                 ConvertWith(main)
                 Assert.Equal("3", Query("J20", "SELECT COUNT(*) FROM Images"))
                 Assert.False(sources.Any(AddressOf File.Exists))
             End Sub)
    End Sub

    <Fact>
    Public Sub FixImagesFillsDocumentsWithoutImages()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J21"))
                 ConvertWith(main, main.chkInst, main.chkDocs)
                 ' Only 2020002 gets a source image this time.
                 MakeTiff(Path.Combine(main.txtSrcImages.Text, "Real Property", "2020002.tif"), 1)
                 main.chkInst.Checked = False
                 main.chkDocs.Checked = False
                 ConvertWith(main, main.chkFixImages)
                 ' Fix images adds rows only for documents that have none yet, so the single image
                 ' of 2020002 is the only row.
                 Assert.Equal("2,2020002-0001.tif,1", Query("J21", "SELECT DocID, FileName, PageNumber FROM Images"))
                 ' Every other document, now including 2020001, is logged as Missing Image in
                 ' LogId order.
                 Assert.Equal("2020001|2020004|2020006", Query("J21", "SELECT DocNumber FROM ConversionLog WHERE Type = @p0 ORDER BY LogId", "Missing Image"))
             End Sub)
    End Sub

    <Fact>
    Public Sub BalancingReportFindsTheGaps()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J22", ReportData))
                 ' An empty convert run first, because as ConvertPreparesLogs shows, a run is what
                 ' creates ConvReviewMissingDocsDB, which the report fills.
                 ConvertWith(main)
                 main.BalancingReportToolStripMenuItem.PerformClick()
                 ' ReportData's documents 100, 101 and 104 give one RECORDER line in the CSV.
                 Assert.Contains("RECORDER,3,0,100,104,1,2", File.ReadAllLines(Path.Combine(main.txtLogFolder.Text, "BalancingReport.csv")))
                 ' Document 101 is followed by 104, so the gap is stored at 101 with 102 expected
                 ' next and 104 found.
                 Assert.Equal("101,102,104,1", Query("J22", "SELECT DocNumber, ExpectedNextDocNumber, NextDocNumber, DepartmentID FROM ConvReviewMissingDocsDB"))
             End Sub)
    End Sub

    <Fact>
    Public Sub DocCountReport()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J23", ReportData))
                 main.DocCountReportToolStripMenuItem.PerformClick()
                 Dim lines = File.ReadAllLines(Path.Combine(main.txtLogFolder.Text, "DocCountReport.csv"))
                 ' The expected lines take instrument 3 to be the Deed that ReportData inserts,
                 ' held by documents 1 and 2, and instrument 1 to be CONVERSION, held by document
                 ' 3.
                 Assert.Equal({"RECORDER,CONVERSION,1", "RECORDER,Deed,2", "RECORDER,3", "Total,3"}, lines.Where(Function(l) l.StartsWith("RECORDER") OrElse l.StartsWith("Total")))
             End Sub)
    End Sub

    <Fact>
    Public Sub MarriageLicenseReport()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J24", ReportData))
                 main.MarriageLicenseReportToolStripMenuItem.PerformClick()
                 Dim lines = File.ReadAllLines(Path.Combine(main.txtLogFolder.Text, "MarriageLicenseReport.csv"))
                 ' ML1 has DocID 0 and no parties, and ReportData adds no MARRIAGE documents;
                 ' Skip(1) passes over the header line.
                 Assert.Equal({"Marriage licenses,1", "MARRIAGE documents,0", "License without document,1", "Document without license,0", "License without parties,1"}, lines.Skip(1).Take(5))
             End Sub)
    End Sub

    <Fact>
    Public Sub TitlesReport()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J25", ReportData))
                 main.TitlesReportToolStripMenuItem.PerformClick()
                 Dim lines = File.ReadAllLines(Path.Combine(main.txtLogFolder.Text, "TitlesReport.csv"))
                 ' Only titled documents count: 100 under Deed and 104 under CONVERSION, while 101
                 ' with an empty title is left out.
                 Assert.Equal({"CONVERSION,1", "Deed,1", "Total,2"}, lines.Skip(1).Take(3))
                 ' The last line gives title T9 with its count and the document numbers joined by
                 ' "; ".
                 Assert.Equal("T9,2,100; 104", lines.Last())
             End Sub)
    End Sub

    <Fact>
    Public Sub FindDocsWithoutImagesLogsThem()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J26", ReportData))
                 ' This run creates the ConversionLog the menu item writes into.
                 ConvertWith(main)
                 main.miDocsWithoutImages.PerformClick()
                 ' Only document 100 has an image in ReportData, so 101 and 104 are logged in that
                 ' order.
                 Assert.Equal("101|104", Query("J26", "SELECT DocNumber FROM ConversionLog WHERE ConversionSection = @p0 AND Type = @p1 ORDER BY LogId", "Images", "Missing Image"))
                 Assert.Equal("Documents without images: 2", main.lblStatus.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub LeavingTheDateBoxFormatsTheDate()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J27"))
                 ' Eight digits, month, day, then year, are typed without slashes.
                 main.txtDate.Text = "12182026"
                 main.txtDate.Select()
                 ' Moving focus to another box makes txtDate lose focus, which is when the date
                 ' gets its slashes.
                 main.txtStartDoc.Select()
                 Assert.Equal("12/18/2026", main.txtDate.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        OnUi(Sub()
                 Dim main = OpenMain(NewDestination("J28"))
                 main.ExitToolStripMenuItem1.PerformClick()
                 ' Exit must close the window fully, so the form ends up disposed and not just
                 ' hidden.
                 Assert.True(main.IsDisposed)
             End Sub)
    End Sub
End Class
