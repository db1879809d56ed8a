Namespace Model.AddressBook
    ''' <summary>
    ''' A person in the address book. Contact writes and reads the person's fields in its XML; the
    ''' primary company and the company relations load from the provider on first use. Written from
    ''' Contact, the contact providers and their callers.
    ''' </summary>
    Public Class Person
        Inherits Contact

        ''' <summary>
        ''' Set directly by Contact while reading XML, bypassing the lazy load of PrimaryCompany.
        ''' </summary>
        Friend _PrimaryCompany As Company
        Private _CompanyPersonRelations As GartaNiaObjectList(Of CompanyPersonRelation)
        Private _PrimaryCompanyRelationName As String

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider, Enums.TableId.Person)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As Person
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Person(provider)
        End Function

        Public Property FirstName As String
        Public Property LastName As String
        Public Property Position As String
        Public Property CPR As String
        Public Property CPRAccepted As Boolean

        ''' <summary>
        ''' Looks the person number up in the CPR register through CPRIntegration, at the address
        ''' and with the login of the CPR integration settings. Nothing when no address is set or
        ''' the register knows no such person.
        ''' </summary>
        Public Shared Function SearchByCPRService(ByVal provider As Provider, ByVal cpr As String, ByVal contactList As GartaNiaObjectList(Of Contact)) As Person
            Dim url = AdminSettingText(Model.Setting.SettingEnum.General_CVRServiceURL)
            If String.IsNullOrEmpty(url) Then Return Nothing
            Dim found = CPRIntegration.CPRMethod.LoadContactByCPR(url, AdminSettingText(Model.Setting.SettingEnum.General_CVRServiceLogin), AdminSettingText(Model.Setting.SettingEnum.General_CVRServicePassword), cpr)
            If found Is Nothing OrElse found.IsEmpty Then Return Nothing
            Dim person As New Person(provider) With {.FirstName = found.FirstName, .LastName = found.LastName, .CPR = cpr}
            Return person
        End Function

        Private Shared Function AdminSettingText(ByVal setting As Model.Setting.SettingEnum) As String
            Dim value = TryCast(Model.Settings.AllSettings(setting).Value, Model.Setting.StringValue)
            Return If(value Is Nothing, String.Empty, value(Model.Setting.TypeSetting.AdminSetting))
        End Function
        Public Property ValidationType As Integer
        Public Property DigitalValidationType As Integer
        ''' <summary>
        ''' True for the primary person of its company.
        ''' </summary>
        Public Property IsPrimary As Boolean
        Public Property PrimaryCompanyId As Integer
        Public Property CompanyNameStandalone As String
        Public Property CompanyNameIsLoaded As Boolean
        Public Property CompanyPrimaryAddressIsLoaded As Boolean

        Private _CompanyName As String
        Public Property CompanyName As String
            Get
                Return _CompanyName
            End Get
            Set(ByVal value As String)
                _CompanyName = value
                CompanyNameIsLoaded = True
            End Set
        End Property

        Private _CompanyPrimaryAddress As String
        Public Property CompanyPrimaryAddress As String
            Get
                Return _CompanyPrimaryAddress
            End Get
            Set(ByVal value As String)
                _CompanyPrimaryAddress = value
                CompanyPrimaryAddressIsLoaded = True
            End Set
        End Property

        Public ReadOnly Property PrimaryCompanyIsLoaded As Boolean
            Get
                Return _PrimaryCompany IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The company the person belongs to first, loaded by the person's id on first read.
        ''' </summary>
        Public Property PrimaryCompany As Company
            Get
                If _PrimaryCompany Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _PrimaryCompany = Provider.Contact.LoadPrimaryCompanyByPersonId(ContactId, False)
                End If
                Return _PrimaryCompany
            End Get
            Set(ByVal value As Company)
                _PrimaryCompany = value
                If value IsNot Nothing Then PrimaryCompanyId = value.ContactId
            End Set
        End Property

        Public ReadOnly Property HasPrimaryCompany As Boolean
            Get
                Return PrimaryCompany IsNot Nothing AndAlso PrimaryCompany.ContactId > 0
            End Get
        End Property

        Public Property CompanyPersonRelations As GartaNiaObjectList(Of CompanyPersonRelation)
            Get
                If _CompanyPersonRelations Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _CompanyPersonRelations = Provider.CompanyPersonRelation.LoadCompanyPersonRelationsByPersonId(ContactId)
                End If
                Return _CompanyPersonRelations
            End Get
            Set(ByVal value As GartaNiaObjectList(Of CompanyPersonRelation))
                _CompanyPersonRelations = value
            End Set
        End Property

        Public Property PrimaryCompanyRelationName As String
            Get
                If _PrimaryCompanyRelationName Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _PrimaryCompanyRelationName = Provider.CompanyPersonRelation.GetPrimaryCompanyRelationName(ContactId)
                End If
                Return _PrimaryCompanyRelationName
            End Get
            Set(ByVal value As String)
                _PrimaryCompanyRelationName = value
            End Set
        End Property

        ''' <summary>
        ''' The CPR number as ddmmyy-xxxx when it holds ten digits, else as stored.
        ''' </summary>
        Public ReadOnly Property FormattedCPR As String
            Get
                Dim value As String = If(CPR, String.Empty).Replace("-", "").Trim()
                If value.Length = 10 Then Return value.Substring(0, 6) & "-" & value.Substring(6)
                Return CPR
            End Get
        End Property


        Private _ContactCompanies As GartaNiaDictionary(Of Company, ContactPosition)

        ''' <summary>
        ''' The companies the person is related to, each with the person's position there; loaded
        ''' on first read.
        ''' </summary>
        Public Property ContactCompanies As GartaNiaDictionary(Of Company, ContactPosition)
            Get
                If _ContactCompanies Is Nothing AndAlso Provider IsNot Nothing AndAlso ContactId > 0 Then
                    _ContactCompanies = Contact.LoadCompaniesByPersonId(Provider, ContactId)
                End If
                Return _ContactCompanies
            End Get
            Set(value As GartaNiaDictionary(Of Company, ContactPosition))
                _ContactCompanies = value
            End Set
        End Property

        ''' <summary>
        ''' The birth dates (DDMMYY) for which the CPR register has issued numbers that do not pass
        ''' the modulus 11 check; a number with one of these dates is valid without it.
        ''' </summary>
        Private Shared ReadOnly CPR_DDMMYY_EXCEPTIONS As String() = {"010160", "010164", "010165", "010166", "010169", "010170", "010174", "010180", "010182", "010184", "010185", "010186", "010187", "010188", "010189", "010190", "010192"}

        Public Shared Function CPR_IsDDMMYYException(ByVal datePart As String) As Boolean
            If String.IsNullOrEmpty(datePart) Then Return False
            Return Array.IndexOf(CPR_DDMMYY_EXCEPTIONS, datePart.Trim()) >= 0
        End Function

    End Class
End Namespace
