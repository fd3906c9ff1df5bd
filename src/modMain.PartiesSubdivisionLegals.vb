' Copies grantor, grantee, subdivision-legal and township-legal rows from an OLE DB source into
' destination records. Each Convert routine runs `SELECT *` on its source table ordered by
' DOC_NUMB and works out a row count for a Status progress object. It then hands each row to a
' Process routine until the reader ends or the cancel checkbox on frmMain is checked. The Process
' routines shown look up the destination document ID, pass the row's fields through a validator,
' store the result and flush the row's ConversionLog entries.
Imports System.Data.OleDb
Imports ConversionStorage.DataController
Imports System.Deployment.Application
Imports ConversionStorage.Domain

Partial Module modMain


    'PARTY VARIABLES

    ' LEGAL Variables


    Public Function InsertDocRecord(ByVal con As SqlClient.SqlConnection, ByVal document As Document) As Integer

        ' StoreDocument runs first, and GetNewRecordID then reads an ID back for the Documents
        ' table on the same destination connection; both steps share one Try, so a failure in
        ' either is logged and ends in the return of 0 below.
        Try
            Documents.StoreDocument(document)
            Return (GetNewRecordID(con, "Documents"))

        Catch ex As Exception
            WriteConversionLog(0, document.DocNumber, String.Empty, String.Empty, ex.Message, If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, String.Empty), "Exception occurred writing document record", ConversionSections.Documents.ToString, EventType.Exception.ToString)
        End Try

        ' Reached only after an exception, so a 0 result tells the caller no document ID is
        ' available.
        Return (0)

    End Function
    ''' <summary>
    ''' Runs two passes in a fixed order, grantors then grantees, and both passes share one log list
    ''' and one destination connection.
    ''' </summary>
    Public Sub ConvertParties(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)

        Dim sSourceData As String
        Dim srcTable As String
        Dim cmd As Object
        Dim cmdRowCount As Object
        Dim da As Object
        Dim dt As DataTable
        Dim cmdRecordCount As New SqlClient.SqlCommand
        Dim sRowCount As String
        Dim rowCount As Integer
        Dim dr As OleDbDataReader
        Dim progressStatus As Status
        ' Every ProcessParties call stores and then clears this list, so between rows it is empty
        ' and it only ever holds the current row's entries.
        Dim logsList As New List(Of ConversionLog)


        sSourceData = String.Empty
        srcTable = String.Empty
        rowCount = 0

        dt = New DataTable
        cmd = New OleDbCommand
        cmdRowCount = New OleDbCommand
        da = New OleDbDataAdapter

        '========= Get Grantor records =======
        srcTable = grantorsTable

        cmd.Connection = conSrc
        cmdRowCount.Connection = conSrc
        cmdRecordCount.Connection = sqlDestConnection

        sSourceData = "SELECT * FROM " & srcTable & " ORDER BY DOC_NUMB "
        cmd.CommandText = sSourceData

        ' With network deployment or the data-table option unchecked, a COUNT(*) scalar gives the
        ' total. Otherwise the whole table is filled into dt only to count its rows, and dt is not
        ' read again. Appending "" before Val turns a null scalar into 0.
        If ApplicationDeployment.IsNetworkDeployed = True Or frmMain.chkDataTable.Checked = False Then

            sRowCount = "SELECT COUNT(*) FROM " & srcTable
            cmdRowCount.CommandText = sRowCount
            rowCount = Val(cmdRowCount.ExecuteScalar & "")
        Else

            da.SelectCommand = cmd
            da.SelectCommand.CommandTimeout = 0  '--No timeout - potentially very long-running query...
            da.Fill(dt)
            rowCount = dt.Rows.Count
        End If


        progressStatus = New Status(rowCount)

        ' The reader runs its own query on the same command, apart from any DataTable fill, so
        ' rows are streamed a second time in DOC_NUMB order.
        dr = cmd.executeReader

        ' And evaluates both sides, so Read is called before the cancel flag is tested; on cancel,
        ' the row just read is left unprocessed.
        While dr.Read And Not frmMain.CheckBoxCancel.Checked

            progressStatus.incrementCount()
            ProcessParties(dr, sqlDestConnection, PartiesValidator.PartyType.Grantor, progressStatus, logsList)
        End While
        dr.Close()

        'GRANTEES
        '======================================================================================================
        '========= Get Grantee records =======
        cmd = New OleDbCommand
        ' The grantee pass gets a fresh command, adapter and DataTable, but it reuses cmdRowCount,
        ' which is still bound to conSrc from the grantor pass.
        da = New OleDbDataAdapter
        srcTable = granteesTable
        dt = New DataTable

        cmd.Connection = conSrc
        cmdRecordCount.Connection = sqlDestConnection

        sSourceData = "SELECT * FROM " & srcTable & " ORDER BY DOC_NUMB"
        cmd.CommandText = sSourceData

        If ApplicationDeployment.IsNetworkDeployed = True Or frmMain.chkDataTable.Checked = False Then

            sRowCount = "SELECT COUNT(*) FROM " & srcTable

            cmdRowCount.CommandText = sRowCount
            rowCount = Val(cmdRowCount.ExecuteScalar & "")
        Else


            da.SelectCommand = cmd
            da.SelectCommand.CommandTimeout = 0  '--No timeout - potentially very long-running query...
            da.Fill(dt)
            rowCount = dt.Rows.Count
        End If

        progressStatus = New Status(rowCount)

        dr = cmd.executeReader

        While dr.Read And Not frmMain.CheckBoxCancel.Checked

            progressStatus.incrementCount()
            ProcessParties(dr, sqlDestConnection, PartiesValidator.PartyType.Grantee, progressStatus, logsList)
        End While
        dr.Close()
        cmd.Dispose()
        cmdRecordCount.Dispose()

    End Sub

    ''' <summary>
    ''' Turns one source row into at most one Party, tagged Grantor or Grantee by the caller.
    ''' </summary>
    Public Sub ProcessParties(ByVal dataReader As Object, ByVal sqlDestConnection As SqlClient.SqlConnection, ByVal partyType As PartiesValidator.PartyType, ByVal status As Status, ByVal logsList As List(Of ConversionLog))
        Dim partyValidator As PartiesValidator = New PartiesValidator
        Dim docID As Integer
        Dim validatedParty As Party
        Dim logEntry As New ConversionLog
        logEntry.ConversionSection = ConversionSections.Parties.ToString
        Dim exLogEntry As ConversionLog
        Dim docKey As String = String.Empty
        Try
            ' With no key field configured, docKey stays empty and docID stays 0, and the party is
            ' still built with document ID 0.
            If Not String.IsNullOrEmpty(sPartyDocKeyField) Then
                docKey = Trim(dataReader(sPartyDocKeyField))
                docID = GetKeyId(sqlDestConnection, docKey)
                logEntry.DocNumber = docKey
            End If

            If partyType = PartiesValidator.PartyType.Grantor Then
                status.UpdateStatus("Converting Grantors for doc# " & docKey)
            Else
                status.UpdateStatus("Converting Grantees for doc# " & docKey)
            End If

            partyValidator.setPartyName(GetDataField(dataReader, sPartyNameField), logsList, logEntry)
            ' The new sort is the current value GetPartySort returns for this document and type,
            ' plus one; for example, a current value of 2 gives this party 3, so rows for one
            ' document are numbered in reader order.
            Dim currentSort As Integer = GetPartySort(sqlDestConnection, docID, partyType)
            partyValidator.setSortOrder(currentSort + 1, logsList, logEntry)
            partyValidator.setPartyType(partyType)
            partyValidator.setDocID(docID)

            ' Validate may return Nothing, and then nothing is stored; any problems the setters
            ' found are already in logsList.
            validatedParty = partyValidator.Validate

            If Not validatedParty Is Nothing Then
                Parties.StoreParty(validatedParty)
            End If

        Catch ex As Exception
            ' docID is whatever was set before the failure, so it is 0 if the exception came
            ' before or during GetKeyId.
            exLogEntry = New ConversionLog() With {
                .DocID = docID,
                .DocNumber = logEntry.DocNumber,
                .OriginalValue = String.Empty,
                .NewValue = String.Empty,
                .[Exception] = ex.Message,
                .InnerException = String.Empty,
                .Comment = "Exception occurred writing party record",
                .ConversionSection = ConversionSections.Parties.ToString,
                .Type = EventType.Exception.ToString
            }
            logsList.Add(exLogEntry)
        End Try

        ' Flushing on every row, even after an exception, keeps the shared list from storing the
        ' same entries twice on later rows.
        If logsList.Any Then
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If

    End Sub
    ''' <summary>
    ''' Single pass over the subdivision legal table, following the same counting, reading and
    ''' cancel pattern as the party passes.
    ''' </summary>
    Public Sub ConvertSubDivisionLegals(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)

        Dim sSourceData As String
        Dim srcTable As String
        Dim cmdRecordCount As New SqlClient.SqlCommand
        Dim cmdRowCount As Object
        Dim da As Object
        Dim dt As DataTable

        Dim cmd As Object
        Dim sRowCount As String
        Dim rowCount As Integer
        Dim reader As OleDbDataReader
        Dim progressStatus As Status

        sSourceData = String.Empty
        srcTable = String.Empty
        rowCount = 0

        dt = New DataTable

        '========= Get Subdivision Legal records =======
        cmd = New OleDbCommand
        cmdRowCount = New OleDbCommand
        da = New OleDbDataAdapter
        srcTable = legalSubDivTable

        cmd.Connection = conSrc
        cmdRowCount.Connection = conSrc
        cmdRecordCount.Connection = sqlDestConnection

        sSourceData = "SELECT * FROM " & srcTable & " ORDER BY DOC_NUMB"

        cmd.CommandText = sSourceData

        If ApplicationDeployment.IsNetworkDeployed = True Or frmMain.chkDataTable.Checked = False Then

            sRowCount = "SELECT COUNT(*) FROM " & srcTable

            cmdRowCount.CommandText = sRowCount
            rowCount = Val(cmdRowCount.ExecuteScalar & "")
        Else

            da.SelectCommand = cmd
            da.SelectCommand.CommandTimeout = 0  '--No timeout - potentially very long-running query...
            da.Fill(dt)
            rowCount = dt.Rows.Count


        End If

        progressStatus = New Status(rowCount)

        reader = cmd.executeReader

        While reader.Read And Not frmMain.CheckBoxCancel.Checked
            progressStatus.incrementCount()

            ProcessSubDivLegalRecords(reader, sqlDestConnection, progressStatus)

        End While
        reader.Close()
        cmd.Dispose()
        cmdRecordCount.Dispose()

    End Sub
    ''' <summary>
    ''' Expands one source row's lot range into one Legal per lot; its log list is local and flushed
    ''' at the end.
    ''' </summary>
    Public Sub ProcessSubDivLegalRecords(dataReader As Object, sqlDestConnection As SqlClient.SqlConnection, status As Status)
        Dim docKeyText As String = String.Empty
        Dim docId As Integer = 0
        Dim logEntry As New ConversionLog() With {.ConversionSection = ConversionSections.Legals.ToString}
        Dim logsList As New List(Of ConversionLog)
        Try
            docKeyText = GetDataField(dataReader, legalDocKeyField)
            status.UpdateStatus("Converting Subdiv Legal for doc# " & docKeyText)
            ' A row whose document ID comes back 0 or less is skipped without any log entry.
            docId = GetDocID(sqlDestConnection, docKeyText)
            If docId > 0 Then
                logEntry.DocNumber = docKeyText
                logEntry.DocID = docId

                Dim lowLot, highLot As Integer
                lowLot = 0
                highLot = 0

                ' Convert.ToInt32 on a Decimal rounds to the nearest integer, with ties going to
                ' the even number, so 2.5 gives lot 2 and 3.5 gives lot 4.
                Dim lowLotValue As Decimal = GetDataFieldAsDecimal(dataReader, legalLowLotField, logsList, logEntry)
                If lowLotValue = 0 Then
                    lowLot = 0 'ignore ?
                Else
                    lowLot = Convert.ToInt32(lowLotValue)
                End If

                Dim highLotValue As Decimal = GetDataFieldAsDecimal(dataReader, legalHighLotField, logsList, logEntry)
                ' A missing high lot, or a zero low lot, turns the range into the single low lot.
                If highLotValue = 0 OrElse lowLot = 0 Then
                    highLot = lowLot
                Else
                    highLot = Convert.ToInt32(highLotValue)
                    ' A nonzero decimal can still round to 0; for example, 0.4 becomes 0 and falls
                    ' back to the low lot.
                    If highLot = 0 Then
                        highLot = lowLot
                    End If
                End If

                ' Example: low 5 and high 3 is logged as invalid, and the range shrinks to lot 5
                ' alone.
                If highLot < lowLot Then
                    logsList.Add(ConversionLogWriter.CreateLogEntry(logEntry, "High Lot less than Low Lot using only Low Lot", Nothing, "Low: " & lowLot, "High: " & highLot, EventType.Invalid_HighLot))
                    highLot = lowLot
                End If


                ' Example: low 3 and high 5 stores three legals, for lots 3, 4 and 5. A low lot of
                ' 0 runs the loop once with no lot set.
                For lot As Integer = lowLot To highLot
                    Dim legalValidator As New LegalsValidator
                    legalValidator.setDocID(docId)

                    ' Subdivision, block and notes come from the same source row on every pass, so
                    ' every lot in the range shares them.
                    legalValidator.setSubdivisionID(GetSubIDByCode(sqlDestConnection, GetDataField(dataReader, legalSubdivisionField)))
                    legalValidator.setBlock(GetDataField(dataReader, legalBlockField), logsList, logEntry)
                    If lot > 0 Then legalValidator.setLot(lot.ToString, logsList, logEntry)

                    Dim lotsub As String = GetDataField(dataReader, legalLotSubField)
                    ' The "LotSub: " note is added only when the lot-sub field is not blank, and
                    ' it is set before the description note.
                    If Not String.IsNullOrWhiteSpace(lotsub) Then legalValidator.setNotes("LotSub: " & lotsub)
                    legalValidator.setNotes(GetDataField(dataReader, legalSubDescField))
                    ' The sort is read inside the loop after the previous lot's StoreLegal, so
                    ' each lot is numbered from the value as it stands after the last store.
                    Dim currentLSort As Integer = getLegalSort(sqlDestConnection, docId)
                    legalValidator.setLegalSort(currentLSort + 1)

                    Dim thisLegal As Legal = legalValidator.Validate
                    legals.StoreLegal(thisLegal)
                Next
            End If
        Catch ex As Exception
            ' An exception ends the rest of the lot range; legals already stored for earlier lots
            ' stay in place.
            ConversionLogWriter.LogException(docId, docKeyText, ConversionSections.Legals, "Exception occurred while writing legal record", ex, EventType.Exception)
        End Try
        If logsList.Any Then
            ConversionLogProvider.StoreConversionLogs(logsList)
            logsList.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Township legals follow the same single-pass pattern, and each row goes to
    ''' ProcessTownshipLegalRecords.
    ''' </summary>
    Public Sub ConvertTownshipLegals(ByVal conSrc As Object, ByVal sqlDestConnection As SqlClient.SqlConnection)

        Dim sSourceData As String
        Dim srcTable As String
        Dim cmdRecordCount As New SqlClient.SqlCommand
        Dim cmdRowCount As Object
        Dim da As Object
        Dim dt As DataTable

        Dim cmd As Object
        Dim sRowCount As String
        Dim rowCount As Integer
        Dim reader As OleDbDataReader
        Dim progressStatus As Status

        sSourceData = String.Empty
        srcTable = String.Empty
        rowCount = 0

        dt = New DataTable

        '========= Get Township Legal records =======
        cmd = New OleDbCommand
        cmdRowCount = New OleDbCommand
        da = New OleDbDataAdapter
        srcTable = legalTownshipTable

        cmd.Connection = conSrc
        cmdRowCount.Connection = conSrc
        cmdRecordCount.Connection = sqlDestConnection

        sSourceData = "SELECT * FROM " & srcTable & " ORDER BY DOC_NUMB"
        cmd.CommandText = sSourceData

        If ApplicationDeployment.IsNetworkDeployed = True Or frmMain.chkDataTable.Checked = False Then

            sRowCount = "SELECT COUNT(*) FROM " & srcTable

            cmdRowCount.CommandText = sRowCount
            rowCount = Val(cmdRowCount.ExecuteScalar & "")
        Else


            da.SelectCommand = cmd
            da.SelectCommand.CommandTimeout = 0  '--No timeout - potentially very long-running query...
            da.Fill(dt)
            rowCount = dt.Rows.Count
        End If

        progressStatus = New Status(rowCount)

        reader = cmd.executeReader

        ' As in the other loops, Read runs before the cancel check, so a cancel leaves the row
        ' just read unprocessed.
        While reader.Read And Not frmMain.CheckBoxCancel.Checked
            progressStatus.incrementCount()

            ProcessTownshipLegalRecords(reader, sqlDestConnection, progressStatus)

        End While
        reader.Close()
        cmd.Dispose()
        cmdRecordCount.Dispose()


    End Sub


End Module
