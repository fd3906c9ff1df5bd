Imports System.Data.SqlClient
Imports ConversionStorage.Domain
''' <summary>
''' Collects one witness or the officiant of a marriage licence and builds a MarriageWitness. Text
''' setters ignore null or empty input; longer text than a column's 255 characters is cut and
''' logged as a Truncation. Validate returns Nothing when no name was set, so that person is not
''' stored.
''' </summary>
Public Class MarriageWitnessesValidator
    Private LicenseID As Integer? = Nothing
    Private WitnessType As Integer = 0
    Private FullName As String = String.Empty
    Private Street As String = String.Empty
    Private City As String = String.Empty
    Private State As Integer = 0
    Private Zip As String = String.Empty
    Private Title As String = String.Empty

    Public Sub setLicenseID(iLicenseID As Integer?)
        LicenseID = iLicenseID
    End Sub

    Public Sub setWitnessType(type As Type)
        WitnessType = type
    End Sub

    Public Sub setFullName(sFullName As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sFullName) Then
            FullName = GlobalMethods.CheckStringForLengthError(sFullName, "WitnessName", 255, logs, logTemplate)
        End If
    End Sub

    Public Sub setStreet(sStreet As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sStreet) Then
            Street = GlobalMethods.CheckStringForLengthError(sStreet, "WitnessStreet", 255, logs, logTemplate)
        End If
    End Sub

    Public Sub setCity(sCity As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sCity) Then
            City = GlobalMethods.CheckStringForLengthError(sCity, "WitnessCity", 255, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' The state text, abbreviation or name, is cleaned and looked up in States; text that matches
    ''' no state gives 0, as does blank text.
    ''' </summary>
    Public Sub setState(con As SqlConnection, sState As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrWhiteSpace(sState) Then
            State = GlobalMethods.GetStateID(con, Cleaner.cleanText(sState, logs, logTemplate))
        End If
    End Sub

    Public Sub setZip(sZip As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sZip) Then
            Zip = GlobalMethods.CheckStringForLengthError(sZip, "WitnessZip", 255, logs, logTemplate)
        End If
    End Sub

    Public Sub setTitle(sTitle As String, ByRef logs As List(Of ConversionLog), logTemplate As ConversionLog)
        If Not String.IsNullOrEmpty(sTitle) Then
            Title = GlobalMethods.CheckStringForLengthError(sTitle, "WitnessTitle", 255, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' A named person without a licence ID throws, like a marriage party does.
    ''' </summary>
    Public Function Validate() As MarriageWitness
        If String.IsNullOrEmpty(FullName) Then Return Nothing
        If IsNothing(LicenseID) Then
            Throw New NullReferenceException("The LicenseID cannot be null")
        End If
        Return New MarriageWitness With {.LicenseID = LicenseID.Value, .Type = WitnessType, .Name = FullName, .Street = Street,
                                         .City = City, .State = State, .Zip = Zip, .Title = Title}
    End Function

    ''' <summary>
    ''' Stored in MarriageWitnesses.Type as these numbers.
    ''' </summary>
    Public Enum Type
        Witness = 1
        Officient = 2
    End Enum

End Class
