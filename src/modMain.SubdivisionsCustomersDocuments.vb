' Converts subdivisions, customers and documents from an OLE DB source into the destination store
' through DataController. Each Convert routine builds a SELECT on its source table and counts the
' rows to size a Status progress tracker. It then runs the same command as a data reader and hands
' each row to a Process routine until the rows run out or the form's cancel box is checked.
' Process routines pass fields through validators, insert the validated object and store any
' ConversionLog entries. Insert failures are written with WriteConversionLog instead of being
' thrown, so one bad row does not stop the loop.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports ConversionStorage
Imports ConversionStorage.Domain

Partial Module modMain

#Region "Subdivision Methods"
    ''' <summary>
    ''' The source table is read twice: once into a DataTable only to get the row count for the
    ''' progress bar, and again through a reader for the per-row work. The source command and
    ''' adapter are typed as Object, so their members are bound at run time.
    ''' </summary>
    Public Sub ConvertSubdivisions(ByVal conSrc As Object,
                              ByVal sqlDestConnection As SqlConnection)

        Dim dt As New DataTable
        Dim sqlDestCommand As New SqlCommand

        Dim oleSrcCommand, oleDataAdapter As Object
        Dim rowCount As Integer
        Dim statusBar As Status
        Dim strTableName As String = String.Empty
        Dim strCommand As String = String.Empty

        oleSrcCommand = New OleDbCommand
        oleDataAdapter = New OleDbDataAdapter

        '1ST STEP IS TO BUILD SUBDIVISION LIST

        strTableName = subdivisionsTable

        oleSrcCommand.Connection = conSrc
        sqlDestCommand.Connection = sqlDestConnection

        strCommand = "SELECT * FROM " & strTableName & " ORDER BY SUBDIVNA"
        oleSrcCommand.CommandText = strCommand

        oleDataAdapter.SelectCommand = oleSrcCommand
        ' Fill leaves a connection in the state it found it, so conSrc must already be open for
        ' the ExecuteReader call below to succeed.
        oleDataAdapter.Fill(dt)

        rowCount = dt.Rows.Count
        statusBar = New Status(rowCount)

        Dim drSD As OleDbDataReader = oleSrcCommand.executeReader()

        ' Because And evaluates both sides, Read advances before the cancel flag is tested, and a
        ' cancelled loop exits without processing that row.
        While drSD.Read And frmMain.CheckBoxCancel.Checked = False
            statusBar.incrementCount()
            ProcessSubdivisions(drSD, sqlDestConnection, statusBar)
        End While
        drSD.Close()

        sqlDestCommand.Dispose()
        oleSrcCommand.Dispose()
    End Sub

    ''' <summary>
    ''' The name is set before the code, and both setters can add entries to validConversionLogs.
    ''' The list is local, so each subdivision's log entries are stored on their own and only when
    ''' at least one exists.
    ''' </summary>
    Public Sub ProcessSubdivisions(ByVal dr As Object, ByVal sqlDestConnection As SqlConnection, ByVal status As Status)

        Dim validConversionLogs As New List(Of ConversionLog)
        Dim conversionLog As New ConversionLog() With {.DocNumber = "",
                                                      .ConversionSection = ConversionSections.Subdivisions.ToString}

        Dim valSub As New SubdivisionsValidator

        Dim subdivisionDescription As String = GetDataField(dr, subdivNameField)
        valSub.setSubdivisionName(subdivisionDescription, True, validConversionLogs, conversionLog)
        status.UpdateStatus("Converting Subdivisions: " & subdivisionDescription)

        Dim subdivisionCode As String = GetDataField(dr, subdivCodeField)
        valSub.setSubdivisionCode(subdivisionCode, True, validConversionLogs, conversionLog)

        Dim newSubdivision As Subdivision = valSub.Validate()
        InsertSubdivision(newSubdivision)

        If validConversionLogs.Any Then
            ConversionStorage.DataController.ConversionLogProvider.StoreConversionLogs(validConversionLogs)
        End If
    End Sub

    ''' <summary>
    ''' Errors are logged with record number 0 and empty document fields, and the inner exception
    ''' text is included only when one exists.
    ''' </summary>
    Public Sub InsertSubdivision(ByVal subdivision As Subdivision)

        Try

            DataController.Subdivisions.StoreSubdivision(subdivision)

        Catch ex As Exception
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, _
                             ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred writing subdivision", _
                             ConversionSections.Subdivisions.ToString, EventType.Exception.ToString)
        End Try
    End Sub

