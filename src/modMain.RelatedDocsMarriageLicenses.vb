Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ConversionStorage
Imports ConversionStorage.Domain
Imports ConversionStorage.DataController
Imports DocuProSecUtil

Partial Module modMain
#Region "Conversion Tables"
#End Region
#Region "Conversion Fields"
#End Region
    ''' <summary>
    ''' This always reads through OLE DB, whatever the source radio button says, so conSrc must be
    ''' an OLE DB connection. The two related tables are converted in order.
    ''' </summary>
    Public Sub ConvertRelatedDocs(ByVal conSrc As Object,
                                                 ByVal sqlDestConnection As SqlConnection)

        'Create a temp table object to hold the data from the related docs table
        Dim relatedDocsData As New DataTable
        'Create an object to hold the SQL for the join for the related docs in the DF database
        Dim sqlCommand As New SqlCommand
        Dim conversionCommand As Object
        Dim countCommand As Object
        Dim dbAdapter As Object
        'Create a string to designate the table we are working with in the select statement
        Dim tableSource As String = String.Empty

        conversionCommand = New OleDb.OleDbCommand
        countCommand = New OleDb.OleDbCommand
        dbAdapter = New OleDb.OleDbDataAdapter

        tableSource = relatedDocsTable

        Dim strSelect As String
        Dim processCount As Integer = 0

        conversionCommand.Connection = conSrc
        countCommand.Connection = conSrc
        sqlCommand.Connection = sqlDestConnection
        strSelect = "SELECT DISTINCT * FROM " & tableSource

        conversionCommand.CommandText = strSelect

        Dim statusLog As Status

        ' When the app is network deployed or the data-table box is unchecked, only COUNT(*) is
        ' run for the progress total. Otherwise the whole table is loaded just to count it, and
        ' then it is read a second time through the reader. COUNT(*) also counts duplicate rows
        ' that SELECT DISTINCT drops, so this total can be higher than the number of rows
        ' processed.
        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or
            frmMain.chkDataTable.Checked = False) Then

            countCommand.CommandText = "SELECT COUNT(*) FROM " & tableSource
            ' Val returns 0 for a result it cannot read as a number, so the progress total falls
            ' back to zero instead of throwing.
            processCount = Val(countCommand.ExecuteScalar & "")
        Else

            dbAdapter.SelectCommand = conversionCommand
            ' A timeout of 0 makes the fill wait without limit, so a large legacy table does not
            ' abort the load.
            dbAdapter.SelectCommand.CommandTimeout = 0
            dbAdapter.Fill(relatedDocsData)

            processCount = relatedDocsData.Rows.Count
        End If

        statusLog = New Status(processCount)

        Dim relatedDocsReader As OleDb.OleDbDataReader = conversionCommand.executeReader()

        ' The cancel box is checked before each row. Rows already stored stay in the destination,
        ' and VB's And evaluates Read even when cancel is set.
        Do While (relatedDocsReader.Read = True And
            frmMain.CheckBoxCancel.Checked = False)

            statusLog.incrementCount()

            ProcessRelatedDocs(relatedDocsReader, sqlDestConnection, statusLog)

        Loop

        relatedDocsReader.Close()

        ' The second related table goes through the same steps, with a fresh Status so its
        ' progress starts from zero.
        tableSource = relatedDocsTable2

        conversionCommand.Connection = conSrc
        countCommand.Connection = conSrc
        sqlCommand.Connection = sqlDestConnection
        strSelect = "SELECT DISTINCT * FROM " & tableSource

        conversionCommand.CommandText = strSelect

        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Or
            frmMain.chkDataTable.Checked = False) Then

            countCommand.CommandText = "SELECT COUNT(*) FROM " & tableSource
            processCount = Val(countCommand.ExecuteScalar & "")
        Else

            ' A new table is needed here, otherwise Fill would add these rows to the first table's
            ' rows and inflate the count.
            relatedDocsData = New DataTable
            dbAdapter.SelectCommand = conversionCommand
            dbAdapter.SelectCommand.CommandTimeout = 0
            dbAdapter.Fill(relatedDocsData)

            processCount = relatedDocsData.Rows.Count
        End If

        statusLog = New Status(processCount)

        relatedDocsReader = conversionCommand.executeReader()

        Do While (relatedDocsReader.Read = True And
            frmMain.CheckBoxCancel.Checked = False)

            statusLog.incrementCount()

            ProcessRelatedDocs(relatedDocsReader, sqlDestConnection, statusLog)

        Loop

        relatedDocsReader.Close()

        sqlCommand.Dispose()
        conversionCommand.Dispose()

    End Sub
    ''' <summary>
    ''' This handles one source row. Any exception is logged instead of rethrown, so one bad row
    ''' does not stop the loop, and the logs are stored once per row.
    ''' </summary>
    Public Sub ProcessRelatedDocs(ByVal dataReader As Object,
                                              ByVal sqlDestconnection As SqlConnection,
                                              ByVal status As Status)
        Dim conversionLogs As New List(Of ConversionLog)

        Dim DocId As Integer = 0
        Dim DocNumber As String = String.Empty
        Dim RelatedDocumentID As Integer = 0

        Dim validator As New RelatedDocsValidator
        Dim hasRelatedData As Boolean = False

        Try

            DocNumber = GetDataField(dataReader, relatedDocKeyField)
            status.UpdateStatus("Converting related documents for doc# " & DocNumber, False)

            DocId = GetKeyId(sqlDestconnection, DocNumber)

            ' A row whose document number has no destination ID is skipped without a log entry.
            If DocId > 0 Then
                'we have a valid DocId so we can if we found an associated related document
                'create one
                validator.setDocID(DocId)


                'Now lets see if we have an entry for the related data
                Dim relatedStr As String = GetDataField(dataReader, relatedDataField)

                If String.IsNullOrWhiteSpace(relatedStr) = False Then
                    'we have something in the related table so lets use it...
                    relatedStr = relatedStr.Trim
                    'see if we have a doc number here. As some point these were added in the related doc field as book and page
                    'values, which are actually the boom on the volume field for us, how ever this information does not appear to
                    'tie well to the actual documents on hand ( beacause the data was entered the book value used for save the volume
                    'number in some cases in erroe
                    'so we are going to try and fins "doc" in the values
                    Dim strDocnum As String = ""
                    Dim strBookNum As String = ""
                    Dim strPageNum As String = ""
                    strDocnum = relatedStr
                    ' The order of these checks matters. "DOC #" must be tested before "DOC ", or
                    ' "DOC #123" would give "#123". Examples: "123" gives "123", "SEE DOC #123"
                    ' gives "123", "DOC 123" gives "123", "BK 4 #123" gives "123". If there is a
                    ' space but no marker, the whole trimmed text is kept.
                    If relatedStr.Contains(" ") = False Then
                        strDocnum = relatedStr
                    ElseIf relatedStr.Contains("DOC #") = True Then
                        strDocnum = relatedStr.Substring(relatedStr.LastIndexOf("DOC #") + 5)
                    ElseIf relatedStr.Contains("DOC ") = True Then
                        strDocnum = relatedStr.Substring(relatedStr.LastIndexOf("DOC ") + 4)
                    ElseIf relatedStr.Contains("#") = True Then
                        strDocnum = relatedStr.Substring(relatedStr.LastIndexOf("#") + 1)
                    End If

                    If String.IsNullOrWhiteSpace(strDocnum) = False Then
                        'we need to first strip a comma off the end this can occur sometimes where a trailing
                        'comma was entered with the document number
                        If strDocnum.EndsWith(",") Then
                            strDocnum = strDocnum.Substring(0, strDocnum.Length - 1)
                        End If

                        ' Values are cut to their first 20 characters. A 25-character value keeps
                        ' characters 1 to 20.
                        If strDocnum.Length > 20 Then
                            'ok we have a really long value in the document number here
                            validator.setRelatedDocNumber(strDocnum.Substring(0, 20), True, conversionLogs, Nothing)

                        Else
                            'set the value
                            validator.setRelatedDocNumber(strDocnum, True, conversionLogs, Nothing)
                        End If

                        hasRelatedData = True
                    End If
                    If String.IsNullOrWhiteSpace(strBookNum) = False Or
                        String.IsNullOrWhiteSpace(strPageNum) = False Then

                        validator.setRelatedBook(strBookNum)
                        validator.setRelatedPage(strPageNum)
                        hasRelatedData = True

                    End If

                    If hasRelatedData = True Then

                        'ok we have something so lets vsalidate
                        Dim rlDoc As ConversionStorage.Domain.RelatedDocument = validator.Validate

                        'Now to to our convresion logic

                        RelatedDocumentID = GetKeyId(sqlDestconnection, rlDoc.RelatedDocNumber)

                        ' As a fallback, the text before the first space is looked up, so "123 BK
                        ' 4 PG 7" is tried as "123".
                        If RelatedDocumentID = 0 Then
                            'we dont have a match so lets see if we can create one
                            If relatedStr.Contains(" ") = True Then
                                'if the string contains a space then we might have something that appends to the doc number
                                strDocnum = relatedStr.Substring(0, relatedStr.IndexOf(" ")).Trim
                                RelatedDocumentID = GetKeyId(sqlDestconnection, strDocnum)
                            End If

                        End If
                        ' Once a match is found, the related document is identified only by its
                        ' ID, and the text fields are cleared.
                        If RelatedDocumentID > 0 Then
                            rlDoc.RelatedDocID = RelatedDocumentID
                            rlDoc.RelatedDocNumber = String.Empty
                            rlDoc.RelatedBook = String.Empty
                            rlDoc.RelatedPage = String.Empty
                        Else

                            ' With no match, the full trimmed source text is stored rather than
                            ' the parsed number. A 30-character value keeps its first 20
                            ' characters, and a truncation log records both values.
                            If relatedStr.Length > 20 Then
                                rlDoc.RelatedDocNumber = relatedStr.Substring(0, 20)
                                Dim newConversionLog As New ConversionLog With {
                                    .DocID = DocId,
                                    .DocNumber = DocNumber,
                                    .OriginalValue = relatedStr,
                                    .NewValue = relatedStr.Substring(0, 20),
                                    .Exception = "Value To Long",
                                    .InnerException = String.Empty,
                                    .Comment = "RelatedDocNumber > 20 truncating to 20",
                                    .ConversionSection = GlobalMethods.ConversionSections.Related.ToString(),
                                    .Type = GlobalMethods.EventType.Truncation.ToString()
                                    }
                                conversionLogs.Add(newConversionLog)
                            Else
                                rlDoc.RelatedDocNumber = relatedStr
                            End If
                        End If

                        ConversionStorage.DataController.relatedDocs.StoreRelatedDoc(rlDoc)

                    End If

                End If

            End If
        Catch ex As Exception

            ' Only the exception message is kept. The original value is not recorded here.
            Dim newConversionLog As New ConversionLog With {
                 .DocID = DocId,
                 .DocNumber = DocNumber,
                 .OriginalValue = String.Empty,
                 .NewValue = String.Empty,
                 .Exception = ex.Message,
                 .InnerException = String.Empty,
                 .Comment = "Exception occurred writing related record",
                 .ConversionSection = GlobalMethods.ConversionSections.Related.ToString(),
                 .Type = GlobalMethods.EventType.Exception.ToString()
                }
            conversionLogs.Add(newConversionLog)

        End Try


        If conversionLogs.Any = True Then

            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(conversionLogs)
            conversionLogs.Clear()
        End If

    End Sub
    ''' <summary>
    ''' The source radio button chooses OLE DB or ODBC. Every row is loaded to get the progress
    ''' count, and then the same SELECT is read again through a reader.
    ''' </summary>
    Public Sub ConvertMarriageLicenses(ByVal conSrc As Object,
                                                 ByVal sqlDestConnection As SqlConnection)

        'Create a temp table object to hold the data from the marriage license table
        Dim marriageLicenseTable As New DataTable
        'Create an object to hold the SQL for the join for the instruments in the DF database
        Dim sqlCommand As New SqlCommand

        Dim conversionCommand As Object
        Dim dbAdapter As Object
        Dim intCnt As Integer
        Dim statusLog As Status

        If frmMain.radDb.Checked = True Then
            conversionCommand = New OleDb.OleDbCommand
            dbAdapter = New OleDb.OleDbDataAdapter
        Else
            conversionCommand = New Odbc.OdbcCommand
            dbAdapter = New Odbc.OdbcDataAdapter
        End If

        Dim strSelect As String
        ' One log list is shared by every licence row in this run.
        Dim conversionLogs As New List(Of ConversionLog)

        conversionCommand.Connection = conSrc
        sqlCommand.Connection = sqlDestConnection
        strSelect = "SELECT * FROM " & marriageLicensesTable

        conversionCommand.CommandText = strSelect

        dbAdapter.SelectCommand = conversionCommand
        dbAdapter.Fill(marriageLicenseTable)

        intCnt = marriageLicenseTable.Rows.Count
        statusLog = New Status(intCnt)

        ' This check must give the same answer as the earlier one, because the reader cast has to
        ' match the command type created there.
        If frmMain.radDb.Checked = True Then

            Dim marriageLicenseReader As OleDb.OleDbDataReader = conversionCommand.executeReader()

            Do While (marriageLicenseReader.Read = True And
                frmMain.CheckBoxCancel.Checked = False)

                statusLog.incrementCount()

                ProcessMarriageLicense(marriageLicenseReader,
                                               sqlDestConnection,
                                               statusLog,
                                               conversionLogs)

            Loop

            marriageLicenseReader.Close()
        Else
            Dim marriageReader As Odbc.OdbcDataReader = conversionCommand.executeReader()

            Do While (marriageReader.Read = True And
                                frmMain.CheckBoxCancel.Checked = False)

                statusLog.incrementCount()

                ProcessMarriageLicense(marriageReader,
                                               sqlDestConnection,
                                               statusLog,
                                               conversionLogs)

            Loop

            marriageReader.Close()
        End If

        conversionCommand.Dispose()
        sqlCommand.Dispose()
    End Sub
End Module
