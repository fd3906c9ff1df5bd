' Writes converted entities into the destination database and reads single rows back, mapping each
' entity to its table by reflection. Every provider is one shared instance whose methods hand a
' table name to Insert, Update or Find, along with an entity or a WHERE clause and its values.
' Those methods build the SQL from the entity's property names and bind each value as a parameter.
' CreateConnectionString must run before any provider call, because every connection is built from
' the shared string it sets. The only other state is ConversionLogsProvider's WarningCount, which
' grows with each stored log batch.
Imports System.Data.SqlClient
Imports System.Reflection
Imports ConversionStorage.Domain

''' <summary>
''' The destination database's providers, one per table the conversion writes. CreateConnectionString
''' points all of them at one server and database; each call opens and closes its own connection.
''' Entities map to their table by name: a property is the column of the same name, and ID (LogId
''' for ConversionLog) is the identity the database assigns.
''' </summary>
Public Class DataController

    ''' <summary>
    ''' Stays empty until CreateConnectionString runs; SqlConnection.Open on an empty connection
    ''' string throws, so any provider call made before then fails.
    ''' </summary>
    Private Shared sConnectionString As String = String.Empty

    ''' <summary>
    ''' Shared by every caller, so WarningCount accumulates over all log batches stored in the
    ''' process until something resets it.
    ''' </summary>
    Public Shared ReadOnly ConversionLogProvider As New ConversionLogsProvider()
    Public Shared ReadOnly ConversionKeyProvider As New ConversionKeysProvider()
    Public Shared ReadOnly Instruments As New InstrumentsProvider()
    Public Shared ReadOnly Subdivisions As New SubdivisionsProvider()
    Public Shared ReadOnly Customers As New CustomersProvider()
    Public Shared ReadOnly Documents As New DocumentsProvider()
    Public Shared ReadOnly DocumentInstruments As New DocumentInstrumentsProvider()
    Public Shared ReadOnly receipt As New ReceiptProvider()
    Public Shared ReadOnly Parties As New PartiesProvider()
    Public Shared ReadOnly legals As New LegalsProvider()
    Public Shared ReadOnly relatedDocs As New RelatedDocsProvider()
    Public Shared ReadOnly MarriageLicense As New MarriageLicenseProvider()
    Public Shared ReadOnly MarriageParty As New MarriagePartyProvider()
    Public Shared ReadOnly MarriagePartyParent As New MarriagePartyParentProvider()
    Public Shared ReadOnly MarriageWitness As New MarriageWitnessProvider()
    Public Shared ReadOnly Images As New ImagesProvider()

    ''' <summary>
    ''' Same Windows-login form the program's own connections use, for example "Data Source=SQL01;
    ''' Initial Catalog=Recording;Integrated Security=SSPI;".
    ''' </summary>
    Public Shared Sub CreateConnectionString(server As String, database As String)
        ' Replaces any earlier string; connections already open keep the string they were built
        ' with, and only later ones use the new server and database.
        sConnectionString = "Data Source=" & server & ";Initial Catalog=" & database & ";Integrated Security=SSPI;"
    End Sub

    ''' <summary>
    ''' The caller owns the open connection and must dispose it; Insert, Update and Find do so
    ''' through Using.
    ''' </summary>
    Friend Shared Function OpenConnection() As SqlConnection
        Dim con As New SqlConnection(sConnectionString)
        con.Open()
        Return con
    End Function

    ''' <summary>
    ''' Filtered by name on any type, so a property called ID or LogId is never written; every other
    ''' public property, DocID included, becomes a column.
    ''' </summary>
    Private Shared Function MappedProperties(entityType As Type) As IEnumerable(Of PropertyInfo)
        Return entityType.GetProperties().Where(Function(p) p.Name <> "ID" AndAlso p.Name <> "LogId")
    End Function

    ''' <summary>
    ''' A parameter whose value is Nothing counts as not supplied when the command runs; mapping it
    ''' to DBNull sends NULL instead, which is how a Date? or Decimal? without a value reaches its
    ''' column.
    ''' </summary>
    Friend Shared Function AddParameter(cmd As SqlCommand, name As String, value As Object) As SqlParameter
        Return cmd.Parameters.AddWithValue(name, If(value, DBNull.Value))
    End Function

    ''' <summary>
    ''' Inserts one row per entity, all through one connection.
    ''' </summary>
    Friend Shared Sub Insert(table As String, entities As IEnumerable)
        ' One connection and no transaction: an exception on one entity ends the loop, and the
        ' rows already inserted stay.
        Using con = OpenConnection()
            For Each entity In entities
                ' Read for each entity rather than once, so a list of mixed types still gets each
                ' type's own columns.
                Dim props = MappedProperties(entity.GetType()).ToList()
                ' For an Image this builds INSERT INTO Images ([DocID], [FileName], [PageNumber],
                ' [RelativePath]) VALUES (@DocID, @FileName, @PageNumber, @RelativePath); the
                ' brackets let property names that are SQL keywords, such as Type, serve as column
                ' names.
                Using cmd As New SqlCommand("INSERT INTO " & table & " (" & String.Join(", ", props.Select(Function(p) "[" & p.Name & "]")) &
                                            ") VALUES (" & String.Join(", ", props.Select(Function(p) "@" & p.Name)) & ")", con)
                    props.ForEach(Sub(p) AddParameter(cmd, "@" & p.Name, p.GetValue(entity)))
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes every mapped property back to the row with the entity's ID.
    ''' </summary>
    Friend Shared Sub Update(table As String, entity As Object)
        ' ID is left out of SET, so the row's identity never changes. Every other property is
        ' written, so a default such as "" or 0 overwrites the stored value unless it was first
        ' merged onto the row from Find, as GlobalMethods' UpdateExisting functions do.
        Dim props = MappedProperties(entity.GetType()).ToList()
        Using con = OpenConnection(), cmd As New SqlCommand("UPDATE " & table & " SET " &
                String.Join(", ", props.Select(Function(p) "[" & p.Name & "] = @" & p.Name)) & " WHERE ID = @ID", con)
            props.ForEach(Sub(p) AddParameter(cmd, "@" & p.Name, p.GetValue(entity)))
            ' Late-bound, so the entity must expose an ID property; its value picks the one row to
            ' change.
            AddParameter(cmd, "@ID", entity.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The first row of table that matches where (values bound as @p0, @p1, ...), or Nothing.
    ''' </summary>
    Friend Shared Function Find(Of T As New)(table As String, where As String, ParamArray values() As Object) As T
        ' ORDER BY ID makes the first match the one with the lowest ID, for example the lowest-ID
        ' document when a number repeats.
        Using con = OpenConnection(), cmd As New SqlCommand("SELECT * FROM " & table & " WHERE " & where & " ORDER BY ID", con)
            For i = 0 To values.Length - 1
                ' Placeholders are positional: values(0) binds @p0, so the where text and the
                ' value list must agree in order.
                AddParameter(cmd, "@p" & i, values(i))
            Next
            Using reader = cmd.ExecuteReader()
                ' No matching row is not an error; the caller gets Nothing and must check for it.
                If Not reader.Read() Then Return Nothing
                Dim entity As New T
                ' Every property of T, ID included, is read by its own name, so the query result
                ' must have a column of that name for each; a missing one makes the reader throw.
                For Each p In GetType(T).GetProperties()
                    Dim value = reader(p.Name)
                    ' A NULL column leaves the property at its initial value, "" for the strings
                    ' in Domain and Nothing for the nullables. For a Date? property the target is
                    ' the underlying DateTime, since ChangeType cannot convert to a Nullable type.
                    If Not IsDBNull(value) Then p.SetValue(entity, Convert.ChangeType(value, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)))
                Next
                Return entity
            End Using
        End Using
    End Function
