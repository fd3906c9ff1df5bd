''' <summary>
''' Collects the fields of one page image through setters that reject bad values with
''' ArgumentOutOfRangeException, then builds a ConversionStorage.Domain.Image in Validate. The
''' setters can be called in any order. Validate returns Nothing rather than throwing when DocID,
''' PageNumber, FileName or RelativePath was never set, so callers must test the result.
''' </summary>
Public Class ImagesValidator

    Private iDocID As Integer
    Private sFileName As String
    Private iID As Integer
    Private iPageNumber As Integer
    Private sRelativePath As String

    Public Sub setDocID(DocID As Integer)
        If DocID > 0 Then
            iDocID = DocID
        Else
            Throw New ArgumentOutOfRangeException("Images", "DocID must be greater than zero")
        End If
    End Sub

    Public Sub setFileName(FileName As String)
        ' FileName and RelativePath share one rule of 1 to 30 characters. A 31-character value
        ' throws and leaves the previously stored value in place.
        If FileName.Length > 30 Then
            Throw New ArgumentOutOfRangeException("FileName", "FileName must be 30 characters or fewer")
        End If
        If String.IsNullOrEmpty(FileName) Then
            Throw New ArgumentOutOfRangeException("FileName", "FileName must have a value")
        End If
        sFileName = FileName
    End Sub

    Public Sub setID(ID As Integer)
        ' ID is stored without checks, so zero or a negative value passes straight through to the
        ' Image.
        iID = ID
    End Sub

    Public Sub setPageNumber(PageNumber As Integer)
        If PageNumber > 0 Then
            iPageNumber = PageNumber
        Else
            Throw New ArgumentOutOfRangeException("PageNumber", "PageNumber must be greater than zero")
        End If
    End Sub

    Public Sub setRelativePath(RelativePath As String)
        If RelativePath.Length > 30 Then
            Throw New ArgumentOutOfRangeException("RelativePath", "RelativePath must be 30 characters or fewer")
        End If
        If String.IsNullOrEmpty(RelativePath) Then
            Throw New ArgumentOutOfRangeException("RelativePath", "RelativePath must have a value")
        End If
        sRelativePath = RelativePath
    End Sub

    Public Function Validate() As ConversionStorage.Domain.Image
        'Everything is a required at this level.
        If iDocID > 0 AndAlso
            iPageNumber > 0 AndAlso
            Not String.IsNullOrEmpty(sFileName) AndAlso
            Not String.IsNullOrEmpty(sRelativePath) Then
            Dim im As New ConversionStorage.Domain.Image With {
                .ID = iID,
                .DocID = iDocID,
                .FileName = sFileName,
                .PageNumber = iPageNumber,
                .RelativePath = sRelativePath
            }
            Return im
        End If
        ' Reached when a required field still holds its default of zero or Nothing, which fails
        ' the checks above.
        Return Nothing
    End Function

End Class
