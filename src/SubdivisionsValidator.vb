Imports ConversionStorage.Domain
''' <summary>
''' Collects one subdivision's name and code and builds a Subdivision. Both columns hold 255
''' characters; longer text is cut to 255 and a Truncation entry built from logTemplate goes into
''' logs (every caller asks for truncation through bTruncate).
''' </summary>
Public Class SubdivisionsValidator
    Private sName As String = String.Empty
    Private sCode As String = String.Empty

    Public Sub setSubdivisionName(Name As String, bTruncate As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sName = GlobalMethods.CheckStringForLengthError(Name, "Subdivision Name", 255, logs, logTemplate)
    End Sub

    Public Sub setSubdivisionCode(Code As String, bTruncate As Boolean, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        sCode = GlobalMethods.CheckStringForLengthError(Code, "Subdivision Code", 255, logs, logTemplate)
    End Sub

    ''' <summary>
    ''' No value is required; a name or code never set comes through as an empty string.
    ''' </summary>
    Public Function Validate() As Subdivision
        Return New Subdivision With {.Name = sName, .Code = sCode}
    End Function

End Class