#End Region

#Region "Customer Methods"
    ''' <summary>
    ''' Unlike subdivisions, the rows are not ordered, and they are processed only when the radDb
    ''' option is selected; otherwise only the count is taken. One log list is shared by every row.
    ''' </summary>
    Public Sub ConvertCustomers(ByVal conSrc As Object,
                            ByVal sqlDestConnection As SqlConnection)

        Dim dt As New DataTable
        Dim sqlDestCommand As New SqlCommand
        Dim oleSrcCommand, oleDataAdapter As Object
        Dim rowCount As Integer
        Dim statusBar As Status
        Dim strCommand As String = String.Empty
        Dim strTableName As String = String.Empty

        oleSrcCommand = New OleDbCommand
        oleDataAdapter = New OleDbDataAdapter

        strTableName = customersTable

        oleSrcCommand.Connection = conSrc
        sqlDestCommand.Connection = sqlDestConnection

        strCommand = "SELECT * FROM " & strTableName
        oleSrcCommand.CommandText = strCommand

        oleDataAdapter.SelectCommand = oleSrcCommand
        oleDataAdapter.Fill(dt)

        rowCount = dt.Rows.Count
        statusBar = New Status(rowCount)
        If frmMain.radDb.Checked Then

            Dim customerLogs As New List(Of ConversionLog)
            Dim drSD As OleDbDataReader = oleSrcCommand.executeReader()
            While drSD.Read And frmMain.CheckBoxCancel.Checked = False
                statusBar.incrementCount()
                ProcessCustomers(drSD, sqlDestConnection, statusBar, customerLogs)
            End While
            drSD.Close()

        End If

        oleSrcCommand.Dispose()
        sqlDestCommand.Dispose()
    End Sub

    ''' <summary>
    ''' The whole body sits in one Try, so any failure while cleaning, validating or inserting logs
    ''' a message naming the raw DELIVER_TO value, and the caller's loop moves on to the next row.
    ''' </summary>
    Public Sub ProcessCustomers(ByVal dataReader As Object,
                                  ByVal con As SqlConnection, ByVal status As Status, logs As List(Of ConversionLog))
        Dim validator As New CustomersValidator()
        Dim conversionLog As New ConversionLog With {.DocNumber = String.Empty, .ConversionSection = ConversionSections.Customers.ToString}

        Dim companyName As String = String.Empty
        Try
            Dim tempCustomerName As String = GetDataField(dataReader, "DELIVER_TO")
            ' The uncleaned name is kept before CleanText runs, so the error message can name the
            ' customer even if cleaning throws.
            companyName = tempCustomerName

            tempCustomerName = Cleaner.CleanText(tempCustomerName, logs, conversionLog)

            validator.SetName(tempCustomerName)
            status.UpdateStatus("Converting customer " & tempCustomerName)

            Dim address1 As String = GetDataField(dataReader, "ADDRESS")
            address1 = Cleaner.CleanText(address1, logs, conversionLog)

            validator.SetAddress1(address1)

            Dim address2 As String = GetDataField(dataReader, "ADDRESS2")
            address2 = Cleaner.CleanText(address2, logs, conversionLog)

            validator.SetAddress2(address2)

            Dim city As String = GetDataField(dataReader, "City")
            city = Cleaner.CleanText(city, logs, conversionLog)
            ' Replace makes a single pass, so a run of four spaces still leaves two. The split
            ' below ignores this because it drops empty entries, but the fallback branches pass
            ' the whole string as the city.
            city = city.Replace("  ", " ")
            Dim cityArray As String() = city.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' The token count and the last token decide the split. With "PINE HILL ST 12345" (4
            ' tokens, last numeric) the city is "PINE HILL", the state "ST" and the zip "12345".
            ' "CITY ST 12345-6789" (3 tokens, last has a dash) splits the same way. If the last
            ' token is neither numeric nor dashed, the whole text becomes the city.
            If cityArray.Length = 3 Then
                If IsNumeric(cityArray(2)) Or cityArray(2).Contains("-") Then
                    validator.SetCity(cityArray(0))
                    validator.SetState(cityArray(1))
                    validator.SetZip(cityArray(2))
                Else
                    validator.SetCity(city)
                End If
            ElseIf cityArray.Length = 4 Then
                If IsNumeric(cityArray(3)) Or cityArray(3).Contains("-") Then
                    validator.SetCity(cityArray(0) & " " & cityArray(1))
                    validator.SetState(cityArray(2))
                    validator.SetZip(cityArray(3))
                Else
                    validator.SetCity(city)
                End If
            ElseIf cityArray.Length = 2 Then
                validator.SetCity(cityArray(0))
                validator.SetState(cityArray(1))
            ElseIf cityArray.Length = 5 Then
                If IsNumeric(cityArray(4)) Or cityArray(4).Contains("-") Then
                    validator.SetCity(cityArray(0) & " " & cityArray(1) & " " & cityArray(2))
                    validator.SetState(cityArray(3))
                    validator.SetZip(cityArray(4))
                Else
                    validator.SetCity(city)
                End If
            Else
                validator.SetCity(city)
            End If

            Dim externalID As String = GetDataField(dataReader, "CUST_NUMB")
            externalID = Cleaner.CleanText(externalID, logs, conversionLog)
            validator.SetExternalID(externalID)

            Dim customer As Customer = validator.Validate()
            ' The id returned by InsertCustomer is not used here.
            InsertCustomer(con, customer)

            ' The shared list is cleared after each store so entries are not saved again with
            ' later rows. If an exception skips this step, entries already added stay in the list
            ' and are stored with the next row that succeeds.
            If logs.Any Then
                DataController.ConversionLogProvider.StoreConversionLogs(logs)
                logs.Clear()
            End If

        Catch ex As Exception
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, _
                                ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred processing customer record for " & companyName, _
                                ConversionSections.Customers.ToString, EventType.Exception.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the id that GlobalMethods.GetNewRecordID reports for the Customers table after the
    ''' store. It returns 0 when storing or the id lookup throws, so 0 marks a failed insert.
    ''' </summary>
    Public Function InsertCustomer(ByVal sqlConnection As SqlConnection, ByVal customer As Customer) As Integer
        Try
            DataController.Customers.StoreCustomer(customer)

            Dim customerID As Integer = GlobalMethods.GetNewRecordID(sqlConnection, "Customers")
            Return customerID

        Catch ex As Exception
            WriteConversionLog(0, String.Empty, String.Empty, String.Empty, _
                               ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred writing customer record", _
                               ConversionSections.Customers.ToString, EventType.Exception.ToString)
            Return 0
        End Try
    End Function
