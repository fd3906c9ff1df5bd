' Converts land-record data from a chosen source into a destination SQL Server database. The
' source is either a SQL Server database opened through OLE DB or a folder of text or CSV files
' read through the ODBC text driver. Convert reads its settings from the form and opens the
' destination connection. It then makes sure three tracking tables exist, opens a text log, and
' runs each checked section in a fixed order. Every section gets the same source connection object
' and destination connection and is bracketed by start and end entries in both the conversion log
' and the text log. The SetOLE methods fill form-level fields that name source tables and columns,
' leaving empty strings where no mapping is given.
Imports ConversionStorage
Imports ConversionStorage.DataController
Imports ConversionStorage.GlobalMethods
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Everything before the Try runs before the cursor and form are switched to busy, so an
    ''' exception there leaves the form in its normal state.
    ''' </summary>
    Public Sub Convert()
        'open connection to source
        Dim sSourceServerName As String = txtSrcServer.Text
        Dim sSourceDatabaseName As String = txtSrcData.Text

        'open connection to destination
        Dim destinationServerName As String = txtDestSql.Text
        Dim destinationDatabaseName As String = txtDestDatabase.Text

        'log file folder
        Dim strLogFolder As String = txtLogFolder.Text

        'src files folder
        Dim sSourceFiles As String = txtSrcFiles.Text

        ' Fills the placeholders by string replacement, database first and then server, and uses
        ' Windows authentication through SSPI. For example, server SQL01 and database Records give
        ' "Data Source=SQL01;Initial Catalog=Records;Integrated Security=SSPI;".
        Dim destinationConnStr As String = Replace(Replace(
            "Data Source=[server];Initial Catalog=[database];Integrated Security=SSPI;", "[database]",
                destinationDatabaseName), "[server]", destinationServerName)

        ' This one open connection serves the table checks, the option write and every section,
        ' and it is closed only in the Finally.
        Dim destinationSqlConnection As SqlConnection = New SqlConnection(destinationConnStr)
        destinationSqlConnection.Open()

        CreateConnectionString(destinationServerName, destinationDatabaseName)
        ' Clearing the flag and the shared warning counter here means the warning result computed
        ' after the sections reflects only this run.
        mWarning = False
        ConversionLogProvider.WarningCount = 0

        ' use odbc connection if necessary
        Dim sourceConn As OdbcConnection = New OdbcConnection
        ' The dbq value must be a folder path, so a trailing backslash is added first; C:\Src
        ' becomes C:\Src\ and C:\Src\ stays unchanged.
        sSourceFiles = txtSrcFiles.Text

        'fix path if necessary
        If Not sSourceFiles.EndsWith("\") Then sSourceFiles &= "\"

        ' The driver name must match, character for character, the name under which the text
        ' driver is registered on the machine. With dbq set to a folder, each file in that folder
        ' is queried as a table.
        sourceConn.ConnectionString = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq=" & sSourceFiles

        Dim oleConn As OleDbConnection = New OleDbConnection
        ' This is only a template here; the placeholders are replaced in the OLE DB branch inside
        ' the Try, where the real string is built.
        Dim sSourceConnStr As String =
          "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial " &
              "Catalog=[database];Data Source=[server];"

        ' Typed as Object so it can hold either the OleDbConnection or the OdbcConnection; every
        ' section method receives whichever one the radio button selected.
        Dim dataSourceConn As Object

        ' Each tracking table is created only when HasConversionTable reports it missing, so a
        ' rerun against the same destination keeps the existing tables and their rows.
        ' ConversionKey gets an index on DocumentID then DocID.
        If Not HasConversionTable(destinationSqlConnection, "ConversionKey") Then
            Dim sSql As String = String.Empty

            Dim oCmd As SqlCommand = New SqlCommand
            oCmd.Connection = destinationSqlConnection

            sSql =
                "CREATE TABLE ConversionKey ([DocID] int, [DocumentID] varchar(50), [Department] varchar(50), [AttachmentID] varchar(50))"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()

            sSql = "CREATE INDEX idxID ON ConversionKey (DocumentID, DocID)"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()
        End If

        ' ConversionLog uses an identity LogId as its clustered primary key, so rows keep their
        ' insertion order. The conversion_data_enabled option is written only when this table is
        ' created here, not on runs where it already exists.
        If Not HasConversionTable(destinationSqlConnection, "ConversionLog") Then
            Dim sSql As String = String.Empty

            Dim oCmd As SqlCommand = New SqlCommand
            oCmd.Connection = destinationSqlConnection

            sSql =
                "CREATE TABLE ConversionLog ([DocNumber] varchar(50), [ConversionSection] varchar(50), [Type] varchar(50), [EventTime] DateTime, [ActionTaken] varchar(50), [Corrected] bit, [Comment] varchar(255), [OriginalValue] varchar(MAX), [NewValue] varchar(MAX), [Exception] varchar(MAX), [InnerException] varchar(MAX), [DocID] int,[LogId] int IDENTITY(1,1) NOT NULL,  CONSTRAINT [PK_ConversionLog] PRIMARY KEY CLUSTERED ([LogId] ASC))"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()

            ' The index name idxID is reused on all three tables, which SQL Server allows because
            ' index names only need to be unique within a table.
            sSql = "CREATE INDEX idxID ON ConversionLog (DocID, DocNumber)"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()

            GlobalMethods.SetOption("conversion_data_enabled", "yes", destinationSqlConnection, Nothing)
            oCmd.Dispose()
        End If

        ' ConvReviewMissingDocsDB gets an identity primary key plus an index on DocID, DocNumber
        ' and RecordingDate; like the other tables it is left alone if it already exists.
        If Not HasConversionTable(destinationSqlConnection, "ConvReviewMissingDocsDB") Then
            Dim sSql As String = String.Empty

            Dim oCmd As SqlCommand = New SqlCommand
            oCmd.Connection = destinationSqlConnection

            sSql = "CREATE TABLE ConvReviewMissingDocsDB ([ID] int IDENTITY(1,1) NOT NULL, [DocNumber] varchar(20), [ExpectedNextDocNumber] varchar(20), [NextDocNumber] varchar(20), [Book] varchar(30), [Page] varchar(10), [VolCert] varchar(10), [DocID] int, [DepartmentID] int, [RecordingDate] datetime CONSTRAINT [PK_ConvReviewMissingDocsDB] PRIMARY KEY CLUSTERED([ID] ASC))"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()

            sSql = "CREATE INDEX idxID ON ConvReviewMissingDocsDB (DocID, DocNumber, RecordingDate)"
            oCmd.CommandText = sSql
            oCmd.ExecuteNonQuery()
            oCmd.Dispose()
        End If

        ' The log folder is normalized the same way as the source folder so that the file name can
        ' be appended directly.
        If Not strLogFolder.EndsWith("\") Then
            strLogFolder &= "\"
        End If

        ' FileMode.Create truncates an existing ConversionLog.txt, so each run replaces the text
        ' log of the previous run rather than appending to it.
        mLogFileFileStream = New FileStream(strLogFolder & "ConversionLog.txt", FileMode.Create)
        mLogFileStreamWriter = New StreamWriter(mLogFileFileStream)

        ' From here on the cursor, form state, log file and connections are reset in the Finally
        ' below, also when a section throws.
        Me.Cursor = Cursors.WaitCursor
        SetFormState(False)
        Try
            ' Run-level entries pass DocID 0 and empty value fields. The event type name has its
            ' underscores replaced, so Start_Conversion is logged as "Start Conversion".
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty,
                               "Begin conversion", ConversionSections.Conversion.ToString(),
                               EventType.Start_Conversion.ToString().Replace("_", " "))

            WriteLogEntry("Begin conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")

            ' Both source connection objects already exist, but only the one for the selected mode
            ' gets a connection string built and is opened. The Finally closes both, and closing a
            ' connection that was never opened does nothing.
            If radDb.Checked Then
                dataSourceConn = oleConn
                sSourceConnStr = Replace(Replace(
                    "Provider=SQLOLEDB.1;Persist Security Info=False;Integrated Security=SSPI;Initial " &
                    "Catalog=[database];Data Source=[server];", "[database]", sSourceDatabaseName), "[server]",
                                  sSourceServerName)

                'set up database connections
                oleConn.ConnectionString = sSourceConnStr
                oleConn.Open()
            Else
                dataSourceConn = sourceConn
                ' Reassigns the same text-driver string built earlier from the normalized folder
                ' path before opening.
                sourceConn.ConnectionString = "Driver={Microsoft Text-Treiber (*.txt; *.csv)};dbq=" & sSourceFiles
                sourceConn.Open()
            End If

            ' Checked sections run strictly in the order written. An exception in any section
            ' skips the remaining sections, the end entries and the completion message, and goes
            ' straight to the Finally.
            If chkInst.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Instruments",
                                   ConversionSections.Instruments.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting instruments [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertInstruments(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Instruments",
                                   ConversionSections.Instruments.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting instruments...")
            End If

            If chkSubdiv.Checked Then
                ' Subdivisions and customers are both logged under the Lookups section name, so
                ' their entries are told apart only by the message text.
                WriteConversionLog(0, "", "", "", "", "", "Converting Subdivisions", ConversionSections.Lookups.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting subdivisions...")
                ConvertSubdivisions(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Subdivisions", ConversionSections.Lookups.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting subdivisions...")
            End If

            If chkCust.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Customers", ConversionSections.Lookups.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Customers...")
                ConvertCustomers(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Customers", ConversionSections.Lookups.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Customers...")
            End If

            ' From documents onward, each section writes a start line to the text log but no
            ' closing line; its end is recorded only in the conversion log.
            If chkDocs.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Documents", ConversionSections.Documents.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting documents [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertDocuments(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Documents", ConversionSections.Documents.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkNames.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Parties", ConversionSections.Parties.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting parties [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertParties(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Parties", ConversionSections.Parties.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
            End If

            ' All four legal sections share the Legals section name in the conversion log, so the
            ' message text is what separates their start and end rows.
            If chkSubDivLegal.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting SubDivision Legals", ConversionSections.Legals.ToString(), EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting SubDivision Legals [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertSubDivisionLegals(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished SubDivision Legals", ConversionSections.Legals.ToString(), EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkTownshipLegal.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Township Legals", ConversionSections.Legals.ToString(), EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Township Legals [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertTownshipLegals(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Township Legals", ConversionSections.Legals.ToString(), EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkLegalRemarks.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Legal Remarks", ConversionSections.Legals.ToString(),
                EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Legal Remarks [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertLegalRemarks(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Legal Remarks", ConversionSections.Legals.ToString(), EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkPropLegal.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Property Legals", ConversionSections.Legals.ToString(), EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Property Legals [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertPropertyLegals(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Property Legals", ConversionSections.Legals.ToString(), EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkRelated.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Related Docs", ConversionSections.Related.ToString(),
                                    EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Related Docs [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertRelatedDocs(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Related Docs", ConversionSections.Related.ToString(),
                                    EventType.End_Section.ToString().Replace("_", " "))
            End If

            ' Images and the missing-image pass both log under the Images section and receive the
            ' same two connections as every other section.
            If chkImages.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Images", ConversionSections.Images.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Images [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                ConvertImages(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Converting Images", ConversionSections.Images.ToString(),
                                   EventType.End_Section.ToString().Replace("_", " "))
            End If

            If chkFixImages.Checked Then
                WriteConversionLog(0, "", "", "", "", "", "Converting Missing Images", ConversionSections.Images.ToString(),
                                   EventType.Start_Section.ToString().Replace("_", " "))
                WriteLogEntry("Converting Missing Images [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]")
                FixMissingImages(dataSourceConn, destinationSqlConnection)
                WriteConversionLog(0, "", "", "", "", "", "Finished Converting Missing Images", ConversionSections.Images.ToString(), EventType.End_Section.ToString().Replace("_", " "))
            End If

            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, "End conversion",
                               ConversionSections.Conversion.ToString(), EventType.End_Conversion.ToString().Replace("_", " "))
            WriteLogEntry("End conversion [" & Now.ToShortDateString & " " & Now.ToLongTimeString & "]" & vbNewLine & vbNewLine)


            ' The run counts as having warnings if the cancel box is ticked or any warning was
            ' counted through ConversionLogProvider during the sections.
            mWarning = CheckBoxCancel.Checked OrElse ConversionLogProvider.WarningCount > 0

            ' The completion message is reached only when every checked section returned without
            ' throwing.
            Dim status As Status = New Status(0)
            status.UpdateMessage("Conversion complete!", True)
        Finally
            ' Flushing before Close pushes buffered log text to disk; closing the StreamWriter
            ' also closes the FileStream it wraps.
            mLogFileStreamWriter.Flush()
            mLogFileStreamWriter.Close()

            ' Cursor and form state are restored before the connections are closed, so the form is
            ' usable again even if a section threw.
            Me.Cursor = Cursors.Default
            SetFormState(True)

            If Not IsNothing(oleConn) Then
                oleConn.Close()
                oleConn.Dispose()
            End If
            If Not IsNothing(sourceConn) Then
                sourceConn.Close()
                sourceConn.Dispose()
            End If
            ' The destination connection, opened before the Try, is closed and disposed last,
            ' after both source connections.
            destinationSqlConnection.Close()
            destinationSqlConnection.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the mapping set from the same radio button that Convert uses to pick OLE DB or ODBC,
    ''' so the test values match the connection type that will be opened.
    ''' </summary>
    Public Sub SetTestVaribleValues()
        If radDb.Checked Then
            SetOLEVariables()
            MessageBox.Show("Conversion Variables set with testing values for OLE Connection.")
        Else
            SetODBCVariables()
            MessageBox.Show("Conversion Variables set with testing values for ODBC Connection.")
        End If
    End Sub


    ''' <summary>
    ''' Fills every group of mapping fields for the OLE DB source by calling each group setter in
    ''' turn; each call assigns its own set of fields.
    ''' </summary>
    Public Sub SetOLEVariables()
        SetOLELookupVariables()
        SetOLEDocumentVariables()
        SetOLEPartyVariables()
        SetOLELegalVariables()
        SetOLERelatedVariables()
        SetOLEImageVariables()
        SetOLEMarriageVariables()
        SetOLEBirthVariables()
        SetOLEDeathVariables()
        SetOLEBrandVariables()
        SetOLEOtherVariables()
    End Sub

    ''' <summary>
    ''' The instruments table name is bracketed because it contains a hyphen, which SQL Server
    ''' accepts in an identifier only when it is delimited. The subdivision and customer names are
    ''' left empty.
    ''' </summary>
    Public Sub SetOLELookupVariables()
        instrumentsTable = "[Codes-Docs]"
        instrumentCodeField = "Code"
        instrumentNameField = "Description"
        subdivisionsTable = ""
        subdivNameField = ""
        subdivCodeField = ""
        subdivDescField = ""

        customersTable = ""
    End Sub
    ''' <summary>
    ''' Maps document columns of the General table. The backup document number and the link key both
    ''' point at the same Key column, and fields with no source column stay empty.
    ''' </summary>
    Public Sub SetOLEDocumentVariables()
        documentsTable = "General"
        docInstNameField = ""
        docInstCodeField = "Type"
        docBookField = "Book"
        docPageField = "Page"
        docVolField = ""
        sDocNumberField = "Doc#"
        sBackupDocNumberField = "Key"
        sDocLinkKeyField = "Key"
        recordDateField = "RecDate"
        recordTimeField = ""
        recordTimeAorP = ""
        documentDateField = "SignDate"
        pagesField = "Pages"
        createByField = ""
        createDateTimeField = ""
        modifiedDateTimeField = "LastModDate"
        feeField1 = ""
        considerationField = ""
        mortgageAmountField = ""
        docCustomerIdField = ""
        receiveFromField = ""
        returnToField = ""
        returnAdd1Field = "Address1"
        returnAdd2Field = "Address2"
        returnAdd3Field = "Address3"
        returnCityField = "City"
        returnDateField = "ReturnDate"
        docNotesField = ""
        docNote1Field = ""
        docNote2Field = ""
        docNote3Field = ""
        assignmentField = ""
        fileNumberField = ""
        docTitleNumberField = ""
        releasedByField = ""
        expirationDateField = ""
        validatedDateField = ""
        voidField = ""
        eRecordedField = ""
    End Sub
    ''' <summary>
    ''' Grantors, grantees and all parties come from one Parties table, and the PT column value
    ''' separates them: "1" for grantors and "2" for grantees, each reading its name from the Name
    ''' column.
    ''' </summary>
    Public Sub SetOLEPartyVariables()
        grantorsTable = "Parties"
        granteesTable = "Parties"
        partiesTable = "Parties"
        sPartyDocKeyField = "Key"
        sPartyTypeField = "PT"
        sPartyNameField = "Name"
        sPartySortField = ""

        sGrantorType = "1"
        sGrantorNameField = "Name"
        sGrantorAddress1Field = ""
        sGrantorAddress2Field = ""
        sGrantorAddress3Field = ""
        sGrantorCityField = ""
        sGrantorStateField = ""
        sGrantorZipField = ""

        sGranteeType = "2"
        sGranteeNameField = "Name"
        sGranteeAddress1Field = ""
        sGranteeAddress2Field = ""
        sGranteeAddress3Field = ""
        sGranteeCityField = ""
        sGranteeStateField = ""
        sGranteeZipField = ""
    End Sub
    ''' <summary>
    ''' Only subdivision-style legals have a source table here; the township table name is empty.
    ''' Legal rows are tied to documents through the Key column.
    ''' </summary>
    Public Sub SetOLELegalVariables()
        legalSubDivTable = "Properties"
        legalTownshipTable = ""
        legalDocKeyField = "Key"
        legalCityField = ""
        legalSubdivisionField = "Plat"
        legalBlockField = "Block"
        legalLowLotField = "GovUnit"
        legal1Field = ""
        legal2Field = ""
        legal3Field = ""
        legalPageField = ""
        legalAbstractNumberField = "Parcel"
        legalSurveyNameField = ""
        legalSortOrderField = ""
    End Sub
    ''' <summary>
    ''' Related documents are tied to their document through Key and identified by book and page,
    ''' with no document number or volume column given.
    ''' </summary>
    Public Sub SetOLERelatedVariables()
        relatedDocsTable = "Referrals"
        relatedDocKeyField = "Key"
        relatedDocNumField = ""
        relatedBook1Field = "Book"
        relatedPage1Field = "Page"
        relatedVolField = ""
    End Sub
    ''' <summary>
    ''' No image table or columns are mapped; only folder names are set. The brands destination
    ''' folder ends with a backslash, unlike the source folder names.
    ''' </summary>
    Public Sub SetOLEImageVariables()
        imagesTable = ""
        sImageDocumentNumField = ""
        sImageBookField = ""
        sImagePageField = ""
        sImagelocation1Field = ""
        sImageFileField = ""
        sImagePageNumberField = ""
        realPropertySourceImageFolder = "Real Property"
        birthSourceImageFolder = "Births Index"
        brandsSourceImageFolder = "Brands"
        brandsDestFolder = "MB\"
        deathSourceImageFolder = "Deaths Index"
        marriagesSourceImageFolder = "Marriages"
    End Sub
End Class
