' Converts legal-description data from an OLE DB source into the destination store, one source row
' at a time. ConvertPropertyLegals and ConvertLegalRemarks each read a source table ordered by
' DOC_NUMB, size a Status progress counter, and pass each row to a matching Process routine until
' rows run out or the cancel box on frmMain is checked. Each Process routine looks up the
' destination document ID from the row's document number and skips the row when that ID is not
' positive. Township rows build a Legal through LegalsValidator, remark rows store notes-only
' legals, and property rows copy INDX_LINE into the document's notes. An exception in one row is
' logged and the loop goes on to the next row.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports ConversionStorage.DataController
Imports ConversionStorage.Domain

Partial Module modMain

    ''' <summary>
    ''' Builds at most one Legal from one source row. Each non-blank field is passed to the
    ''' validator and sets legalRecordAdded. The legal is validated and stored only when at least
    ''' one field was present. Messages the validator collects in convLogList are saved after the
    ''' Try block.
    ''' </summary>
    Public Sub ProcessTownshipLegalRecords(dataReader As Object, sqlDestConnection As SqlConnection, status As Status)


        Dim masterDocID As Integer = 0
        Dim masterDocNumber As String = String.Empty
        Dim convLog As New ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Legals.ToString}
        Dim convLogList As New List(Of ConversionLog)

        Try
            masterDocNumber = GetDataField(dataReader, legalDocKeyField)
            status.UpdateStatus("Converting Twn Legals for doc#  " & masterDocNumber, False)
            ' A document ID of zero or less means no matching destination document, so the whole
            ' row is skipped without a log entry.
            masterDocID = GetDocID(sqlDestConnection, masterDocNumber)
            Dim legalRecordAdded As Boolean = False
            If masterDocID > 0 Then
                convLog.DocNumber = masterDocNumber
                convLog.DocID = masterDocID
                Dim legalsValid As New LegalsValidator
                legalsValid.setDocID(masterDocID)

                Dim twnShipString As String = GetDataField(dataReader, legalTownshipField)
                Dim twnShipDirString As String = GetDataField(dataReader, legalTownshipDirField)
                If Not String.IsNullOrWhiteSpace(twnShipString) Then
                    legalRecordAdded = True
                    ' The direction is appended with no separator, so township "12" and direction
                    ' "N" are passed as "12N". A blank number skips the pair even when a direction
                    ' is present.
                    legalsValid.setTwp(twnShipString & twnShipDirString, convLogList, convLog)
                End If

                Dim rangeString As String = GetDataField(dataReader, legalRangeField)
                Dim rangeDirString As String = GetDataField(dataReader, legalRangeDirField)
                If Not String.IsNullOrWhiteSpace(rangeString) Then
                    legalRecordAdded = True
                    legalsValid.setRange(rangeString & rangeDirString, convLogList, convLog)
                End If

                Dim sectionString As String = GetDataField(dataReader, legalSectionField)
                If Not String.IsNullOrWhiteSpace(sectionString) Then
                    legalRecordAdded = True
                    legalsValid.setSection(sectionString, convLogList, convLog)
                End If

                Dim tractString As String = GetDataField(dataReader, legalTractField)
                If Not String.IsNullOrWhiteSpace(tractString) Then
                    legalRecordAdded = True
                    ' The tract value is stored in the legal's Custom1 slot.
                    legalsValid.setCustom1(tractString, convLogList, convLog)
                End If

                Dim twnshipMemo As String = GetDataField(dataReader, legalTownshipNotesField)
                If Not String.IsNullOrWhiteSpace(twnshipMemo) Then
                    legalRecordAdded = True
                    legalsValid.setNotes(GetDataField(dataReader, legalTownshipNotesField))
                End If


                ' The new legal is numbered one above the value getLegalSort returns for this
                ' document, so a return of 2 gives sort 3. This lookup runs even when no legal is
                ' stored below.
                Dim legalSort As Integer = getLegalSort(sqlDestConnection, masterDocID)
                legalsValid.setLegalSort(legalSort + 1)

                Dim quarterSection As String = GetDataField(dataReader, legalQuarterSectionField)
                Dim sixteenSection As String = GetDataField(dataReader, legalSixteenSectionField)
                Dim sixtyFourthSection As String = GetDataField(dataReader, legalSixtyForthSectionField)
                ' The parts are joined smallest first and only the outer whitespace is trimmed.
                ' Sixty-fourth "F", sixteenth "S" and quarter "Q" give "FSQ", while blanks inside
                ' the joined text are kept.
                Dim smallSiteTxt = (sixtyFourthSection & sixteenSection & quarterSection).Trim
                If Not String.IsNullOrWhiteSpace(smallSiteTxt) Then
                    legalRecordAdded = True
                    legalsValid.setLegal(smallSiteTxt, convLogList, convLog)
                End If

                ' If every field was blank, nothing is validated or stored, so empty rows add no
                ' legal.
                If legalRecordAdded Then
                    Dim legal As Legal = legalsValid.Validate()
                    ConversionStorage.DataController.legals.StoreLegal(legal)
                End If
            End If
        Catch ex As Exception
            ' masterDocID is still 0 here when the failure happened before or during the ID
            ' lookup.
            ConversionLogWriter.LogException(masterDocID, masterDocNumber, GlobalMethods.ConversionSections.Legals, "Exception occurred while writing legal record", ex, GlobalMethods.EventType.Exception)
        End Try
        ' This runs after the Try block, so messages gathered before an exception are still
        ' stored.
        If convLogList.Any Then
            ConversionLogProvider.StoreConversionLogs(convLogList)
        End If
    End Sub

    ''' <summary>
    ''' Walks the property legal table and sends each row to ProcessPropertyLegalRecords.
    ''' </summary>
    Public Sub ConvertPropertyLegals(conSrc As Object, sqlDestConnection As SqlConnection)
        Dim convDataTable As New DataTable
        Dim destComm As New SqlClient.SqlCommand

        Dim tableName As String = String.Empty
        Dim oleDBSelString As String
        Dim numRecs As Integer = 0

        Dim oleDBCommand As Object = New OleDbCommand
        Dim oleDbCountCommand As Object = New OleDbCommand
        Dim oleDbDataAdapter As Object = New OleDbDataAdapter

        tableName = legalPropertyTable
        oleDBCommand.Connection = conSrc
        oleDbCountCommand.Connection = conSrc

        destComm.Connection = sqlDestConnection

        ' The rows are ordered by DOC_NUMB, so all rows for one document are processed one after
        ' another.
        oleDBSelString = "SELECT * FROM " & tableName & " ORDER BY DOC_NUMB"
        oleDBCommand.CommandText = oleDBSelString

        ' Counting the DataTable is very much faster than counting the DB
        If (ApplicationDeployment.IsNetworkDeployed = True) Or (frmMain.chkDataTable.Checked = False) Then
            ' Val of the scalar joined to "" turns a null count into 0 instead of throwing.
            oleDbCountCommand.CommandText = String.Concat("SELECT COUNT(*) FROM ", tableName)
            numRecs = Val(oleDbCountCommand.ExecuteScalar & "")
        Else
            ' This path loads the whole table into memory only to count it. A CommandTimeout of 0
            ' lets the fill run without a time limit. The reader below runs the same query again
            ' for processing.
            oleDbDataAdapter.SelectCommand = oleDBCommand
            oleDbDataAdapter.SelectCommand.CommandTimeout = 0
            oleDbDataAdapter.Fill(convDataTable)
            numRecs = convDataTable.Rows.Count
        End If

        Dim status As New Status(numRecs)
        Dim dataReader As OleDbDataReader

        dataReader = oleDBCommand.executeReader

        ' Because And evaluates both sides, Read advances the reader even when cancel is checked;
        ' that row is not processed and the loop ends.
        Do While dataReader.Read() And frmMain.CheckBoxCancel.Checked() = False
            status.incrementCount()
            ProcessPropertyLegalRecords(dataReader, sqlDestConnection, status)
        Loop

        dataReader.Close()

        oleDBCommand.Dispose()
        destComm.Dispose()
    End Sub

    ''' <summary>
    ''' Writes the row's INDX_LINE text into the notes of the existing destination document and
    ''' creates no legal.
    ''' </summary>
    Public Sub ProcessPropertyLegalRecords(dataReader As Object, sqlDestConnection As SqlConnection, status As Status)


        Dim masterDocID As Integer = 0
        Dim masterDocNumber As String = String.Empty
        Dim convLog As New ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Legals.ToString}
        Dim convLogList As New List(Of ConversionLog)

        Try
            masterDocNumber = GetDataField(dataReader, legalDocKeyField)
            status.UpdateStatus("Converting prop legals for doc#  " & masterDocNumber, False)

            masterDocID = GetDocID(sqlDestConnection, masterDocNumber)

            If masterDocID > 0 Then
                convLog.DocNumber = masterDocNumber
                convLog.DocID = masterDocID

                status.UpdateStatus("Updating Notes for doc#  " & masterDocNumber, False)

                Dim indxLine As String = GetDataField(dataReader, "INDX_LINE")
                If Not String.IsNullOrWhiteSpace(indxLine) Then
                    Dim docInstrumentID As Integer = GetDocInstrumentID(sqlDestConnection, masterDocID)
                    Dim foundDoc As Document = ConversionStorage.DataController.Documents.GetDocument(masterDocNumber, 1)
                    ' The notes are replaced, not appended. When several rows share a document
                    ' number, the last row read sets the final notes.
                    foundDoc.Notes = indxLine
                    ConversionStorage.DataController.Documents.UpdateDocument(foundDoc)
                End If
            End If
        Catch ex As Exception
            ConversionLogWriter.LogException(masterDocID, masterDocNumber, GlobalMethods.ConversionSections.Legals, "Exception occurred while writing legal record", ex, GlobalMethods.EventType.Exception)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as ConvertPropertyLegals, but it reads the legal remarks table and sends each row
    ''' to ProcessLegalRemarksRecords.
    ''' </summary>
    Public Sub ConvertLegalRemarks(conSrc As Object, sqlDestConnection As SqlConnection)
        Dim convDataTable As New DataTable
        Dim destComm As New SqlClient.SqlCommand

        Dim tableName As String = String.Empty
        Dim oleDBSelString As String
        Dim numRecs As Integer = 0

        Dim oleDBCommand As Object = New OleDbCommand
        Dim oleDbCountCommand As Object = New OleDbCommand
        Dim oleDbDataAdapter As Object = New OleDbDataAdapter

        tableName = legalRemarksTable
        oleDBCommand.Connection = conSrc
        oleDbCountCommand.Connection = conSrc

        destComm.Connection = sqlDestConnection

        oleDBSelString = "SELECT * FROM " & tableName & " ORDER BY DOC_NUMB"
        oleDBCommand.CommandText = oleDBSelString

        ' Counting the DataTable is very much faster than counting the DB
        If (ApplicationDeployment.IsNetworkDeployed = True) Or (frmMain.chkDataTable.Checked = False) Then
            oleDbCountCommand.CommandText = String.Concat("SELECT COUNT(*) FROM ", tableName)
            ' As in ConvertPropertyLegals, a null count becomes 0 through Val.
            numRecs = Val(oleDbCountCommand.ExecuteScalar & "")
        Else
            oleDbDataAdapter.SelectCommand = oleDBCommand
            oleDbDataAdapter.SelectCommand.CommandTimeout = 0
            oleDbDataAdapter.Fill(convDataTable)
            numRecs = convDataTable.Rows.Count
        End If

        Dim status As New Status(numRecs)
        Dim dataReader As OleDbDataReader

        dataReader = oleDBCommand.executeReader

        ' The cancel check is made before each row, and the rows left after a cancel are never
        ' processed.
        Do While dataReader.Read() And frmMain.CheckBoxCancel.Checked() = False
            status.incrementCount()
            ProcessLegalRemarksRecords(dataReader, sqlDestConnection, status)
        Loop

        dataReader.Close()

        oleDBCommand.Dispose()
        destComm.Dispose()
    End Sub
    ''' <summary>
    ''' Turns each non-blank INDX_LINE into its own notes-only Legal for the matching document.
    ''' Several rows for one document therefore add several legals instead of replacing one another.
    ''' </summary>
    Public Sub ProcessLegalRemarksRecords(dataReader As Object, sqlDestConnection As SqlConnection, status As Status)

        Dim masterDocID As Integer = 0
        Dim masterDocNumber As String = String.Empty
        Dim convLog As New ConversionLog With {.ConversionSection = GlobalMethods.ConversionSections.Legals.ToString}
        Dim convLogList As New List(Of ConversionLog)

        Try
            masterDocNumber = GetDataField(dataReader, legalDocKeyField)
            status.UpdateStatus("Converting leg remarks for doc# " & masterDocNumber, False)

            masterDocID = GetDocID(sqlDestConnection, masterDocNumber)

            If masterDocID > 0 Then
                convLog.DocNumber = masterDocNumber
                convLog.DocID = masterDocID

                Dim indxLine As String = GetDataField(dataReader, "INDX_LINE")
                If Not String.IsNullOrWhiteSpace(indxLine) Then
                    Dim legalsValid As New LegalsValidator
                    legalsValid.setDocID(masterDocID)
                    legalsValid.setNotes(indxLine)
                    ' Each remark is appended after the document's existing legals: if
                    ' getLegalSort returns 0, this legal gets sort 1, and the next remark for the
                    ' same document gets sort 2.
                    Dim legalSort As Integer = getLegalSort(sqlDestConnection, masterDocID)
                    legalsValid.setLegalSort(legalSort + 1)

                    Dim legal As Legal = legalsValid.Validate()
                    ConversionStorage.DataController.legals.StoreLegal(legal)
                End If
            End If
        Catch ex As Exception
            ' The message text matches the township routine's, so the Legals section value alone
            ' does not show which routine failed.
            ConversionLogWriter.LogException(masterDocID, masterDocNumber, GlobalMethods.ConversionSections.Legals, "Exception occurred while writing legal record", ex, GlobalMethods.EventType.Exception)
        End Try
    End Sub
End Module
