Imports ConversionStorage.Domain
''' <summary>
''' Collects one grantor or grantee of a document and builds a Party. Validate returns Nothing when
''' no name was set, so nameless rows are not stored.
''' </summary>
Public Class PartiesValidator
    Private iDocID As Integer = 0
    Private sName As String = String.Empty
    Private iPartyType As Integer = 0
    Private iSortOrder As Integer = 0

    ''' <summary>
    ''' Names over 255 characters, the column's size, are cut and logged as a Truncation.
    ''' </summary>
    Public Sub setPartyName(Name As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(Name) Then
            sName = GlobalMethods.CheckStringForLengthError(Name, "Party Name", 255, logs, logTemplate)
        End If
    End Sub

    Public Sub setSortOrder(SortOrder As Integer, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        iSortOrder = SortOrder
    End Sub

    Public Sub setPartyType(Type As PartyType)
        iPartyType = Type
    End Sub

    Public Sub setDocID(DocID As Integer)
        If DocID <= 0 Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than zero")
        End If
        iDocID = DocID
    End Sub

    Public Function Validate() As Party
        If String.IsNullOrEmpty(sName) Then Return Nothing
        Return New Party With {.DocID = iDocID, .Name = sName, .PartyType = iPartyType, .SortOrder = iSortOrder}
    End Function

    ''' <summary>
    ''' Stored in Parties.PartyType as these numbers.
    ''' </summary>
    Public Enum PartyType
        Grantor = 1
        Grantee = 2
    End Enum

End Class
