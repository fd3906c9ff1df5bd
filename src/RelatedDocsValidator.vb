Imports ConversionStorage.Domain
''' <summary>
''' Collects one document's reference to another and builds a RelatedDocument. RelatedDocID is not
''' set here: the caller fills it in once the related document is found.
''' </summary>
Public Class RelatedDocsValidator
    Private iDocID As Integer = 0
    Private sRelatedDocNumber As String = String.Empty
    Private sRelatedBook As String = String.Empty
    Private sRelatedPage As String = String.Empty

    Public Sub setDocID(DocID As Integer)
        If DocID <= 0 Then
            Throw New ArgumentOutOfRangeException("DocID", "DocID must be greater than zero")
        End If
        iDocID = DocID
    End Sub

    ''' <summary>
    ''' Document numbers hold 20 characters, as everywhere in the conversion; longer text is cut and
    ''' logged as a Truncation (logTemplate may be Nothing).
    ''' </summary>
    Public Sub setRelatedDocNumber(RelatedDocNumber As String, bTruncate As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sRelatedDocNumber = GlobalMethods.CheckStringForLengthError(RelatedDocNumber, "RelatedDocNumber", 20, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' Book and page are cut to their 255-character columns without a log entry.
    ''' </summary>
    Public Sub setRelatedBook(RelatedBook As String)
        sRelatedBook = GlobalMethods.CheckStringForLengthError(RelatedBook, "RelatedBook", 255, Nothing, Nothing)
    End Sub

    Public Sub setRelatedPage(RelatedPage As String)
        sRelatedPage = GlobalMethods.CheckStringForLengthError(RelatedPage, "RelatedPage", 255, Nothing, Nothing)
    End Sub

    Public Function Validate() As RelatedDocument
        Return New RelatedDocument With {.DocID = iDocID, .RelatedDocNumber = sRelatedDocNumber, .RelatedBook = sRelatedBook, .RelatedPage = sRelatedPage}
    End Function

End Class
