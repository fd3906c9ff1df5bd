Imports System.Data.SqlClient
Imports System.Globalization
Imports ConversionStorage.Domain

''' <summary>
''' Field reading, parsing and destination look-ups shared by every conversion section. Look-ups run
''' on the connection they are given; stores go through DataController.
''' </summary>
Public Module GlobalMethods

    ''' <summary>
    ''' The names are written to ConversionLog.ConversionSection as they stand.
    ''' </summary>
    Public Enum ConversionSections
        Conversion
        Instruments
        Lookups
        Subdivisions
        Customers
        Documents
        Parties
        Legals
        Related
        Images
        Marriage
    End Enum

    ''' <summary>
    ''' Written to ConversionLog.Type, with underscores as spaces.
    ''' </summary>
    Public Enum EventType
        Start_Conversion
        End_Conversion
        Start_Section
        End_Section
        Exception
        Truncation
        Invalid_Date
        Invalid_Entry
        Invalid_Range
        Invalid_Township
        Invalid_HighLot
        Missing_Image
    End Enum

    ''' <summary>
    ''' A source value the conversion cannot use as it stands; the record is logged and skipped.
    ''' </summary>
    Public Class DataFormatException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' The field as trimmed text; "" when no field name is configured or the value is null. A date
    ''' without a time comes back as the date alone.
    ''' </summary>
    Public Function GetDataField(dataReader As Object, fieldName As String) As String
        If String.IsNullOrEmpty(fieldName) Then Return String.Empty
        Dim value As Object = dataReader(fieldName)
        If IsDBNull(value) OrElse value Is Nothing Then Return String.Empty
        Return CStr(value).Trim()
    End Function

    Public Function GetDataFieldAsDecimal(dataReader As Object, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As Decimal
        Return If(ParseDecimal(GetDataField(dataReader, fieldName), fieldName, logs, logTemplate), 0D)
    End Function

    Public Function GetDataFieldAsInteger(dataReader As Object, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As Integer
        Return If(ParseInteger(GetDataField(dataReader, fieldName), fieldName, logs, logTemplate), 0)
    End Function

    ''' <summary>
    ''' True for a non-zero number or for text such as True, Y or Yes; anything else is False.
    ''' </summary>
    Public Function GetDataFieldAsBoolean(dataReader As Object, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As Boolean
        Dim value As String = GetDataField(dataReader, fieldName).ToUpperInvariant()
        If IsNumeric(value) Then Return CDec(value) <> 0
        Return value = "TRUE" OrElse value = "Y" OrElse value = "YES"
    End Function

    ''' <summary>
    ''' Nothing for an empty or unusable value; the unusable one is logged.
    ''' </summary>
    Public Function GetDataFieldAsDate(dataReader As Object, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As Date?
        Return ParseDateTime(GetDataField(dataReader, fieldName), fieldName, logs, logTemplate, format)
    End Function

    ''' <summary>
    ''' DateTime.MinValue stands for an empty or unusable value, which the validators treat as not
    ''' supplied.
    ''' </summary>
    Public Function GetDataFieldAsDateTime(dataReader As Object, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As DateTime
        Return If(GetDataFieldAsDate(dataReader, fieldName, logs, logTemplate, format), DateTime.MinValue)
    End Function

    ''' <summary>
    ''' Nothing for empty text; text that is no number is logged as an invalid entry.
    ''' </summary>
    Public Function ParseDecimal(value As String, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As Decimal?
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        Dim result As Decimal
        If Decimal.TryParse(value, NumberStyles.Number, CultureInfo.CurrentCulture, result) Then Return result
        AddLog(logs, ConversionLogWriter.CreateLogEntry(logTemplate, fieldName & " is not a number", Nothing, value, String.Empty, EventType.Invalid_Entry))
        Return Nothing
    End Function

    Public Function ParseInteger(value As String, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog) As Integer?
        Dim number As Decimal? = ParseDecimal(value, fieldName, logs, logTemplate)
        If number.HasValue AndAlso number.Value = Decimal.Truncate(number.Value) AndAlso Math.Abs(number.Value) <= Integer.MaxValue Then Return CInt(number.Value)
        If number.HasValue Then AddLog(logs, ConversionLogWriter.CreateLogEntry(logTemplate, fieldName & " is not a whole number", Nothing, value, String.Empty, EventType.Invalid_Entry))
        Return Nothing
    End Function

    ''' <summary>
    ''' With a format the text must match it exactly; without one any date the current culture reads
    ''' is taken. Nothing for empty text; an unreadable date is logged.
    ''' </summary>
    Public Function ParseDateTime(value As String, fieldName As String, logs As List(Of ConversionLog), logTemplate As ConversionLog, Optional format As String = "") As DateTime?
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        Dim result As DateTime
        If If(String.IsNullOrEmpty(format), DateTime.TryParse(value, result), DateTime.TryParseExact(value, format, CultureInfo.CurrentCulture, DateTimeStyles.None, result)) Then Return result
        AddLog(logs, ConversionLogWriter.CreateLogEntry(logTemplate, fieldName & " is not a date", Nothing, value, String.Empty, EventType.Invalid_Date))
        Return Nothing
    End Function

    ''' <summary>
    ''' Cuts value to maxLength characters and logs the cut as a Truncation; Nothing becomes "".
    ''' </summary>
    Public Function CheckStringForLengthError(value As String, fieldName As String, maxLength As Integer, logs As List(Of ConversionLog), logTemplate As ConversionLog) As String
        If value Is Nothing Then Return String.Empty
        If value.Length <= maxLength Then Return value
        Dim truncated As String = value.Substring(0, maxLength)
        AddLog(logs, ConversionLogWriter.CreateLogEntry(logTemplate, "Truncating " & fieldName & " to " & maxLength & " characters", Nothing, value, truncated, EventType.Truncation))
        Return truncated
    End Function

    Friend Sub AddLog(logs As List(Of ConversionLog), log As ConversionLog)
        If logs IsNot Nothing Then logs.Add(log)
    End Sub

    ''' <summary>
    ''' The first column of the first row, or 0 when there is none or it is null.
    ''' </summary>
    Private Function GetInteger(con As SqlConnection, sql As String, ParamArray values() As Object) As Integer
        Using cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                DataController.AddParameter(cmd, "@p" & i, values(i))
            Next
            Dim result As Object = cmd.ExecuteScalar()
            Return If(result Is Nothing OrElse IsDBNull(result), 0, CInt(result))
        End Using
    End Function

    Private Sub Execute(con As SqlConnection, sql As String, ParamArray values() As Object)
        Using cmd As New SqlCommand(sql, con)
            For i = 0 To values.Length - 1
                DataController.AddParameter(cmd, "@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function GetInstID(con As SqlConnection, instrumentName As String) As Integer
        Return GetInteger(con, "SELECT ID FROM Instruments WHERE Name = @p0", instrumentName)
    End Function

    Public Function GetInstIDByCode(con As SqlConnection, instrumentCode As String) As Integer
        Return GetInteger(con, "SELECT ID FROM Instruments WHERE Code = @p0", instrumentCode)
    End Function

    Public Function GetDepartmentID(con As SqlConnection, departmentName As String) As Integer
        Return GetInteger(con, "SELECT ID FROM Departments WHERE DeptName = @p0", departmentName)
    End Function

    Public Function GetDepartmentIDFromInstrument(con As SqlConnection, instrumentID As Integer) As Integer
        Return GetInteger(con, "SELECT DepartmentID FROM Instruments WHERE ID = @p0", instrumentID)
    End Function

    ''' <summary>
    ''' Without a department, the first document with that number in any department.
    ''' </summary>
    Public Function GetDocID(con As SqlConnection, docNumber As String, Optional departmentID As Integer = 0) As Integer
        If departmentID = 0 Then Return GetInteger(con, "SELECT MIN(ID) FROM Documents WHERE DocNumber = @p0", docNumber)
        Return GetInteger(con, "SELECT MIN(ID) FROM Documents WHERE DocNumber = @p0 AND DepartmentID = @p1", docNumber, departmentID)
    End Function

    ''' <summary>
    ''' The converted DocID stored in ConversionKey for a legacy document key.
    ''' </summary>
    Public Function GetKeyId(con As SqlConnection, documentKey As String) As Integer
        Return GetInteger(con, "SELECT MIN(DocID) FROM ConversionKey WHERE DocumentID = @p0", documentKey)
    End Function

    Public Function GetDocInstrumentID(con As SqlConnection, docID As Integer) As Integer
        Return GetInteger(con, "SELECT MIN(ID) FROM DocumentInstruments WHERE DocumentId = @p0", docID)
    End Function

    ''' <summary>
    ''' The pages already recorded for the document: its Images rows.
    ''' </summary>
    Public Function GetDocPages(con As SqlConnection, docID As Integer) As Integer
        Return GetInteger(con, "SELECT COUNT(*) FROM Images WHERE DocID = @p0", docID)
    End Function

    Public Function GetCustomerIDByCode(con As SqlConnection, customerCode As String) As Integer
        Return GetInteger(con, "SELECT MIN(ID) FROM Customers WHERE ExternalID = @p0", customerCode)
    End Function

    Public Function GetSubIDByCode(con As SqlConnection, subdivisionCode As String) As Integer
        Return GetInteger(con, "SELECT MIN(ID) FROM Subdivisions WHERE Code = @p0", subdivisionCode)
    End Function

    ''' <summary>
    ''' The state given by abbreviation or name, as its States ID; 0 when none matches.
    ''' </summary>
    Public Function GetStateID(con As SqlConnection, state As String) As Integer
        Return GetInteger(con, "SELECT MIN(ID) FROM States WHERE Abbrev = @p0 OR Name = @p0", state)
    End Function

    ''' <summary>
    ''' The state given by its abbreviation alone, as its States ID; 0 when none matches.
    ''' </summary>
    Public Function GetStateAbbrev(con As SqlConnection, abbreviation As String) As Integer
        Return GetInteger(con, "SELECT MIN(ID) FROM States WHERE Abbrev = @p0", abbreviation)
    End Function

    ''' <summary>
    ''' The highest sort order of the document's parties of that type, 0 when it has none.
    ''' </summary>
    Public Function GetPartySort(con As SqlConnection, docID As Integer, partyType As Integer) As Integer
        Return GetInteger(con, "SELECT MAX(SortOrder) FROM Parties WHERE DocID = @p0 AND PartyType = @p1", docID, partyType)
    End Function

    Public Function getLegalSort(con As SqlConnection, docID As Integer) As Integer
        Return GetInteger(con, "SELECT MAX(LegalSort) FROM Legals WHERE DocID = @p0", docID)
    End Function

    ''' <summary>
    ''' The ID of the row last added to tableName.
    ''' </summary>
    Public Function GetNewRecordID(con As SqlConnection, tableName As String) As Integer
        Return GetInteger(con, "SELECT MAX(ID) FROM " & tableName)
    End Function

    Public Function GetReceiptCount(con As SqlConnection) As Integer
        Return GetInteger(con, "SELECT COUNT(*) FROM Receipts")
    End Function

    Public Sub InsertEventLogs(con As SqlConnection, docID As Integer, docNumber As String, eventTypeID As Integer, userID As Integer)
        Execute(con, "INSERT INTO EventLogs (DocID, DocNumber, EventTypeID, UserID, EventDateTime) VALUES (@p0, @p1, @p2, @p3, @p4)", docID, docNumber, eventTypeID, userID, Now)
    End Sub

    ''' <summary>
    ''' The paid document's fee line on its receipt and the payment transaction for it.
    ''' </summary>
    Public Sub InsertFees(con As SqlConnection, receiptID As Integer, docID As Integer, instrumentID As Integer, departmentID As Integer, amount As Decimal)
        Execute(con, "INSERT INTO ReceiptItems (ReceiptID, DocID, InstrumentID, DepartmentID, Amount) VALUES (@p0, @p1, @p2, @p3, @p4)", receiptID, docID, instrumentID, departmentID, amount)
        Execute(con, "INSERT INTO Transactions (ReceiptID, DocID, Amount, TransactionDateTime) VALUES (@p0, @p1, @p2, @p3)", receiptID, docID, amount, Now)
    End Sub

    Public Sub UpdateConvertedReceiptItems(con As SqlConnection, docID As Integer, receiptID As Integer, instrumentID As Integer, amount As Decimal)
        Execute(con, "UPDATE ReceiptItems SET InstrumentID = @p2, Amount = @p3 WHERE DocID = @p0 AND ReceiptID = @p1", docID, receiptID, instrumentID, amount)
    End Sub

    Public Sub UpdateConvertedTransactions(con As SqlConnection, docID As Integer, receiptID As Integer, amount As Decimal)
        Execute(con, "UPDATE Transactions SET Amount = @p2 WHERE DocID = @p0 AND ReceiptID = @p1", docID, receiptID, amount)
    End Sub

    ''' <summary>
    ''' Copies onto the existing record every value the new one carries; empty text, zero, False and
    ''' Nothing leave the existing value, and so does the ID.
    ''' </summary>
    Private Function MergeFields(Of T)(existing As T, validated As T) As T
        For Each p In GetType(T).GetProperties()
            Dim value As Object = p.GetValue(validated)
            If p.Name <> "ID" AndAlso value IsNot Nothing AndAlso Not value.Equals("") AndAlso Not value.Equals(0) AndAlso Not value.Equals(False) Then p.SetValue(existing, value)
        Next
        Return existing
    End Function

    Public Function UpdateExistingDocFields(existing As Document, validated As Document) As Document
        Return MergeFields(existing, validated)
    End Function

    Public Function UpdateExistingDocInstrumentFields(existing As DocumentInstrument, validated As DocumentInstrument) As DocumentInstrument
        Return MergeFields(existing, validated)
    End Function

    Public Function UpdateExistingMarriageLicenseFields(existing As MarriageLicense, validated As MarriageLicense) As MarriageLicense
        Return MergeFields(existing, validated)
    End Function

    Public Function UpdateExistingMarriagePartyFields(existing As MarriageParty, validated As MarriageParty) As MarriageParty
        Return MergeFields(existing, validated)
    End Function

    Public Function UpdateExistingMarriagePartyParentFields(existing As MarriagePartyParent, validated As MarriagePartyParent) As MarriagePartyParent
        Return MergeFields(existing, validated)
    End Function

    Public Function UpdateExistingMarriageWitnessFields(existing As MarriageWitness, validated As MarriageWitness) As MarriageWitness
        Return MergeFields(existing, validated)
    End Function

    ''' <summary>
    ''' Stores one ConversionLog row through DataController, stamped with the current time.
    ''' </summary>
    Public Sub WriteConversionLog(docID As Integer, docNumber As String, originalValue As String, newValue As String, exceptionMessage As String,
                                  innerException As String, comment As String, section As String, type As String)
        DataController.ConversionLogProvider.StoreConversionLogs(New List(Of ConversionLog) From {New ConversionLog With {
            .DocID = docID, .DocNumber = docNumber, .OriginalValue = originalValue, .NewValue = newValue, .Exception = exceptionMessage,
            .InnerException = innerException, .Comment = comment, .ConversionSection = section, .Type = type}})
    End Sub

    ''' <summary>
    ''' Sets one row of the destination's Options table, replacing any earlier value.
    ''' </summary>
    Public Sub SetOption(name As String, value As String, con As SqlConnection, transaction As SqlTransaction)
        For Each sStatement In {"DELETE FROM Options WHERE Name = @p0", "INSERT INTO Options (Name, Value) VALUES (@p0, @p1)"}
            Using cmd As New SqlCommand(sStatement, con, transaction)
                DataController.AddParameter(cmd, "@p0", name)
                DataController.AddParameter(cmd, "@p1", value)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    Public Function HasConversionTable(con As SqlConnection, tableName As String) As Boolean
        Return GetInteger(con, "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @p0", tableName) > 0
    End Function
End Module