#End Region

#Region "Document Methods"
    ''' <summary>
    ''' The instrument map is built first and shared, with one log list, across every document row.
    ''' Rows are read in REC_DATE then DOC_NUMB order and processed only when radDb is selected.
    ''' </summary>
    Public Sub ConvertDocuments(ByVal conSrc As Object, ByVal sqlDestConnection As SqlConnection)
        Dim dt As New DataTable
        Dim sqlDestCommand As New SqlCommand
        Dim oleSrcCommand, countSrcCommand, oleDataAdapter As Object

        Dim validConversionLogs As New List(Of ConversionLog)
        Dim conversionLog As New ConversionLog
        Dim strTableName As String = String.Empty
        Dim strCommand As String
        Dim rowCount As Integer = 0

        oleSrcCommand = New OleDbCommand
        countSrcCommand = New OleDbCommand
        oleDataAdapter = New OleDbDataAdapter

        strTableName = documentsTable

        oleSrcCommand.Connection = conSrc
        countSrcCommand.Connection = conSrc

        sqlDestCommand.Connection = sqlDestConnection

        '1ST STEP IS TO BUILD INSTRUMENT LIST
        Dim instrumentTypeMap As Dictionary(Of Decimal, String) = loadInstrumentsMappingFile(oleSrcCommand, oleDataAdapter)
        ' This must follow loadInstrumentsMappingFile, because that function overwrites
        ' CommandText on the same command object.
        strCommand = "SELECT * FROM " & strTableName & " ORDER BY REC_DATE, DOC_NUMB "
        oleSrcCommand.CommandText = strCommand

        'Get source table record count
        If (ApplicationDeployment.IsNetworkDeployed = True) Or (Not frmMain.chkDataTable.Checked) Then

            strCommand = "SELECT COUNT(*) FROM " & strTableName
            countSrcCommand.CommandText = strCommand
            ' The scalar is joined with an empty string so Val can parse it as text; a count of
            ' 1500 becomes 1500.
            rowCount = Val(countSrcCommand.ExecuteScalar & "")

        Else

            oleDataAdapter.SelectCommand = oleSrcCommand
            ' A timeout of 0 lets the full-table Fill wait with no time limit.
            oleDataAdapter.SelectCommand.CommandTimeout = 0
            oleDataAdapter.Fill(dt)

            rowCount = dt.Rows.Count
        End If

        Dim statusBar As New Status(rowCount)

        If frmMain.radDb.Checked Then
            Dim drDocs As OleDbDataReader = oleSrcCommand.executeReader()
            While drDocs.Read And frmMain.CheckBoxCancel.Checked = False
                statusBar.incrementCount()
                ProcessDocumentRecords(drDocs, sqlDestConnection, sqlDestCommand, statusBar, validConversionLogs, instrumentTypeMap)
            End While
            drDocs.Close()
        End If

        sqlDestCommand.Dispose()
        oleSrcCommand.Dispose()
        countSrcCommand.Dispose()

    End Sub

    ''' <summary>
    ''' Maps each numeric DOC_TYPE to its DOC_NAME with spaces turned into hyphens, with key 13
    ''' added before the table is read. Dictionary.Add throws on a duplicate key, so a DOC_TYPE of
    ''' 13 or a repeated type in the table raises an exception that is not caught here.
    ''' </summary>
    Public Function loadInstrumentsMappingFile(ByVal oleSrcCommand As OleDbCommand, ByVal oleDataAdapter As OleDbDataAdapter) As Dictionary(Of Decimal, String)
        Dim instrumentTypeMap As New Dictionary(Of Decimal, String)

        Dim dt As New DataTable

        '1ST STEP IS TO BUILD doclinks LIST
        instrumentTypeMap.Add(13, "13")

        Dim strCommand As String = "SELECT DOC_TYPE, DOC_NAME FROM " & instrumentsMappingTable & " ORDER BY DOC_TYPE"
        oleSrcCommand.CommandText = strCommand

        'fill instrument list with table data and convert to human readable
        Dim drType As OleDbDataReader = oleSrcCommand.executeReader()

        Dim counter As Integer = 0
        While drType.Read
            counter += 1
            ' CDec accepts numeric or numeric-text values. For a row with DOC_NAME "DEED OF
            ' TRUST", the stored value is "DEED-OF-TRUST".
            Dim tempDecimal As Decimal = CDec(drType("DOC_TYPE")) 'DOC_TYPE
            Dim tempDocType As String = CStr(drType("DOC_NAME"))  'DOC_NAME

            tempDocType = tempDocType.Replace(" ", "-")
            instrumentTypeMap.Add(tempDecimal, tempDocType)
        End While

        ' The reader is closed before returning so the caller can run its main query on the same
        ' command.
        drType.Close()

        Return instrumentTypeMap
    End Function
#End Region

End Module
