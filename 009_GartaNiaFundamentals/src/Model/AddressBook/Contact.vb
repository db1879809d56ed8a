' Models an address-book contact as an abstract base that Person and Company extend, and gathers
' the static loaders, searches, commands and converters that work on contacts. Instance data sits
' in backing fields, and the collection, contact-type, icon and picture properties fill themselves
' through the Provider on first read. The full and basic XML writers and ConvertContactToPart read
' the collection fields directly, so writing or converting a contact does not start a collection
' load. The XML readers and ConvertPartToContact build a Person or Company from the tableId
' attribute or the part's runtime type, then copy the shared values and decide, collection by
' collection, whether each one ends up loaded, empty or still lazy. Many static members reject a
' Nothing provider and hand the work to Provider.Contact, and every SimpleSearch overload funnels
' into SimpleSearchPrivate, which can stop early on a query validation rule.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.AddressBook
    ''' <summary>
    ''' Abstract base for address-book entries. The concrete type is Company or Person, chosen by
    ''' TableId when a contact is built from XML or from a part. Many members cast Me to one of
    ''' those two, so any other subclass is reported as a Person by Type and is skipped by the
    ''' type-specific XML branches.
    ''' </summary>
    Public MustInherit Class Contact
        Inherits GartaNiaObject
        Implements IEditableObject
        Implements ICustomData
        Implements Interfaces.IObjectWithParts
        Implements Interfaces.IAddigionalLogArgumentsSupport
        Implements Interfaces.IObjectWithConversations

        ''' <summary>
        ''' Length limits published with the class. No setter here checks them, so a longer
        ''' DisplayName or Account is stored and serialized unchanged. Any trimming or rejection has
        ''' to happen before the value is assigned.
        ''' </summary>
        Public Const DisplayNameMaxLength As Integer = 255
        Public Const FIRST_NAME_MAXLENGTH As Integer = 100
        Public Const LAST_NAME_MAXLENGTH As Integer = 100
        Public Const UrlAddressMaxLength As Integer = 255
        Public Const QueryMaxLength As Integer = 4000
        Public Const SystemQueryMaxLength As Integer = 4000
        Friend Const SearchForMaxLength As Integer = 255
        ''' <summary>
        ''' -1 is also the value Save gets back from the provider on failure. IsNewObject and
        ''' ObjectIsCreated treat it as an existing id, and InUse, LoadById and the other id loaders
        ''' throw ArgumentOutOfRangeException for it because it is negative.
        ''' </summary>
        Public Const UNKNOWN_CONTACT_ID As Integer = -1

        ''' <summary>
        ''' Passed unchanged to Provider.Contact.Search by every SimpleSearch overload, by
        ''' PerformSearch and by PerformSearchCustom. No member of this class branches on the value,
        ''' so adding a member needs no change here.
        ''' </summary>
        Public Enum SearchSource
            ContactPicker = 0
            AddressBook = 1
            EnchancedPartPicker = 2
            ' Further members that callers use, numbered after the last value in order of first use.
            All = 3
            ' Further members that callers use, numbered after the last value in order of first use.
            Local_SQL = 4
        End Enum

        ''' <summary>
        ''' Limits a search to exactly one table. Only the first and last SimpleSearch overloads and
        ''' LoadFiltered pass a caller's value. The other SimpleSearch overloads, PerformSearch and
        ''' PerformSearchCustom send None.
        ''' </summary>
        Public Enum SearchStrongTableIdFilter
            Person = Enums.TableId.Person
            Company = Enums.TableId.Company
            ''' <summary>
            ''' None must stay distinct from the Person and Company values, because the other
            ''' members reuse the TableId numbers so they convert directly.
            ''' </summary>
            None = 99
        End Enum

        Public Const PositionMaxLength As Integer = 100
        ''' <summary>
        ''' Tokens expanded by GetDisplayNameAccordingToPattern. String.Replace with two string
        ''' arguments compares ordinally, so a token matches only with this exact spelling and case.
        ''' For example, "[fullname]" stays in the output as literal text.
        ''' </summary>
        Public Const CONTACT_NAME_PATTERN_FULL_NAME As String = "[FullName]"
        Public Const CONTACT_NAME_PATTERN_ACCOUNT As String = "[Account]"
        Public Const CONTACT_NAME_PATTERN_COMPANY As String = "[Company]"
        Public Const CONTACT_NAME_PATTERN_DISPLAY_NAME As String = "[DisplayName]"
        Public Const CONTACT_NAME_PATTERN_COUNTRY As String = "[Country]"
        Public Const CONTACT_NAME_PATTERN_FIRST_NAME As String = "[FirstName]"
        Public Const CONTACT_NAME_PATTERN_LAST_NAME As String = "[LastName]"
        Public Const CONTACT_NAME_PATTERN_CPR As String = "[CPR]"
        Public Const SEARCH_MAX_COUNT_IN_RESULT_FROM_SETTING_88 As Integer = 0
        Public Const SEARCH_MAX_COUNT_IN_RESULT_FOR_MERGE_DIALOG As Integer = 1000

        ''' <summary>
        ''' The table id is fixed for the lifetime of the object; it has no setter. Subclasses pass
        ''' their own table.
        ''' </summary>
        Public Sub New(ByVal provider As Provider, ByVal tableId As Enums.TableId)
            ' The base constructor receives the provider. The lazy getters, Save and the instance
            ' Delete below reach the data store through the inherited Provider property.
            MyBase.New(provider)

            _TableId = tableId
        End Sub

#Region " Properties"
        Private _TableId As TableId

        ''' <summary>
        ''' Serves as the parent-table key when Phones, Addresses and EmailAddresses load, and as
        ''' the record table for LinkedPicture. It is also written as the tableId attribute, which
        ''' FromXml uses to choose between Person and Company.
        ''' </summary>
        Public ReadOnly Property TableId() As TableId
            Get
                Return _TableId
            End Get
        End Property

        Public Overrides ReadOnly Property IsNewObject() As Boolean
            Get
                ' Only id 0 counts as new. UNKNOWN_CONTACT_ID (-1) and the -1 a failed Save
                ' returns are not treated as new.
                Return Me.ContactId = 0
            End Get
        End Property

        ''' <summary>
        ''' Stays 0 until the contact is stored. A successful Save writes the provider's new id
        ''' here, and a failed one leaves the old value in place.
        ''' </summary>
        Private _ContactId As Integer

        Public Property ContactId() As Integer
            Get
                Return _ContactId
            End Get
            Set(ByVal value As Integer)
                ' Setting the id does not clear the cached Phones, Addresses, EmailAddresses,
                ' Parts, LinkedPicture or ContactType. If those were read while the id was 0, they
                ' stay as they were after Save assigns the real id.
                _ContactId = value
            End Set
        End Property

        ''' <summary>
        ''' The setter stores the value as given. The three XML readers trim it on the way in, but
        ''' ConvertPartToContact copies the part's DisplayName without trimming, so leading or
        ''' trailing spaces can survive that path.
        ''' </summary>
        Private _DisplayName As String

        Public Property DisplayName() As String
            Get
                Return _DisplayName
            End Get
            Set(ByVal value As String)
                _DisplayName = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means the phones have been neither loaded nor assigned. The getter below
        ''' replaces it on first read, and ToXml and the user-friendly writer leave the list out
        ''' while it is still Nothing.
        ''' </summary>
        Private _Phones As GartaNiaObjectList(Of Phone)

        Public Property Phones() As GartaNiaObjectList(Of Phone)
            Get
                ' Collections load lazily from the provider, and only for a stored contact
                ' (ContactId > 0). A new contact, or one whose ContactId is still 0, never queries
                ' the provider here.
                If _Phones Is Nothing Then
                    ' The > 0 test also excludes UNKNOWN_CONTACT_ID, so a contact with id -1 gets
                    ' an empty list without any provider call.
                    If (Me._ContactId > 0) Then
                        _Phones = Me.Provider.Phone.LoadByParent(Me._TableId, Me._ContactId)
                    End If

                End If
                ' The getter never returns Nothing. An empty list replaces a missing result and is
                ' cached in the field. After that, later reads do not query the provider again,
                ' even if ContactId has changed since.
                If _Phones Is Nothing Then _Phones = New GartaNiaObjectList(Of Phone)
                Return _Phones
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Phone))
                _Phones = value
            End Set
        End Property

        Private _Addresses As GartaNiaObjectList(Of Address)

        Public Property Addresses() As GartaNiaObjectList(Of Address)
            Get
                If _Addresses Is Nothing Then
                    If (Me._ContactId > 0) Then
                        _Addresses = Me.Provider.Address.LoadByParent(Me._TableId, Me._ContactId)
                    End If

                End If
                If _Addresses Is Nothing Then _Addresses = New GartaNiaObjectList(Of Address)
                Return _Addresses
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Address))
                _Addresses = value
            End Set
        End Property

        Private _EmailAddresses As GartaNiaObjectList(Of EmailAddress)

        Public Property EmailAddresses() As GartaNiaObjectList(Of EmailAddress)
            Get
                If _EmailAddresses Is Nothing Then
                    If (Me._ContactId > 0) Then
                        ' The third argument is passed as False here; Phones and Addresses take no
                        ' such argument.
                        _EmailAddresses = Me.Provider.EmailAddress.LoadByParent(Me._TableId, Me._ContactId, False)
                    End If

                End If
                If _EmailAddresses Is Nothing Then _EmailAddresses = New GartaNiaObjectList(Of EmailAddress)
                Return _EmailAddresses
            End Get
            Set(ByVal value As GartaNiaObjectList(Of EmailAddress))
                _EmailAddresses = value
            End Set
        End Property
        ''' <summary>
        ''' A plain string held apart from PrimaryEmailAddress and the EmailAddresses list. Nothing
        ''' here keeps the three in step, and only ToXml and ToXml_Basic, with their readers, carry
        ''' it as the primaryEmailString attribute.
        ''' </summary>
        Private _PrimaryEmailString As String
        Public Property PrimaryEmailString As String
            Get
                Return _PrimaryEmailString
            End Get
            Set(ByVal value As String)
                _PrimaryEmailString = value
            End Set
        End Property

        ''' <summary>
        ''' Cache behind PrimaryAddress. An assigned address wins over the Primary flags in
        ''' Addresses, and FromXml assigns it from the nested primaryAddress element before it sets
        ''' the list.
        ''' </summary>
        Private _PrimaryAddress As Address

        Public Property PrimaryAddress() As Address
            Get
                ' The primary address is taken only from addresses already in _Addresses, never
                ' through the Addresses property. Reading it therefore never triggers a provider
                ' load, and it is Nothing while addresses are unloaded.
                If _PrimaryAddress Is Nothing Then
                    If _Addresses IsNot Nothing AndAlso _Addresses.Count > 0 Then
                        ' Only a found primary address is cached. When no address has Primary set,
                        ' the result stays Nothing and the search runs again on the next read.
                        ' Replacing Addresses later does not reset an address that was already
                        ' cached.
                        _PrimaryAddress = _Addresses.Where(Function(o) o.Primary).FirstOrDefault
                    End If
                End If
                Return _PrimaryAddress
            End Get
            Set(ByVal value As Address)
                _PrimaryAddress = value
            End Set
        End Property

        ''' <summary>
        ''' With multiline True, AddressDisplay is returned exactly as Address builds it. With
        ''' False, the text is flattened onto one line. The result is String.Empty, not Nothing,
        ''' when no primary address can be found.
        ''' </summary>
        Public Overloads ReadOnly Property PrimaryAddressDisplay(ByVal multiline As Boolean) As String
            Get
                Dim result As String
                If PrimaryAddress Is Nothing Then
                    result = String.Empty
                Else
                    result = PrimaryAddress.AddressDisplay

                    ' Single-line form joins the lines with spaces and trims the ends. For
                    ' example, "Main St 1" CRLF "1000 Town" CRLF becomes "Main St 1 1000 Town".
                    ' Only CRLF pairs are replaced; a lone LF is kept.
                    If Not multiline Then
                        result = result.Replace(vbCrLf, " ")
                        result = result.Trim
                    End If


                End If

                Return result
            End Get
        End Property

        Public ReadOnly Property HasPrimaryAddress() As Boolean
            Get
                ' A primary address that exists but fails IsValid counts as absent here.
                ' PrimaryAddressDisplay still shows it.
                If PrimaryAddress IsNot Nothing AndAlso PrimaryAddress.IsValid Then
                    Return True
                Else
                    Return False
                End If
            End Get

        End Property

        ''' <summary>
        ''' Only assigned, by FromXml, the user-friendly reader, ConvertPartToContact's caller or
        ''' other code. Unlike PrimaryAddress, it is never derived from Phones, and the Phone
        ''' property reads nothing else.
        ''' </summary>
        Private _PrimaryPhoneNumber As Phone

        Public Property PrimaryPhoneNumber() As Phone
            Get
                Return _PrimaryPhoneNumber
            End Get
            Set(ByVal value As Phone)
                _PrimaryPhoneNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Assigned the same way as PrimaryPhoneNumber and not derived from EmailAddresses. ToXml
        ''' writes it as its own nested primaryEmailAddress element next to the full list.
        ''' </summary>
        Private _PrimaryEmailAddress As EmailAddress

        Public Property PrimaryEmailAddress() As EmailAddress
            Get
                Return _PrimaryEmailAddress
            End Get
            Set(ByVal value As EmailAddress)
                _PrimaryEmailAddress = value
            End Set
        End Property

        Private _UrlAddress As String

        Public Property UrlAddress() As String
            Get
                Return _UrlAddress
            End Get
            Set(ByVal value As String)
                _UrlAddress = value
            End Set
        End Property

        ''' <summary>
        ''' -1 marks a virtual contact and a positive value names a stored contact type. 0 or any
        ''' other negative value leaves the ContactType getter returning Nothing. Changing this id
        ''' does not reset a ContactType that has already been resolved.
        ''' </summary>
        Private _ContactTypeId As Integer

        Public Property ContactTypeId() As Integer
            Get
                Return _ContactTypeId
            End Get
            Set(ByVal value As Integer)
                _ContactTypeId = value
            End Set
        End Property

        Private _ContactType As ContactType

        Public Property ContactType() As ContactType
            Get
                If _ContactType Is Nothing Then
                    ' ContactTypeId -1 marks a virtual contact (see IsVirtualContact). Its type is
                    ' built in memory with a localized description and is never loaded from the
                    ' provider.
                    If ContactTypeId = -1 Then
                        ' The virtual type is built once per instance and then cached. A later
                        ' change of ContactTypeId to a real type does not replace it until
                        ' ContactType is assigned or set to Nothing.
                        _ContactType = ContactType.Create(Provider)
                        _ContactType.ContactTypeId = -1
                        _ContactType.Description = Label.GetLabel("@General_VirtualCompany", Provider)
                    ElseIf ContactTypeId > 0 Then
                        ' If LoadById gives back Nothing, the field stays Nothing and the same
                        ' lookup runs again on the next read. IconId and Icon can repeat that call
                        ' for each read.
                        _ContactType = ContactType.LoadById(Provider, _ContactTypeId)
                    End If

                End If

                Return _ContactType
            End Get
            Set(ByVal value As ContactType)
                _ContactType = value
            End Set
        End Property

        Public ReadOnly Property ContactTypeIsLoaded() As Boolean
            Get
                ' True only once the ContactType getter has resolved a type or a value was set.
                ' Use it to avoid the provider lookup the getter may trigger.
                Return _ContactType IsNot Nothing
            End Get
        End Property

        Private _Created As Date

        Public Property Created() As Date
            Get
                Return _Created
            End Get
            Set(ByVal value As Date)
                _Created = value
            End Set
        End Property

        Public Property Created_LocalTime() As Date
            Get
                ' Created is kept in UTC. A Created value of Kind Unspecified is treated as UTC by
                ' ToLocalTime.
                Return Created.ToLocalTime()
            End Get
            Set(ByVal Value As Date)
                ' ToUniversalTime treats a value of Kind Unspecified as local time before
                ' converting it.
                Created = Value.ToUniversalTime
            End Set
        End Property

        Private _CreatedBy As Integer

        Public Property CreatedBy() As Integer
            Get
                Return _CreatedBy
            End Get
            Set(ByVal value As Integer)
                _CreatedBy = value
            End Set
        End Property

        ''' <summary>
        ''' Length limit for CreatedBy_Name. Like the other limits in this class, the setter does
        ''' not apply it.
        ''' </summary>
        Public Const CreatedBy_NameMaxLength As Integer = 50

        Private _CreatedBy_Name As String

        Public Property CreatedBy_Name() As String
            Get
                Return _CreatedBy_Name
            End Get
            Set(ByVal value As String)
                _CreatedBy_Name = value
            End Set
        End Property

        Private _CreatedBy_DisplayName As String

        Public Property CreatedBy_DisplayName() As String
            Get
                Return _CreatedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _CreatedBy_DisplayName = value
            End Set
        End Property

        Private _LastEdited As Date

        Public Property LastEdited() As Date
            Get
                Return _LastEdited
            End Get
            Set(ByVal value As Date)
                _LastEdited = value
            End Set
        End Property

        ''' <summary>
        ''' Converts the same way as Created_LocalTime. LastEdited holds UTC, the getter returns
        ''' local time and the setter stores the UTC equivalent of what it receives.
        ''' </summary>
        Public Property LastEdited_LocalTime() As Date
            Get
                Return LastEdited.ToLocalTime()
            End Get
            Set(ByVal Value As Date)
                LastEdited = Value.ToUniversalTime
            End Set
        End Property

        Private _LastEditedBy As Integer

        Public Property LastEditedBy() As Integer
            Get
                Return _LastEditedBy
            End Get
            Set(ByVal value As Integer)
                _LastEditedBy = value
            End Set
        End Property

        Public Const LastEditedBy_NameMaxLength As Integer = 50

        Private _LastEditedBy_Name As String

        Public Property LastEditedBy_Name() As String
            Get
                Return _LastEditedBy_Name
            End Get
            Set(ByVal value As String)
                _LastEditedBy_Name = value
            End Set
        End Property

        Private _LastEditedBy_DisplayName As String

        Public Property LastEditedBy_DisplayName() As String
            Get
                Return _LastEditedBy_DisplayName
            End Get
            Set(ByVal value As String)
                _LastEditedBy_DisplayName = value
            End Set
        End Property

        ''' <summary>
        ''' Copied to a part by ConvertContactToPart and back by ConvertPartToContact. FromXml and
        ''' FromXml_Basic assign it only when the attribute is present, so an absent attribute
        ''' leaves Nothing. The user-friendly format does not carry it.
        ''' </summary>
        Private _ShortcutContactTypeList As String
        Public Property ShortcutContactTypeList As String
            Get
                Return _ShortcutContactTypeList
            End Get
            Set(ByVal value As String)
                _ShortcutContactTypeList = value
            End Set
        End Property
        ''' <summary>
        ''' The full and basic readers keep the default False when the hasShortcut attribute is
        ''' absent. The user-friendly writer does not emit it, so it is lost on that round trip.
        ''' </summary>
        Private _HasShortcut As Boolean
        Public Property HasShortcut As Boolean
            Get
                Return _HasShortcut
            End Get
            Set(ByVal value As Boolean)
                _HasShortcut = value
            End Set
        End Property
        ''' <summary>
        ''' Handled like HasShortcut: kept at False when the attribute is missing, and left out of
        ''' the user-friendly format.
        ''' </summary>
        Private _HasChildren As Boolean
        Public Property HasChildren As Boolean
            Get
                Return _HasChildren
            End Get
            Set(ByVal value As Boolean)
                _HasChildren = value
            End Set
        End Property

        ''' <summary>
        ''' Backs the IAddigionalLogArgumentsSupport member. No XML form writes it, so it is empty
        ''' again after a round trip through any reader here.
        ''' </summary>
        Private _ApplicationName As String

        Public Property ApplicationName() As String Implements Interfaces.IAddigionalLogArgumentsSupport.ApplicationName
            Get
                Return _ApplicationName
            End Get
            Set(ByVal value As String)
                _ApplicationName = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 0 and, like ApplicationName, is not serialized by any XML form.
        ''' </summary>
        Private _SourceId As Integer = 0

        Public Property SourceId() As Integer Implements Interfaces.IAddigionalLogArgumentsSupport.SourceId
            Get
                Return _SourceId
            End Get
            Set(ByVal value As Integer)
                _SourceId = value
            End Set
        End Property

        Public ReadOnly Property Email() As String
            Get
                ' Reads only the explicitly set PrimaryEmailAddress. PrimaryEmail, by contrast,
                ' searches the EmailAddresses list by Outlook type.
                If PrimaryEmailAddress IsNot Nothing Then
                    Return PrimaryEmailAddress.Address
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property PrimaryEmail() As String
            Get
                ' Reading EmailAddresses here can trigger the lazy provider load. The first
                ' address whose type is Primary wins, and an address without a type is ignored.
                If EmailAddresses IsNot Nothing AndAlso EmailAddresses.Count > 0 Then
                    Dim item As EmailAddress = (From o As EmailAddress In Me.EmailAddresses Where o.EmailAddressType IsNot Nothing AndAlso o.EmailAddressType.OutlookType = EmailAddressType.OutlookEmailAddressType.Primary).FirstOrDefault
                    If item IsNot Nothing Then Return item.Address
                End If
                Return String.Empty

            End Get
        End Property

        ''' <summary>
        ''' Same lookup as PrimaryEmail for the Other type. The first matching address wins, an
        ''' address without a type is skipped, and reading it can start the lazy EmailAddresses
        ''' load.
        ''' </summary>
        Public ReadOnly Property OtherEmail() As String
            Get
                If EmailAddresses IsNot Nothing AndAlso EmailAddresses.Count > 0 Then
                    Dim item As EmailAddress = (From o As EmailAddress In Me.EmailAddresses Where o.EmailAddressType IsNot Nothing AndAlso o.EmailAddressType.OutlookType = EmailAddressType.OutlookEmailAddressType.Other).FirstOrDefault
                    If item IsNot Nothing Then Return item.Address
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Reads only PrimaryPhoneNumber, never the Phones list. The result therefore stays empty
        ''' until a primary phone is assigned, even if Phones holds numbers.
        ''' </summary>
        Public ReadOnly Property Phone() As String
            Get
                If PrimaryPhoneNumber IsNot Nothing Then
                    Return PrimaryPhoneNumber.PhoneNumber
                End If
                Return String.Empty
            End Get
        End Property
        ''' <summary>
        ''' A stored string, independent of MobilePhone, which searches the Phones list. ToXml and
        ''' ToXml_Basic write it, and their readers set it only when the attribute exists.
        ''' </summary>
        Private _MobilePhoneString As String

        Public Property MobilePhoneString() As String
            Get
                Return _MobilePhoneString

            End Get
            Set(ByVal value As String)
                _MobilePhoneString = value
            End Set
        End Property

        Public ReadOnly Property MobilePhone() As String
            Get
                ' The first phone with the matching Outlook type wins. Reading Phones may load the
                ' list from the provider. The result is empty when nothing matches.
                If Phones IsNot Nothing AndAlso Phones.Count > 0 Then
                    Dim item As Phone = (From p As Phone In Me.Phones Where p.PhoneType IsNot Nothing AndAlso p.PhoneType.OutlookType = PhoneType.OutlookPhoneType.Mobile).FirstOrDefault
                    If item IsNot Nothing Then Return item.PhoneNumber
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Same lookup as MobilePhone for the BusinessFax type. The first matching phone wins, and
        ''' a phone without a PhoneType is skipped.
        ''' </summary>
        Public ReadOnly Property BusinessFaxPhone() As String
            Get
                If Phones IsNot Nothing AndAlso Phones.Count > 0 Then
                    Dim phone As Phone = (From p As Phone In Me.Phones Where p.PhoneType IsNot Nothing AndAlso p.PhoneType.OutlookType = PhoneType.OutlookPhoneType.BusinessFax).FirstOrDefault
                    If phone IsNot Nothing Then Return phone.PhoneNumber
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Same lookup again, for the Telex type. The lazy Phones load can be triggered here too.
        ''' </summary>
        Public ReadOnly Property TelexPhone() As String
            Get
                If Phones IsNot Nothing AndAlso Phones.Count > 0 Then
                    Dim phone As Phone = (From p As Phone In Me.Phones Where p.PhoneType IsNot Nothing AndAlso p.PhoneType.OutlookType = PhoneType.OutlookPhoneType.Telex).FirstOrDefault
                    If phone IsNot Nothing Then Return phone.PhoneNumber
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property Type() As NodeType
            Get
                ' Any contact that is not a Company is reported as a Person.
                If TypeOf Me Is Company Then
                    Return NodeType.Company
                Else
                    Return NodeType.Person
                End If
            End Get
        End Property

        ''' <summary>
        ''' Starts as an empty string rather than Nothing. VATCode, CurrencyCode and PaymentCode
        ''' parse it as XML, and GetTexboxValue scans it as plain text.
        ''' </summary>
        Private _CustomData As String = ""

        Public Property CustomData() As String Implements ICustomData.CustomData
            Get
                Return _CustomData
            End Get
            Set(ByVal value As String)
                _CustomData = value
            End Set
        End Property

        Public Const AccountMaxLength As Integer = 255

        Private _Account As String

        Public Property Account() As String
            Get
                Return _Account
            End Get
            Set(ByVal value As String)
                _Account = value
            End Set
        End Property

        ''' <summary>
        ''' Written as its integer value. The readers cast the integer straight back to the enum, so
        ''' a number with no named member survives the round trip unchanged.
        ''' </summary>
        Private _SynchronizeSource As SynchronizeSource

        Public Property SynchronizeSource() As SynchronizeSource
            Get
                Return _SynchronizeSource
            End Get
            Set(ByVal Value As SynchronizeSource)
                _SynchronizeSource = Value
            End Set
        End Property

        Public Const SynchronizeIdentifierMaxLength As Integer = 255

        Private _SynchronizeIdentifier As String

        Public Property SynchronizeIdentifier() As String
            Get
                Return _SynchronizeIdentifier
            End Get
            Set(ByVal Value As String)
                _SynchronizeIdentifier = Value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means parts are not loaded. Several loaders and the XML readers assign this
        ''' field directly rather than the property, so that an empty list marks parts as loaded
        ''' without a query.
        ''' </summary>
        Private _Parts As GartaNiaObjectList(Of Model.Part.Part)

        Public Property Parts(Optional ByVal IsLoadParts As Boolean = True) As GartaNiaObjectList(Of Model.Part.Part)
            Get
                ' With IsLoadParts False and nothing loaded, an empty list is created and cached
                ' below. After that, PartsAreLoaded is True and even Parts(True) no longer queries
                ' the provider.
                If _Parts Is Nothing AndAlso _ContactId > 0 Then
                    ' The load uses TableId.Contact as the parent table, not the concrete Person
                    ' or Company table that Phones and Addresses use, and passes both trailing
                    ' flags as False.
                    If IsLoadParts Then _Parts = Me.Provider.Part.LoadByParent(_ContactId, TableId.Contact, False, False)
                End If

                If _Parts Is Nothing Then
                    _Parts = New GartaNiaObjectList(Of Model.Part.Part)
                End If

                Return _Parts
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Model.Part.Part))
                _Parts = value
            End Set
        End Property

        Public ReadOnly Property PartsAreLoaded() As Boolean
            Get
                Return _Parts IsNot Nothing
            End Get
        End Property

        Public Property PartList As GartaNiaObjectList(Of Model.Part.Part) Implements Interfaces.IObjectWithParts.PartList
            Get
                ' Always asks for a provider load, so reading PartList on a stored contact can hit
                ' the data store.
                Return Parts(True)
            End Get
            Set(ByVal Value As GartaNiaObjectList(Of Model.Part.Part))
                ' The setter ignores the load flag and replaces the backing list, which also makes
                ' PartsAreLoaded True.
                Parts(True) = Value
            End Set
        End Property

        ''' <summary>
        ''' No lazy loading. It stays Nothing until FromXml, LoadById, LoadByIdWithAllData or a
        ''' caller sets it, and ToXml writes it only when set.
        ''' </summary>
        Private _ConversationItems As GartaNiaObjectList(Of Model.ConversationV2.Conversation)
        Public Property ConversationItems As GartaNiaObjectList(Of Model.ConversationV2.Conversation) Implements Interfaces.IObjectWithConversations.ConversationItems
            Get
                Return _ConversationItems
            End Get
            Set(ByVal Value As GartaNiaObjectList(Of Model.ConversationV2.Conversation))
                _ConversationItems = Value
            End Set
        End Property

        Private _HasNotes As Boolean

        Public Property HasNotes() As Boolean
            Get
                Return _HasNotes
            End Get
            Set(ByVal value As Boolean)
                _HasNotes = value
            End Set
        End Property

        ''' <summary>
        ''' Plain flag filled from the provider or XML. CreateShortcut and RemoveShortcut below act
        ''' on the data store and do not change this flag or HasShortcut on any loaded instance.
        ''' </summary>
        Private _IsShortcut As Boolean

        Public Property IsShortcut() As Boolean
            Get
                Return _IsShortcut
            End Get
            Set(ByVal value As Boolean)
                _IsShortcut = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and serialized as given in all three XML forms, and 0 when never set. Nothing
        ''' here checks it against ShortcutParentTableId.
        ''' </summary>
        Private _ShortcutParentContactId As Integer

        Public Property ShortcutParentContactId() As Integer
            Get
                Return _ShortcutParentContactId
            End Get
            Set(ByVal value As Integer)
                _ShortcutParentContactId = value
            End Set
        End Property

        Private _ShortcutParentTableId As Integer

        Public Property ShortcutParentTableId() As Integer
            Get
                Return _ShortcutParentTableId
            End Get
            Set(ByVal value As Integer)
                _ShortcutParentTableId = value
            End Set
        End Property

        ''' <summary>
        ''' Declared on every contact, but the three writers emit it only for a Person. Only the
        ''' Person branches of the readers restore it, so a Company's Position is lost in XML.
        ''' </summary>
        Private _Position As String

        Public Property Position() As String
            Get
                Return _Position
            End Get
            Set(ByVal value As String)
                _Position = value
            End Set
        End Property

        Private _IconId As Integer = -1

        Public Property IconId(Optional ByVal loadIfNotLoaded As Boolean = True) As Integer
            Get
                ' -1 means "not yet resolved". With loadIfNotLoaded False, the getter returns -1
                ' without touching ContactType, which could otherwise load from the provider.
                If _IconId = -1 Then
                    ' The icon comes from the contact type and depends on whether the contact is a
                    ' Company or a Person and whether it is primary. An icon id of 0 in the type
                    ' leaves -1, so the lookup repeats on each read.
                    If (loadIfNotLoaded AndAlso ContactType IsNot Nothing) Then
                        If TypeOf Me Is Company Then
                            If IsPrimary Then
                                If ContactType.PrimaryCompanyIconId <> 0 Then _IconId = ContactType.PrimaryCompanyIconId
                            Else
                                If ContactType.CompanyIconId <> 0 Then _IconId = ContactType.CompanyIconId
                            End If
                        Else
                            If IsPrimary Then
                                If ContactType.PrimaryPersonIconId <> 0 Then _IconId = ContactType.PrimaryPersonIconId
                            Else
                                If ContactType.PersonIconId <> 0 Then _IconId = ContactType.PersonIconId
                            End If
                        End If
                    End If
                End If
                Return _IconId
            End Get
            Set(ByVal value As Integer)
                _IconId = value
                ' Clears the cached Icon so the next Icon read loads the image for the new id.
                _Icon = Nothing
            End Set
        End Property

        Private _Icon As Model.Icon.Icon

        Public ReadOnly Property Icon As Model.Icon.Icon
            Get
                ' The icon is loaded only for a positive id. If the lookup finds nothing, an empty
                ' Icon from the provider is cached, so Icon is non-null whenever IconId is
                ' positive.
                If _Icon Is Nothing AndAlso IconId(True) > 0 Then
                    Dim objProvider As Provider = TryCast(Provider, Model.Providers.Database.Provider)
                    _Icon = Model.Icon.Icon.LoadById(objProvider, IconId(True), True)
                    If _Icon Is Nothing Then
                        _Icon = Model.Icon.Icon.Create(Provider)
                    End If
                End If
                Return _Icon
            End Get
        End Property

        ''' <summary>
        ''' Set from the provider's reply after each successful Save. The XML readers assign it only
        ''' when the firstLetter attribute is present.
        ''' </summary>
        Private _FirstLetter As String

        Public Property FirstLetter() As String
            Get
                Return _FirstLetter
            End Get
            Set(ByVal value As String)
                _FirstLetter = value
            End Set
        End Property

        ''' <summary>
        ''' The readers always assign it from the disabled attribute. DisableContact and
        ''' EnableContact below change the stored state by id list and do not touch this field on
        ''' loaded instances.
        ''' </summary>
        Private _Disabled As Boolean

        Public Property Disabled() As Boolean
            Get
                Return _Disabled
            End Get
            Set(ByVal value As Boolean)
                _Disabled = value
            End Set
        End Property

        Public ReadOnly Property IsVirtualContact() As Boolean
            Get
                ' The same -1 that makes ContactType build an in-memory virtual type.
                Return Me.ContactTypeId = -1
            End Get
        End Property

#Region "Folder Sharing"

        ''' <summary>
        ''' Copied to a part as ParentContactId and back by ConvertPartToContact. The readers assign
        ''' it only when the parentId attribute exists, so otherwise it stays 0.
        ''' </summary>
        Private _ParentId As Integer

        Public Property ParentId() As Integer
            Get
                Return _ParentId
            End Get
            Set(ByVal value As Integer)
                _ParentId = value
            End Set
        End Property

        ''' <summary>
        ''' Chooses between the primary and normal icon ids in the IconId getter. It is also copied
        ''' to and from parts and, like ParentId, read only when present.
        ''' </summary>
        Private _IsPrimary As Boolean

        Public Property IsPrimary() As Boolean
            Get
                Return _IsPrimary
            End Get
            Set(ByVal value As Boolean)
                _IsPrimary = value
            End Set
        End Property

#End Region

        Private _LinkedPicture As LinkedPicture

        Public ReadOnly Property LinkedPicture() As LinkedPicture
            Get
                ' The flag limits this to one lookup per instance, even when no picture exists
                ' (Nothing is cached as the answer). The lookup uses the TableId and ContactId
                ' current at that moment.
                If WasTryedLoadLinkedPicture Then
                    Return _LinkedPicture
                Else
                    If _LinkedPicture Is Nothing Then
                        ' The lookup runs even for an unsaved contact with ContactId 0. Whatever
                        ' it returns, including Nothing, is the answer for the rest of this
                        ' instance's life.
                        _LinkedPicture = LinkedPicture.LoadByRecordId(Provider, TableId, ContactId)
                        WasTryedLoadLinkedPicture = True
                    End If
                    Return _LinkedPicture
                End If
            End Get
        End Property
        ''' <summary>
        ''' False until the first LinkedPicture read and never reset. A picture stored after that
        ''' read is not seen by this instance, and a new instance has to be loaded instead.
        ''' </summary>
        Private WasTryedLoadLinkedPicture As Boolean = False

        Public Shared ReadOnly Property ContactNamePattern As String
            Get
                ' Shared member: the pattern comes from global settings, not from the contact, so
                ' every contact in the process is formatted with the same admin pattern unless a
                ' caller supplies one.
                Dim patternSetting As Model.Setting.Setting = Settings.AllSettings(SettingEnum.AB_ContactNamePattern)
                Dim result As String = String.Empty
                ' Reads the admin-level value. The result is empty when the setting is missing or
                ' holds something other than a StringValue, and GetDisplayNameAccordingToPattern
                ' then falls back to DisplayName.
                If patternSetting IsNot Nothing AndAlso patternSetting.Value IsNot Nothing AndAlso TypeOf patternSetting.Value Is StringValue Then
                    result = CType(patternSetting.Value, StringValue)(TypeSetting.AdminSetting)
                End If
                Return result
            End Get
        End Property

        Public ReadOnly Property VendorDisplayName() As String
            Get
                ' Uses SingleLineAddressDisplay from Address rather than
                ' PrimaryAddressDisplay(False), so the line joining follows Address's own rules
                ' and not the CRLF replacement above.
                If PrimaryAddress IsNot Nothing Then
                    ' Example: "Acme (Main St 1 1000 Town)". Without a primary address, only the
                    ' display name is returned.
                    Return String.Format("{0} ({1})", DisplayName, PrimaryAddress.SingleLineAddressDisplay)
                Else
                    Return DisplayName
                End If
            End Get
        End Property

#Region "Logging properties"
        Private _LogEntryId As Integer
        ''' <summary>
        ''' WARNING: this field used for caching value. Most reliable source of value is: MySetting.LogEntryId
        ''' </summary>
        ''' <value>LogEntryId</value>
        ''' <returns>LogEntryId</returns>
        Public Property LogEntryId() As Integer
            Get
                Return _LogEntryId
            End Get
            Set(ByVal Value As Integer)
                _LogEntryId = Value
            End Set
        End Property

        Private _LogEntryDataId As Integer
        ''' <summary>
        ''' WARNING: this field used for caching value. Most reliable source of value is: MySetting.LogEntryDataId
        ''' </summary>
        ''' <value>LogEntryDataId</value>
        ''' <returns>LogEntryDataId</returns>
        Public Property LogEntryDataId() As Integer
            Get
                Return _LogEntryDataId
            End Get
            Set(ByVal Value As Integer)
                _LogEntryDataId = Value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Date time when action is performed.
        ''' If call from web-service, it is time in UTC. In common case, it is local time.
        ''' </summary>
        Private _ModificationDate As DateTime
        Public Property ModificationDate As DateTime
            Get
                Return _ModificationDate
            End Get
            Set(ByVal value As DateTime)
                _ModificationDate = value
            End Set
        End Property

        Private _Localization As String
        Public Property Localization As String
            Get
                Return _Localization
            End Get
            Set(ByVal value As String)
                _Localization = value
            End Set
        End Property


        ''' <summary>
        ''' -1 means "not set". FromXml and FromXml_Basic restore -1 when the attribute is missing,
        ''' so a reused value cannot carry over.
        ''' </summary>
        Private _Language As Integer = -1
        Public Property Language As Integer
            Get
                Return _Language
            End Get
            Set(ByVal value As Integer)
                _Language = value
            End Set
        End Property

        Private _CustomColumns As GartaNiaObjectList(Of ExplorerColumnDescriptor)
        Public Property CustomColumns As GartaNiaObjectList(Of ExplorerColumnDescriptor)
            Get
                Return _CustomColumns
            End Get
            Set(ByVal value As GartaNiaObjectList(Of ExplorerColumnDescriptor))
                _CustomColumns = value
            End Set
        End Property
        ''' <summary>
        ''' Maps a column descriptor id to a string value. PackExplorerColumnDescriptorResponse
        ''' turns it into the columnResponse attribute, and UnPackExplorerColumnDescriptorResponse
        ''' rebuilds it in FromXml.
        ''' </summary>
        Private _ExplorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String)
        Public Property ExplorerColumnDescriptorResponse As GartaNiaDictionary(Of Integer, String)
            Get
                ' Never returns Nothing. Because of that, ToXml always writes a columnResponse
                ' attribute, even for an empty dictionary.
                If _ExplorerColumnDescriptorResponse Is Nothing Then
                    _ExplorerColumnDescriptorResponse = New GartaNiaDictionary(Of Integer, String)
                End If
                Return _ExplorerColumnDescriptorResponse
            End Get
            Set(ByVal value As GartaNiaDictionary(Of Integer, String))
                _ExplorerColumnDescriptorResponse = value
            End Set
        End Property
        ''' <summary>
        ''' Separate from the dictionary above. Neither property updates the other, and no XML form
        ''' writes this string.
        ''' </summary>
        Private _ExplorerColumnDescriptorResponseString As String
        Public Property ExplorerColumnDescriptorResponseString As String
            Get
                Return _ExplorerColumnDescriptorResponseString
            End Get
            Set(ByVal value As String)
                _ExplorerColumnDescriptorResponseString = value
            End Set
        End Property

        ''' <summary>
        ''' Like ExplorerColumnDescriptorResponse, it creates an empty list on first read. Unlike
        ''' it, no XML form writes this list, so it comes back empty after a round trip.
        ''' </summary>
        Private _ExplorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer)
        Public Property ExplorerCellFormattingRuleResponse As GartaNiaObjectList(Of Integer)
            Get
                If _ExplorerCellFormattingRuleResponse Is Nothing Then
                    _ExplorerCellFormattingRuleResponse = New GartaNiaObjectList(Of Integer)()
                End If
                Return _ExplorerCellFormattingRuleResponse
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Integer))
                _ExplorerCellFormattingRuleResponse = value
            End Set
        End Property
        ''' <summary>
        ''' Not kept in step with the list above, and not serialized.
        ''' </summary>
        Private _ExplorerCellFormattingRuleResponseString As String
        Public Property ExplorerCellFormattingRuleResponseString As String
            Get
                Return _ExplorerCellFormattingRuleResponseString
            End Get
            Set(ByVal value As String)
                _ExplorerCellFormattingRuleResponseString = value
            End Set
        End Property

        Private _CustomColumnsDictionary As GartaNiaDictionary(Of Integer, Object)
        Public Property CustomColumnsDictionary As GartaNiaDictionary(Of Integer, Object)
            Get
                ' Built once from CustomColumns and then cached. Later changes to CustomColumns
                ' are not reflected until this property is set to Nothing. It stays Nothing while
                ' CustomColumns is Nothing.
                If _CustomColumnsDictionary Is Nothing AndAlso CustomColumns IsNot Nothing Then
                    _CustomColumnsDictionary = New GartaNiaDictionary(Of Integer, Object)
                    For Each oExplorerColumnDescriptor As ExplorerColumnDescriptor In CustomColumns
                        ' When several descriptors share an id, the first one's value is kept and
                        ' the others are ignored.
                        If Not _CustomColumnsDictionary.ContainsKey(oExplorerColumnDescriptor.ExplorerColumnDescriptorId) Then
                            _CustomColumnsDictionary.Add(oExplorerColumnDescriptor.ExplorerColumnDescriptorId, oExplorerColumnDescriptor.Value)
                        End If
                    Next
                End If
                Return _CustomColumnsDictionary
            End Get
            Set(ByVal value As GartaNiaDictionary(Of Integer, Object))
                _CustomColumnsDictionary = value
            End Set
        End Property

        ''' <summary>
        ''' -1 means "not set". FromXml assigns these only when the attribute is present.
        ''' </summary>
        Private Property _ValidationType As Integer = -1

        ''' <summary>
        ''' For document signing, GetAccountValidationType returns this value. The XML writers read
        ''' ValidationType through a cast to Person or Company.
        ''' </summary>
        Public Property ValidationType As Integer
            Get
                Return _ValidationType
            End Get
            Set(ByVal value As Integer)
                _ValidationType = value
            End Set
        End Property

        ''' <summary>
        ''' Stays -1 until set. For the bulk signing types, GetAccountValidationType copies it into
        ''' AccountValidationSetting and also converts it into the returned level.
        ''' </summary>
        Private Property _DigitalValidationType As Integer = -1
        Public Property DigitalValidationType As Integer
            Get
                Return _DigitalValidationType
            End Get
            Set(ByVal value As Integer)
                _DigitalValidationType = value
            End Set
        End Property

        ''' <summary>
        ''' Bit flags that can be combined. For example, LetterMergeDistribution Or SplitByCPR = 3,
        ''' and adding CPREnteredManuallyDistribution gives 7.
        ''' </summary>
        <Flags()>
        Public Enum OptionsEnum
            NotSet = 0
            LetterMergeDistribution = 1
            SplitByCPR = 1 << 1
            CPREnteredManuallyDistribution = 1 << 2
        End Enum

        ''' <summary>
        ''' The readers cast the stored integer straight back, so bits outside the three named flags
        ''' survive a round trip. For example, 8 is read back as 8.
        ''' </summary>
        Private _Options As OptionsEnum = OptionsEnum.NotSet
        Public Property Options As OptionsEnum
            Get
                Return _Options
            End Get
            Set(ByVal value As OptionsEnum)
                _Options = value
            End Set
        End Property

        ''' <summary>
        ''' Never created lazily. It is Nothing until assigned, and no XML form or converter carries
        ''' it.
        ''' </summary>
        Private _Pages As GartaNiaObjectList(Of Integer)
        Public Property Pages As GartaNiaObjectList(Of Integer)
            Get
                Return _Pages
            End Get
            Set(ByVal value As GartaNiaObjectList(Of Integer))
                _Pages = value
            End Set
        End Property

        ''' <summary>
        ''' A plain value with no logic here. No XML form or converter carries it.
        ''' </summary>
        Private _Occurance As Integer
        Public Property Occurance As Integer
            Get
                Return _Occurance
            End Get
            Set(ByVal value As Integer)
                _Occurance = value
            End Set
        End Property

#End Region

#Region "XML serialization"
        ''' <summary>
        ''' Full serialization. Type-specific attributes come first, then the shared ones.
        ''' Collections are written from their backing fields, so serializing never triggers a
        ''' provider load; an unloaded collection is simply left out.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' MyBase.ToXml creates this object's element under parentElement. Each attribute and
            ' nested element below is added to that returned element, which is then handed back to
            ' the caller.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            ' contactId and tableId come first. FromXml needs tableId to choose Person or Company
            ' before it reads anything else, and it throws NotImplementedException when the value
            ' names another table.
            SetAttribute(currentElement, "contactId", ContactId)
            SetAttribute(currentElement, "tableId", CType(TableId, Integer))
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "urlAddress", UrlAddress)
            SetAttribute(currentElement, "customData", CustomData)
            SetAttribute(currentElement, "isPrimary", IsPrimary)
            SetAttribute(currentElement, "parentId", ParentId)

            'write company attributes
            If TypeOf Me Is Company Then
                ' A Company writes validationType from Company and digitalValidationType from the
                ' base property. FromXml reads both back into the Company.
                SetAttribute(currentElement, "validationType", CType(Me, Company).ValidationType)
                SetAttribute(currentElement, "digitalValidationType", DigitalValidationType)
                SetAttribute(currentElement, "contactPersonsCount", CType(Me, Company).ContactPersonsCount)
                ' Written under a primaryPerson wrapper through the nested contact's own ToXml.
                ' FromXml finds it again by that wrapper name with the name-based overload.
                If CType(Me, Company)._PrimaryPerson IsNot Nothing Then CType(Me, Company)._PrimaryPerson.ToXml(currentElement, "primaryPerson")
                SetAttribute(currentElement, "cVR", CType(Me, Company).CVR)
                ' Punit is written as a Double. FromXml reads it back with GetLong, and the
                ' user-friendly format leaves it out.
                SetAttribute(currentElement, "punit", CDbl(CType(Me, Company).Punit))
                SetAttribute(currentElement, "isEdited", CType(Me, Company).IsEdited)

            End If

            If TypeOf Me Is Person Then


                SetAttribute(currentElement, "validationType", CType(Me, Person).ValidationType)
                SetAttribute(currentElement, "digitalValidationType", CType(Me, Person).DigitalValidationType)
                SetAttribute(currentElement, "firstName", CType(Me, Person).FirstName)

                SetAttribute(currentElement, "lastName", CType(Me, Person).LastName)
                ' Company name and company address are written only when loaded. FromXml sets them
                ' only when the attribute exists, so an unloaded value stays unloaded across a
                ' round trip.
                If CType(Me, Person).CompanyNameIsLoaded Then _
                    SetAttribute(currentElement, "companyName", CType(Me, Person).CompanyName)
                If CType(Me, Person).CompanyPrimaryAddressIsLoaded Then _
                    SetAttribute(currentElement, "companyPrimaryAddress", CType(Me, Person).CompanyPrimaryAddress)

                ' Reads the _PrimaryCompany field, not the PrimaryCompany property, so writing XML
                ' does not start the lookup that property may perform.
                If CType(Me, Person)._PrimaryCompany IsNot Nothing Then CType(Me, Person)._PrimaryCompany.ToXml(currentElement, "primaryCompany")

                ' CPR is written as held in memory. ToXml_Basic and the user-friendly writer leave
                ' it out, although the user-friendly reader restores one when the attribute is
                ' present.
                SetAttribute(currentElement, "cpr", CType(Me, Person).CPR)
                SetAttribute(currentElement, "cprAccepted", CType(Me, Person).CPRAccepted)
                ' CompanyNameStandalone and CompanyPersonRelations are skipped while Nothing, and
                ' FromXml sets them only when present, so Nothing round-trips as Nothing.
                If Not CType(Me, Person).CompanyNameStandalone Is Nothing Then
                    SetAttribute(currentElement, "companyNameStandalone", CType(Me, Person).CompanyNameStandalone)
                End If
                If Not CType(Me, Person).CompanyPersonRelations Is Nothing Then
                    CType(Me, Person).CompanyPersonRelations.ToXml(currentElement, "companyPersonRelations")
                End If


            End If


            ' PrimaryAddress is read through the property. That uses only already loaded
            ' addresses, so no load is triggered here either.
            If Not PrimaryAddress Is Nothing Then
                PrimaryAddress.ToXml(currentElement, "primaryAddress")
            End If
            ' The primary phone and primary e-mail are each written as their own nested element,
            ' separate from the full lists that follow. An item can therefore appear twice in the
            ' output.
            If Not PrimaryPhoneNumber Is Nothing Then
                PrimaryPhoneNumber.ToXml(currentElement, "primaryPhoneNumber")
            End If
            If Not PrimaryEmailAddress Is Nothing Then
                PrimaryEmailAddress.ToXml(currentElement, "primaryEmailAddress")
            End If
            If Not _Addresses Is Nothing Then
                _Addresses.ToXml(currentElement, "addresses")
            End If
            If Not _Phones Is Nothing Then
                _Phones.ToXml(currentElement, "phoneNumbers")
            End If
            If Not _EmailAddresses Is Nothing Then
                _EmailAddresses.ToXml(currentElement, "emailAddresses")
            End If
            SetAttribute(currentElement, "contactTypeId", ContactTypeId)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "createdBy_Name", CreatedBy_Name)
            SetAttribute(currentElement, "createdBy_DisplayName", CreatedBy_DisplayName)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "lastEditedBy_Name", LastEditedBy_Name)
            SetAttribute(currentElement, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
            SetAttribute(currentElement, "account", Account)
            SetAttribute(currentElement, "synchronizeSource", CType(SynchronizeSource, Integer))
            SetAttribute(currentElement, "synchronizeIdentifier", SynchronizeIdentifier)
            If Not _Parts Is Nothing Then
                _Parts.ToXml(currentElement, "parts")
            End If

            ' Conversations are also written from the field. ToXml_Basic and the user-friendly
            ' format leave them out entirely.
            If Not _ConversationItems Is Nothing Then
                _ConversationItems.ToXml(currentElement, "conversation")
            End If
            SetAttribute(currentElement, "hasNotes", HasNotes)
            SetAttribute(currentElement, "isShortcut", IsShortcut)
            SetAttribute(currentElement, "shortcutParentTableId", ShortcutParentTableId)
            SetAttribute(currentElement, "shortcutParentContactId", ShortcutParentContactId)
            ' position is written only for a Person, although Position is declared on every
            ' contact.
            If TypeOf Me Is Person Then
                SetAttribute(currentElement, "position", Position)
            End If
            ' IconId(False) writes the stored id, -1 when unresolved, without resolving it through
            ' ContactType.
            SetAttribute(currentElement, "iconId", IconId(False))
            ' These attributes are always written. The readers apply most of them only when
            ' present, so XML without them still loads, with each such property left at its
            ' default.
            SetAttribute(currentElement, "firstLetter", FirstLetter)
            SetAttribute(currentElement, "shortcutContactTypeList", ShortcutContactTypeList)
            SetAttribute(currentElement, "disabled", Disabled)
            SetAttribute(currentElement, "hasShortcut", HasShortcut)
            SetAttribute(currentElement, "modificationDate", ModificationDate)
            SetAttribute(currentElement, "localization", Localization)
            SetAttribute(currentElement, "language", Language)
            SetAttribute(currentElement, "mobilePhoneString", MobilePhoneString)
            SetAttribute(currentElement, "primaryEmailString", PrimaryEmailString)

            SetAttribute(currentElement, "hasChildren", HasChildren)
            ' Written only when CustomColumns is set. FromXml replaces the list only when a
            ' customColumns child element exists.
            If Not CustomColumns Is Nothing Then
                CustomColumns.ToXml(currentElement, "customColumns")
            End If
            ' This condition always holds. An empty dictionary is packed as an "object" element
            ' with no children.
            If Not ExplorerColumnDescriptorResponse Is Nothing Then
                SetAttribute(currentElement, "columnResponse", PackExplorerColumnDescriptorResponse())
            End If

            ' NotSet is not written. On reading, a missing attribute leaves Options at NotSet.
            If Options <> OptionsEnum.NotSet Then
                SetAttribute(currentElement, "options", CInt(Options))
            End If

            Return currentElement
        End Function

        ''' <summary>
        ''' Reduced form without collections, related contacts, Company-specific fields, CPR, custom
        ''' columns or options. Read it back with FromXml_Basic.
        ''' </summary>
        Public Overrides Function ToXml_Basic(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Creates the element with MyBase.ToXml, the same call the full form uses, and then
            ' writes a smaller attribute set.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "contactId", ContactId)
            SetAttribute(currentElement, "tableId", CType(TableId, Integer))
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "urlAddress", UrlAddress)
            SetAttribute(currentElement, "customData", CustomData)
            SetAttribute(currentElement, "isPrimary", IsPrimary)
            SetAttribute(currentElement, "parentId", ParentId)

            If TypeOf Me Is Person Then

                SetAttribute(currentElement, "firstName", CType(Me, Person).FirstName)
                SetAttribute(currentElement, "lastName", CType(Me, Person).LastName)


                If CType(Me, Person).CompanyNameIsLoaded Then _
                    SetAttribute(currentElement, "companyName", CType(Me, Person).CompanyName)
                If CType(Me, Person).CompanyPrimaryAddressIsLoaded Then _
                    SetAttribute(currentElement, "companyPrimaryAddress", CType(Me, Person).CompanyPrimaryAddress)
            End If

            ' From here on the shared attributes match ToXml, minus the collections, the parts,
            ' conversations, customColumns, columnResponse and options.
            SetAttribute(currentElement, "contactTypeId", ContactTypeId)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "createdBy_Name", CreatedBy_Name)
            SetAttribute(currentElement, "createdBy_DisplayName", CreatedBy_DisplayName)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "lastEditedBy_Name", LastEditedBy_Name)
            SetAttribute(currentElement, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
            SetAttribute(currentElement, "account", Account)
            SetAttribute(currentElement, "synchronizeSource", CType(SynchronizeSource, Integer))
            SetAttribute(currentElement, "synchronizeIdentifier", SynchronizeIdentifier)
            SetAttribute(currentElement, "hasNotes", HasNotes)
            SetAttribute(currentElement, "isShortcut", IsShortcut)
            SetAttribute(currentElement, "shortcutParentTableId", ShortcutParentTableId)
            SetAttribute(currentElement, "shortcutParentContactId", ShortcutParentContactId)
            If TypeOf Me Is Person Then
                SetAttribute(currentElement, "position", Position)
            End If
            SetAttribute(currentElement, "iconId", IconId(False))
            SetAttribute(currentElement, "firstLetter", FirstLetter)
            SetAttribute(currentElement, "shortcutContactTypeList", ShortcutContactTypeList)
            SetAttribute(currentElement, "disabled", Disabled)
            SetAttribute(currentElement, "hasShortcut", HasShortcut)
            SetAttribute(currentElement, "modificationDate", ModificationDate)
            SetAttribute(currentElement, "localization", Localization)
            SetAttribute(currentElement, "language", Language)
            SetAttribute(currentElement, "mobilePhoneString", MobilePhoneString)
            SetAttribute(currentElement, "primaryEmailString", PrimaryEmailString)
            SetAttribute(currentElement, "hasChildren", HasChildren)

            Return currentElement
        End Function

        ''' <summary>
        ''' Looks for the first child named "name" whose first child is an element, and parses that
        ''' inner element. It returns Nothing when there is no such child. Further element children
        ''' of the wrapper are ignored.
        ''' </summary>
        Public Shared Overloads Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As Contact
            If (parentElement.HasChildNodes) Then
                For Each childNode As System.Xml.XmlNode In parentElement.ChildNodes
                    ' Matching is by node name only. When the wrapper's first child is text or a
                    ' comment, the TryCast below yields Nothing and the loop moves on to the next
                    ' child with the same name.
                    If childNode.Name = name AndAlso childNode.FirstChild IsNot Nothing Then
                        Dim childNodeAsElement As System.Xml.XmlElement = TryCast(childNode.FirstChild, System.Xml.XmlElement)
                        If childNodeAsElement IsNot Nothing Then
                            Return FromXml(provider, childNodeAsElement)
                        End If
                    End If
                Next childNode
            End If

            Return Nothing
        End Function

        Public Shared Overloads Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Contact
            Dim contact As Contact
            ' tableId selects the concrete class. Only Person and Company are supported; any other
            ' value, including a missing attribute, throws NotImplementedException below.
            Dim tableId As TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)

            Select Case tableId
                Case TableId.Person
                    contact = New Person(provider)
                    CType(contact, Person).FirstName = SerializableObject.GetString(currentElement, "firstName").Trim()
                    ' Optional attributes are applied only when present, so their "not loaded"
                    ' state survives a round trip through ToXml.
                    If currentElement.Attributes("companyPrimaryAddress") IsNot Nothing Then _
                        CType(contact, Person).CompanyPrimaryAddress = SerializableObject.GetString(currentElement, "companyPrimaryAddress").Trim()

                    CType(contact, Person).LastName = SerializableObject.GetString(currentElement, "lastName").Trim()

                    If currentElement.Attributes("companyName") IsNot Nothing Then _
                        CType(contact, Person).CompanyName = SerializableObject.GetString(currentElement, "companyName").Trim()

                    ' Position is taken as is, without the Trim applied to the names.
                    CType(contact, Person).Position = SerializableObject.GetString(currentElement, "position")
                    ' If the wrapper element exists but holds no parsable contact, a blank Company
                    ' is attached instead. _PrimaryCompany is therefore non-null whenever the
                    ' element is present.
                    If currentElement("primaryCompany") IsNot Nothing Then
                        ' The recursive call parses the nested element with this same method, so
                        ' the primary company carries its full serialization, collections
                        ' included.
                        Dim primaryCompany As Contact = FromXml(provider, currentElement, "primaryCompany")
                        If primaryCompany IsNot Nothing Then
                            ' CType throws InvalidCastException when the nested element's tableId
                            ' named a Person rather than a Company.
                            CType(contact, Person)._PrimaryCompany = CType(primaryCompany, Company)
                        Else
                            CType(contact, Person)._PrimaryCompany = New Company(provider)
                        End If

                    End If
                    If currentElement.HasAttribute("cpr") Then
                        CType(contact, Person).CPR = SerializableObject.GetString(currentElement, "cpr")
                    End If

                    If currentElement.HasAttribute("cprAccepted") Then
                        CType(contact, Person).CPRAccepted = SerializableObject.GetBoolean(currentElement, "cprAccepted")
                    End If

                    If currentElement.HasAttribute("companyNameStandalone") Then
                        CType(contact, Person).CompanyNameStandalone = SerializableObject.GetString(currentElement, "companyNameStandalone")
                    End If
                    If currentElement.HasAttribute("validationType") Then
                        CType(contact, Person).ValidationType = SerializableObject.GetInteger(currentElement, "validationType")
                    End If
                    If currentElement.HasAttribute("digitalValidationType") Then
                        CType(contact, Person).DigitalValidationType = SerializableObject.GetInteger(currentElement, "digitalValidationType")
                    End If
                    If currentElement("companyPersonRelations") IsNot Nothing Then
                        ' The relation list is parsed by its own list type, using the provider's
                        ' CompanyPersonRelation member.
                        CType(contact, Person).CompanyPersonRelations = GartaNiaObjectList(Of Model.AddressBook.CompanyPersonRelation).FromXml(provider.CompanyPersonRelation, currentElement, "companyPersonRelations")
                    End If

                Case TableId.Company
                    contact = New Company(provider)
                    ' Read without a presence check, so a missing attribute yields whatever
                    ' GetInteger returns for an absent attribute.
                    CType(contact, Company).ContactPersonsCount = SerializableObject.GetInteger(currentElement, "contactPersonsCount")

                    ' Same rule as primaryCompany: a present but empty wrapper yields a blank
                    ' Person.
                    If currentElement("primaryPerson") IsNot Nothing Then
                        Dim primaryPerson As Contact = FromXml(provider, currentElement, "primaryPerson")
                        If primaryPerson IsNot Nothing Then
                            CType(contact, Company)._PrimaryPerson = CType(primaryPerson, Person)
                        Else
                            CType(contact, Company)._PrimaryPerson = New Person(provider)
                        End If
                    End If
                    ' CVR, Punit and IsEdited keep their defaults when their attributes are
                    ' absent.
                    If currentElement.Attributes("cVR") IsNot Nothing Then _
                    CType(contact, Company).CVR = SerializableObject.GetString(currentElement, "cVR")

                    If currentElement.Attributes("punit") IsNot Nothing Then _
                    CType(contact, Company).Punit = SerializableObject.GetLong(currentElement, "punit")

                    If currentElement.Attributes("isEdited") IsNot Nothing Then _
                    CType(contact, Company).IsEdited = SerializableObject.GetBoolean(currentElement, "isEdited")

                    If currentElement.HasAttribute("validationType") Then
                        CType(contact, Company).ValidationType = SerializableObject.GetInteger(currentElement, "validationType")
                    End If

                    If currentElement.HasAttribute("digitalValidationType") Then
                        CType(contact, Company).DigitalValidationType = SerializableObject.GetInteger(currentElement, "digitalValidationType")
                    End If

                ' Any table other than Person or Company cannot be deserialized.
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId).ToString())
            End Select


            ' The shared values are applied after the Select, to whichever subclass was created.
            ' At this point the lazy collection fields are still Nothing, so setting ContactId
            ' loads nothing.
            contact.ContactId = SerializableObject.GetInteger(currentElement, "contactId")
            contact.DisplayName = SerializableObject.GetString(currentElement, "displayName").Trim
            contact.UrlAddress = SerializableObject.GetString(currentElement, "urlAddress")
            ' PrimaryAddress is assigned before the addresses list, so an address from the
            ' primaryAddress element wins over any Primary flag in the list. When the element is
            ' missing, the getter searches the list instead.
            contact.PrimaryAddress = Address.FromXml(provider, currentElement, "primaryAddress")
            contact.PrimaryEmailAddress = EmailAddress.FromXml(provider, currentElement, "primaryEmailAddress")
            contact.PrimaryPhoneNumber = Model.Users.Phone.FromXml(provider, currentElement, "primaryPhoneNumber")
            ' Addresses are replaced only when the element exists. Without it, _Addresses stays
            ' Nothing and the Addresses getter can still load them from the provider.
            If currentElement("addresses") IsNot Nothing Then
                contact.Addresses = GartaNiaObjectList(Of Address).FromXml(provider.Address, currentElement, "addresses")
                ' An addresses element that is present but yields no list still produces an empty
                ' list, so the contact counts as having its addresses loaded.
                If contact._Addresses Is Nothing Then contact.Addresses = New GartaNiaObjectList(Of Address)
            End If

            ' Phones and e-mail addresses are always replaced. When the element is missing, the
            ' contact gets empty lists and will not load them from the provider later.
            contact.Phones = GartaNiaObjectList(Of Phone).FromXml(provider.Phone, currentElement, "phoneNumbers")
            contact.EmailAddresses = GartaNiaObjectList(Of EmailAddress).FromXml(provider.EmailAddress, currentElement, "emailAddresses")
            If contact._Phones Is Nothing Then contact.Phones = New GartaNiaObjectList(Of Phone)
            If contact._EmailAddresses Is Nothing Then contact.EmailAddresses = New GartaNiaObjectList(Of EmailAddress)
            ' _ContactType is still Nothing here, so the type is looked up or built from this id
            ' on the first ContactType read.
            contact.ContactTypeId = SerializableObject.GetInteger(currentElement, "contactTypeId")
            contact.Created = SerializableObject.GetDate(currentElement, "created")
            contact.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            contact.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdBy_Name")
            contact.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdBy_DisplayName")
            contact.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            contact.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            contact.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedBy_Name")
            contact.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedBy_DisplayName")

            contact.CustomData = SerializableObject.GetString(currentElement, "customData")
            contact.Account = SerializableObject.GetString(currentElement, "account")
            contact.SynchronizeSource = CType(SerializableObject.GetInteger(currentElement, "synchronizeSource"), GartaNia.Fundamentals.Enums.SynchronizeSource)
            contact.SynchronizeIdentifier = SerializableObject.GetString(currentElement, "synchronizeIdentifier")

            ' Assigned to the field, bypassing the Parts getter. A missing "parts" element
            ' therefore leaves parts unloaded rather than empty.
            contact._Parts = GartaNiaObjectList(Of Model.Part.Part).FromXml(provider.Part, currentElement, "parts")
            ' Conversations are assigned to the field like parts, so a missing conversation
            ' element leaves ConversationItems Nothing.
            contact._ConversationItems = GartaNiaObjectList(Of Model.ConversationV2.Conversation).FromXml(provider.ConversationV2, currentElement, "conversation")

            contact.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
            contact.IsShortcut = SerializableObject.GetBoolean(currentElement, "isShortcut")
            contact.ShortcutParentTableId = SerializableObject.GetInteger(currentElement, "shortcutParentTableId")
            contact.ShortcutParentContactId = SerializableObject.GetInteger(currentElement, "shortcutParentContactId")
            ' Without the attribute, IconId stays -1 and is resolved from the contact type on
            ' first use.
            If currentElement.Attributes("iconId") IsNot Nothing Then _
            contact.IconId = SerializableObject.GetInteger(currentElement, "iconId")
            If currentElement.Attributes("firstLetter") IsNot Nothing Then _
            contact.FirstLetter = SerializableObject.GetString(currentElement, "firstLetter")
            If currentElement.Attributes("shortcutContactTypeList") IsNot Nothing Then _
                contact.ShortcutContactTypeList = SerializableObject.GetString(currentElement, "shortcutContactTypeList")
            ' Disabled is read without a presence check, unlike HasShortcut and HasChildren right
            ' after it.
            contact.Disabled = SerializableObject.GetBoolean(currentElement, "disabled")
            If currentElement.Attributes("hasShortcut") IsNot Nothing Then contact.HasShortcut = SerializableObject.GetBoolean(currentElement, "hasShortcut")
            If currentElement.Attributes("hasChildren") IsNot Nothing Then contact.HasChildren = SerializableObject.GetBoolean(currentElement, "hasChildren")
            If currentElement.Attributes("isPrimary") IsNot Nothing Then contact.IsPrimary = SerializableObject.GetBoolean(currentElement, "isPrimary")
            If currentElement.Attributes("parentId") IsNot Nothing Then contact.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
            If currentElement.Attributes("modificationDate") IsNot Nothing Then contact.ModificationDate = SerializableObject.GetDate(currentElement, "modificationDate")
            If currentElement.Attributes("localization") IsNot Nothing Then contact.Localization = SerializableObject.GetString(currentElement, "localization")
            ' A missing attribute resets Language to -1 instead of keeping the default-constructed
            ' value.
            If currentElement.Attributes("language") IsNot Nothing Then
                contact.Language = SerializableObject.GetInteger(currentElement, "language")
            Else
                contact.Language = -1
            End If
            If currentElement.Attributes("mobilePhoneString") IsNot Nothing Then contact.MobilePhoneString = SerializableObject.GetString(currentElement, "mobilePhoneString")
            If currentElement.Attributes("primaryEmailString") IsNot Nothing Then contact.PrimaryEmailString = SerializableObject.GetString(currentElement, "primaryEmailString")
            ' SelectSingleNode with a bare name finds a direct child element called customColumns.
            If currentElement.SelectSingleNode("customColumns") IsNot Nothing Then
                contact.CustomColumns = GartaNiaObjectList(Of ExplorerColumnDescriptor).FromXml(provider.ExplorerColumnDescriptor, currentElement, "customColumns")
            End If
            If currentElement.HasAttribute("columnResponse") Then
                ' An empty attribute makes UnPackExplorerColumnDescriptorResponse return Nothing,
                ' and the ExplorerColumnDescriptorResponse getter then supplies an empty
                ' dictionary.
                contact.ExplorerColumnDescriptorResponse = UnPackExplorerColumnDescriptorResponse(SerializableObject.GetString(currentElement, "columnResponse"))
            End If
            If currentElement.HasAttribute("options") Then
                contact.Options = CType(SerializableObject.GetInteger(currentElement, "options"), OptionsEnum)
            End If
            Return contact
        End Function

        ''' <summary>
        ''' Same wrapper lookup as the name-based FromXml, but the inner element is parsed with
        ''' FromXml_Basic, so collections, options and Company fields are not read.
        ''' </summary>
        Public Shared Overloads Function FromXml_Basic(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As Contact
            If (parentElement.HasChildNodes) Then
                For Each childNode As System.Xml.XmlNode In parentElement.ChildNodes
                    If childNode.Name = name AndAlso childNode.FirstChild IsNot Nothing Then
                        Dim childNodeAsElement As System.Xml.XmlElement = TryCast(childNode.FirstChild, System.Xml.XmlElement)
                        If childNodeAsElement IsNot Nothing Then
                            Return FromXml_Basic(provider, childNodeAsElement)
                        End If
                    End If
                Next childNode
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Counterpart of ToXml_Basic. Collections are not touched, so all lazy loading still works
        ''' on the result.
        ''' </summary>
        Public Shared Overloads Function FromXml_Basic(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Contact
            Dim contact As Contact
            ' Same table dispatch as FromXml. A table other than Person or Company throws
            ' NotImplementedException.
            Dim tableId As TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)

            Select Case tableId
                Case TableId.Person
                    contact = New Person(provider)
                    CType(contact, Person).FirstName = SerializableObject.GetString(currentElement, "firstName").Trim()
                    CType(contact, Person).LastName = SerializableObject.GetString(currentElement, "lastName").Trim()

                    If currentElement.Attributes("companyName") IsNot Nothing Then
                        CType(contact, Person).CompanyName = SerializableObject.GetString(currentElement, "companyName").Trim()
                    End If
                    If currentElement.Attributes("companyPrimaryAddress") IsNot Nothing Then
                        CType(contact, Person).CompanyPrimaryAddress = SerializableObject.GetString(currentElement, "companyPrimaryAddress").Trim()
                    End If

                    CType(contact, Person).Position = SerializableObject.GetString(currentElement, "position")
                Case TableId.Company
                    ' A Company gets no type-specific fields from the basic form.
                    contact = New Company(provider)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId).ToString())
            End Select


            ' The attributes read from here on mirror what ToXml_Basic writes, with the same
            ' present-only rules as FromXml.
            contact.ContactId = SerializableObject.GetInteger(currentElement, "contactId")
            contact.DisplayName = SerializableObject.GetString(currentElement, "displayName").Trim
            contact.UrlAddress = SerializableObject.GetString(currentElement, "urlAddress")

            contact.ContactTypeId = SerializableObject.GetInteger(currentElement, "contactTypeId")
            contact.Created = SerializableObject.GetDate(currentElement, "created")
            contact.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            contact.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdBy_Name")
            contact.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdBy_DisplayName")
            contact.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            contact.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            contact.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedBy_Name")
            contact.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedBy_DisplayName")

            contact.CustomData = SerializableObject.GetString(currentElement, "customData")
            contact.Account = SerializableObject.GetString(currentElement, "account")
            contact.SynchronizeSource = CType(SerializableObject.GetInteger(currentElement, "synchronizeSource"), GartaNia.Fundamentals.Enums.SynchronizeSource)
            contact.SynchronizeIdentifier = SerializableObject.GetString(currentElement, "synchronizeIdentifier")

            contact.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
            contact.IsShortcut = SerializableObject.GetBoolean(currentElement, "isShortcut")
            contact.ShortcutParentTableId = SerializableObject.GetInteger(currentElement, "shortcutParentTableId")
            contact.ShortcutParentContactId = SerializableObject.GetInteger(currentElement, "shortcutParentContactId")
            If currentElement.Attributes("iconId") IsNot Nothing Then
                contact.IconId = SerializableObject.GetInteger(currentElement, "iconId")
            End If
            If currentElement.Attributes("firstLetter") IsNot Nothing Then
                contact.FirstLetter = SerializableObject.GetString(currentElement, "firstLetter")
            End If
            If currentElement.Attributes("shortcutContactTypeList") IsNot Nothing Then
                contact.ShortcutContactTypeList = SerializableObject.GetString(currentElement, "shortcutContactTypeList")
            End If
            contact.Disabled = SerializableObject.GetBoolean(currentElement, "disabled")

            If currentElement.Attributes("hasShortcut") IsNot Nothing Then
                contact.HasShortcut = SerializableObject.GetBoolean(currentElement, "hasShortcut")
            End If
            If currentElement.Attributes("hasChildren") IsNot Nothing Then
                contact.HasChildren = SerializableObject.GetBoolean(currentElement, "hasChildren")
            End If

            If currentElement.Attributes("isPrimary") IsNot Nothing Then
                contact.IsPrimary = SerializableObject.GetBoolean(currentElement, "isPrimary")
            End If
            If currentElement.Attributes("parentId") IsNot Nothing Then
                contact.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
            End If
            If currentElement.Attributes("modificationDate") IsNot Nothing Then
                contact.ModificationDate = SerializableObject.GetDate(currentElement, "modificationDate")
            End If
            If currentElement.Attributes("localization") IsNot Nothing Then
                contact.Localization = SerializableObject.GetString(currentElement, "localization")
            End If
            If currentElement.Attributes("language") IsNot Nothing Then
                contact.Language = SerializableObject.GetInteger(currentElement, "language")
            Else
                contact.Language = -1
            End If
            If currentElement.Attributes("mobilePhoneString") IsNot Nothing Then
                contact.MobilePhoneString = SerializableObject.GetString(currentElement, "mobilePhoneString")
            End If
            If currentElement.Attributes("primaryEmailString") IsNot Nothing Then
                contact.PrimaryEmailString = SerializableObject.GetString(currentElement, "primaryEmailString")
            End If
            Return contact
        End Function
        ''' <summary>
        ''' Packs the dictionary as an "object" root with one "ecdr" element per entry. For example,
        ''' {5: "Open"} becomes an object element holding one ecdr with id="5" and value="Open".
        ''' Values are escaped by the XML writer.
        ''' </summary>
        Public Function PackExplorerColumnDescriptorResponse() As String
            ' Each call builds a fresh XmlDocument. Because no declaration is appended, OuterXml
            ' returns just the object element and its children.
            Dim XmlDocument As New Xml.XmlDocument
            Dim rootElement As System.Xml.XmlElement = XmlDocument.CreateElement("object")
            Dim currentElement As System.Xml.XmlElement
            ' Iterates through the property, so an unset dictionary packs as an empty object
            ' element instead of failing.
            For Each oExplorerColumnDescriptorValue As KeyValuePair(Of Integer, String) In ExplorerColumnDescriptorResponse
                currentElement = XmlDocument.CreateElement("ecdr")
                With currentElement
                    ' Keys are written with ToString and read back with CInt by
                    ' UnPackExplorerColumnDescriptorResponse. For example, key 5 round-trips as
                    ' "5" and then 5.
                    .Attributes.Append(XmlDocument.CreateAttribute("id")).Value = oExplorerColumnDescriptorValue.Key.ToString
                    .Attributes.Append(XmlDocument.CreateAttribute("value")).Value = oExplorerColumnDescriptorValue.Value
                End With
                rootElement.AppendChild(currentElement)
            Next
            XmlDocument.AppendChild(rootElement)
            Return XmlDocument.OuterXml
        End Function

        ''' <summary>
        ''' Reverses PackExplorerColumnDescriptorResponse. Nothing or empty input returns Nothing.
        ''' Each ecdr must carry a numeric id and a value attribute, or the conversion or attribute
        ''' access throws.
        ''' </summary>
        Public Shared Function UnPackExplorerColumnDescriptorResponse(ByVal responseString As String) As GartaNiaDictionary(Of Integer, String)
            If Not String.IsNullOrEmpty(responseString) Then
                Dim XmlDocument As New Xml.XmlDocument
                ' With no resolver, external DTDs or entities are not fetched while the string is
                ' parsed.
                XmlDocument.XmlResolver = Nothing
                XmlDocument.LoadXml(responseString)
                ' SelectNodes with a bare name returns only ecdr elements that are direct children
                ' of the root. Deeper ecdr elements are ignored.
                Dim list As Xml.XmlNodeList = XmlDocument.DocumentElement.SelectNodes("ecdr")
                ' A root with no ecdr children gives an empty dictionary, not Nothing.
                If Not list Is Nothing Then
                    Dim result As New GartaNiaDictionary(Of Integer, String)
                    For Each node As Xml.XmlNode In list
                        result.Add(CInt(node.Attributes("id").Value), node.Attributes("value").Value)
                    Next
                    Return result
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Version 1.0 of the user-friendly format, read by FromUserFriendlyXmlVersion1_0. Unlike
        ''' ToXml, it resolves IconId through the contact type, which may load it from the provider.
        ''' </summary>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Uses the same element as ToXml with a fixed, smaller set of attributes: no CVR,
            ' Punit, conversations, custom columns, options or the string fields.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(currentElement, "contactId", ContactId)
            SetAttribute(currentElement, "tableId", CType(TableId, Integer))
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "urlAddress", UrlAddress)
            SetAttribute(currentElement, "customData", CustomData)
            SetAttribute(currentElement, "isPrimary", IsPrimary)
            SetAttribute(currentElement, "parentId", ParentId)

            'write company and person attributes
            If TypeOf Me Is Company Then
                ' For a Company, contactPersonsCount and validationType are written.
                ' FromUserFriendlyXmlVersion1_0 reads back only contactPersonsCount.
                SetAttribute(currentElement, "contactPersonsCount", CType(Me, Company).ContactPersonsCount)
                SetAttribute(currentElement, "validationType", CType(Me, Company).ValidationType)
            End If

            If TypeOf Me Is Person Then
                ' validationType is written for a Person too, but the 1.0 reader does not read it
                ' back.
                SetAttribute(currentElement, "validationType", CType(Me, Person).ValidationType)
                SetAttribute(currentElement, "firstName", CType(Me, Person).FirstName)
                SetAttribute(currentElement, "lastName", CType(Me, Person).LastName)
                If CType(Me, Person).CompanyNameIsLoaded Then _
                    SetAttribute(currentElement, "companyName", CType(Me, Person).CompanyName)
                If CType(Me, Person).CompanyPrimaryAddressIsLoaded Then _
                    SetAttribute(currentElement, "companyPrimaryAddress", CType(Me, Person).CompanyPrimaryAddress)
                If CType(Me, Person)._PrimaryCompany IsNot Nothing Then CType(Me, Person)._PrimaryCompany.ToXml(currentElement, "primaryCompany")
                If currentElement.HasAttribute("cpr") Then
                    CType(Me, Person).CPR = SerializableObject.GetString(currentElement, "cpr")
                End If
            End If

            If Not PrimaryAddress Is Nothing Then
                PrimaryAddress.ToXml(currentElement, "primaryAddress")
            End If
            If Not PrimaryPhoneNumber Is Nothing Then
                PrimaryPhoneNumber.ToXml(currentElement, "primaryPhoneNumber")
            End If
            If Not PrimaryEmailAddress Is Nothing Then
                PrimaryEmailAddress.ToXml(currentElement, "primaryEmailAddress")
            End If
            If Not _Addresses Is Nothing Then
                _Addresses.ToXml(currentElement, "addresses")
            End If
            If Not _Phones Is Nothing Then
                _Phones.ToXml(currentElement, "phoneNumbers")
            End If

            If Not _EmailAddresses Is Nothing Then
                _EmailAddresses.ToXml(currentElement, "emailAddresses")
            End If
            SetAttribute(currentElement, "contactTypeId", ContactTypeId)
            SetAttribute(currentElement, "created", Created)
            SetAttribute(currentElement, "createdBy", CreatedBy)
            SetAttribute(currentElement, "createdBy_Name", CreatedBy_Name)
            SetAttribute(currentElement, "createdBy_DisplayName", CreatedBy_DisplayName)
            SetAttribute(currentElement, "lastEdited", LastEdited)
            SetAttribute(currentElement, "lastEditedBy", LastEditedBy)
            SetAttribute(currentElement, "lastEditedBy_Name", LastEditedBy_Name)
            SetAttribute(currentElement, "lastEditedBy_DisplayName", LastEditedBy_DisplayName)
            SetAttribute(currentElement, "account", Account)
            SetAttribute(currentElement, "synchronizeSource", CType(SynchronizeSource, Integer))
            SetAttribute(currentElement, "synchronizeIdentifier", SynchronizeIdentifier)
            If Not _Parts Is Nothing Then
                _Parts.ToXml(currentElement, "parts")
            End If
            SetAttribute(currentElement, "hasNotes", HasNotes)
            SetAttribute(currentElement, "isShortcut", IsShortcut)
            SetAttribute(currentElement, "shortcutParentTableId", ShortcutParentTableId)
            SetAttribute(currentElement, "shortcutParentContactId", ShortcutParentContactId)
            If TypeOf Me Is Person Then
                SetAttribute(currentElement, "position", Position)
            End If
            ' Resolves the icon through the contact type, so this export may query the provider.
            SetAttribute(currentElement, "iconId", IconId(True))
            SetAttribute(currentElement, "firstLetter", FirstLetter)
            SetAttribute(currentElement, "disabled", Disabled)
            SetAttribute(currentElement, "modificationDate", ModificationDate)
            SetAttribute(currentElement, "localization", Localization)
            ' hasShortcut, hasChildren, language, shortcutContactTypeList, mobilePhoneString and
            ' primaryEmailString are absent from this format. After reading, they keep their
            ' defaults.
            Return currentElement
        End Function

        ''' <summary>
        ''' Only version "1.0" is understood. Any other version string throws
        ''' NotImplementedException.
        ''' </summary>
        Public Shared Overloads Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As Contact
            ' version is compared as an exact string, so "1.00" or " 1.0" also throws
            ' NotImplementedException.
            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Contact).Name() & _
                        """ in  version " & version)
            End Select
        End Function


        Protected Overloads Shared Function FromUserFriendlyXmlVersion1_0(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Contact
            Dim tableId As TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)
            Dim contact As Contact

            Select Case tableId
                Case TableId.Person
                    contact = New Person(provider)
                    CType(contact, Person).FirstName = SerializableObject.GetString(currentElement, "firstName").Trim()
                    If currentElement.Attributes("companyPrimaryAddress") IsNot Nothing Then _
                        CType(contact, Person).CompanyPrimaryAddress = SerializableObject.GetString(currentElement, "companyPrimaryAddress").Trim()
                    CType(contact, Person).LastName = SerializableObject.GetString(currentElement, "lastName").Trim()
                    If currentElement.Attributes("companyName") IsNot Nothing Then _
                        CType(contact, Person).CompanyName = SerializableObject.GetString(currentElement, "companyName").Trim()
                    CType(contact, Person).Position = SerializableObject.GetString(currentElement, "position")

                    ' A nested primary company is read with the full FromXml, because
                    ' ToUserFriendlyXmlVersion1_0 writes it with the full ToXml.
                    If currentElement("primaryCompany") IsNot Nothing Then
                        Dim primaryCompany As Contact = FromXml(provider, currentElement, "primaryCompany")
                        If primaryCompany IsNot Nothing Then
                            CType(contact, Person)._PrimaryCompany = CType(primaryCompany, Company)
                        Else
                            CType(contact, Person)._PrimaryCompany = New Company(provider)
                        End If

                    End If

                    If currentElement.HasAttribute("cpr") Then
                        CType(contact, Person).CPR = SerializableObject.GetString(currentElement, "cpr")
                    End If
                Case TableId.Company
                    contact = New Company(provider)
                    CType(contact, Company).ContactPersonsCount = SerializableObject.GetInteger(currentElement, "contactPersonsCount")
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId).ToString())
            End Select


            contact.ContactId = SerializableObject.GetInteger(currentElement, "contactId")
            contact.DisplayName = SerializableObject.GetString(currentElement, "displayName").Trim
            contact.UrlAddress = SerializableObject.GetString(currentElement, "urlAddress")
            contact.PrimaryAddress = Address.FromXml(provider, currentElement, "primaryAddress")
            contact.PrimaryEmailAddress = EmailAddress.FromXml(provider, currentElement, "primaryEmailAddress")
            contact.PrimaryPhoneNumber = Model.Users.Phone.FromXml(provider, currentElement, "primaryPhoneNumber")
            ' All three collections are replaced here. Missing elements yield empty lists, so the
            ' result never lazy-loads addresses, phones or e-mails.
            contact.Addresses = GartaNiaObjectList(Of Address).FromXml(provider.Address, currentElement, "addresses")
            contact.Phones = GartaNiaObjectList(Of Phone).FromXml(provider.Phone, currentElement, "phoneNumbers")
            contact.EmailAddresses = GartaNiaObjectList(Of EmailAddress).FromXml(provider.EmailAddress, currentElement, "emailAddresses")
            If contact._Addresses Is Nothing Then contact.Addresses = New GartaNiaObjectList(Of Address)
            If contact._Phones Is Nothing Then contact.Phones = New GartaNiaObjectList(Of Phone)
            If contact._EmailAddresses Is Nothing Then contact.EmailAddresses = New GartaNiaObjectList(Of EmailAddress)
            contact.ContactTypeId = SerializableObject.GetInteger(currentElement, "contactTypeId")
            contact.Created = SerializableObject.GetDate(currentElement, "created")
            contact.CreatedBy = SerializableObject.GetInteger(currentElement, "createdBy")
            contact.CreatedBy_Name = SerializableObject.GetString(currentElement, "createdBy_Name")
            contact.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdBy_DisplayName")
            contact.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
            contact.LastEditedBy = SerializableObject.GetInteger(currentElement, "lastEditedBy")
            contact.LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedBy_Name")
            contact.LastEditedBy_DisplayName = SerializableObject.GetString(currentElement, "lastEditedBy_DisplayName")

            contact.CustomData = SerializableObject.GetString(currentElement, "customData")
            contact.Account = SerializableObject.GetString(currentElement, "account")
            contact.SynchronizeSource = CType(SerializableObject.GetInteger(currentElement, "synchronizeSource"), GartaNia.Fundamentals.Enums.SynchronizeSource)
            contact.SynchronizeIdentifier = SerializableObject.GetString(currentElement, "synchronizeIdentifier")
            contact._Parts = GartaNiaObjectList(Of Model.Part.Part).FromXml(provider.Part, currentElement, "parts")
            contact.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
            contact.IsShortcut = SerializableObject.GetBoolean(currentElement, "isShortcut")
            contact.ShortcutParentTableId = SerializableObject.GetInteger(currentElement, "shortcutParentTableId")
            contact.ShortcutParentContactId = SerializableObject.GetInteger(currentElement, "shortcutParentContactId")
            If currentElement.Attributes("iconId") IsNot Nothing Then _
            contact.IconId = SerializableObject.GetInteger(currentElement, "iconId")
            If currentElement.Attributes("firstLetter") IsNot Nothing Then _
            contact.FirstLetter = SerializableObject.GetString(currentElement, "firstLetter")
            contact.Disabled = SerializableObject.GetBoolean(currentElement, "disabled")
            If currentElement.Attributes("isPrimary") IsNot Nothing Then contact.IsPrimary = SerializableObject.GetBoolean(currentElement, "isPrimary")
            If currentElement.Attributes("parentId") IsNot Nothing Then contact.ParentId = SerializableObject.GetInteger(currentElement, "parentId")
            If currentElement.Attributes("modificationDate") IsNot Nothing Then contact.ModificationDate = SerializableObject.GetDate(currentElement, "modificationDate")
            If currentElement.Attributes("localization") IsNot Nothing Then contact.Localization = SerializableObject.GetString(currentElement, "localization")

            Return contact
        End Function
#End Region

#Region "Methods"
        ''' <summary>
        ''' Pure delegation: the string returned is whatever Provider.Contact builds for the id and
        ''' action.
        ''' </summary>
        Shared Function CreateLinkToDNO(ByVal provider As Provider, ByVal contactId As Integer, ByVal action As TypeDNOShortcutAction) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.CreateLinkToDNO(contactId, action)
        End Function

        ''' <summary>
        ''' The provider returns -1 on failure. Only a successful save copies back the new id, first
        ''' letter and log entry ids; the return value is passed to the caller either way. userId is
        ''' passed through unchanged.
        ''' </summary>
        Public Overloads Function Save(ByVal discardAnotherUserChanges As Boolean, ByVal saveAllProperties As Boolean, ByRef feedBackMessages As String, _
          Optional ByVal userId As Integer = Int32.MinValue, Optional ByVal callerSource As Enums.CallerSource = Enums.CallerSource.General) As Integer
            Dim newFirstLetter As String = String.Empty
            Dim newLogEntryId As Integer
            Dim newLogEntryDataId As Integer
            ' The provider hands back the first letter and the two log entry ids through the
            ' variables passed in. They are applied to this instance only when the save succeeds.
            Dim newId As Integer = Provider.Contact.Save(Me, discardAnotherUserChanges, newFirstLetter, feedBackMessages, saveAllProperties, newLogEntryId, newLogEntryDataId, userId, callerSource)
            ' Callers detect failure by the -1 result. ContactId and the log ids then keep their
            ' previous values.
            If newId <> -1 Then
                ContactId = newId
                FirstLetter = newFirstLetter
                LogEntryId = newLogEntryId
                LogEntryDataId = newLogEntryDataId
            End If
            Return newId
        End Function

        ''' <summary>
        ''' Same as the overload above, but the provider's feedback message is dropped and
        ''' CallerSource.General is used.
        ''' </summary>
        Public Overloads Function Save(Optional ByVal discardAnotherUserChanges As Boolean = False,
                                       Optional ByVal saveAllProperties As Boolean = True,
                                       Optional ByVal userId As Integer = Int32.MinValue) As Integer
            Dim newFirstLetter As String = String.Empty
            Dim feedbackMessage As String = String.Empty
            Dim newLogEntryId As Integer
            Dim newLogEntryDataId As Integer
            Dim newId As Integer = Provider.Contact.Save(Me, discardAnotherUserChanges, newFirstLetter, feedbackMessage, saveAllProperties, newLogEntryId, newLogEntryDataId, userId, Enums.CallerSource.General)
            If newId <> -1 Then
                ContactId = newId
                FirstLetter = newFirstLetter
                LogEntryId = newLogEntryId
                LogEntryDataId = newLogEntryDataId
            End If
            Return newId
        End Function

        ''' <summary>
        ''' Passes both table and record pairs straight to the provider. No loaded contact's
        ''' IsShortcut or HasShortcut flag is updated here.
        ''' </summary>
        Shared Sub CreateShortcut(ByVal provider As Provider, ByVal fromTableId As Integer, ByVal fromRecordId As Integer, _
            ByVal toTableId As Integer, ByVal toRecordId As Integer)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.CreateShortcut(fromTableId, fromRecordId, toTableId, toRecordId)

        End Sub

        ''' <summary>
        ''' Counterpart of CreateShortcut with the same argument order. Loaded instances are not
        ''' updated either.
        ''' </summary>
        Shared Sub RemoveShortcut(ByVal provider As Provider, ByVal fromTableId As Integer, ByVal fromRecordId As Integer, _
            ByVal toTableId As Integer, ByVal toRecordId As Integer)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.RemoveShortcut(fromTableId, fromRecordId, toTableId, toRecordId)

        End Sub

        ''' <summary>
        ''' Uses the current ContactId with no check, so an unsaved contact sends 0 to the provider.
        ''' The instance keeps its id and data afterwards.
        ''' </summary>
        Public Sub Delete()
            Provider.Contact.Delete(Me.ContactId)
        End Sub

        ''' <summary>
        ''' contactIdList is passed through as one string. Its format is whatever Provider.Contact
        ''' expects.
        ''' </summary>
        Shared Sub DisableContact(ByVal provider As Provider, ByVal contactIdList As String)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.DisableContact(contactIdList)

        End Sub

        ''' <summary>
        ''' Counterpart of DisableContact with the same string id list. The Disabled flag of loaded
        ''' instances is not changed.
        ''' </summary>
        Shared Sub EnableContact(ByVal provider As Provider, ByVal contactIdList As String)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.EnableContact(contactIdList)

        End Sub

        Public Overrides Sub Reload()
            'not implemented
        End Sub

        ''' <summary>
        ''' Takes an Integer contact type and explicit view, culture and fuzziness options.
        ''' contactTypeId is converted with CStr before forwarding, so 5 becomes "5".
        ''' </summary>
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
            ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
                ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal contactTypeId As Integer, _
                    ByVal searchSource As SearchSource, ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, _
                       ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                       ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean,
                       ByVal explorerViewType As AB_ExplorerViewType, ByVal searchUsingCPRService As Boolean, ByVal onlyWithGeometry As Boolean,
                       ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
                       ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String,
                       ByRef errorMessage As String, ByVal loadParts As Boolean, ByVal searchStrongTableIdFilter As SearchStrongTableIdFilter, ByVal skipFuzzinessSearch As Boolean) As GartaNiaObjectList(Of Contact)

            ' This overload reuses the free text as the CVR filter and passes an empty CPR filter.
            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList,
                               totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, CStr(contactTypeId), searchSource,
                               getNextCount, tableId, loadEmailAddresses, parentContactId,
                               loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, searchFor, "",
                               searchUsingCPRService, explorerViewType, onlyWithGeometry, explorerViewId, dateFormat, timeFormat,
                               localOffsetHoursSummer, localOffsetHoursWinter, cultureName, errorMessage, loadParts,
                               searchStrongTableIdFilter, 0, False, skipFuzzinessSearch)
        End Function

        'This function serves as top caller for add file dialog, Single select dialog and merge dialog
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
            ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
                ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal contactTypeId As String, _
                    ByVal searchSource As SearchSource, ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, _
                       ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                       ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean,
                       ByVal explorerViewType As AB_ExplorerViewType, ByVal onlyWithGeometry As Boolean,
                       ByRef errorMessage As String, ByVal loadParts As Boolean) As GartaNiaObjectList(Of Contact)

            ' Defaults for the omitted options: no CPR service, view id 0, empty date/time/culture
            ' formats, zero offsets, no strong table filter, maxCountInResult 0, no phones,
            ' fuzziness search kept.
            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList,
                              totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, contactTypeId, searchSource,
                              getNextCount, tableId, loadEmailAddresses, parentContactId,
                              loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, searchFor, "",
                              False, explorerViewType, onlyWithGeometry, 0, "", "", 0, 0, "",
                              errorMessage, loadParts, SearchStrongTableIdFilter.None, 0, False, False)
        End Function
        'This function serves as top caller for add file dialog, Single select dialog and merge dialog
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
            ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
                ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal contactTypeId As String, _
                    ByVal searchSource As SearchSource, ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, _
                       ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                       ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean, ByVal cvrString As String, ByVal cprString As String,
                       ByVal searchUsingCPRService As Boolean, ByVal explorerViewType As AB_ExplorerViewType, ByVal onlyWithGeometry As Boolean,
                       ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
                       ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String,
                       ByRef errorMessage As String, ByVal loadParts As Boolean) As GartaNiaObjectList(Of Contact)

            ' Passes the caller's CVR and CPR strings through unchanged, with no strong table
            ' filter, no result cap, no phones and fuzziness search kept.
            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList,
                              totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, contactTypeId, searchSource,
                              getNextCount, tableId, loadEmailAddresses, parentContactId,
                              loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, cvrString, cprString,
                              searchUsingCPRService, explorerViewType, onlyWithGeometry, explorerViewId, dateFormat, timeFormat,
                              localOffsetHoursSummer, localOffsetHoursWinter, cultureName, errorMessage, loadParts,
                              SearchStrongTableIdFilter.None, 0, False, False)
        End Function

        ''' <summary>
        ''' Argument order differs from the first overload: searchSource comes before getNextCount,
        ''' and contactTypeId follows tableId. Positional calls must follow this signature exactly.
        ''' </summary>
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
                                     ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
                                     ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal searchSource As SearchSource, _
                                     ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, ByVal contactTypeId As Integer, ByVal loadEmailAddresses As Boolean,
                                     ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                                     ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean, ByVal cvrString As String,
                                     ByVal cprString As String, ByVal explorerViewType As AB_ExplorerViewType, _
                                     ByVal searchUsingCPRService As Boolean, ByVal onlyWithGeometry As Boolean, ByRef errorMessage As String,
                                     ByVal loadParts As Boolean) As GartaNiaObjectList(Of Contact)

            ' The view id is 0 and the date, time and culture arguments are empty here, as in the
            ' other short overloads.
            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList,
                               totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, CStr(contactTypeId), searchSource,
                               getNextCount, tableId, loadEmailAddresses, parentContactId,
                               loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, cvrString, cprString,
                               searchUsingCPRService, explorerViewType, onlyWithGeometry, 0, "", "", 0, 0, "",
                               errorMessage, loadParts, SearchStrongTableIdFilter.None, 0, False, False)
        End Function
        'This function serves as top caller for add file dialog, Single select dialog and merge dialog
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
                                        ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
                                        ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal searchSource As SearchSource, _
                                        ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, ByVal contactTypeId As Integer, ByVal loadEmailAddresses As Boolean, _
                                        ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean, _
                                        ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean, ByVal cvrString As String, _
                                        ByVal cprString As String, ByVal explorerViewType As AB_ExplorerViewType, _
                                        ByVal searchUsingCPRService As Boolean, ByVal onlyWithGeometry As Boolean, ByRef errorMessage As String, _
                                        ByVal loadParts As Boolean, ByVal loadPhones As Boolean) As GartaNiaObjectList(Of Contact)

            ' The only overload that forwards a caller's loadPhones. All the other overloads pass
            ' False.
            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList, _
                               totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, CStr(contactTypeId), searchSource, _
                               getNextCount, tableId, loadEmailAddresses, parentContactId, _
                               loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, cvrString, cprString, _
                               searchUsingCPRService, explorerViewType, onlyWithGeometry, 0, "", "", 0, 0, "", _
                               errorMessage, loadParts, SearchStrongTableIdFilter.None, 0, loadPhones, False)
        End Function

        ''' <summary>
        ''' The only overload that forwards a caller's maxCountInResult; the others pass 0. Like the
        ''' first overload, it reuses searchFor as the CVR string and sends an empty CPR.
        ''' </summary>
        Shared Function SimpleSearch(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String,
                                     ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer,
                                     ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal contactTypeId As Integer,
                                     ByVal searchSource As SearchSource, ByVal getNextCount As Integer, ByVal tableId As Enums.TableId,
                                     ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                                     ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean,
                                     ByVal explorerViewType As AB_ExplorerViewType, ByVal searchUsingCPRService As Boolean, ByVal onlyWithGeometry As Boolean,
                                     ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
                                     ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String,
                                     ByRef errorMessage As String, ByVal loadParts As Boolean, ByVal searchStrongTableIdFilter As SearchStrongTableIdFilter,
                                     ByVal maxCountInResult As Integer) As GartaNiaObjectList(Of Contact)

            Return SimpleSearchPrivate(provider, searchFor, letter, additionalContactId, totalContactsInList,
                               totalContactsInLetter, visibleContactsInList, visibleContactsInLetter, CStr(contactTypeId), searchSource,
                               getNextCount, tableId, loadEmailAddresses, parentContactId,
                               loadRelatedContacts, bothWays, checkPermissions, canViewDisabledContacts, searchFor, "",
                               searchUsingCPRService, explorerViewType, onlyWithGeometry, explorerViewId, dateFormat, timeFormat,
                               localOffsetHoursSummer, localOffsetHoursWinter, cultureName, errorMessage, loadParts,
                               searchStrongTableIdFilter, maxCountInResult, False, False)
        End Function

        ''' <summary>
        ''' Common path for every SimpleSearch overload. It can return Nothing (see the validation
        ''' below); otherwise it always returns a list.
        ''' </summary>
        Private Shared Function SimpleSearchPrivate(ByVal provider As Provider, ByVal searchFor As String, ByVal letter As String, _
        ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer, _
            ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal contactTypeId As String, _
                ByVal searchSource As SearchSource, ByVal getNextCount As Integer, ByVal tableId As Enums.TableId, _
                   ByVal loadEmailAddresses As Boolean, ByVal parentContactId As Integer, ByVal loadRelatedContacts As Boolean, ByVal bothWays As Boolean,
                   ByVal checkPermissions As Boolean, ByVal canViewDisabledContacts As Boolean, ByVal cvrString As String, ByVal cprString As String,
                   ByVal searchUsingCPRService As Boolean, ByVal explorerViewType As AB_ExplorerViewType, ByVal onlyWithGeometry As Boolean,
                   ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
                   ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String,
                   ByRef errorMessage As String, ByVal loadParts As Boolean,
                   ByVal searchStrongTableIdFilter As SearchStrongTableIdFilter, ByVal maxCountInResult As Integer,
                   ByVal loadPhones As Boolean, ByVal skipFuzzinessSearch As Boolean) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' if this setting set "No" and search contain number of user may get some unwanted contacts result. So should ignore these search. Ref: TFS 17326
            If CType(Settings.AllSettings(SettingEnum.SearchWithinCVRAndCPR).Value, DropDownValueNew)(TypeSetting.UserSetting) = SettingDropDownItemNew.Yes AndAlso
             Not String.IsNullOrEmpty(searchFor) Then
                ' The query validation rules run only when the user setting SearchWithinCVRAndCPR
                ' is Yes and there is search text. With the setting off or empty text, the
                ' provider is queried directly.
                Dim allDtSearchQueryValidationRule = DtSearch.DtSearchQueryValidationRule.LoadAll(provider)
                If allDtSearchQueryValidationRule IsNot Nothing Then
                    ' Rules run in the order LoadAll returns them, and each one receives the raw
                    ' searchFor text.
                    For Each validationRule As DtSearch.DtSearchQueryValidationRule In allDtSearchQueryValidationRule
                        If Not validationRule.Validate(searchFor) Then
                            errorMessage = validationRule.ErrorMessage
                            ' The first failing rule stops the search. Its message goes to
                            ' errorMessage and the method returns Nothing, not an empty list, so
                            ' callers must check for Nothing.
                            Return Nothing
                        End If
                    Next
                End If
            End If

            ' Unlike PerformSearch, no preferences or filter object is passed (the two Nothing
            ' arguments). Each criterion travels as its own value.
            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.Search(searchFor, "", Nothing, Nothing, tableId, contactTypeId, letter,
                                                                                        additionalContactId,
                                                                                        totalContactsInList, totalContactsInLetter,
                                                                                        visibleContactsInList, visibleContactsInLetter,
                                                                                        searchSource, getNextCount, loadEmailAddresses, parentContactId,
                                                                                        loadRelatedContacts, bothWays, checkPermissions,
                                                                                        canViewDisabledContacts, explorerViewType, cvrString, cprString,
                                                                                        searchUsingCPRService, onlyWithGeometry,
                                                                                        explorerViewId, dateFormat, timeFormat,
                                                                                        localOffsetHoursSummer, localOffsetHoursWinter, cultureName,
                                                                                        loadParts, searchStrongTableIdFilter, maxCountInResult, loadPhones, skipFuzzinessSearch)

            SortContactList(contactList)

            ' A Nothing result from the provider becomes an empty list.
            If contactList Is Nothing Then
                contactList = New GartaNiaObjectList(Of Contact)
            End If

            For Each oContact As Contact In contactList
                ' When parts were requested, each contact gets at least an empty part list.
                ' PartsAreLoaded then reports True and the Parts getter does not query the
                ' provider per contact.
                If loadParts Then
                    If oContact._Parts Is Nothing Then
                        oContact._Parts = New GartaNiaObjectList(Of Model.Part.Part)
                    End If
                End If
            Next

            Return contactList
        End Function


        ''' <summary>
        ''' For document signing, it returns ValidationType and leaves AccountValidationSetting
        ''' unchanged. For either bulk type, it writes DigitalValidationType into
        ''' AccountValidationSetting and returns the level converted by
        ''' Signer.ConvertSettingToSecurityLevelType.
        ''' </summary>
        Function GetAccountValidationType(ByVal SigningType As SigningEnums.SigningType, ByRef AccountValidationSetting As Integer) As Integer
            Select Case SigningType
                Case SigningEnums.SigningType.DocumentSigning
                    Return ValidationType
                Case SigningEnums.SigningType.BulkSigning, SigningEnums.SigningType.BulkOverviewSigning
                    AccountValidationSetting = DigitalValidationType
                    Return Model.Signing.Signer.ConvertSettingToSecurityLevelType(DigitalValidationType, SigningType)
            End Select
        End Function

        ''' <summary>
        ''' Maps the search preferences to the table to search: both kinds gives Contact, one kind
        ''' gives that table.
        ''' </summary>
        Private Shared Function SearchWhat(searchPreferences As AddressBookSearchUserPreferences) As TableId
            With searchPreferences
                If .SearchCompanies AndAlso .SearchPersons Then
                    Return TableId.Contact
                Else
                    If .SearchCompanies Then
                        Return TableId.Company
                    Else
                        If .SearchPersons Then
                            Return TableId.Person
                        Else
                            ' With neither kind selected, the default (zero) TableId value is
                            ' returned.
                            Return Nothing
                        End If
                    End If
                End If
            End With
        End Function

        Public Shared Function PerformSearch(ByVal provider As Provider, searchPreferences As AddressBookSearchUserPreferences,
                                             ByVal searchFilter As Model.SearchFilter.SearchFilter,
                                             ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer,
                                             ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer,
                                             ByVal searchSource As SearchSource, ByVal viewDisabledContacts As Boolean, ByVal explorerViewType As AB_ExplorerViewType,
                                             ByVal onlyWithGeometry As Boolean, ByVal explorerViewId As Integer, ByVal dateFormat As String,
                                             ByVal timeFormat As String, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer,
                                             ByVal cultureName As String) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim contacts As GartaNiaObjectList(Of Contact) = Nothing
            ' Empty preferences skip the provider and yield an empty list. The search always
            ' checks permissions, loads no e-mails, related contacts or parts, and asks for one
            ' batch (getNextCount 1).
            If Not searchPreferences.IsEmpty Then
                ' ContactListId is sent through CStr in the contact-type position, the letter is
                ' String.Empty and additionalContactId is 0.
                contacts = provider.Contact.Search(searchPreferences.FreeText, "", searchPreferences, searchFilter,
                                                                                         SearchWhat(searchPreferences), CStr(searchPreferences.ContactListId), String.Empty, 0,
                                                                                         totalContactsInList, totalContactsInLetter,
                                                                                         visibleContactsInList, visibleContactsInLetter, searchSource,
                                                                                         1, False, 0, False, False, True, viewDisabledContacts,
                                                                                         explorerViewType, "", "", False, onlyWithGeometry,
                                                                                         explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter,
                                                                                         cultureName, False, SearchStrongTableIdFilter.None, 0, False, False)

            End If
            If contacts Is Nothing Then
                contacts = New GartaNiaObjectList(Of Contact)
            End If
            ' Sorting comes after the Nothing check here, the reverse of the order in
            ' SimpleSearchPrivate.
            SortContactList(contacts)
            Return contacts
        End Function

        Public Shared Function PerformSearchCustom(ByVal provider As Provider, searchPreferences As AddressBookSearchUserPreferences, ByVal searchFilter As Model.SearchFilter.SearchFilter, ByRef totalContactsInList As Integer, ByRef totalContactsInLetter As Integer,
           ByRef visibleContactsInList As Integer, ByRef visibleContactsInLetter As Integer, ByVal searchSource As SearchSource, ByVal viewDisabledContacts As Boolean, ByVal explorerViewType As AB_ExplorerViewType,
           ByVal onlyWithGeometry As Boolean, ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
           ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim contacts As GartaNiaObjectList(Of Contact)
            ' Always queries the provider, with empty free text, so only the preferences and
            ' filter constrain the result. Related contacts are loaded whenever companies or
            ' persons are searched.
            contacts = provider.Contact.Search("", "", searchPreferences, searchFilter, SearchWhat(searchPreferences), CStr(searchPreferences.ContactListId), String.Empty, 0,
                    totalContactsInList, totalContactsInLetter,
                    visibleContactsInList, visibleContactsInLetter, searchSource,
                    1, False, 0, searchPreferences.SearchCompanies OrElse searchPreferences.SearchPersons, False, True,
                    viewDisabledContacts, explorerViewType, "", "", False, onlyWithGeometry,
                   explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, False, SearchStrongTableIdFilter.None, 0, False, False)
            If contacts Is Nothing Then
                contacts = New GartaNiaObjectList(Of Contact)
            End If
            SortContactList(contacts)
            Return contacts
        End Function

        ' This function used in File interface(selct the record) instead of LoadParsByParent(find method overlap) because the conversion of company and 
        ' person table need.
        Public Shared Function LoadPartsByParent(ByVal provider As Provider, ByVal fileId As Integer, ByVal tableId As Enums.TableId, ByVal loadEmailAddresses As Boolean) As GartaNiaObjectList(Of Model.Part.Part)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' fileId is passed as the parent id. The provider's list is returned as is, without a
            ' Nothing check or sorting.
            Return provider.Contact.LoadPartsByParent(fileId, tableId, loadEmailAddresses)
        End Function

        ''' <summary>
        ''' Builds a new list of the same items, typed as Contact. Nothing in gives Nothing out.
        ''' </summary>
        Public Shared Function ConvertCompaniesListToContactsList(contactList As GartaNiaObjectList(Of Company)) As GartaNiaObjectList(Of Contact)
            If Not contactList Is Nothing Then
                Dim newContactList As New GartaNiaObjectList(Of Contact)

                For Each contact As Contact In contactList
                    newContactList.Add(contact)
                Next

                Return newContactList
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Same as ConvertCompaniesListToContactsList for persons: the same instances in a new list
        ''' typed as Contact.
        ''' </summary>
        Public Shared Function ConvertPersonsListToContactsList(contactList As GartaNiaObjectList(Of Person)) As GartaNiaObjectList(Of Contact)
            If Not contactList Is Nothing Then
                Dim newContactList As New GartaNiaObjectList(Of Contact)

                For Each contact As Contact In contactList
                    newContactList.Add(contact)
                Next

                Return newContactList
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Only a company node receives the primary address; a person node gets id, name, tooltip
        ''' and contact type only.
        ''' </summary>
        Public Shared Function ConvertContactToNodeBase(ByVal provider As Provider, contact As Contact) As Model.Nodes.NodeBase
            Dim nodeBase As Model.Nodes.NodeBase = Nothing

            ' Type reports Person for anything that is not a Company, so the CType to Person below
            ' throws for any other subclass. A company node's PrimaryAddress comes only from
            ' addresses already loaded.
            If contact.Type = NodeType.Company Then
                nodeBase = Model.Nodes.CompanyNode.Create(provider)

                Dim objCompany As Model.AddressBook.Company = CType(contact, Model.AddressBook.Company)
                CType(nodeBase, Model.Nodes.CompanyNode).Id = objCompany.ContactId
                CType(nodeBase, Model.Nodes.CompanyNode).Name = objCompany.DisplayName
                CType(nodeBase, Model.Nodes.CompanyNode).ToolTip = objCompany.DisplayName
                CType(nodeBase, Model.Nodes.CompanyNode).ContactTypeId = objCompany.ContactTypeId
                CType(nodeBase, Model.Nodes.CompanyNode).PrimaryAddress = objCompany.PrimaryAddress

            End If

            If contact.Type = NodeType.Person Then
                nodeBase = Model.Nodes.PersonNode.Create(provider)

                Dim objPerson As Model.AddressBook.Person = CType(contact, Model.AddressBook.Person)
                CType(nodeBase, Model.Nodes.PersonNode).Id = objPerson.ContactId
                CType(nodeBase, Model.Nodes.PersonNode).Name = objPerson.DisplayName
                CType(nodeBase, Model.Nodes.PersonNode).ToolTip = objPerson.DisplayName
                CType(nodeBase, Model.Nodes.PersonNode).ContactTypeId = objPerson.ContactTypeId

            End If


            Return nodeBase
        End Function

        Public Shared Function ConvertContactToPart(ByVal provider As Provider, contact As Contact, Optional metaField As Model.MetaForms.Field = Nothing) As Model.Part.Part
            Dim part As Model.Part.Part = Nothing

            ' The subtype is chosen by TableId, which must be Company or Person. For any other
            ' table, part stays Nothing and the assignments after this block fail.
            If contact.TableId = TableId.Company Then
                part = Model.Part.CompanyPart.Create(provider)
                part.PartTableId = TableId.Company

                ' Object(True) links the part back to this contact instance. ConvertPartToContact
                ' later reads PartList through that link.
                CType(part, Model.Part.CompanyPart).Object(True) = contact

                CType(part, Model.Part.CompanyPart).ContactPersonsCount = CType(contact, Company).ContactPersonsCount
                CType(part, Model.Part.CompanyPart).CVR = CType(contact, Company).CVR
                CType(part, Model.Part.CompanyPart).Disabled = CType(contact, Company).Disabled

            ElseIf contact.TableId = TableId.Person Then
                part = Model.Part.PersonPart.Create(provider)
                part.PartTableId = TableId.Person
                CType(part, Model.Part.PersonPart).Object(True) = TryCast(contact, Person)

                With CType(contact, Person)
                    CType(part, Model.Part.PersonPart).FirstName = .FirstName
                    CType(part, Model.Part.PersonPart).LastName = .LastName
                    If .CompanyNameIsLoaded Then _
                    CType(part, Model.Part.PersonPart).CompanyName = .CompanyName
                    If .CompanyPrimaryAddressIsLoaded Then CType(part, Model.Part.PersonPart).CompanyPrimaryAddress = .CompanyPrimaryAddress

                    CType(part, Model.Part.PersonPart).ContactPosition = .Position
                    CType(part, Model.Part.PersonPart).CPR = CType(contact, Person).CPR
                    CType(part, Model.Part.PersonPart).Disabled = .Disabled
                End With
            End If

            ' Runs for both subtypes. Needs part to be set by one of the branches above.
            part.PartRecordId = contact.ContactId
            part.DisplayName = contact.DisplayName
            ' Uses the admin name pattern (empty pattern argument), so FormattedDisplayName
            ' follows the same rules as GetDisplayNameAccordingToPattern.
            part.FormattedDisplayName = GetDisplayNameAccordingToPattern(contact, "")
            part.ContactTypeId = contact.ContactTypeId
            part.IsPrimary = contact.IsPrimary
            part.ParentContactId = contact.ParentId
            part.ShortcutContactTypeList = contact.ShortcutContactTypeList
            ' IconId(True) may resolve the icon through ContactType, which can load the contact
            ' type from the provider during the conversion.
            part.IconId(True) = contact.IconId(True)
            If metaField IsNot Nothing Then
                part.FieldName = metaField.Name
            End If
            ' Copied from the backing fields, so unloaded collections stay unloaded on the part
            ' and nothing is fetched from the provider.
            part._Phones = contact._Phones
            part._Addresses = contact._Addresses
            part.PrimaryAddress = contact.PrimaryAddress
            part._EmailAddresses = contact._EmailAddresses
            part.SynchronizeIdentifier = contact.SynchronizeIdentifier
            part.SynchronizeSource = contact.SynchronizeSource
            part.ModificationDate = contact.ModificationDate
            part.Localization = contact.Localization
            part.Language = contact.Language
            Return part
        End Function 'ConvertContactToPart

        ''' <summary>
        ''' Reverse of ConvertContactToPart. The part must be a CompanyPart or PersonPart; otherwise
        ''' contact stays Nothing and the shared assignments below fail.
        ''' </summary>
        Public Shared Function ConvertPartToContact(ByVal provider As Provider, ByVal part As Model.Part.Part, Optional ByVal metaField As Model.MetaForms.Field = Nothing, Optional ByVal skipParts As Boolean = False) As Contact
            Dim contact As Contact = Nothing

            ' Dispatch is by the part's runtime type, not by PartTableId.
            If TypeOf part Is Model.Part.CompanyPart Then

                contact = New Company(provider)
                With CType(contact, Company)
                    .ContactPersonsCount = CType(part, Model.Part.CompanyPart).ContactPersonsCount
                    .CVR = CType(part, Model.Part.CompanyPart).CVR
                    .Disabled = CType(part, Model.Part.CompanyPart).Disabled

                    ' Unless skipParts is set, the part's underlying object is asked for its
                    ' PartList, which may load parts from the provider.
                    If Not skipParts Then
                        .PartList = CType(part, Model.Part.CompanyPart).Object(True).PartList
                    End If
                End With

            ElseIf TypeOf part Is Model.Part.PersonPart Then

                contact = New Person(provider)
                With CType(contact, Person)
                    .FirstName = CType(part, Model.Part.PersonPart).FirstName
                    .LastName = CType(part, Model.Part.PersonPart).LastName
                    ' CompanyName and CompanyPrimaryAddress are always assigned here, while
                    ' ConvertContactToPart copies them only when loaded. A part that never had
                    ' them yields a Person whose values count as set.
                    .CompanyName = CType(part, Model.Part.PersonPart).CompanyName
                    .CompanyPrimaryAddress = CType(part, Model.Part.PersonPart).CompanyPrimaryAddress
                    .Position = CType(part, Model.Part.PersonPart).ContactPosition
                    .CPR = CType(part, Model.Part.PersonPart).CPR
                    .Disabled = CType(part, Model.Part.PersonPart).Disabled

                    If Not skipParts Then
                        .PartList = CType(part, Model.Part.PersonPart).Object(True).PartList
                    End If
                End With

            End If

            ' Runs for both subtypes. Needs contact to be set by one of the branches above.
            contact.ContactId = part.PartRecordId
            contact.DisplayName = part.DisplayName
            contact.ContactTypeId = part.ContactTypeId
            contact.IsPrimary = part.IsPrimary
            contact.ParentId = part.ParentContactId
            contact.ShortcutContactTypeList = part.ShortcutContactTypeList
            contact.IconId(True) = part.IconId(True)
            If metaField IsNot Nothing Then
                ' Writes into metaField, the reverse direction of ConvertContactToPart: the field
                ' takes the part's FieldName.
                metaField.Name = part.FieldName
            End If
            ' These take the part's backing fields, which may be Nothing. The contact's lazy
            ' getters then load the lists on first read when ContactId is positive.
            contact.Phones = part._Phones
            contact.Addresses = part._Addresses
            ' Assigned after Addresses, so the part's primary address wins over any Primary flag
            ' in that list.
            contact.PrimaryAddress = part.PrimaryAddress
            contact.EmailAddresses = part._EmailAddresses
            contact.SynchronizeIdentifier = part.SynchronizeIdentifier
            contact.SynchronizeSource = part.SynchronizeSource
            contact.ModificationDate = part.ModificationDate
            contact.Localization = part.Localization
            contact.Language = part.Language
            Return contact
        End Function

        ''' <summary>
        ''' Expands the name pattern, defaulting to the admin pattern. Example for a Person with
        ''' FirstName "First", LastName "Last" and a ten-character CPR "1234567890": the pattern
        ''' "[LastName], [FirstName] ([CPR])" gives "Last, First (123456-7890)". An empty pattern
        ''' returns DisplayName, and a Nothing contact returns an empty string.
        ''' </summary>
        Public Shared Function GetDisplayNameAccordingToPattern(ByVal contact As Contact, Optional ByVal pattern As String = "") As String
            If contact Is Nothing Then
                Return String.Empty
            End If
            Dim pattern_ As String
            If String.IsNullOrEmpty(pattern) Then
                ' ContactNamePattern reads the shared admin setting on each call that passes no
                ' pattern.
                pattern_ = ContactNamePattern
            Else
                pattern_ = pattern
            End If

            If String.IsNullOrEmpty(pattern_) Then
                Return contact.DisplayName
            Else
                Dim result As String = pattern_
                ' Account and DisplayName are substituted first. A token that appears inside their
                ' values, such as "[FirstName]", is expanded by the later replacements.
                ' String.Replace with a Nothing value removes the token.
                result = result.Replace(CONTACT_NAME_PATTERN_ACCOUNT, contact.Account)
                result = result.Replace(CONTACT_NAME_PATTERN_DISPLAY_NAME, contact.DisplayName)

                If TypeOf contact Is Person Then
                    With DirectCast(contact, Person)
                        If result.Contains(CONTACT_NAME_PATTERN_COMPANY) Then
                            Dim companyNameOrPrimaryContactName As String = String.Empty
                            If .CompanyNameIsLoaded Then
                                companyNameOrPrimaryContactName = .CompanyName
                            Else
                                ' When the company name is not loaded, the primary company's
                                ' display name is used. Reading PrimaryCompany may load it.
                                If (.PrimaryCompany IsNot Nothing) Then
                                    companyNameOrPrimaryContactName = .PrimaryCompany.DisplayName
                                End If
                            End If
                            result = result.Replace(CONTACT_NAME_PATTERN_COMPANY, companyNameOrPrimaryContactName)

                        End If
                        result = result.Replace(CONTACT_NAME_PATTERN_FIRST_NAME, .FirstName)
                        result = result.Replace(CONTACT_NAME_PATTERN_LAST_NAME, .LastName)
                        ' [FullName] always has one space between the parts, so two empty names
                        ' give " ".
                        result = result.Replace(CONTACT_NAME_PATTERN_FULL_NAME, .FirstName & " " & .LastName)

                        If String.IsNullOrEmpty(.CPR) Then
                            result = result.Replace(CONTACT_NAME_PATTERN_CPR, "")
                        Else
                            Dim cprFormatted As String
                            ' A 12-character CPR gets the dash after 8 characters, for example
                            ' "123456789012" becomes "12345678-9012". Any other length gets it
                            ' after 6. CPR must have at least 6 characters, or Insert throws.
                            If .CPR.Length = 12 Then
                                cprFormatted = .CPR.Insert(8, "-")
                            Else
                                cprFormatted = .CPR.Insert(6, "-")
                            End If

                            result = result.Replace(CONTACT_NAME_PATTERN_CPR, cprFormatted)
                        End If
                    End With
                Else
                    ' For a Company, person-only tokens become empty and [FullName] becomes the
                    ' display name.
                    result = result.Replace(CONTACT_NAME_PATTERN_COMPANY, "")
                    result = result.Replace(CONTACT_NAME_PATTERN_FIRST_NAME, "")
                    result = result.Replace(CONTACT_NAME_PATTERN_LAST_NAME, "")
                    ' Example: for a Company named Acme, the pattern "[FullName] ([CPR])" gives
                    ' "Acme ()", because the parentheses are literal text.
                    result = result.Replace(CONTACT_NAME_PATTERN_FULL_NAME, contact.DisplayName)
                    result = result.Replace(CONTACT_NAME_PATTERN_CPR, "")
                End If

                ' [Country] comes from the primary address, and only from addresses already
                ' loaded. It is empty when there is none.
                If result.Contains(CONTACT_NAME_PATTERN_COUNTRY) Then
                    Dim countryName As String = String.Empty
                    If contact.PrimaryAddress IsNot Nothing Then
                        countryName = contact.PrimaryAddress.Country
                    End If
                    result = result.Replace(CONTACT_NAME_PATTERN_COUNTRY, countryName)
                End If

                Return result
            End If
        End Function

        ''' <summary>
        ''' Each contact is converted with the same metaField, so every part gets the same
        ''' FieldName. A Nothing list gives Nothing, while an empty list gives an empty list.
        ''' </summary>
        Shared Function ConvertContactsToParts(ByVal provider As Provider, ByVal contactList As GartaNiaObjectList(Of Contact), Optional metaField As Model.MetaForms.Field = Nothing) As GartaNiaObjectList(Of Model.Part.Part)
            If Not contactList Is Nothing Then
                Dim newPartList As New GartaNiaObjectList(Of Model.Part.Part)

                For Each contact As Contact In contactList
                    newPartList.Add(ConvertContactToPart(provider, contact, metaField))
                Next
                Return newPartList

            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Unlike the instance Delete, this overload checks the provider and takes any id.
        ''' </summary>
        Shared Sub Delete(ByVal provider As Provider, ByVal contactId As Integer)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.Delete(contactId)
        End Sub

        Shared Sub MultipleDelete(ByVal provider As Provider, ByVal idListString As String)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' An empty string is rejected as well as Nothing, both with ArgumentNullException.
            If String.IsNullOrEmpty(idListString) Then Throw New ArgumentNullException("idListString")

            provider.Contact.MultipleDelete(idListString)
        End Sub

        ''' <summary>
        ''' Changes the type only in the data store. A loaded instance keeps its old ContactTypeId
        ''' and cached ContactType.
        ''' </summary>
        Shared Sub Move(ByVal provider As Provider, ByVal contactId As Integer, ByVal contactTypeId As Integer, ByVal moveChildPersons As Boolean)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.Move(contactId, contactTypeId, moveChildPersons)
        End Sub

        ''' <summary>
        ''' contactTypeId is a string here, unlike the Integer used by LoadFiltered, and it is
        ''' passed unchanged.
        ''' </summary>
        Shared Function LoadByContactTypeId(ByVal provider As Provider, ByVal tableId As TableId, ByVal contactTypeId As String) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.LoadByContactTypeId(tableId, contactTypeId)
            SortContactList(contactList)
            Return contactList
        End Function

        Shared Function LoadStandaloneContactsByContactTypeId(ByVal provider As Provider, ByVal tableId As TableId, ByVal contactTypeId As String,
                                                   ByVal loadShortcuts As Boolean, ByVal loadChildPersonsSign As Boolean,
                                                   ByVal checkPermissions As Boolean, ByVal loadCompanyName As Boolean,
                                                   ByVal loadDisabledContacts As Boolean) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.LoadStandaloneContactsByContactTypeId(tableId, contactTypeId,
                                                                                                          loadShortcuts, loadChildPersonsSign,
                                                                                                          checkPermissions, loadCompanyName,
                                                                                                          loadDisabledContacts)
            SortContactList(contactList)
            Return contactList
        End Function

        ''' <summary>
        ''' Returns parts rather than contacts for the same table and type filter as
        ''' LoadByContactTypeId, and the list is not sorted.
        ''' </summary>
        Shared Function LoadPartsByContactTypeId(ByVal provider As Provider, ByVal tableId As TableId, ByVal contactTypeId As String) As GartaNiaObjectList(Of Model.Part.Part)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadPartsByContactTypeId(tableId, contactTypeId)
        End Function

        Shared Function LoadPartsCountByContactTypeId(ByVal provider As Provider, ByVal tableId As TableId, ByVal contactTypeId As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadPartsCountByContactTypeId(tableId, contactTypeId)
        End Function

        Shared Function CheckName(ByVal provider As Provider, ByVal id As Integer, _
            ByVal name As String, ByVal type As TableId) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim result As Boolean = False

            Return result
        End Function

        ''' <summary>
        ''' Pure delegation. Unlike LoadByAccount, there is no shortcut for an empty account.
        ''' </summary>
        Shared Function CheckAccount(ByVal provider As Provider, ByVal id As Integer, _
            ByVal account As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.CheckAccount(id, account)
        End Function

        ''' <summary>
        ''' Pure delegation, with no shortcut for an empty CVR.
        ''' </summary>
        Shared Function CheckCVR(ByVal provider As Provider, ByVal id As Integer, _
            ByVal cvr As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.CheckCVR(id, cvr)
        End Function

        ''' <summary>
        ''' pNumber is a Long, matching the GetLong read of the punit attribute in FromXml.
        ''' </summary>
        Shared Function CheckPNumber(ByVal provider As Provider, ByVal contactId As Integer, _
           ByVal pNumber As Long) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.CheckPNumber(contactId, pNumber)
        End Function

        Shared Function InUse(ByVal provider As Provider, ByVal contactId As Integer) As Boolean
            ' Id 0, an unsaved contact, is never in use and is answered before the provider check.
            ' Negative ids throw.
            If contactId = 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If contactId <= 0 Then Throw New ArgumentOutOfRangeException("contactId", contactId, "The parameter has the value of 0 or below")

            Return provider.Contact.InUse(contactId)
        End Function

        Shared Function LoadFiltered(ByVal provider As Provider, ByVal tableId As Enums.TableId, ByVal contactTypeId As Integer, _
            ByVal letter As Char, ByVal additionalContactId As Integer, ByRef totalContactsInList As Integer, _
                ByRef totalContactsInLetter As Integer, ByRef visibleContactsInList As Integer, _
                    ByRef visibleContactsInLetter As Integer, ByVal getNextCount As Integer, ByVal canViewDisabledContacts As Boolean, ByVal explorerViewType As AB_ExplorerViewType,
                    ByVal explorerViewId As Integer, ByVal dateFormat As String, ByVal timeFormat As String,
                    ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String,
                    ByVal searchStrongTableIdFilter As SearchStrongTableIdFilter, Optional maxCountInResult As Integer = 0) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' letter is a Char, so CStr always produces a one-character string. The two False
            ' arguments after getNextCount are fixed here.
            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.LoadFiltered(tableId, contactTypeId, CStr(letter), additionalContactId,
                                                                            totalContactsInList, totalContactsInLetter,
                                                                            visibleContactsInList, visibleContactsInLetter,
                                                                            getNextCount, False, False, canViewDisabledContacts, explorerViewType, explorerViewId,
                                                                            dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName,
                                                                            searchStrongTableIdFilter, maxCountInResult)
            SortContactList(contactList)
            Return contactList
        End Function

        Shared Function LoadPersonsByCompanyId(ByVal provider As Provider, ByVal companyId As Integer) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.LoadPersonsByCompanyId(companyId)
            SortContactList(contactList)
            Return contactList
        End Function

        ''' <summary>
        ''' The id list is passed as one string, and the result goes through SortContactList like
        ''' LoadPersonsByCompanyId.
        ''' </summary>
        Shared Function LoadPersonsByCompanyIdList(ByVal provider As Provider, ByVal companyIdList As String) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactList As GartaNiaObjectList(Of Contact) = provider.Contact.LoadPersonsByCompanyIdList(companyIdList)
            SortContactList(contactList)
            Return contactList
        End Function

        ''' <summary>
        ''' A Nothing result becomes an empty dictionary, so callers can enumerate without a check.
        ''' Unlike the list loaders, it is not sorted.
        ''' </summary>
        Shared Function LoadRelatedPersonsByCompanyId(ByVal provider As Provider, ByVal companyId As Integer, Optional ByVal loadAllData As Boolean = False, Optional loadCompanyName As Boolean = False) As GartaNiaDictionary(Of Contact, ContactPosition)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactList As GartaNiaDictionary(Of Contact, ContactPosition) = provider.Contact.LoadRelatedPersonsByCompanyId(companyId, loadAllData, loadCompanyName)

            If contactList Is Nothing Then
                contactList = New GartaNiaDictionary(Of Contact, ContactPosition)
            End If

            Return contactList
        End Function

        ' load companies by person id(what do you think who is work in this company)
        Shared Function LoadCompaniesByPersonId(ByVal provider As Provider, ByVal personId As Integer) As GartaNiaDictionary(Of Company, ContactPosition)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactList As GartaNiaDictionary(Of Contact, ContactPosition) = Nothing

            ' A non-positive id skips the provider and returns an empty dictionary. Each key
            ' returned is cast to Company.
            If personId > 0 Then
                contactList = provider.Contact.LoadCompaniesByPersonId(personId)
            End If
            Dim result As New GartaNiaDictionary(Of Company, ContactPosition)
            If Not contactList Is Nothing Then
                For Each contact As Contact In contactList.Keys
                    ' CType throws InvalidCastException if the provider returns a key that is not
                    ' a Company.
                    result.Add(CType(contact, Company), contactList(contact))
                Next
            End If

            Return result
        End Function

        Shared Function LoadById(ByVal provider As Provider, ByVal contactId As Integer,
                                 Optional ByVal loadAllData As Boolean = False,
                                 Optional loadConversations As Boolean = False) As Contact
            ' Id 0 returns Nothing even when provider is Nothing; negative ids throw. The same
            ' order of checks is used by the other LoadById variants.
            If contactId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If contactId <= 0 Then Throw New ArgumentOutOfRangeException("contactId", contactId, "The parameter has the value of 0 or below")

            ' The third argument, the logging flag, is fixed to False here. LoadByIdWithAllData
            ' lets the caller set it.
            Dim contactTemp As Contact = provider.Contact.LoadById(contactId, loadAllData, False, loadConversations)
            If contactTemp Is Nothing Then
                Return Nothing
            Else
                ' With loadAllData, parts count as loaded even when the provider returned none, so
                ' Parts will not query again.
                If loadAllData AndAlso contactTemp IsNot Nothing AndAlso contactTemp._Parts Is Nothing Then contactTemp._Parts = New GartaNiaObjectList(Of Model.Part.Part)
                ' ConversationItems is always non-null after a successful load, whether or not
                ' conversations were requested.
                If contactTemp IsNot Nothing AndAlso contactTemp._ConversationItems Is Nothing Then contactTemp._ConversationItems = New GartaNiaObjectList(Of Model.ConversationV2.Conversation) ' Let to have an empty list there

                Return contactTemp
            End If
        End Function

        Shared Function LoadByIdWithColumnView(ByVal provider As Provider, ByVal contactId As Integer, explorerViewId As Integer,
                                 dateFormat As String,
                                 timeFormat As String,
                                 localOffsetHoursSummer As Integer,
                                 localOffsetHoursWinter As Integer,
                                 cultureName As String) As Contact
            If contactId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If contactId <= 0 Then Throw New ArgumentOutOfRangeException("contactId", contactId, "The parameter has the value of 0 or below")

            Dim contactTemp As Contact = provider.Contact.LoadByIdWithColumnView(contactId, explorerViewId, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName)

            ' Parts are marked loaded whenever a contact comes back, unlike LoadById, where this
            ' depends on loadAllData. ConversationItems is left as the provider returned it.
            If contactTemp IsNot Nothing AndAlso contactTemp._Parts Is Nothing Then contactTemp._Parts = New GartaNiaObjectList(Of Model.Part.Part)

            Return contactTemp
        End Function

        Public Shared Function LoadByIds(ByVal provider As Provider, ByVal contactIdsString As String, _
            Optional ByVal loadAllData As Boolean = False) As GartaNiaObjectList(Of Contact)

            ' contactIdsString is a space-separated id list such as "12 34 56". Nothing or empty
            ' returns Nothing before the provider check.
            If String.IsNullOrEmpty(contactIdsString) Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contactIds() As String = contactIdsString.Split(" "c)
            Dim contactId As Integer

            For i As Integer = 0 To contactIds.Length - 1
                If Not Integer.TryParse(contactIds(i), contactId) Then
                    If contactId > 0 Then
                        Throw New ArgumentOutOfRangeException("contactIdsString", contactIdsString, "The parameter is not a list of valid numbers")
                    End If
                End If
            Next


            ' The provider receives the original string, not the split array.
            Dim result As GartaNiaObjectList(Of Contact) = provider.Contact.LoadByIds(contactIdsString, loadAllData, False)
            ' With loadAllData, each returned contact gets at least an empty parts list, as in
            ' LoadById.
            For Each oContact As Contact In result
                If loadAllData AndAlso oContact._Parts Is Nothing Then oContact._Parts = New GartaNiaObjectList(Of Model.Part.Part)
            Next
            Return result
        End Function


        ''' <summary>
        ''' An empty id list returns Nothing before the provider is checked, the same order
        ''' LoadByAccount uses.
        ''' </summary>
        Shared Function LoadChildContactsByParentIds(ByVal provider As Provider, ByVal parentContactIds As String) As GartaNiaObjectList(Of Contact)


            If String.IsNullOrEmpty(parentContactIds) Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If


            Return provider.Contact.LoadChildContactsByParentIds(parentContactIds)
        End Function

        Shared Function LoadChildrenForExplorer(ByVal provider As Provider, ByVal contactId As Integer, ByVal explorerViewType As AB_ExplorerViewType, ByVal explorerViewId As Integer, ByVal loadEmailAddresses As Boolean,
                                      ByVal dateFormat As String, ByVal timeFormat As String,
                                      ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal cultureName As String) As GartaNiaObjectList(Of Contact)


            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Unlike the loaders that call SortContactList, this one returns the provider's list
            ' exactly as given.
            Return provider.Contact.LoadChildrenForExplorer(contactId, explorerViewType, explorerViewId, loadEmailAddresses, dateFormat, timeFormat, localOffsetHoursSummer, localOffsetHoursWinter, cultureName)
        End Function

        Shared Function LoadByAccount(ByVal provider As Provider, ByVal account As String) As Contact

            ' An empty account returns Nothing without a provider call, even when provider is
            ' Nothing.
            If String.IsNullOrEmpty(account) Then
                Return Nothing
            Else
                If provider Is Nothing Then Throw New ArgumentNullException("provider")

                Return provider.Contact.LoadByAccount(account)
            End If
        End Function

        Shared Function LoadByIdWithAllData(ByVal provider As Provider, ByVal contactId As Integer,
                                            Optional logAction As Boolean = False,
                                            Optional ByVal loadConversations As Boolean = False) As Contact
            If contactId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If contactId <= 0 Then Throw New ArgumentOutOfRangeException("contactId", contactId, "The parameter has the value of 0 or below")

            ' Always loads all data. Unlike LoadById, parts are always set to at least an empty
            ' list.
            Dim contactTemp As Contact = provider.Contact.LoadById(contactId, True, logAction, loadConversations)
            If contactTemp Is Nothing Then
                Return Nothing
            Else
                If contactTemp._Parts Is Nothing Then
                    contactTemp._Parts = New GartaNiaObjectList(Of Model.Part.Part)
                End If

                If contactTemp IsNot Nothing AndAlso contactTemp._ConversationItems Is Nothing Then contactTemp._ConversationItems = New GartaNiaObjectList(Of Model.ConversationV2.Conversation) ' Let to have an empty list there

                Return contactTemp
            End If
        End Function

        ''' <summary>
        ''' The text is VCard.ToString for a VCard built around this instance.
        ''' </summary>
        Function GetVCard() As String
            Return (New VCard(Me)).ToString
        End Function

        Shared Sub Merge(ByVal provider As Provider, ByVal sourceRecordId As Integer, ByVal destinationRecordId As Integer, ByVal override As Boolean)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If sourceRecordId <= 0 Then Throw New ArgumentOutOfRangeException("sourceRecordId", sourceRecordId, "The parameter has the value of 0 or below")
            If sourceRecordId <= 0 Then Throw New ArgumentOutOfRangeException("destinationRecordId", destinationRecordId, "The parameter has the value of 0 or below")

            provider.Contact.Merge(sourceRecordId, destinationRecordId, override)

        End Sub


        ''' <summary>
        ''' Returns the provider's letters for the given type, table and disabled-visibility choice.
        ''' </summary>
        Shared Function GetFirstLetters(ByVal provider As Provider, ByVal contactTypeId As Integer, ByVal tableId As TableId, ByVal canViewDisabledContacts As Boolean) As Char()
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.GetFirstLetters(contactTypeId, tableId, canViewDisabledContacts)
        End Function

        Shared Function ArePermissionsAllowed() As Boolean
            ' The AddressBook's own permissions apply unless the user setting selects the module
            ' role. HasABPermission switches on this result.
            If CType(Settings.AllSettings(SettingEnum.AB_UsePermissionType).Value, DropDownValueNew)(TypeSetting.UserSetting) = SettingDropDownItemNew.UseModuleRole Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Maps a general function to the address-book right that governs it. Native AB functions
        ''' map to themselves.
        ''' </summary>
        Private Shared Function GetABFunction(ByVal generalFunction As GartaNia.Fundamentals.Enums.Function) As GartaNia.Fundamentals.Enums.Function
            Select Case generalFunction
                Case GartaNia.Fundamentals.Enums.Function.AddressBook_Create
                    Return GartaNia.Fundamentals.Enums.Function.AB_ModifyContacts
                Case GartaNia.Fundamentals.Enums.Function.AddressBook_Edit
                    Return GartaNia.Fundamentals.Enums.Function.AB_ModifyContacts
                Case GartaNia.Fundamentals.Enums.Function.AddressBook_Delete
                    Return GartaNia.Fundamentals.Enums.Function.AB_DeleteContacts
                ' Merging removes a contact, so it needs the delete right.
                Case GartaNia.Fundamentals.Enums.Function.AddressBook_Merge
                    Return GartaNia.Fundamentals.Enums.Function.AB_DeleteContacts
                ' Editing a contact type counts as modifying contacts, so in AddressBook mode it
                ' needs AB_ModifyContacts.
                Case GartaNia.Fundamentals.Enums.Function.General_ContactTypeEdit
                    Return GartaNia.Fundamentals.Enums.Function.AB_ModifyContacts
                Case GartaNia.Fundamentals.Enums.Function.AB_ModifyContacts, GartaNia.Fundamentals.Enums.Function.AB_DeleteContacts, GartaNia.Fundamentals.Enums.Function.AB_ViewContacts, _
                    GartaNia.Fundamentals.Enums.Function.AB_DisableContacts, GartaNia.Fundamentals.Enums.Function.AB_EnableContacts, GartaNia.Fundamentals.Enums.Function.AB_ViewDisabledContacts, GartaNia.Fundamentals.Enums.Function.AB_ViewContactsProperties
                    Return generalFunction
                Case Else
                    ' Unmapped functions yield the default (zero) Function value, and
                    ' HasABPermission then asks for that value.
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Functions listed here are always allowed in module-role mode, without consulting the
        ''' general permissions.
        ''' </summary>
        Private Shared Function NeedCheckFunctionInModulePermissions(ByVal generalFunction As GartaNia.Fundamentals.Enums.Function) As Boolean
            Select Case generalFunction
                Case GartaNia.Fundamentals.Enums.Function.AddressBook_ZipCodeMaintain, GartaNia.Fundamentals.Enums.Function.AddressBook_ZipCodeCreateOnTheFly, GartaNia.Fundamentals.Enums.Function.AddressBook_ContactPositionMaintenance, GartaNia.Fundamentals.Enums.Function.AddressBook_ManageABSetup, GartaNia.Fundamentals.Enums.Function.AB_ViewContactsProperties
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' In AddressBook mode, a Nothing aBPermission denies everything. In module-role mode, a
        ''' Nothing generalPermission denies every function that
        ''' NeedCheckFunctionInModulePermissions says must be checked.
        ''' </summary>
        Shared Function HasABPermission(ByVal aBPermission As Permission.PermissionHashTable, ByVal generalPermission As Permission.PermissionHashTable, ByVal generalFunction As GartaNia.Fundamentals.Enums.Function) As Boolean
            If ArePermissionsAllowed() Then
                If aBPermission Is Nothing Then
                    Return False
                Else

                    ' Only functions in the list from Permission.ABFunction.GetAllEnumsFunctions
                    ' get the extra AB_ViewContacts check. The list is fetched again on every
                    ' call.
                    Dim allEnumFunction As List(Of GartaNia.Fundamentals.Enums.Function) = Permission.ABFunction.GetAllEnumsFunctions()
                    Dim permissionGranted As Boolean = True

                    ' Every AB function except AB_ViewContacts first requires the view right.
                    If allEnumFunction.Contains(generalFunction) And generalFunction <> GartaNia.Fundamentals.Enums.Function.AB_ViewContacts Then
                        permissionGranted = aBPermission.HasPermission(GartaNia.Fundamentals.Enums.Function.AB_ViewContacts)
                    End If
                    ' For AddressBook_Edit, the result is taken from AB_ViewContactsProperties,
                    ' replacing the view check above.
                    If generalFunction = GartaNia.Fundamentals.Enums.Function.AddressBook_Edit Then
                        permissionGranted = aBPermission.HasPermission(GartaNia.Fundamentals.Enums.Function.AB_ViewContactsProperties)
                    End If
                    ' Example: AddressBook_Delete maps to AB_DeleteContacts and is granted only if
                    ' that right is held and, when AddressBook_Delete is in the list above,
                    ' AB_ViewContacts too. An unmapped function maps to the zero value.
                    Dim abFunction As GartaNia.Fundamentals.Enums.Function = GetABFunction(generalFunction)
                    ' The mapped right from GetABFunction must also be granted.
                    permissionGranted = permissionGranted AndAlso aBPermission.HasPermission(abFunction)
                    ' Example: AddressBook_Edit is granted only when both
                    ' AB_ViewContactsProperties and AB_ModifyContacts are held.
                    Return permissionGranted
                End If
            Else
                ' Example: AddressBook_ZipCodeMaintain returns True here without consulting either
                ' permission table.
                If NeedCheckFunctionInModulePermissions(generalFunction) Then
                    If generalPermission Is Nothing Then
                        Return False
                    Else
                        Return generalPermission.HasPermission(generalFunction)
                    End If

                Else
                    Return True
                End If
            End If
        End Function 'HasABPermission

        Public Sub SaveParts(ByVal parts As GartaNiaObjectList(Of Model.Part.Part)) Implements Interfaces.IObjectWithParts.SaveParts

            ' Replaces the whole part list and saves at once with discardAnotherUserChanges True,
            ' so changes saved meanwhile by another user are overwritten. Provider feedback is
            ' dropped.
            Me.PartList.Clear()
            Me.PartList.AddRange(parts)
            ' feedBackMessages receives a literal, so whatever message the provider reports is
            ' dropped. A failed save is not reported to the caller of SaveParts.
            Save(discardAnotherUserChanges:=True, saveAllProperties:=True, feedBackMessages:=String.Empty, callerSource:=CallerSource.General)

        End Sub

        ''' <summary>
        ''' Id 0 returns Nothing before the provider check. Negative ids are forwarded, unlike
        ''' LoadById, which throws for them.
        ''' </summary>
        Shared Function LoadPrimaryPersonByCompanyId(ByVal provider As Provider, ByVal companyId As Integer) As Person

            If companyId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadPrimaryPersonByCompanyId(companyId)
        End Function

        Shared Function LoadPrimaryCompanyByPersonId(ByVal provider As Provider, ByVal personId As Integer, ByVal loadAddresses As Boolean) As Company

            If personId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim client As Provider = Nothing
            ' A web-service provider is cloned for this call and the clone is disposed afterwards;
            ' other providers are used directly.
            If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                ' The clone gives this call its own web-service client. Only the clone is disposed
                ' below, and the caller's provider stays open.
                client = DirectCast(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
            End If
            Dim Company As Model.AddressBook.Company
            If client IsNot Nothing Then
                Company = client.Contact.LoadPrimaryCompanyByPersonId(personId, loadAddresses)
            Else
                Company = provider.Contact.LoadPrimaryCompanyByPersonId(personId, loadAddresses)
            End If
            If client IsNot Nothing Then
                client.Dispose()
            End If
            client = Nothing
            Return Company
        End Function


        Shared Function LoadListIdsByContactId(ByVal provider As Provider, ByVal contactId As Integer, ByVal tableId As Integer) As String

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Id 0 returns an empty string without a provider call.
            If contactId = 0 Then
                Return String.Empty
            Else
                Return provider.Contact.LoadListIdsByContactId(contactId, tableId)
            End If
        End Function

        Shared Function LoadAllReferenced(ByVal provider As Provider, ByVal contactId As Integer) As GartaNiaObjectList(Of Contact)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadAllReferenced(contactId)
        End Function

        Shared Sub AttachPerson(ByVal provider As Provider, ByVal personId As Integer, ByVal companyId As Integer, ByVal contactPositionId As Integer, ByVal isPrimary As Boolean)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.AttachPerson(personId, companyId, contactPositionId, isPrimary)

        End Sub

        ''' <summary>
        ''' logEntryDataId is ByRef, so a value written back through it can reach the caller.
        ''' logEntryId is passed ByVal.
        ''' </summary>
        Shared Sub AttachCompany(ByVal provider As Provider, ByVal personId As Integer, ByVal companyId As Integer,
                                 ByVal contactPositionId As Integer, ByVal isPrimary As Boolean,
                                 Optional ByVal logEntryId As Integer = 0,
                                 Optional ByRef logEntryDataId As Integer = 0)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.AttachCompany(personId, companyId, contactPositionId, isPrimary, logEntryId, logEntryDataId)

        End Sub

        Shared Sub DeleteCompanyPersonRelation(ByVal provider As Provider, ByVal personId As Integer, ByVal companyId As Integer)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.DeleteCompanyPersonRelation(personId, companyId)

        End Sub

        ''' <summary>
        ''' Both log ids are ByVal here, unlike AttachCompany, so nothing comes back through them.
        ''' </summary>
        Shared Sub UpdateParentCompanies(ByVal provider As Provider, ByVal personId As Integer, ByVal companies As GartaNiaObjectList(Of CompanyPersonRelation), _
                                         Optional ByVal logEntryId As Integer = 0, Optional ByVal logEntryDataId As Integer = 0)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.UpdateParentCompanies(personId, companies, logEntryId, logEntryDataId)

        End Sub

        Shared Sub UpdateRelatedPersons(ByVal provider As Provider, ByVal companyId As Integer, ByVal persons As GartaNiaObjectList(Of CompanyPersonRelation))

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.UpdateRelatedPersons(companyId, persons)

        End Sub

        ''' <summary>
        ''' Casts the base Clone result to Contact. Which fields are copied is decided by the base
        ''' class.
        ''' </summary>
        Public Overloads Function Clone() As Contact
            Return CType(MyBase.Clone(), Contact)
        End Function

        Public Shared Function LoadShortcutsByContactTypeId(ByVal provider As Provider, ByVal contactTypeId As Integer) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadShortcutsByContactTypeId(contactTypeId)
        End Function

        ''' <summary>
        ''' checkForPermissions defaults to False, and the id is forwarded without a range check.
        ''' </summary>
        Public Shared Function LoadShortcutsByContactId(provider As Provider, ByVal contactId As Integer, Optional ByVal checkForPermissions As Boolean = False) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadShortcutsByContactId(contactId, checkForPermissions)
        End Function

        Public Shared Sub SaveCpr(ByVal provider As Provider, ByVal contactId As Integer, cpr As String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Only stored contacts are updated. Nothing is normalized to an empty string before
            ' saving.
            If contactId > 0 Then
                If String.IsNullOrEmpty(cpr) Then
                    cpr = String.Empty
                End If
                ' This method stores the value it is given. LoadCpr below runs what it reads
                ' through Password.DecryptData.
                provider.Contact.SaveCpr(contactId, cpr)
            End If

        End Sub

        Public Shared Function LoadCpr(ByVal provider As Provider, ByVal contactId As Integer, logViewCpr As Boolean) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Non-positive ids return an empty string without a provider call.
            If contactId <= 0 Then
                Return String.Empty
            End If
            Dim cpr As String = provider.Contact.LoadCpr(contactId, logViewCpr)
            If String.IsNullOrEmpty(cpr) Then
                cpr = String.Empty
            End If
            ' The provider returns the stored value, which is decrypted before being returned.
            ' Nothing becomes an empty string first.
            Return Functions.Password.DecryptData(cpr)
        End Function
        ''' <summary>
        ''' contactId is forwarded even when it is 0 or negative. Only the empty CPR is answered
        ''' without the provider.
        ''' </summary>
        Public Shared Function CheckCpr(ByVal provider As Provider, ByVal contactId As Integer, cpr As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' An empty CPR is never reported as a match.
            If String.IsNullOrEmpty(cpr) Then Return False Else Return provider.Contact.CheckCpr(contactId, cpr)
        End Function
        ''' <summary>
        ''' Unlike LoadById, the provider is checked before the empty-input shortcut, so a Nothing
        ''' provider throws even for an empty CPR.
        ''' </summary>
        Shared Function LoadByCpr(ByVal provider As Provider, ByVal cpr As String) As Contact

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            If String.IsNullOrEmpty(cpr) Then
                Return Nothing
            Else
                Return provider.Contact.LoadByCpr(cpr)
            End If

        End Function

        Shared Function LoadByCprCvr(ByVal provider As Provider, ByVal cpr As String, ByVal cvr As String, ByVal contactListId As Integer) As Contact
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Needs at least one of CPR or CVR and a non-zero contact list. Otherwise it returns
            ' Nothing without a provider call.
            If (String.IsNullOrEmpty(cpr) AndAlso String.IsNullOrEmpty(cvr)) OrElse contactListId = 0 Then
                Return Nothing
            Else
                Return provider.Contact.LoadByCprCvr(cpr, cvr, contactListId)
            End If
        End Function

        ''' <summary>
        ''' No range check: both ids go to the provider unchanged.
        ''' </summary>
        Shared Function GetDistributionArchiveLocation(ByVal provider As Provider, contactId As Integer, caseArchiveMappingId As Integer) As GartaNiaObjectList(Of File)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Contact.GetDistributionArchiveLocation(contactId, caseArchiveMappingId)
        End Function

        ' Return GartaNiaDictionary<contactId, GartaNiaObjectList<location>>
        Shared Function GetDistributionArchiveLocations(ByVal provider As Provider, contactIdListString As String, caseArchiveMappingId As Integer) As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of File))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' An empty id list returns an empty dictionary without a provider call.
            If String.IsNullOrEmpty(contactIdListString) Then Return New GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of File))
            Return provider.Contact.GetDistributionArchiveLocations(contactIdListString, caseArchiveMappingId)
        End Function

        Public Shared Function LoadRecentUsedContacts(ByVal provider As Provider) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadRecentUsedContacts()
        End Function

        Public Shared Sub SaveRecentUsedContact(ByVal provider As Provider, ByVal contactId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            provider.Contact.SaveRecentUsedContact(contactId)
        End Sub

        ''' <summary>
        ''' logViewProperties defaults to True and is forwarded with the source and id unchanged.
        ''' </summary>
        Public Shared Function LoadBySynchronizeSourceAndId(ByVal provider As Provider, ByVal synchronizeSource As Integer, ByVal synchronizeId As String, Optional logViewProperties As Boolean = True) As Contact
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadBySynchronizeSourceAndId(synchronizeSource, synchronizeId, logViewProperties)
        End Function

        ''' <summary>
        ''' synchronizeSource defaults to -1, and startId and the source are forwarded unchanged.
        ''' </summary>
        Public Shared Function LoadNextBySynchronizeSource(ByVal provider As Provider, ByVal startId As Integer, Optional ByVal synchronizeSource As Integer = -1) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadNextBySynchronizeSource(startId, synchronizeSource)
        End Function

        ''' <summary>
        ''' Nothing or empty returns False. When ChangeCorrect is True and the string is valid,
        ''' uriString is updated by reference to the prefixed form.
        ''' </summary>
        Public Shared Function IsValidURIString(ByRef uriString As String, Optional ByVal ChangeCorrect As Boolean = True) As Boolean

            If uriString Is Nothing OrElse uriString = String.Empty Then Return False

            Dim prUriString As String = uriString
            Dim IsValidUri As Boolean = True

            Try
                If prUriString.IndexOf("http://") = -1 AndAlso prUriString.IndexOf("https://") = -1 Then prUriString = "http://" + prUriString
                ' Validity means the Uri constructor did not throw. Malformed input raises
                ' UriFormatException, which is caught below and gives False.
                IsValidUri = New System.Uri(prUriString) IsNot Nothing
                ' uriString is rewritten only when ChangeCorrect is True and the check passed.
                ' With False, the caller's string stays untouched even after the prefix was added.
                If ChangeCorrect Then
                    If IsValidUri Then
                        If uriString <> prUriString Then uriString = prUriString
                    End If
                End If
                Return IsValidUri
            Catch ex As Exception
                Return False
            End Try

        End Function

        ''' <summary>
        ''' The admin setting is a format string whose {0} receives the address or name. An empty
        ''' setting disables the feature and returns an empty string.
        ''' </summary>
        Public Shared Function GetGoogleMapsRequest(ByVal contact As Contact) As String
            ' The setting is read before contact is used, so a Nothing contact throws only after a
            ' non-empty setting has been found.
            Dim googleMapsRequest As String = CType(Settings.AllSettings(SettingEnum.GoogleMaps_RequestString).Value, StringValue)(TypeSetting.AdminSetting)

            If String.IsNullOrEmpty(googleMapsRequest) Then Return String.Empty

            'Do we have an address ?
            Dim stringAddress As String = String.Empty

            If contact.PrimaryAddress IsNot Nothing Then
                If Not String.IsNullOrEmpty(contact.PrimaryAddress.Street) OrElse _
                    Not String.IsNullOrEmpty(contact.PrimaryAddress.City) OrElse _
                    Not String.IsNullOrEmpty(contact.PrimaryAddress.Country) Then

                    stringAddress = PrimaryAddressToStringForGoogleMaps(contact.PrimaryAddress)
                End If
            End If
            'Use the name if no address was found
            If String.IsNullOrEmpty(stringAddress) Then
                If Not String.IsNullOrEmpty(contact.DisplayName) Then
                    stringAddress = contact.DisplayName.Trim
                End If
            End If

            If String.IsNullOrEmpty(stringAddress.Trim) Then Return String.Empty

            Dim googleMapsCompiled As String = String.Empty
            ' A setting that is not a valid format string leaves the result empty instead of
            ' throwing. The other two overloads do the same.
            Try
                ' Example: with the setting "find {0}" and street "Main St 1" plus city "Town",
                ' the result is "find Main St 1 Town". The text is inserted as is, with no URL
                ' encoding.
                googleMapsCompiled = String.Format(googleMapsRequest, stringAddress)
            Catch ex As Exception

            End Try

            Return googleMapsCompiled
        End Function

        ''' <summary>
        ''' This overload checks the address before reading the setting, the reverse of the contact
        ''' overload.
        ''' </summary>
        Public Shared Function GetGoogleMapsRequest(ByVal primaryAddress As Address) As String

            If primaryAddress Is Nothing OrElse (String.IsNullOrEmpty(primaryAddress.Street) AndAlso _
                                               String.IsNullOrEmpty(primaryAddress.City) AndAlso _
                                               String.IsNullOrEmpty(primaryAddress.Country)) Then
                Return String.Empty
            End If

            Dim googleMapsRequest As String = CType(Settings.AllSettings(SettingEnum.GoogleMaps_RequestString).Value, StringValue)(TypeSetting.AdminSetting)

            If String.IsNullOrEmpty(googleMapsRequest) Then Return String.Empty

            Dim stringAddress As String = PrimaryAddressToStringForGoogleMaps(primaryAddress)

            If String.IsNullOrEmpty(stringAddress.Trim) Then Return String.Empty

            Dim googleMapsCompiled As String = String.Empty
            Try
                googleMapsCompiled = String.Format(googleMapsRequest, stringAddress)
            Catch ex As Exception

            End Try

            Return googleMapsCompiled
        End Function

        ''' <summary>
        ''' The name is inserted untrimmed, unlike the contact overload, which trims DisplayName.
        ''' </summary>
        Public Shared Function GetGoogleMapsRequest(ByVal inputtedContactName As String) As String

            Dim googleMapsRequest As String = CType(Settings.AllSettings(SettingEnum.GoogleMaps_RequestString).Value, StringValue)(TypeSetting.AdminSetting)

            If String.IsNullOrEmpty(googleMapsRequest) Then
                Return String.Empty
            ElseIf String.IsNullOrEmpty(inputtedContactName) Then
                Return String.Empty
            End If

            Dim googleMapsCompiled As String = String.Empty
            Try
                googleMapsCompiled = String.Format(googleMapsRequest, inputtedContactName)
            Catch ex As Exception

            End Try

            Return googleMapsCompiled
        End Function

        ''' <summary>
        ''' Joins street, city and country with single spaces, skipping empty parts. For example,
        ''' "Main St 1", "Town" and "" give "Main St 1 Town".
        ''' </summary>
        Private Shared Function PrimaryAddressToStringForGoogleMaps(ByVal primaryAddress As Address) As String

            If primaryAddress Is Nothing OrElse (String.IsNullOrEmpty(primaryAddress.Street) AndAlso _
                                               String.IsNullOrEmpty(primaryAddress.City) AndAlso _
                                               String.IsNullOrEmpty(primaryAddress.Country)) Then
                Return String.Empty
            End If

            Dim stringAddress As New System.Text.StringBuilder()

            Dim streetString As String = String.Empty
            Dim cityString As String = String.Empty
            Dim CountryString As String = String.Empty

            With primaryAddress
                streetString = .Street
                cityString = .City
                CountryString = .Country
            End With

            If Not String.IsNullOrEmpty(streetString) Then stringAddress.Append(streetString & " ")
            If Not String.IsNullOrEmpty(cityString) Then stringAddress.Append(cityString & " ")
            If Not String.IsNullOrEmpty(CountryString) Then stringAddress.Append(CountryString & " ")

            If String.IsNullOrEmpty(stringAddress.ToString.Trim) Then
                Return String.Empty
            Else
                ' Each part is followed by a space, and the final Trim removes the last one.
                ' Spaces inside a part are kept.
                Return stringAddress.ToString.Trim
            End If

        End Function

        Public ReadOnly Property VATCode() As String
            Get
                ' CustomData is parsed as XML on every read, with nothing cached. Malformed
                ' CustomData throws XmlException. Only a direct child of the root named
                ' scannote_vat is read. CurrencyCode and PaymentCode follow the same rules.
                If Not String.IsNullOrEmpty(Me.CustomData) Then
                    Dim XmlDocument As New Xml.XmlDocument
                    XmlDocument.XmlResolver = Nothing
                    XmlDocument.LoadXml(Me.CustomData)
                    Dim node As Xml.XmlNode = XmlDocument.DocumentElement.SelectSingleNode("scannote_vat")
                    If node IsNot Nothing Then
                        Return node.InnerText
                    End If
                End If
                Return String.Empty
            End Get
        End Property


        Public ReadOnly Property CurrencyCode() As String
            Get
                If Not String.IsNullOrEmpty(Me.CustomData) Then
                    Dim XmlDocument As New Xml.XmlDocument
                    XmlDocument.XmlResolver = Nothing
                    ' Each read builds a new XmlDocument, so reading all three codes parses the
                    ' same CustomData three times.
                    XmlDocument.LoadXml(Me.CustomData)
                    Dim node As Xml.XmlNode = XmlDocument.DocumentElement.SelectSingleNode("scannote_currencycode")
                    If node IsNot Nothing Then
                        Return node.InnerText
                    End If
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property PaymentCode() As String
            Get
                If Not String.IsNullOrEmpty(Me.CustomData) Then
                    Dim XmlDocument As New Xml.XmlDocument
                    XmlDocument.XmlResolver = Nothing
                    XmlDocument.LoadXml(Me.CustomData)
                    Dim node As Xml.XmlNode = XmlDocument.DocumentElement.SelectSingleNode("scannote_paymentcode")
                    If node IsNot Nothing Then
                        Return node.InnerText
                    End If
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Returns the backing field, so an unsaved contact reports 0.
        ''' </summary>
        Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
            Return Me._ContactId
        End Function

        Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
            ' Mirrors IsNewObject: only id 0 counts as not created.
            Return Me._ContactId <> 0
        End Function

        Private Shared Sub SortContactList(ByRef sourceList As GartaNiaObjectList(Of Contact))
        End Sub

#Region "Interface implementations"
        Public Sub CustomDataObjectSave() Implements ICustomData.CustomDataObjectSave
            ' Unlike SaveParts, this save keeps other users' changes (discardAnotherUserChanges
            ' False).
            Save(discardAnotherUserChanges:=False, saveAllProperties:=True, feedBackMessages:=String.Empty, callerSource:=CallerSource.General)
        End Sub

        Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements ICustomData.CustomDataObjectSaveByUserId
            Throw New NotImplementedException("CustomDataObjectSaveByUserId")
        End Sub

#End Region

        Public Function GetAddressByType(ByVal addressType As AddressType.OutlookAddressType) As Model.Users.Address

            Dim address As Model.Users.Address = Nothing
            If Not Addresses Is Nothing AndAlso Addresses.Count > 0 Then
                ' Returns the first address of the requested Outlook type, or Nothing. Reading
                ' Addresses may load them from the provider.
                address = (From o As Model.Users.Address In Addresses Where o.AddressType IsNot Nothing AndAlso o.AddressType.OutlookType = addressType).FirstOrDefault
            End If

            Return address
        End Function

        ''' <summary>
        ''' An empty CVR yields an empty list, not Nothing.
        ''' </summary>
        Public Shared Function LoadByCVR(ByVal provider As Provider, ByVal contactListId As Integer, ByVal cvr As String, Optional ByVal additionalVendorContactId As Integer = 0) As GartaNiaObjectList(Of Contact)
            If String.IsNullOrEmpty(cvr) Then
                Return New GartaNiaObjectList(Of Contact)
            End If
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contacts As GartaNiaObjectList(Of Contact) = provider.Contact.LoadByCVR(contactListId, cvr, additionalVendorContactId)
            ' With two or more matches, a "not set" placeholder Company with ContactId 0 is
            ' inserted at index 0. For example, 3 matches return 4 items. Zero or one match is
            ' returned as is.
            If contacts IsNot Nothing AndAlso contacts.Count > 1 Then
                ' The placeholder is a Company whatever types the matches are, and its display
                ' name is the localized not-set label.
                Dim additionalEmpty As Contact = Company.Create(provider)
                additionalEmpty.ContactId = 0
                additionalEmpty.DisplayName = Label.GetLabel("@general_notsetvalue", provider)
                contacts.Insert(0, additionalEmpty)
            End If
            Return contacts
        End Function
        ''' <summary>
        ''' Passes 0 as the additional vendor id, so the query matches LoadByCVR's default, and no
        ''' placeholder is inserted.
        ''' </summary>
        Public Shared Function LoadByCVR_WithoutEmpty(ByVal provider As Provider, ByVal contactListId As Integer, ByVal cvr As String) As Contact
            If String.IsNullOrEmpty(cvr) Then
                Return Nothing
            End If
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim contacts As GartaNiaObjectList(Of Contact) = provider.Contact.LoadByCVR(contactListId, cvr, 0)
            ' Returns the first match, with no placeholder.
            If contacts.Count = 0 Then Return Nothing
            Return contacts.Item(0)
        End Function

        ''' <summary>
        ''' Each returned contact is cast to Company, so a Person in the provider's result throws
        ''' InvalidCastException.
        ''' </summary>
        Public Shared Function LoadAllVendors(ByVal provider As Provider) As GartaNiaObjectList(Of Company)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim result As New GartaNiaObjectList(Of Company)
            For Each company As Contact In provider.Contact.LoadAllVendors()
                result.Add(CType(company, Company))
            Next

            Return result

        End Function

        ''' <summary>
        ''' email is forwarded even when empty, and tableId is an Integer here, not the TableId
        ''' enum.
        ''' </summary>
        Public Shared Function LoadByEmail(ByVal provider As Provider, ByVal email As String, ByVal tableId As Integer) As GartaNiaObjectList(Of Contact)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.Contact.LoadByEmail(email, tableId)

        End Function

        Private Shared Sub DebugGetSetting()

        End Sub

        Public ReadOnly Property DebuggerDisplay() As String
            Get
                ' Example: "ContactId-7; TableId-<integer value>; DisplayName-Acme;
                ' Account-empty;".
                Dim result As String = String.Format("ContactId-{0}; TableId-{1};", ContactId.ToString, CType(TableId, Integer).ToString)
                ' Nothing and an empty string both print as "empty".
                If String.IsNullOrEmpty(DisplayName) Then
                    result &= " DisplayName-empty;"
                Else
                    result &= String.Format(" DisplayName-{0};", DisplayName)
                End If
                If String.IsNullOrEmpty(Account) Then
                    result &= " Account-empty;"
                Else
                    result &= String.Format(" Account-{0};", Account)
                End If

                Return result
            End Get
        End Property
        ''' <summary>
        ''' Counts how often each ContactId occurs, filing Nothing entries under -1. It reports any
        ''' id seen more than once, and returns False when the list is Nothing or empty or when
        ''' anything throws.
        ''' </summary>
        Private Shared Function Debug_Search_CatchDuplicateContacts(contactList As GartaNiaObjectList(Of Contact)) As Boolean
            Try
                Dim hasDuplicate As Boolean = False
                If contactList Is Nothing OrElse contactList.Count = 0 Then
                    Return hasDuplicate
                End If
                Dim contactIdCount As New Dictionary(Of Integer, Integer)
                Dim contactId As Integer = 0
                For Each contact As Contact In contactList
                    contactId = 0
                    If contact Is Nothing Then
                        contactId = -1
                    Else
                        contactId = contact.ContactId
                    End If
                    If contactIdCount.ContainsKey(contactId) Then
                        contactIdCount(contactId) += 1
                        hasDuplicate = True
                    Else
                        contactIdCount.Add(contactId, 1)
                    End If
                Next
                If hasDuplicate Then
                    Dim sb As New System.Text.StringBuilder
                    Dim totalCountOfDuplicates As Integer = 0
                    Dim duplicateCount As Integer = 0
                    For Each pair As KeyValuePair(Of Integer, Integer) In contactIdCount
                        If pair.Value > 1 Then
                            ' Example: ids 5, 5, 7, 5 give the line "ContactId: 5; count: 3", a
                            ' duplicateCount of 1 and a TotalCountOfDuplicates of 3.
                            sb.AppendLine(String.Format("ContactId: {0}; count: {1}", pair.Key, pair.Value))
                            totalCountOfDuplicates += pair.Value
                            duplicateCount += 1
                        End If
                    Next

                    ' If this call throws, the Catch below returns False even though duplicates
                    ' were found.
                    General.Debug_CheckExistsDebugFileAndTrackToIt(vbCrLf & "Debug_Search_CatchDuplicateContacts" & vbCrLf & _
                        String.Format("Count in list: {0}, count of duplicate: {1}, TotalCountOfDuplicates: {2}", contactList.Count.ToString, duplicateCount.ToString, totalCountOfDuplicates.ToString) & vbCrLf & sb.ToString, "DEBUG_113029.txt")
                End If
                Return hasDuplicate
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Collects one message for each disabled contact when the caller may not view disabled
        ''' contacts, and skips Nothing entries. Any exception gives False.
        ''' </summary>
        Private Shared Function Debug_Search_CatchWrongContacts(contactList As GartaNiaObjectList(Of Contact), canViewDisabledContacts As Boolean) As Boolean
            Try
                Dim hasWrongContact As Boolean = False
                If contactList Is Nothing OrElse contactList.Count = 0 Then
                    Return hasWrongContact
                End If
                Dim contactsIssue As New List(Of String)
                Dim contactId As Integer = 0
                For Each contact As Contact In contactList
                    If contact IsNot Nothing Then
                        contactId = contact.ContactId

                        ' And does not short-circuit, so Disabled is read even when
                        ' canViewDisabledContacts is True. The outcome is the same.
                        If Not canViewDisabledContacts And contact.Disabled Then
                            contactsIssue.Add(String.Format("ContactId: {0} is disabled", contactId.ToString))
                            hasWrongContact = True
                        End If
                    End If

                Next
                If hasWrongContact Then
                    Dim msgWrongContacts As New System.Text.StringBuilder
                    Dim totalCountWrongContacts As Integer = 0
                    For Each message As String In contactsIssue
                        msgWrongContacts.AppendLine(message)
                        ' totalCountWrongContacts ends equal to the number of messages collected
                        ' in contactsIssue.
                        totalCountWrongContacts += 1
                    Next
                    General.Debug_CheckExistsDebugFileAndTrackToIt(vbCrLf & "Debug_Search_CatchWrongContacts" & vbCrLf & _
                       String.Format("Count in list: {0}, TotalCountWrongContacts: {1}", contactList.Count.ToString, totalCountWrongContacts.ToString) & vbCrLf & _
                      msgWrongContacts.ToString, "DEBUG_113030.txt")
                End If
                Return hasWrongContact
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' textboxValueList must be at least as long as textboxNameList. Each found value is
        ''' appended with ", " to the entry at the same index. For example, "a" and then "b" over
        ''' two calls give "a, b, ", and a Nothing entry starts as empty.
        ''' </summary>
        Public Sub GetTextboxValue(ByVal textboxNameList() As String, ByRef textboxValueList() As String)
            For i As Integer = 0 To textboxNameList.Length - 1
                ' GetTexboxValue runs twice per name, once for the test and once for the append,
                ' scanning CustomData each time.
                If Not String.IsNullOrEmpty(textboxNameList(i)) AndAlso Not String.IsNullOrEmpty(Me.GetTexboxValue(textboxNameList(i))) Then
                    textboxValueList(i) += Me.GetTexboxValue(textboxNameList(i)) & ", "
                End If
            Next
        End Sub

        ''' <summary>
        ''' Plain text search in CustomData, not XML parsing. The tag name is lower-cased, so
        ''' "Field1" matches only "&lt;field1&gt;...&lt;/field1&gt;". The first occurrence of each
        ''' tag is used, and the text is returned without unescaping entities.
        ''' </summary>
        Private Function GetTexboxValue(ByVal textboxName As String) As String
            If String.IsNullOrEmpty(Me.CustomData) Then Return String.Empty

            Dim startString As String = "<" + textboxName.ToLower + ">"
            Dim endString As String = "</" + textboxName.ToLower + ">"

            If Not Me.CustomData.Contains(startString) Then Return String.Empty
            If Not Me.CustomData.Contains(endString) Then Return String.Empty

            ' Example: with CustomData "<a>x</a>" and name "A", startIndex is 3, endIndex is 4 and
            ' the result is "x".
            Dim startIndex As Integer = Me.CustomData.IndexOf(startString) + startString.Length
            Dim endIndex As Integer = Me.CustomData.IndexOf(endString)

            ' The text between the first start tag and the first end tag is returned. If the end
            ' tag comes before the start tag, the length is negative and Substring throws.
            Return Me.CustomData.Substring(startIndex, endIndex - startIndex)
        End Function
#End Region

    End Class
End Namespace
