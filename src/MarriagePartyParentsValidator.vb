' Gathers the details of one parent or guardian of a marriage party through setters and turns them
' into a ConversionStorage.Domain.MarriagePartyParent in Validate. String setters skip null or
' empty input and store the result of GlobalMethods.CheckStringForLengthError for the field's
' label and limit. Here the logs list and template are optional. Integer setters store codes
' directly, and every field is a plain value, so PartyID is the only value Validate insists on:
' setPartyID must be given a non-zero ID before Validate is called.
Imports System.Data.SqlClient
Imports ConversionStorage.Domain
Public Class MarriagePartyParentsValidator
    ''' <summary>
    ''' 0 stands for an unset party: both setPartyID and Validate treat 0 as missing.
    ''' </summary>
    Private ParentID As Integer = 0
    Private PartyID As Integer = 0
    Private partyParentType As Integer = 0
    Private FirstName As String = ""
    Private MiddleName As String = ""
    Private LastName As String = ""
    Private FullName As String = ""
    Private MaidenName As String = ""
    ''' <summary>
    ''' Field initializers run in declaration order, so defaultPOB and defaultState are already set
    ''' when POB and State copy them; both start at 0.
    ''' </summary>
    Private defaultPOB As Integer = 0
    Private POB As Integer = defaultPOB
    Private POBText As String = String.Empty
    Private Location As String = ""
    Private Address As String = ""
    Private City As String = ""
    Private defaultState As Integer = 0
    Private State As Integer = defaultState
    Private Zip As String = ""

    ''' <summary>
    ''' Integer = Nothing means = 0, so 0 throws ArgumentNullException, while an ID such as 17 is
    ''' stored.
    ''' </summary>
    Public Sub setPartyID(iPartyID As Integer)
        If iPartyID = Nothing Then
            Throw New ArgumentNullException
        End If
        PartyID = iPartyID
    End Sub

    ''' <summary>
    ''' 0 is rejected because it matches no member; Father, Mother and Guardian are stored as 1, 2
    ''' and 3. partyParentType is a plain Integer, so if setType is never called, Validate simply
    ''' copies 0.
    ''' </summary>
    Public Sub setType(type As Type)
        If type = Nothing Then
            Throw New ArgumentNullException
        End If
        partyParentType = type
    End Sub

    ''' <summary>
    ''' Null or empty input keeps the current value. Otherwise the text is checked against a
    ''' 50-character limit under the label ParentFirstName and the result is stored. The other
    ''' string setters follow this pattern, with limits ranging from 20 for Zip to 150 for FullName
    ''' and Address.
    ''' </summary>
    Public Sub setFirstName(sFirstName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sFirstName) Then
            FirstName = GlobalMethods.CheckStringForLengthError(sFirstName, "ParentFirstName", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setMiddleName(sMiddleName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sMiddleName) Then
            MiddleName = GlobalMethods.CheckStringForLengthError(sMiddleName, "ParentMiddeName", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setLastName(sLastName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sLastName) Then
            LastName = GlobalMethods.CheckStringForLengthError(sLastName, "ParentLastName", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setFullName(sFullName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sFullName) Then
            FullName = GlobalMethods.CheckStringForLengthError(sFullName, "ParentFullName", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setMaidenName(sMaidenName As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sMaidenName) Then
            MaidenName = GlobalMethods.CheckStringForLengthError(sMaidenName, "ParentMaidenName", 100, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Stores the integer state code as the place of birth without a lookup, since the connection
    ''' is not consulted; setState below does the same for State.
    ''' </summary>
    Public Sub setPOB(iState As Integer, con As SqlConnection, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not IsNothing(iState) Then
            POB = iState
        Else
            POB = 0
        End If

    End Sub

    Public Sub setLocation(sLocation As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sLocation) Then
            Location = GlobalMethods.CheckStringForLengthError(sLocation, "ParentLocation", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setAddress(sAddress As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sAddress) Then
            Address = GlobalMethods.CheckStringForLengthError(sAddress, "ParentAddress", 150, logs, logTemplate)
        End If
    End Sub

    Public Sub setCity(sCity As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sCity) Then
            City = GlobalMethods.CheckStringForLengthError(sCity, "ParentCity", 50, logs, logTemplate)
        End If
    End Sub

    Public Sub setState(iState As Integer, con As SqlConnection, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional ByVal logTemplate As ConversionLog = Nothing)
        If Not IsNothing(iState) Then
            State = iState
        Else
            State = 0
        End If
    End Sub

    Public Sub setZip(sZip As String, Optional ByRef logs As List(Of ConversionStorage.Domain.ConversionLog) = Nothing, Optional logTemplate As ConversionLog = Nothing)
        If Not String.IsNullOrEmpty(sZip) Then
            Zip = GlobalMethods.CheckStringForLengthError(sZip, "ParentZip", 20, logs, logTemplate)
        End If
    End Sub

    ''' <summary>
    ''' Only a PartyID of 0 stops Validate, with NullReferenceException. Every other field is copied
    ''' as is, so unset text arrives empty and unset codes arrive as 0.
    ''' </summary>
    Public Function Validate() As ConversionStorage.Domain.MarriagePartyParent
        If PartyID = Nothing Then
            Throw New NullReferenceException("The PartyID cannot be null")
        End If

        Dim parent As New ConversionStorage.Domain.MarriagePartyParent()
        parent.PartyID = PartyID
        parent.Type = partyParentType
        parent.FirstName = FirstName
        parent.MiddleName = MiddleName
        parent.LastName = LastName
        parent.FullName = FullName
        parent.MaidenName = MaidenName
        parent.POB = POB
        parent.Location = Location
        parent.Address = Address
        parent.City = City
        parent.State = State
        parent.Zip = Zip

        Return parent
    End Function


    ''' <summary>
    ''' Values start at 1, so 0, the Integer default, is never a valid type.
    ''' </summary>
    Public Enum Type
        Mother = 2
        Father = 1
        Guardian = 3
    End Enum

End Class
