''' <summary>
''' Builds a ConversionStorage.Domain.Instrument from a name and a code, shortening either to its
''' storage limit instead of rejecting it. Each shortening appends a Truncation ConversionLog tagged
''' with the Instruments section to the caller's list, so one list can gather the entries from both
''' setters and be read afterwards. Validate copies only the name and code into the result. If a
''' setter is skipped, its field comes back as an empty string.
''' </summary>
Public Class InstrumentsValidator
    Private iBookTypeID As Integer = 0
    Private iFeeStructureID As Integer = 0
    Private sName As String = String.Empty
    Private sCode As String = String.Empty
    Private bIsDocumentType As Boolean = True
    Private sParty1 As String = String.Empty
    Private sParty2 As String = String.Empty
    Private bActive As Boolean = True
    Private bCanRelease As Boolean = False
    Private bRestricted As Boolean = False
    Private iFieldGroupID As Integer = 0
    Private bShowMainTab As Boolean = True
    Private bShowFeeTab As Boolean = True
    Private bShowRelatingTab As Boolean = True
    Private bShowLegalsTab As Boolean = True
    Private bShowExtendedTab As Boolean = True
    Private bShowAssessorTab As Boolean = True
    Private bShowCollateralTab As Boolean = True
    Private sDocLabel As String = String.Empty
    Private bLienSearch As Boolean = False
    Private iWorkflowSchemaID As Integer = 0
    Private sDocLabel2 As String = String.Empty
    Private bSalesReport As Boolean = False
    Private beRecord As Boolean = False
    Private bMortgageRegistration As Boolean = False
    Private bPT55 As Boolean = False
    Private iFileNumberGroupID As Integer = 0
    Private bHasLabelsDefined As Boolean = False
    Private ieRecordingSchemaID As Integer = 0
    Private bExportToiDoc As Boolean = False

    ''' <summary>
    ''' Names over 50 characters keep their first 50, and a Truncation entry holding the full
    ''' original is added to logs. For example, a 62-character name loses its last 12. DocNumber and
    ''' DocID in the entry are left blank and zero.
    ''' </summary>
    Public Sub setInstrumentName(Name As String, logs As List(Of ConversionStorage.Domain.ConversionLog))
        If Name.Length > 50 Then
            ' Keeps characters 0 through 49. The untouched Name goes into OriginalValue so the log
            ' shows exactly what was cut off.
            sName = Name.Substring(0, 50)
            ' The entry is appended to logs, not written over it, so entries added earlier to the
            ' same list survive.
            logs.Add(New ConversionStorage.Domain.ConversionLog With {
            .DocNumber = "",
            .DocID = 0,
            .OriginalValue = Name,
            .NewValue = sName,
            .Exception = "",
            .InnerException = "",
            .Comment = "Truncating instrument name",
            .ConversionSection = GlobalMethods.ConversionSections.Instruments.ToString,
            .Type = GlobalMethods.EventType.Truncation.ToString
            })
        Else
            ' A name of exactly 50 characters lands here and is stored as given, with no log
            ' entry.
            sName = Name
        End If
    End Sub
    ''' <summary>
    ''' Same rule with a 15-character limit. instrumentName is used only in the log comment, to
    ''' name the instrument whose code was cut.
    ''' </summary>
    Public Sub setCode(Code As String, instrumentName As String, logs As List(Of ConversionStorage.Domain.ConversionLog))
        If Code.Length > 15 Then
            ' A 20-character code keeps its first 15 characters and loses 5. A code of exactly 15
            ' characters takes the Else branch instead.
            sCode = Code.Substring(0, 15)
            logs.Add(New ConversionStorage.Domain.ConversionLog With {
            .DocNumber = "",
            .DocID = 0,
            .OriginalValue = Code,
            .NewValue = sCode,
            .Exception = "",
            .InnerException = "",
            .Comment = "Truncating instrument code for " & instrumentName,
            .ConversionSection = GlobalMethods.ConversionSections.Instruments.ToString,
            .Type = GlobalMethods.EventType.Truncation.ToString
            })
        Else
            sCode = Code
        End If
    End Sub

    ''' <summary>
    ''' Nothing is checked here. An instrument whose setters were never called comes back with empty
    ''' Name and Code rather than causing an error.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.Instrument
        Dim i As New ConversionStorage.Domain.Instrument With {
            .Name = sName,
            .Code = sCode
        }
        Return i
    End Function

End Class