End Class

Public Class ConversionLogsProvider
    ''' <summary>
    ''' Log rows other than the start and end markers stored since the count was last cleared; the
    ''' form reads it to tell a run with warnings from a clean one.
    ''' </summary>
    Public Property WarningCount As Integer

    ''' <summary>
    ''' Stamps each entry with the time it is stored.
    ''' </summary>
    Public Sub StoreConversionLogs(logs As List(Of ConversionLog))
        For Each log In logs
            log.EventTime = Now
            ' Type holds an EventType name with spaces, so Start Conversion, Start Section, End
            ' Conversion and End Section are not counted while Truncation or Invalid Date are; an
            ' empty Type counts. The count rises before the insert, so a batch whose insert fails
            ' is still counted.
            If Not log.Type.StartsWith("Start") AndAlso Not log.Type.StartsWith("End") Then WarningCount += 1
        Next
        ' An empty list still opens a connection but inserts nothing.
        DataController.Insert("ConversionLog", logs)
    End Sub
End Class

''' <summary>
''' ConversionKey has no ID property, so this provider only inserts keys and offers no Find or
''' Update.
''' </summary>
Public Class ConversionKeysProvider
    Public Sub StoreConversionKey(key As ConversionKey)
        DataController.Insert("ConversionKey", {key})
    End Sub
End Class

Public Class InstrumentsProvider
    Public Sub StoreInstrument(instrument As Instrument)
        DataController.Insert("Instruments", {instrument})
    End Sub
End Class

Public Class SubdivisionsProvider
    Public Sub StoreSubdivision(subdivision As Subdivision)
        DataController.Insert("Subdivisions", {subdivision})
    End Sub
End Class

Public Class CustomersProvider
    Public Sub StoreCustomer(customer As Customer)
        DataController.Insert("Customers", {customer})
    End Sub
End Class

Public Class DocumentsProvider
    Public Sub StoreDocument(document As Document)
        DataController.Insert("Documents", {document})
    End Sub

    ''' <summary>
    ''' The department is part of the match, so a document with the same number in another
    ''' department is not returned.
    ''' </summary>
    Public Function GetDocument(docNumber As String, departmentID As Integer) As Document
        Return DataController.Find(Of Document)("Documents", "DocNumber = @p0 AND DepartmentID = @p1", docNumber, departmentID)
    End Function

    Public Sub UpdateDocument(document As Document)
        DataController.Update("Documents", document)
    End Sub
End Class

Public Class DocumentInstrumentsProvider
    Public Sub StoreDocumentInstrument(documentInstrument As DocumentInstrument)
        DataController.Insert("DocumentInstruments", {documentInstrument})
    End Sub

    Public Function GetDocInstrument(id As Integer) As DocumentInstrument
        Return DataController.Find(Of DocumentInstrument)("DocumentInstruments", "ID = @p0", id)
    End Function

    Public Sub UpdateDocumentInstrument(documentInstrument As DocumentInstrument)
        DataController.Update("DocumentInstruments", documentInstrument)
    End Sub
End Class

Public Class ReceiptProvider
    Public Sub StoreReceipt(receipt As Receipt)
        DataController.Insert("Receipts", {receipt})
    End Sub
End Class

Public Class PartiesProvider
    Public Sub StoreParty(party As Party)
        DataController.Insert("Parties", {party})
    End Sub
End Class

Public Class LegalsProvider
    Public Sub StoreLegal(legal As Legal)
        DataController.Insert("Legals", {legal})
    End Sub
End Class

Public Class RelatedDocsProvider
    Public Sub StoreRelatedDoc(relatedDocument As RelatedDocument)
        DataController.Insert("RelatedDocuments", {relatedDocument})
    End Sub
End Class

Public Class MarriageLicenseProvider
    Public Sub StoreLicense(license As MarriageLicense)
        DataController.Insert("MarriageLicenses", {license})
    End Sub

    Public Function GetLicense(licenseNumber As String) As MarriageLicense
        ' Returns the lowest-ID licence with that number, or Nothing when there is none.
        Return DataController.Find(Of MarriageLicense)("MarriageLicenses", "LicenseNumber = @p0", licenseNumber)
    End Function

    Public Sub UpdateLicense(license As MarriageLicense)
        DataController.Update("MarriageLicenses", license)
    End Sub
End Class

Public Class MarriagePartyProvider
    Public Sub StoreMarriageParty(party As MarriageParty)
        DataController.Insert("MarriageParties", {party})
    End Sub

    Public Function GetMarriageParty(licenseID As Integer?, type As Integer) As MarriageParty
        Return DataController.Find(Of MarriageParty)("MarriageParties", "LicenseID = @p0 AND Type = @p1", licenseID, type)
    End Function

    Public Sub UpdateMarriageParty(party As MarriageParty)
        DataController.Update("MarriageParties", party)
    End Sub
End Class

Public Class MarriagePartyParentProvider
    ''' <summary>
    ''' The whole list goes to Insert as one batch over one connection, with one INSERT for each
    ''' parent.
    ''' </summary>
    Public Sub StoreMarriagePartyParents(parents As List(Of MarriagePartyParent))
        DataController.Insert("MarriagePartyParents", parents)
    End Sub

    Public Function GetMarriagePartyParent(partyID As Integer, type As Integer) As MarriagePartyParent
        Return DataController.Find(Of MarriagePartyParent)("MarriagePartyParents", "PartyID = @p0 AND Type = @p1", partyID, type)
    End Function

    Public Sub UpdateMarriagePartyParent(parent As MarriagePartyParent)
        DataController.Update("MarriagePartyParents", parent)
    End Sub
End Class

Public Class MarriageWitnessProvider
    Public Sub StoreMarriageWitnesses(witnesses As List(Of MarriageWitness))
        DataController.Insert("MarriageWitnesses", witnesses)
    End Sub

    ''' <summary>
    ''' Name is part of the match, so a witness stored under a different spelling is not found.
    ''' </summary>
    Public Function GetMarriageWitness(licenseID As Integer?, name As String, type As Integer) As MarriageWitness
        Return DataController.Find(Of MarriageWitness)("MarriageWitnesses", "LicenseID = @p0 AND Name = @p1 AND Type = @p2", licenseID, name, type)
    End Function

    Public Sub UpdateMarriageWitness(witness As MarriageWitness)
        DataController.Update("MarriageWitnesses", witness)
    End Sub
End Class

Public Class ImagesProvider
    Public Sub StoreImage(image As Image)
        DataController.Insert("Images", {image})
    End Sub

    ''' <summary>
    ''' Matches by DocID and FileName together, so the same file name under another document is a
    ''' separate row.
    ''' </summary>
    Public Function GetImage(docID As Integer, fileName As String) As Image
        Return DataController.Find(Of Image)("Images", "DocID = @p0 AND FileName = @p1", docID, fileName)
    End Function
End Class
