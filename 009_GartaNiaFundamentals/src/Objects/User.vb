' Models a user account with names, directory data, contact lists and access settings, and
' converts it to and from attributes on the XML element that the base ToXml creates. A shared
' UserArrayList held in UserCash is searched by UserIsInCash and dropped by ClearUserCash. Nothing
' in this class fills that list, so lookups return Nothing until the field is assigned. The phone,
' address and email lists are created on first read, and the matching HaveBeenLoaded functions
' report whether that has happened yet. UserPart and UserPartList carry table and record links
' under their own PascalCase attribute names.
Imports GartaNia.Fundamentals.Enums

Namespace Objects
    Public Class User
        Inherits ObjectBase

        ''' <summary>
        ''' Shared by every User instance rather than held per object: UserIsInCash scans it by
        ''' UserId, and ClearUserCash sets it back to Nothing.
        ''' </summary>
        Public Shared UserCash As UserArrayList
        ''' <summary>
        ''' _UserName is written and read as the "displayname" attribute, while _Account and _Domain
        ''' are joined by DomainAccount; _Language is kept as the enum but travels through XML as
        ''' its integer value.
        ''' </summary>
        Private _UserId As Integer, _UserName, _Account, _Domain, _HomeDirectory As String, _Language As Enums.Languages, _DefaultDocumentStoreId As Integer
        Private _FirstName As String, _LastName As String, _Initials As String
        Private _Description As String, _WebPage As String
        Private _Title As String, _Department As String, _Company As String, _Manager As Integer, _POBox As String, _Touched As Date
        Private _SynchronizeSource As Integer, _Sid As String, _DistinguishedName As String
        ''' <summary>
        ''' _synchronizeFlag has no XML attribute, so a User built from XML always starts with it at
        ''' 0.
        ''' </summary>
        Private _Disabled As Boolean, _synchronizeFlag As Integer, _DomainAccount As String
        ''' <summary>
        ''' These three lists start as Nothing, and Nothing is the not-loaded marker that the
        ''' HaveBeenLoaded functions test.
        ''' </summary>
        Private _Addresses As AddressList
        Private _Phones As PhoneList
        Private _EmailAddresses As EmailAddressList
        ''' <summary>
        ''' _Hidden, _NemIdPid, _Cpr, the user type, the access fields and _PrimaryDepartmentId are
        ''' not written by ToXml or read by FromXml, so after a round trip through XML they hold
        ''' their initial values.
        ''' </summary>
        Private _Hidden As Boolean
        Private _Office As String
        Private _NemIdPid As String
        Private _Cpr As String
        ''' <summary>
        ''' New users default to UserType.GartaNia and AccessRelation.Internal, while the three
        ''' access flags start as False.
        ''' </summary>
        Private _UserType As Enums.UserType = Enums.UserType.GartaNia
        Private _AccessClient As Boolean, _AccessPortal As Boolean, _AccessMobile As Boolean, _AccessRelation As Enums.UserAccessRelation = Enums.UserAccessRelation.Internal
        Private _PrimaryDepartmentId As Integer

        ''' <summary>
        ''' Walks the shared list in order and returns the first User whose UserId equals userId, or
        ''' Nothing when the list is unset or has no match. For example, with ids 3, 7, 7 in the
        ''' list, asking for 7 returns the earlier of the two, and asking for 9 returns Nothing.
        ''' </summary>
        Public Shared Function UserIsInCash(ByVal userId As Integer) As User
            If UserCash Is Nothing Then Return Nothing
            For Each item As User In UserCash
                If item.UserId = userId Then Return item
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Only drops the reference, so code still holding the old UserArrayList keeps its items
        ''' while UserIsInCash starts returning Nothing.
        ''' </summary>
        Public Shared Sub ClearUserCash()
            UserCash = Nothing
        End Sub

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Field initialisers have run before FromXml is called, and FromXml does not touch
        ''' UserType or AccessRelation, so both keep their defaults.
        ''' </summary>
        Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
            MyClass.New()
            FromXml(xmlElement)
        End Sub

        ''' <summary>
        ''' Adds one attribute per serialized field to the base element. The names are lower case
        ''' except userId, homeDirectory and defaultDocumentStoreId, and FromXml must use identical
        ''' spelling because XML attribute names are case-sensitive.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(element, "userId", _UserId)
            SetAttributeValue(element, "displayname", _UserName)
            SetAttributeValue(element, "account", _Account)
            SetAttributeValue(element, "domain", _Domain)
            SetAttributeValue(element, "homeDirectory", _HomeDirectory)
            ' The enum is stored as its Integer value and cast back on reading, so renumbering
            ' Enums.Languages changes the meaning of existing XML.
            SetAttributeValue(element, "language", CInt(_Language))
            SetAttributeValue(element, "defaultDocumentStoreId", _DefaultDocumentStoreId)
            SetAttributeValue(element, "firstname", _FirstName)
            SetAttributeValue(element, "lastname", _LastName)
            SetAttributeValue(element, "initials", _Initials)
            SetAttributeValue(element, "description", _Description)
            SetAttributeValue(element, "webpage", _WebPage)
            SetAttributeValue(element, "title", _Title)
            SetAttributeValue(element, "department", _Department)
            SetAttributeValue(element, "company", _Company)
            SetAttributeValue(element, "manager", _Manager)
            SetAttributeValue(element, "pobox", _POBox)
            SetAttributeValue(element, "touched", _Touched)
            SetAttributeValue(element, "synchronizesource", _SynchronizeSource)
            SetAttributeValue(element, "sid", _Sid)
            SetAttributeValue(element, "distinguishedname", _DistinguishedName)
            SetAttributeValue(element, "disabled", _Disabled)
            SetAttributeValue(element, "office", _Office)
            Return element
        End Function

        ''' <summary>
        ''' Calls the base FromXml first, then reads back every attribute that ToXml writes, using
        ''' the integer or date getter where the field needs one.
        ''' </summary>
        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            _UserId = GetAttributeValueInteger(currentElement, "userId")
            _Account = GetAttributeValue(currentElement, "account")
            _UserName = GetAttributeValue(currentElement, "displayname")
            _Domain = GetAttributeValue(currentElement, "domain")
            _HomeDirectory = GetAttributeValue(currentElement, "homeDirectory")
            ' CType does not check that the number is a defined member of Enums.Languages, so an
            ' unknown value is kept as it is.
            _Language = CType(GetAttributeValueInteger(currentElement, "language"), Enums.Languages)
            _DefaultDocumentStoreId = GetAttributeValueInteger(currentElement, "defaultDocumentStoreId")
            _FirstName = GetAttributeValue(currentElement, "firstname")
            _LastName = GetAttributeValue(currentElement, "lastname")
            _Initials = GetAttributeValue(currentElement, "initials")
            _Description = GetAttributeValue(currentElement, "description")
            _WebPage = GetAttributeValue(currentElement, "webpage")
            _Title = GetAttributeValue(currentElement, "title")
            _Department = GetAttributeValue(currentElement, "department")
            _Company = GetAttributeValue(currentElement, "company")
            _Manager = GetAttributeValueInteger(currentElement, "manager")
            _POBox = GetAttributeValue(currentElement, "pobox")
            _Touched = GetAttributeValueDate(currentElement, "touched")
            _SynchronizeSource = GetAttributeValueInteger(currentElement, "synchronizesource")
            _Sid = GetAttributeValue(currentElement, "sid")
            _DistinguishedName = GetAttributeValue(currentElement, "distinguishedname")
            ' CBool parses the attribute text, which therefore must be True, False or numeric
            ' text; any other text makes the conversion throw InvalidCastException.
            _Disabled = CBool(GetAttributeValue(currentElement, "disabled"))
            _Office = GetAttributeValue(currentElement, "office")
        End Sub

        ''' <summary>
        ''' Check this before reading Phones, because the getter replaces Nothing with an empty
        ''' list, after which this function returns True even though nothing was loaded.
        ''' </summary>
        Public Function PhoneNumbersHaveBeenLoaded() As Boolean
            Return Not _Phones Is Nothing
        End Function
        Public Property Phones() As PhoneList
            Get
                ' Callers never get Nothing from this getter, but assigning Nothing through the
                ' setter returns the user to the not-loaded state.
                If _Phones Is Nothing Then
                    _Phones = New PhoneList
                End If
                Return _Phones
            End Get
            Set(ByVal Value As PhoneList)
                _Phones = Value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as PhoneNumbersHaveBeenLoaded: test this before reading Addresses, whose
        ''' getter creates an empty list.
        ''' </summary>
        Public Function AddressesHaveBeenLoaded() As Boolean
            Return Not _Addresses Is Nothing
        End Function
        Public Property Addresses() As AddressList
            Get
                If _Addresses Is Nothing Then
                    _Addresses = New AddressList
                End If
                Return _Addresses
            End Get
            Set(ByVal Value As AddressList)
                _Addresses = Value
            End Set
        End Property

        ''' <summary>
        ''' Same rule again: test this before reading EmailAddresses, whose getter creates an empty
        ''' list.
        ''' </summary>
        Public Function EmailAddressesHaveBeenLoaded() As Boolean
            Return Not _EmailAddresses Is Nothing
        End Function
        Public Property EmailAddresses() As EmailAddressList
            Get
                If _EmailAddresses Is Nothing Then
                    _EmailAddresses = New EmailAddressList
                End If
                Return _EmailAddresses
            End Get
            Set(ByVal Value As EmailAddressList)
                _EmailAddresses = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the key UserIsInCash matches on, so changing it on a User already in the shared
        ''' list changes which id finds that object.
        ''' </summary>
        Public Property UserId() As Integer
            Get
                Return _UserId
            End Get
            Set(ByVal Value As Integer)
                _UserId = Value
            End Set
        End Property

        Public Property Account() As String
            Get
                Return _Account
            End Get
            Set(ByVal Value As String)
                _Account = Value
            End Set
        End Property

        Public Property Domain() As String
            Get
                Return _Domain
            End Get
            Set(ByVal Value As String)
                _Domain = Value
            End Set
        End Property

        Public Property HomeDirectory() As String
            Get
                Return _HomeDirectory
            End Get
            Set(ByVal Value As String)
                _HomeDirectory = Value
            End Set
        End Property

        Public Property Language() As Enums.Languages
            Get
                Return _Language
            End Get
            Set(ByVal Value As Enums.Languages)
                _Language = Value
            End Set
        End Property

        Public Function DomainAccount() As String
            Return (_Domain.ToLower + "\" + _Account.ToLower())
        End Function

        ''' <summary>
        ''' Applies the same join to plain values, so its result equals an instance's
        ''' DomainAccount() for the same domain and account.
        ''' </summary>
        Public Shared Function DomainAccount(domain As String, account As String) As String
            Return domain.ToLower + "\" + account.ToLower()
        End Function

        ''' <summary>
        ''' Wraps DomainAccount() and has the same requirement that Domain and Account are not
        ''' Nothing.
        ''' </summary>
        ReadOnly Property UserDomainAccount() As String
            Get
                Return DomainAccount()
            End Get
        End Property

        Public Property DefaultDocumentStoreId() As Integer
            Get
                Return _DefaultDocumentStoreId
            End Get
            Set(ByVal Value As Integer)
                _DefaultDocumentStoreId = Value
            End Set
        End Property

        Public Property FirstName() As String
            Get
                Return _FirstName
            End Get
            Set(ByVal Value As String)
                _FirstName = Value
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return _LastName
            End Get
            Set(ByVal Value As String)
                _LastName = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored in XML under "displayname".
        ''' </summary>
        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(ByVal Value As String)
                _UserName = Value
            End Set
        End Property

        Public Property Initials() As String
            Get
                Return _Initials
            End Get
            Set(ByVal Value As String)
                _Initials = Value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal Value As String)
                _Description = Value
            End Set
        End Property

        Public Property WebPage() As String
            Get
                Return _WebPage
            End Get
            Set(ByVal Value As String)
                _WebPage = Value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return _Title
            End Get
            Set(ByVal Value As String)
                _Title = Value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return _Department
            End Get
            Set(ByVal Value As String)
                _Department = Value
            End Set
        End Property

        Public Property Company() As String
            Get
                Return _Company
            End Get
            Set(ByVal Value As String)
                _Company = Value
            End Set
        End Property

        Public Property Manager() As Integer
            Get
                Return _Manager
            End Get
            Set(ByVal Value As Integer)
                _Manager = Value
            End Set
        End Property

        Public Property POBox() As String
            Get
                Return _POBox
            End Get
            Set(ByVal Value As String)
                _POBox = Value
            End Set
        End Property

        ''' <summary>
        ''' Round-trips through GetAttributeValueDate; if it is never set, it holds Date.MinValue.
        ''' </summary>
        Public Property Touched() As Date
            Get
                Return _Touched
            End Get
            Set(ByVal Value As Date)
                _Touched = Value
            End Set
        End Property

        Public Property SynchronizeSource() As Integer
            Get
                Return _SynchronizeSource
            End Get
            Set(ByVal Value As Integer)
                _SynchronizeSource = Value
            End Set
        End Property

        Public Property SynchronizeFlag() As Integer
            Get
                Return _synchronizeFlag
            End Get
            Set(ByVal Value As Integer)
                _synchronizeFlag = Value
            End Set
        End Property

        Public Property Sid() As String
            Get
                Return _Sid
            End Get
            Set(ByVal Value As String)
                _Sid = Value
            End Set
        End Property

        Public Property DistinguishedName() As String
            Get
                Return _DistinguishedName
            End Get
            Set(ByVal Value As String)
                _DistinguishedName = Value
            End Set
        End Property

        Public Property Disabled() As Boolean
            Get
                Return _Disabled
            End Get
            Set(ByVal Value As Boolean)
                _Disabled = Value
            End Set
        End Property

        Public Property Hidden() As Boolean
            Get
                Return _Hidden
            End Get
            Set(ByVal Value As Boolean)
                _Hidden = Value
            End Set
        End Property

        Public Property Office() As String
            Get
                Return _Office
            End Get
            Set(ByVal Value As String)
                _Office = Value
            End Set
        End Property

        ''' <summary>
        ''' NemId PID
        ''' </summary>
        Public Property NemIdPid() As String
            Get
                Return _NemIdPid
            End Get
            Set(ByVal Value As String)
                _NemIdPid = Value
            End Set
        End Property

        Public Property Cpr() As String
            Get
                Return _Cpr
            End Get
            Set(ByVal Value As String)
                _Cpr = Value
            End Set
        End Property

        Public Property UserType() As Enums.UserType
            Get
                Return _UserType
            End Get
            Set(ByVal Value As Enums.UserType)
                _UserType = Value
            End Set
        End Property

        ''' <summary>
        ''' Joins FirstName and LastName with one space. String concatenation treats Nothing as
        ''' empty, so a user with only LastName "Berg" shows as " Berg", with a leading space.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return FirstName + " " + LastName
        End Function

        Public Property AccessClient() As Boolean
            Get
                Return _AccessClient
            End Get
            Set(ByVal Value As Boolean)
                _AccessClient = Value
            End Set
        End Property

        Public Property AccessPortal() As Boolean
            Get
                Return _AccessPortal
            End Get
            Set(ByVal Value As Boolean)
                _AccessPortal = Value
            End Set
        End Property

        Public Property AccessMobile() As Boolean
            Get
                Return _AccessMobile
            End Get
            Set(ByVal Value As Boolean)
                _AccessMobile = Value
            End Set
        End Property

        Public Property AccessRelation() As Enums.UserAccessRelation
            Get
                Return _AccessRelation
            End Get
            Set(ByVal Value As Enums.UserAccessRelation)
                _AccessRelation = Value
            End Set
        End Property
        ''' <summary>
        ''' The identification of the users primary department
        ''' </summary>
        ''' <value>The identification of the users primary department</value>
        ''' <returns>The identification of the users primary department</returns>
        Public Property PrimaryDepartmentId() As Integer
            Get
                Return _PrimaryDepartmentId
            End Get
            Set(ByVal Value As Integer)
                _PrimaryDepartmentId = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' This is the type of the shared UserCash list; the XML constructor fills it through the
    ''' FromXml inherited from BindingListBase.
    ''' </summary>
    Public Class UserArrayList
        Inherits BindingListBase(Of User)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
            MyClass.New()
            FromXml(xmlElement)
        End Sub
    End Class

    ''' <summary>
    ''' Links a TableId/RecordId pair to a part table and record, with a DisplayName.
    ''' </summary>
    Public Class UserPart
        Inherits Part

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            MyClass.New()
            FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' Rejects Nothing with an ArgumentNullException that names the runtime class, then reads
        ''' the six attributes directly; both table ids are cast back to Enums.TableId without a
        ''' range check.
        ''' </summary>
        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            If (currentElement Is Nothing) Then Throw New ArgumentNullException("currentElement", String.Format("Class {0}", Me.GetType().ToString))
            TableId = CType(GetAttributeValueInteger(currentElement, "TableId"), Enums.TableId)
            RecordID = GetAttributeValueInteger(currentElement, "RecordId")
            PartTableId = CType(GetAttributeValueInteger(currentElement, "PartTableId"), Enums.TableId)
            PartRecordId = GetAttributeValueInteger(currentElement, "PartRecordId")
            PartId = GetAttributeValueInteger(currentElement, "PartId")
            DisplayName = GetAttributeValueString(currentElement, "DisplayName")
        End Sub

        ''' <summary>
        ''' Writes the same six attribute names that FromXml reads, so renaming one side alone
        ''' breaks the round trip.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "PartId", PartId)
            SetAttributeValue(currentElement, "PartTableId", CInt(PartTableId))
            SetAttributeValue(currentElement, "PartRecordId", PartRecordId)
            SetAttributeValue(currentElement, "TableId", CInt(TableId))
            SetAttributeValue(currentElement, "RecordId", RecordID)
            SetAttributeValue(currentElement, "DisplayName", DisplayName)
            Return currentElement
        End Function

    End Class

    ''' <summary>
    ''' Holds UserPart items and uses the same XML constructor pattern as UserArrayList.
    ''' </summary>
    Public Class UserPartList
        Inherits BindingListBase(Of UserPart)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            MyClass.New()
            FromXml(currentElement)
        End Sub

    End Class

End Namespace
