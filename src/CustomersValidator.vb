Imports ConversionStorage.Domain
''' <summary>
''' Collects one customer's fields through setters, then builds a Customer in Validate. Length
''' checks throw ArgumentOutOfRangeException instead of logging, so a too-long value ends that row
''' unless the caller catches it. Passing Nothing to any string setter fails on .Length with a
''' NullReferenceException.
''' </summary>
Public Class CustomersValidator
    Private sName As String = String.Empty
    Private sAddress1 As String = String.Empty
    Private sAddress2 As String = String.Empty
    Private sCity As String = String.Empty
    Private sState As String = String.Empty
    Private sZip As String = String.Empty
    Private sPhone As String = String.Empty
    Private sFax As String = String.Empty
    Private sEmail As String = String.Empty
    Private bCredit As Boolean = False
    Private bDebit As Boolean = False
    Private iLimit As Integer = 0
    Private bActive As Boolean = True
    Private iAccountType As Integer = 0
    Private bPrintReturnLabels As Boolean = False
    Private sExternalID As String = String.Empty
    Private sContact As String = String.Empty
    Private sNotes As String = String.Empty
    Enum Field
        Name
        Address1
        Address2
        City
        State
        Zip
        Phone
        Fax
        EMail
        Credit
        Debit
        Limit
        Active
        AccountType
        PrintReturnLabels
        ExternalID
        Contact
        Notes
    End Enum
    ' Customer columns and their max lengths
    ' ID: Assigned by Customers Table Key
    ' Name: 50
    ' Address1: 50
    ' Address2: 50
    ' City: 50
    ' State: 2
    ' Zip: 10
    ' Phone: 50
    ' Fax: 50
    ' EMailAddress: 100
    ' AcceptsCredit: type bit, 0/1, default is 0, don’t set if incoming is false or 0
    ' AcceptsDebit: type bit, 0/1 default is 0, don’t set if incoming is false or 0
    ' Limit: currently type Int then Numeric (19,2), don’t set if incoming is 0
    ' Active: type bit, 0/1, default is 1
    ' AccountType: type Int, not set so applied default is used, currently 0
    ' PrintReturnLabels: Field not in use, not set so applied default is used, currently False
    ' FileStampWho: Filed not in use, not set so applied default is used, currently False
    ' FileStampDate: Field not in use, not set so applied default is used, currently False
    ' ExternalID: 20
    ' Contact: 50
    ' Notes: No limit
    ' Multiple address lines must be combined into Address 2

    Public Sub New()

    End Sub
    '''<summary>
    ''' Name is required and must be 50 characters or less
    '''</summary>
    Public Sub setName(Name As String)
        ' The empty string passes this check. Validate later returns Nothing for it, so an empty
        ' name is rejected there rather than here.
        If Name.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Name", "Name must be 50 characters or fewer")
        End If
        sName = Name
    End Sub
    '''<summary>
    ''' Address1 must be 50 characters or less
    '''</summary>
    Public Sub setAddress1(Address1 As String)
        If Address1.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Address1", "Address 1 must be 50 characters or fewer")
        End If
        sAddress1 = Address1
    End Sub
    '''<summary>
    ''' Address2 must be 50 characters or less
    '''</summary>
    Public Sub setAddress2(Address2 As String)
        If Address2.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Address2", "Address 2 must be 50 characters or fewer")
        End If
        sAddress2 = Address2
    End Sub
    '''<summary>
    ''' City must be 50 characters or less if it is set to a value
    '''</summary>
    Public Sub setCity(City As String)
        If City.Length > 50 Then
            Throw New ArgumentOutOfRangeException("City", "City must be 50 characters or fewer")
        End If
        sCity = City
    End Sub
    '''<summary>
    ''' State must be 2 characters or fewer in length
    '''</summary>
    Public Sub setState(State As String)
        If State.Length > 2 Then
            Throw New ArgumentOutOfRangeException("State", "State must be 2 charaters")
        End If
        sState = State
    End Sub
    '''<summary>
    ''' Zip must be 10 characters or less
    '''</summary>
    Public Sub setZip(Zip As String)
        If Zip.Length > 10 Then
            Throw New ArgumentOutOfRangeException("Zip", "Zip must be 10 characters or fewer")
        End If
        sZip = Zip
    End Sub
    '''<summary>
    ''' Phone must be 50 characters or less if it is set to a value
    '''</summary>
    Public Sub setPhone(Phone As String)
        If Phone.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Phone", "Phone must be 50 characters or fewer")
        End If
        sPhone = Phone
    End Sub
    '''<summary>
    ''' Fax must be 50 characters or less if it is set to a value
    '''</summary>
    Public Sub setFax(Fax As String)
        If Fax.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Fax", "Fax must me 50 characters or fewer")
        End If
        sFax = Fax
    End Sub
    '''<summary>
    ''' Email must be 100 characters or less if it is set to a value
    '''</summary>
    Public Sub setEMail(EMail As String)
        If EMail.Length > 100 Then
            Throw New ArgumentOutOfRangeException("EmailAddress", "EmailAddress must be 100 characters or fewer")
        End If
        sEmail = EMail
    End Sub
    '''<summary>
    ''' Credit represents if the the customer accepts credit or not
    ''' Acceptable values for this paramter are not required and are converted to 1/true or 0/false
    '''</summary>
    Public Sub setCredit(Credit As Boolean)
        ' Only True is recorded, and 1 converts to True. False leaves the flag as it is, so once
        ' set it stays True for this instance. This matches the rule above that false is never
        ' set.
        If Credit = True Then
            bCredit = 1
        End If
    End Sub
    '''<summary>
    ''' Debit represents if the customer accepts debit
    ''' Acceptable values for this parameter are not required and are converted to 1/true or 0/false
    '''</summary>
    Public Sub setDebit(Debit As Boolean)
        ' Same one-way rule as setCredit: False never clears an earlier True.
        If Debit = True Then
            bDebit = 1
        End If
    End Sub

    '''<summary>
    ''' ExternalID or code must be 20 characters or less
    '''</summary>
    Public Sub setExternalID(ExternalID As String)
        If ExternalID.Length > 20 Then
            Throw New ArgumentOutOfRangeException("ExternalID", "External ID must be 20 characters or fewer")
        End If
        sExternalID = ExternalID
    End Sub
    '''<summary>
    ''' Contact is an optional value but must be 50 characters or fewer if set
    '''</summary>
    Public Sub setContact(Contact As String)
        If Contact.Length > 50 Then
            Throw New ArgumentOutOfRangeException("Contact", "Contact must be 50 characters or fewer")
        End If
        sContact = Contact
    End Sub
    '''<summary>
    ''' Note are an optional value but combined if multiple lines are given (Address 4 or 5)
    '''</summary>
    Public Sub setNotes(Notes As String)
        ' The test is on the stored notes, not the incoming text. Lines "A" then "B" give "A" &
        ' NewLine & "B", and an empty incoming value after existing notes still adds a bare line
        ' break.
        If Not String.IsNullOrEmpty(sNotes) Then
            sNotes += System.Environment.NewLine
            sNotes += Notes
        Else
            sNotes += Notes
        End If
    End Sub
    ''' <summary>
    ''' Name is the only required field. With no name this returns Nothing, and the caller must skip
    ''' the row. Fields whose setters were never called go out as empty strings or False.
    ''' </summary>
    Public Function Validate() As Customer
        If String.IsNullOrEmpty(sName) Then
            Return Nothing
        End If
        Dim oCust As New Customer With {.CustName = sName, .CustAddress1 = sAddress1, .CustAddress2 = sAddress2, .CustCity = sCity, .CustState = sState, .CustZip = sZip, .CustPhone = sPhone, .CustFax = sFax, .CustEmail = sEmail, .CustCredit = bCredit, .CustDebit = bDebit, .CustPrintReturnLabels = bPrintReturnLabels, .ExternalID = sExternalID, .Contact = sContact, .Notes = sNotes}
        Return oCust
    End Function
End Class
