' Base model for a part: a link, held by a parent record such as a document or file, to a company,
' person, user, group or other record, keyed by PartTableId and PartRecordId plus the form field
' (FormFieldId, FieldName) it sits in. Contact details, icon, contact type and list names are
' loaded lazily through the shared Provider and cached in backing fields, so the ids must be set
' before the first read and later id changes do not refresh the caches. Two XML formats exist:
' ToXml_Basic and FromXml_Basic carry flat attributes, while ToXml and FromXml also nest already
' loaded addresses, e-mails, phones and contacts. Each writer downcasts Me by PartTableId, and
' each reader picks the subtype from the element name. The copy-to-parent-file methods compare a
' document's parts with its parent file's parts, consult the metaform's picker controls and the
' system settings, and return the parts still to copy plus the pickers whose setting is Ask.
Imports System.Text
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Part

    ''' <summary>
    ''' Concrete parts are PersonPart, CompanyPart, UserPart, GroupPart, ContactPickerPart or
    ''' DigitalPostShipmentPart, made by CreatePart, ConvertGroupToPart or the XML readers. The XML
    ''' writers downcast Me according to PartTableId (Company to CompanyPart, Person to PersonPart,
    ''' User to UserPart, Group to GroupPart). PartTableId must therefore agree with the concrete
    ''' type, or the cast throws InvalidCastException.
    ''' </summary>
    <DebuggerDisplay("FormFieldId-{FormFieldId}; PartRecordId-{PartRecordId}; PartTableId-{PartTableId}; RecordId-{RecordId}; TableId-{TableId}; Order-{Order}; PartId-{PartId}; {FormattedDisplayName}")>
    Public MustInherit Class Part
        Inherits GartaNiaObject
        Implements IEquatable(Of Part)

#Region "Constants"

        ''' <summary>
        ''' Reserved FieldName of the built-in identity part. The copy-to-parent-file code maps a
        ''' part with this name and a FormFieldId at or below zero to the Distribution built-in
        ''' picker, and every other such part to OrganizationalUnit.
        ''' </summary>
        Public Const IDENTITY_FIELD_NAME As String = "Identity"
        ''' <summary>
        ''' Both built-in FormFieldIds are negative, so such parts take the FormFieldId &lt;= 0
        ''' branch of the copy and filter logic. The values -2 and -3 are also used by ALL_PARTS and
        ''' NOT_SHOW_RELATED_PROJECT_FORMFIELDID below, so a FormFieldId alone does not tell these
        ''' meanings apart.
        ''' </summary>
        Public Const IDENTITY_FORMFIELDID As Integer = -2
        Public Const ORGANIZATIONAL_UNIT_FIELD_NAME As String = "OrganizationalUnit"
        Public Const ORGANIZATIONAL_UNIT_FORMFIELDID As Integer = -3

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Friend, so code outside this assembly gets instances through CreatePart,
        ''' ConvertGroupToPart or the XML readers. The provider goes to the base class, whose
        ''' Provider property every lazy loader, Save and Delete use.
        ''' </summary>
        Friend Sub New(provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Properties"
        ''' <summary>
        ''' PartId identifies the part row itself and is the only value Delete sends. RecordId and
        ''' TableId are serialized next to PartRecordId and PartTableId, but only the latter pair
        ''' feeds the lazy loaders, equality, hashing and the copy-to-parent keys.
        ''' </summary>
        Public Property PartId As Integer
        Public Property RecordId As Integer
        Public Property TableId As TableId


        ''' <summary>
        ''' The DisplayName setter stores values of any length without checking this limit.
        ''' </summary>
        Public Const DisplayNameMaxLength As Integer = 255
        Private _DisplayName As String
        ''' <summary>
        ''' Feeds UniqueKey and Equals; both XML writers emit it twice, as partName and as
        ''' displayName.
        ''' </summary>
        Public Property DisplayName As String
            Get
                Return _DisplayName
            End Get
            Set(value As String)
                _DisplayName = value
            End Set
        End Property

        Private _FormattedDisplayName As String
        ''' <summary>
        ''' Only company and person parts return the separately stored formatted name. Every other
        ''' PartTableId returns DisplayName, so a value set here is ignored by the getter for those
        ''' tables. Both XML writers emit the getter's result, so a user part writes its DisplayName
        ''' as formattedDisplayName.
        ''' </summary>
        Public Property FormattedDisplayName As String
            Get
                If PartTableId = TableId.Company OrElse PartTableId = TableId.Person Then
                    Return _FormattedDisplayName
                Else
                    Return _DisplayName
                End If
            End Get
            Set(value As String)
                _FormattedDisplayName = value
            End Set
        End Property

        Private _Position As String
        ''' <summary>
        ''' Written as the position attribute for person parts only.
        ''' </summary>
        Public Property ContactPosition As String
            Get
                Return _Position
            End Get
            Set(value As String)
                _Position = value
            End Set
        End Property


        Private _ContactTypeId As Integer
        Public Property ContactTypeId As Integer
            Get
                Return _ContactTypeId
            End Get
            Set(value As Integer)
                _ContactTypeId = value
            End Set
        End Property

        Private _ContactType As GartaNia.Fundamentals.Model.AddressBook.ContactType
        Public Property ContactType As GartaNia.Fundamentals.Model.AddressBook.ContactType
            Get
                If _ContactType Is Nothing Then
                    If ContactTypeId = -1 Then
                        _ContactType = AddressBook.ContactType.Create(Provider)
                        _ContactType.ContactTypeId = -1
                        _ContactType.Description = Label.GetLabel("@General_VirtualCompany")
                    ElseIf ContactTypeId > 0 Then
                        _ContactType = AddressBook.ContactType.LoadById(Provider, _ContactTypeId)
                    End If
                End If
                Return _ContactType
            End Get
            Set(value As GartaNia.Fundamentals.Model.AddressBook.ContactType)
                _ContactType = value
            End Set
        End Property

        ''' <summary>
        ''' Public backing field that ToXml reads directly, so serializing does not trigger a load;
        ''' Nothing means not loaded yet.
        ''' </summary>
        Public _Phones As GartaNiaObjectList(Of Phone)
        Public Property Phones As GartaNiaObjectList(Of Phone)
            Get
                ' Loaded by PartTableId and PartRecordId, so both must be set before the first
                ' read. When the provider returns Nothing, an empty list is cached instead. The
                ' getter therefore never returns Nothing, and it does not query again until the
                ' property is set to Nothing.
                If _Phones Is Nothing Then
                    _Phones = Provider.Phone.LoadByParent(PartTableId, PartRecordId)
                End If
                If _Phones Is Nothing Then _Phones = New GartaNiaObjectList(Of Phone)

                Return _Phones
            End Get
            Set(value As GartaNiaObjectList(Of Phone))
                _Phones = value
            End Set
        End Property

        Public _Addresses As GartaNiaObjectList(Of Address)
        Public Property Addresses As GartaNiaObjectList(Of Address)
            Get
                ' Same lazy pattern as Phones: loaded once by PartTableId and PartRecordId, and
                ' replaced by an empty list when nothing comes back. Parts built by the
                ' three-argument FromXml start with a list already in place, so they never query
                ' the store here.
                If _Addresses Is Nothing Then
                    _Addresses = Provider.Address.LoadByParent(PartTableId, PartRecordId)
                End If
                If _Addresses Is Nothing Then _Addresses = New GartaNiaObjectList(Of Address)

                Return _Addresses
            End Get
            Set(value As GartaNiaObjectList(Of Address))
                _Addresses = value
            End Set
        End Property

        Public _EmailAddresses As GartaNiaObjectList(Of EmailAddress)
        Public Property EmailAddresses As GartaNiaObjectList(Of EmailAddress)
            Get
                ' Same lazy pattern as Phones; the extra False argument is passed unchanged to the
                ' provider's LoadByParent. FromXml leaves this field Nothing when the XML had no
                ' emailAddresses element, so such parts still load on first read.
                If _EmailAddresses Is Nothing Then
                    _EmailAddresses = Provider.EmailAddress.LoadByParent(PartTableId, PartRecordId, False)
                End If
                If _EmailAddresses Is Nothing Then _EmailAddresses = New GartaNiaObjectList(Of EmailAddress)

                Return _EmailAddresses
            End Get
            Set(value As GartaNiaObjectList(Of EmailAddress))
                _EmailAddresses = value
            End Set
        End Property

        ''' <summary>
        ''' Not lazily loaded: it holds only what a caller or FromXml assigned, and ToXml nests it
        ''' only when set.
        ''' </summary>
        Private _PrimaryAddress As Address
        Public Property PrimaryAddress As Address
            Get
                Return _PrimaryAddress
            End Get
            Set(value As Address)
                _PrimaryAddress = value
            End Set
        End Property

        ''' <summary>
        ''' Reads Phones once to force the lazy load, then scans the cached field and returns the
        ''' first phone flagged Primary, or Nothing when no phone is. Phones never returns Nothing,
        ''' so the guard always passes.
        ''' </summary>
        Public ReadOnly Property PrimaryPhoneNumber As Phone
            Get
                If Phones IsNot Nothing Then
                    For Each currPhone In _Phones
                        If currPhone.Primary = True Then
                            Return currPhone
                        End If
                    Next
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Same approach as PrimaryPhoneNumber, applied to EmailAddresses.
        ''' </summary>
        Public ReadOnly Property PrimaryEmailAddress As EmailAddress
            Get
                If EmailAddresses IsNot Nothing Then
                    For Each currEmailAddress In _EmailAddresses
                        If currEmailAddress.Primary = True Then
                            Return currEmailAddress
                        End If
                    Next
                End If
                Return Nothing
            End Get
        End Property

        Private _ProfileId As Integer
        Public Property ProfileId As Integer
            Get
                Return _ProfileId
            End Get
            Set(value As Integer)
                _ProfileId = value
            End Set
        End Property

        Private _PropertyProfile As PropertyProfile
        ''' <summary>
        ''' Loaded on first read from ProfileId; a Nothing result is not cached, so the load repeats
        ''' on later reads. The setter keeps ProfileId in step (0 for Nothing), but setting
        ''' ProfileId directly does not clear a profile that is already loaded.
        ''' </summary>
        Public Property PropertyProfile As PropertyProfile
            Get
                If _PropertyProfile Is Nothing Then
                    _PropertyProfile = Provider.PropertyProfile.LoadById(_ProfileId)
                End If

                Return _PropertyProfile
            End Get
            Set(value As PropertyProfile)
                If value Is Nothing Then
                    _ProfileId = 0
                Else
                    _ProfileId = value.PropertyProfileId
                End If

                _PropertyProfile = value
            End Set
        End Property

        ''' <summary>
        ''' PartTableId selects the subtype branches in the XML writers and in FormattedDisplayName.
        ''' Together with PartRecordId it forms the key for the lazy loaders, equality and the
        ''' copy-to-parent dictionaries.
        ''' </summary>
        Public Property PartTableId As TableId
        Public Property PartRecordId As Integer

        Public Const ALL_PARTS As Integer = -2
        Public Const NOT_SHOW_RELATED_PROJECT_FORMFIELDID As Integer = -3

        ''' <summary>
        ''' Part of the Equals, GetHashCode and copy-to-parent keys; a value at or below zero marks
        ''' a built-in field in the copy and filter logic.
        ''' </summary>
        Public Property FormFieldId As Integer

        ''' <summary>The icon the user picked for the part instead of the default one (0 for none).</summary>
        Public Property AlteredByUser As Integer

        Private _FieldName As String
        ''' <summary>
        ''' The getter turns Nothing into an empty string, so callers can call ToLower or compare
        ''' without a null check; the setter stores Nothing as given.
        ''' </summary>
        Public Property FieldName As String
            Get
                If String.IsNullOrEmpty(_FieldName) Then
                    Return String.Empty
                Else
                    Return _FieldName
                End If
            End Get
            Set(value As String)
                _FieldName = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized only for company and person parts. Readers parse it as an integer converted
        ''' with CBool, and set it to False when the attribute is absent.
        ''' </summary>
        Public Property IsPrimary As Boolean

        Public Property ParentContactId As Integer

        Private Const DIVIDER_FOR_UNIQUE_KEY As String = "."
        ''' <summary>
        ''' The display name and PartRecordId joined with a dot: DisplayName "Acme" and PartRecordId
        ''' 42 give "Acme.42". A Nothing DisplayName gives ".42", because &amp; treats Nothing as an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property UniqueKey As String
            Get
                Return DisplayName & DIVIDER_FOR_UNIQUE_KEY & PartRecordId.ToString
            End Get
        End Property

        ''' <summary>
        ''' Splits at the last dot, so dots inside the name survive: "A.B. Ltd.42" gives "A.B. Ltd".
        ''' A key without a dot is returned whole, and Nothing or an empty key gives an empty
        ''' string.
        ''' </summary>
        Public Shared Function GetDisplayNameFromUniqueKey(key As String) As String
            If String.IsNullOrEmpty(key) Then Return String.Empty

            Dim endPositionOfDisplayName As Integer = key.LastIndexOf(DIVIDER_FOR_UNIQUE_KEY)
            If endPositionOfDisplayName >= 0 Then
                Return key.Substring(0, endPositionOfDisplayName)
            Else
                Return key
            End If
        End Function

        ''' <summary>
        ''' Compares the whole key with UniqueKey rather than searching inside it, so both the
        ''' display name and the record id must match; an empty or Nothing key always gives False.
        ''' </summary>
        Public Function IsKeyContaineRecordId(key As String) As Boolean
            If String.IsNullOrEmpty(key) Then Return False

            Return UniqueKey = key
        End Function

        ''' <summary>
        ''' Shared form of the same check; it also returns False when part is Nothing.
        ''' </summary>
        Public Shared Function IsKeyContaineRecordId(key As String, part As GartaNia.Fundamentals.Model.Part.Part) As Boolean
            If String.IsNullOrEmpty(key) OrElse part Is Nothing Then Return False

            Return part.UniqueKey = key
        End Function
        ''' <summary>
        ''' A value of -1 means the icon has not been resolved yet; the loading getter replaces it
        ''' with a real id or with 0.
        ''' </summary>
        Private _IconId As Integer = -1
        ''' <summary>
        ''' With loadIfNotLoaded True (the default), an unresolved id comes from the Company or
        ''' Person of a CompanyPart or PersonPart, falling back to the ContactType's company or
        ''' person icon id. Anything still -1 becomes 0 and is cached, so the lookup runs once. With
        ''' False the raw value, possibly -1, is returned. The setter ignores the argument and
        ''' stores the value directly, so setting -1 makes the next loading read look the id up
        ''' again.
        ''' </summary>
        Public Property IconId(Optional loadIfNotLoaded As Boolean = True) As Integer
            Get
                If loadIfNotLoaded Then
                    If _IconId = -1 Then
                        If TypeOf Me Is CompanyPart Then
                            If CType(Me, CompanyPart).Company IsNot Nothing Then
                                _IconId = CType(Me, CompanyPart).Company.IconId
                            ElseIf ContactType IsNot Nothing Then
                                _IconId = ContactType.CompanyIconId
                            End If
                        ElseIf TypeOf Me Is PersonPart Then
                            If CType(Me, PersonPart).Person IsNot Nothing Then
                                _IconId = CType(Me, PersonPart).Person.IconId
                            ElseIf ContactType IsNot Nothing Then
                                _IconId = ContactType.PersonIconId
                            End If
                        End If
                    End If
                    If _IconId = -1 Then _IconId = 0
                End If
                Return _IconId
            End Get
            Set(value As Integer)
                _IconId = value
            End Set
        End Property

        Private _Icon As GartaNia.Fundamentals.Model.Icon.Icon
        ''' <summary>
        ''' Loaded only when IconId resolves above zero. The provider is passed to Icon.LoadById
        ''' only when it is the database provider; otherwise Nothing is passed. If no icon comes
        ''' back, a new icon from Icon.Create is cached instead, so once the id was positive the
        ''' property never returns Nothing. The result stays cached when IconId later changes.
        ''' </summary>
        Public ReadOnly Property Icon As GartaNia.Fundamentals.Model.Icon.Icon
            Get
                If _Icon Is Nothing AndAlso IconId() > 0 Then
                    Dim databaseProvider As Provider
                    If TypeOf Me.Provider Is GartaNia.Fundamentals.Model.Providers.Database.Provider Then
                        databaseProvider = Me.Provider
                    Else
                        databaseProvider = Nothing
                    End If
                    _Icon = GartaNia.Fundamentals.Model.Icon.Icon.LoadById(databaseProvider, IconId(), True)
                    If _Icon Is Nothing Then
                        _Icon = GartaNia.Fundamentals.Model.Icon.Icon.Create(Provider)
                    End If
                End If
                Return _Icon
            End Get
        End Property

        ''' <summary>
        ''' Sort key for the copy-to-parent logic, which sorts the document parts ascending by it.
        ''' </summary>
        Public Property Order As Integer

        Public Property ShortcutContactTypeList As String

        Public Property FieldLabel As String

        Public Property SortingType As Integer

        Private _ContactListName As String
        ''' <summary>
        ''' On first read, takes the Description of the contact type of the part's Company or
        ''' Person. When a link in that chain is Nothing, or the part is neither a CompanyPart nor a
        ''' PersonPart, an empty string is cached, so later reads do not retry even if the contact
        ''' becomes available.
        ''' </summary>
        Public Property ContactListName As String
            Get
                If _ContactListName Is Nothing Then

                    If TypeOf Me Is CompanyPart Then
                        If CType(Me, CompanyPart).Company IsNot Nothing AndAlso CType(Me, CompanyPart).Company.ContactType IsNot Nothing Then
                            _ContactListName = CType(Me, CompanyPart).Company.ContactType.Description
                        End If
                    ElseIf TypeOf Me Is PersonPart Then
                        If CType(Me, PersonPart).Person IsNot Nothing AndAlso CType(Me, PersonPart).Person.ContactType IsNot Nothing Then
                            _ContactListName = CType(Me, PersonPart).Person.ContactType.Description
                        End If
                    End If


                    If _ContactListName Is Nothing Then _ContactListName = String.Empty
                End If

                Return _ContactListName
            End Get
            Set(value As String)
                _ContactListName = value
            End Set
        End Property

        Private _PrimaryAddressInfo As String
        ''' <summary>
        ''' Computed once like ContactListName: the AddressDisplay of the contact's PrimaryAddress,
        ''' or an empty string. The contact must also have a ContactType, so a contact with a
        ''' primary address but no contact type yields an empty string. The property is read-only,
        ''' so the cached text cannot be reset from outside.
        ''' </summary>
        Public ReadOnly Property PrimaryAddressInfo As String
            Get
                If _PrimaryAddressInfo Is Nothing Then

                    If TypeOf Me Is CompanyPart Then
                        If CType(Me, CompanyPart).Company IsNot Nothing AndAlso CType(Me, CompanyPart).Company.ContactType IsNot Nothing Then
                            If CType(Me, CompanyPart).Company.PrimaryAddress IsNot Nothing Then
                                _PrimaryAddressInfo = CType(Me, CompanyPart).Company.PrimaryAddress.AddressDisplay
                            End If
                        End If
                    ElseIf TypeOf Me Is PersonPart Then
                        If CType(Me, PersonPart).Person IsNot Nothing AndAlso CType(Me, PersonPart).Person.ContactType IsNot Nothing Then
                            If CType(Me, PersonPart).Person.PrimaryAddress IsNot Nothing Then
                                _PrimaryAddressInfo = CType(Me, PersonPart).Person.PrimaryAddress.AddressDisplay
                            End If
                        End If
                    End If

                    If _PrimaryAddressInfo Is Nothing Then _PrimaryAddressInfo = String.Empty
                End If

                Return _PrimaryAddressInfo
            End Get
        End Property

        Private _Tag As Object

        ''' <summary>
        ''' A slot for the caller that no method in this class reads or serializes.
        ''' </summary>
        Public Property Tag As Object
            Get
                Return _Tag
            End Get
            Set(value As Object)
                _Tag = value
            End Set
        End Property


        Public Property SynchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource

        Public Const SynchronizeIdentifierMaxLength As Integer = 255
        Public Property SynchronizeIdentifier As String

        ''' <summary>
        ''' Every writer emits it; readers set it only when the attribute is present.
        ''' </summary>
        Public Property ModificationDate As DateTime


        ''' <summary>
        ''' Localization, Language and ValidationType travel only through ToXml and the FromXml
        ''' overloads, never through the _Basic pair.
        ''' </summary>
        Public Property Localization As String
        ''' <summary>
        ''' The -1 default here and on ValidationType survives an XML read when the attribute is
        ''' missing, because readers assign these only when present.
        ''' </summary>
        Public Property Language As Integer = -1
        ''' <summary>
        ''' Written as its integer value and cast back on read; CType accepts any integer, so an
        ''' unknown number still becomes a value of this enum without error.
        ''' </summary>
        Public Property AddressFormatType As GartaNia.Fundamentals.Enums.AddressFormatType = GartaNia.Fundamentals.Enums.AddressFormatType.Undefined


        ''' <summary>
        ''' Both ids are written by every XML writer and read back only when present.
        ''' </summary>
        Public Property AddressTypeId As Integer
        Public Property AddressSourceContactId As Integer


        Public Property ValidationType As Integer = -1

#End Region

#Region "Methodes"
        ''' <summary>
        ''' Shadows rather than overrides the base Clone, so it runs only when called through a
        ''' Part-typed reference. It casts the base copy back to Part; the base class decides how
        ''' deep the copy goes.
        ''' </summary>
        Public Shadows Function Clone() As GartaNia.Fundamentals.Model.Part.Part
            Return CType(MyBase.Clone, GartaNia.Fundamentals.Model.Part.Part)
        End Function

        ''' <summary>
        ''' Joins idList with commas, e.g. {3, 17, 42} becomes "3,17,42" once the trailing comma is
        ''' trimmed, joins fieldList the same way, and hands both strings to the provider. An empty
        ''' idList gives an empty string. idList and fieldList must not be Nothing, because both are
        ''' enumerated without a check.
        ''' </summary>
        Public Shared Function LoadByIdListFieldNameList(ByVal provider As Provider, tableId As TableId, idList As List(Of Integer), fieldList As List(Of String)) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim idString As String = ""
            For Each currId As Integer In idList
                idString = idString & currId.ToString & ","
            Next
            idString = idString.Trim(",".ToCharArray)

            Dim resultFieldList As String = String.Join(",", fieldList.ToArray)

            Return provider.Part.LoadByIdListFieldNameList(tableId, idString, resultFieldList)

        End Function

        ''' <summary>
        ''' Loads the parts whose parent is recordId in tableId. A web service provider is cloned
        ''' and the clone does the load; other providers are used as passed. The returned list is
        ''' never Nothing, because an empty list replaces a missing one.
        ''' </summary>
        Public Shared Function LoadByParent(provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId, Optional ByVal loadAllData As Boolean = False, Optional ByVal loadContactData As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim retVal As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part) = Nothing
            Dim mProvider As Provider = Nothing

            If TypeOf provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                mProvider = CType(provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone
            Else
                mProvider = provider
            End If

            If mProvider IsNot Nothing Then
                retVal = mProvider.Part.LoadByParent(recordId, tableId, loadAllData, loadContactData)
            End If

            If mProvider IsNot Nothing Then mProvider.Dispose()
            mProvider = Nothing


            If retVal Is Nothing Then retVal = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
            ' Unless loadContactData is True, the phone and e-mail lists on each loaded person's
            ' or company's contact object are set to Nothing, so the returned contacts carry no
            ' contact data from this load. Parts of other types are left as returned.
            For Each currPart As GartaNia.Fundamentals.Model.Part.Part In retVal
                If TypeOf currPart Is PersonPart Then

                    If CType(currPart, PersonPart).Person IsNot Nothing AndAlso loadContactData = False Then
                        CType(currPart, PersonPart).Person.Phones = Nothing
                        CType(currPart, PersonPart).Person.EmailAddresses = Nothing
                    End If

                ElseIf TypeOf currPart Is CompanyPart Then
                    If CType(currPart, CompanyPart).Company IsNot Nothing AndAlso loadContactData = False Then
                        CType(currPart, CompanyPart).Company.Phones = Nothing
                        CType(currPart, CompanyPart).Company.EmailAddresses = Nothing
                    End If
                End If
            Next

            Return retVal
        End Function

        ''' <summary>
        ''' Checks the provider and forwards the list; the format of emailList is whatever the
        ''' provider's LoadByEmailList expects.
        ''' </summary>
        Public Shared Function LoadByEmailList(provider As Provider, ByVal emailList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Part.LoadByEmailList(emailList)
        End Function

        ''' <summary>
        ''' Forwards the search string and the searchUsingCPRService flag unchanged to the
        ''' provider's SearchAll.
        ''' </summary>
        Public Shared Function SearchAll(provider As Provider, ByVal searchString As String, Optional ByVal searchUsingCPRService As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Part.SearchAll(searchString, searchUsingCPRService)
        End Function

        ''' <summary>
        ''' Forwards both record and table pairs unchanged to the provider's Merge; nothing here
        ''' checks that source and destination differ.
        ''' </summary>
        Public Shared Sub Merge(provider As Provider, ByVal sourceRecordId As Integer, ByVal sourceTableId As TableId, ByVal destinationRecordId As Integer, ByVal destinationTableId As TableId)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Part.Merge(sourceRecordId, sourceTableId, destinationRecordId, destinationTableId)
        End Sub
        ''' <summary>
        ''' Deletes by PartId alone and leaves this object's fields as they were, so a caller
        ''' holding the instance must discard it.
        ''' </summary>
        Public Sub Delete()
            Provider.Part.Delete(PartId)
        End Sub

        ''' <summary>
        ''' Passes the whole object to the provider and returns its integer result, which is not
        ''' copied into PartId here.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.Part.Save(Me)
        End Function

        ''' <summary>
        ''' Maps a table to its concrete subtype; NemSms gives a DigitalPostShipmentPart. Every
        ''' other table returns Nothing, so callers must check the result. Only the provider is set,
        ''' so PartTableId and the other ids keep their defaults for the caller to fill in.
        ''' </summary>
        Public Shared Function CreatePart(provider As Provider, tableId As TableId) As GartaNia.Fundamentals.Model.Part.Part
            Select Case tableId
                Case tableId.Person
                    Return New PersonPart(provider)
                Case tableId.Company
                    Return New CompanyPart(provider)
                Case tableId.User
                    Return New UserPart(provider)
                Case tableId.Group
                    Return New GroupPart(provider)
                Case tableId.ContactPicker
                    Return New ContactPickerPart(provider)
                Case tableId.NemSms
                    Return New DigitalPostShipmentPart(provider)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Forwards partId to the provider's ResetAddressMergeProperties.
        ''' </summary>
        Public Shared Sub ResetAddressMergeProperties(provider As Provider, ByVal partId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Part.ResetAddressMergeProperties(partId)
        End Sub

        ''' <summary>
        ''' Forwards every argument unchanged to the provider's ReplaceResponsible and returns its
        ''' string result.
        ''' </summary>
        Public Shared Function ReplaceResponsible(provider As Provider, ByVal CasePickerId As Integer, ByVal DocumentPickerId As Integer, ByVal FoldersUpdate As Boolean, ByVal UserIdToChange As Integer, ByVal UserIdToChangeWith As Integer) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Part.ReplaceResponsible(CasePickerId, DocumentPickerId, FoldersUpdate, UserIdToChange, UserIdToChangeWith)
        End Function

        ''' <summary>
        ''' Writes the flat attribute set that FromXml_Basic reads back. MyBase.ToXml creates the
        ''' element, the common attributes are written, and the Select adds subtype attributes by
        ''' downcasting Me according to PartTableId. The element is then appended to parentElement
        ''' and returned. Unlike ToXml, it leaves out the nested lists and contacts, language,
        ''' validationType and localization.
        ''' </summary>
        Public Overrides Function ToXml_Basic(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "partId", PartId)
            SetAttribute(currentElement, "partName", DisplayName)
            SetAttribute(currentElement, "recordId", RecordId)
            SetAttribute(currentElement, "tableId", CInt(TableId))
            SetAttribute(currentElement, "partrecordId", PartRecordId)
            SetAttribute(currentElement, "parttableId", CInt(PartTableId))
            SetAttribute(currentElement, "formFieldId", FormFieldId)
            SetAttribute(currentElement, "fieldName", FieldName)
            SetAttribute(currentElement, "contactTypeId", ContactTypeId)
            SetAttribute(currentElement, "sortingType", SortingType)
            ' Repeats DisplayName; readers apply displayName after partName, so this value wins
            ' when both are present.
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "formattedDisplayName", FormattedDisplayName)

            ' Parts of tables outside these four, such as contact picker and NemSms parts, get
            ' only the common attributes.
            Select Case PartTableId
                Case TableId.Company
                    SetAttribute(currentElement, "addressBookId", CType(Me, CompanyPart).AddressBookId)
                    SetAttribute(currentElement, "disabled", CType(Me, CompanyPart).Disabled)
                    SetAttribute(currentElement, "isPrimary", IsPrimary)
                    SetAttribute(currentElement, "parentContactId", ParentContactId)
                Case TableId.Person
                    With CType(Me, PersonPart)
                        SetAttribute(currentElement, "firstName", .FirstName)
                        SetAttribute(currentElement, "lastName", .LastName)
                        ' companyName is written only when CompanyNameIsLoaded is True; readers
                        ' leave CompanyName unset when the attribute is missing.
                        If .CompanyNameIsLoaded Then SetAttribute(currentElement, "companyName", .CompanyName)
                        SetAttribute(currentElement, "position", ContactPosition)
                        SetAttribute(currentElement, "disabled", .Disabled)
                        SetAttribute(currentElement, "isPrimary", IsPrimary)
                        SetAttribute(currentElement, "parentContactId", ParentContactId)
                    End With

                Case TableId.User
                    SetAttribute(currentElement, "firstName", CType(Me, UserPart).FirstName)
                    SetAttribute(currentElement, "lastName", CType(Me, UserPart).LastName)
                    ' Disabled is nullable on UserPart; without a value the attribute is omitted
                    ' and readers leave Disabled unset.
                    If CType(Me, UserPart).Disabled.HasValue = True Then SetAttribute(currentElement, "disabled", CType(Me, UserPart).Disabled.Value)
                    SetAttribute(currentElement, "synchronizeSource", CInt(CType(Me, UserPart).SynchronizeSource))

                Case TableId.Group
                    With CType(Me, GroupPart)
                        SetAttribute(currentElement, "disabled", .Disabled)
                        SetAttribute(currentElement, "local", CInt(.Local))
                        SetAttribute(currentElement, "synchronizeSource", CInt(.SynchronizeSource))
                    End With

            End Select

            ' Uses the loading getter, so writing a part whose icon is unresolved may first query
            ' its Company, Person or ContactType.
            SetAttribute(currentElement, "iconId", IconId)
            SetAttribute(currentElement, "order", Order)
            SetAttribute(currentElement, "shortcutContactTypeList", ShortcutContactTypeList)
            SetAttribute(currentElement, "fieldLabel", FieldLabel)
            SetAttribute(currentElement, "addressFormatType", CInt(AddressFormatType))
            SetAttribute(currentElement, "addressTypeId", AddressTypeId)
            SetAttribute(currentElement, "addressSourceContactId", AddressSourceContactId)
            ' Reads the backing field rather than the property, so serializing does not compute
            ' the list name; the attribute is absent until ContactListName was read or set.
            If _ContactListName IsNot Nothing Then
                SetAttribute(currentElement, "contactListName", _ContactListName)
            End If
            SetAttribute(currentElement, "modificationDate", ModificationDate)
            parentElement.AppendChild(currentElement)
            Return currentElement

        End Function

        ''' <summary>
        ''' Reverses ToXml_Basic. The subtype is chosen by comparing the element's Name with the
        ''' class names PersonPart, CompanyPart, UserPart and GroupPart, so the element must carry
        ''' one of those names. Each attribute is applied only when present, except that Disabled
        ''' and IsPrimary become False for person and company parts when absent. A Nothing element
        ''' returns Nothing.
        ''' </summary>
        Public Shared Function FromXml_Basic(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As Part
            Dim resultPart As Part = Nothing
            'Part
            Dim localParentElement As System.Xml.XmlElement = parentElement
            If localParentElement IsNot Nothing Then

                Select Case localParentElement.Name
                    Case GetType(PersonPart).Name

                        resultPart = New PersonPart(provider)
                        With CType(resultPart, PersonPart)
                            If parentElement.Attributes("firstName") IsNot Nothing Then _
                                .FirstName = GetString(parentElement, "firstName")
                            If parentElement.Attributes("lastName") IsNot Nothing Then _
                                .LastName = GetString(parentElement, "lastName")
                            If parentElement.Attributes("parentContactId") IsNot Nothing Then _
                                .ParentContactId = GetInteger(parentElement, "parentContactId")
                            If parentElement.Attributes("position") IsNot Nothing Then _
                                .ContactPosition = GetString(parentElement, "position")
                            If parentElement.Attributes("disabled") IsNot Nothing Then
                                .Disabled = GetBoolean(parentElement, "disabled")
                            Else
                                .Disabled = False
                            End If
                            ' isPrimary is parsed as an integer and converted with CBool, so any
                            ' nonzero value means True.
                            If parentElement.Attributes("isPrimary") IsNot Nothing Then
                                .IsPrimary = CBool(GetInteger(parentElement, "isPrimary"))
                            Else
                                .IsPrimary = False
                            End If
                            If parentElement.Attributes("companyName") IsNot Nothing Then
                                .CompanyName = GetString(parentElement, "companyName")
                            End If
                        End With

                    Case GetType(CompanyPart).Name
                        resultPart = New CompanyPart(provider)
                        With CType(resultPart, CompanyPart)
                            If parentElement.Attributes("addressBookId") IsNot Nothing Then _
                                .AddressBookId = GetInteger(parentElement, "addressBookId")
                            If parentElement.Attributes("disabled") IsNot Nothing Then
                                .Disabled = GetBoolean(parentElement, "disabled")
                            Else
                                .Disabled = False
                            End If
                            If parentElement.Attributes("parentContactId") IsNot Nothing Then _
                                .ParentContactId = GetInteger(parentElement, "parentContactId")
                            If parentElement.Attributes("isPrimary") IsNot Nothing Then
                                .IsPrimary = CBool(GetInteger(parentElement, "isPrimary"))
                            Else
                                .IsPrimary = False
                            End If
                        End With

                    Case GetType(UserPart).Name

                        resultPart = New UserPart(provider)
                        With CType(resultPart, UserPart)
                            If parentElement.Attributes("firstName") IsNot Nothing Then _
                                .FirstName = GetString(parentElement, "firstName")
                            If parentElement.Attributes("lastName") IsNot Nothing Then _
                                .LastName = GetString(parentElement, "lastName")
                            If parentElement.Attributes("disabled") IsNot Nothing Then _
                                .Disabled = GetBoolean(parentElement, "disabled")
                            If parentElement.Attributes("synchronizeSource") IsNot Nothing Then _
                                .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), SynchronizeSource)
                        End With

                    Case GetType(GroupPart).Name

                        resultPart = New GroupPart(provider)
                        With CType(resultPart, GroupPart)
                            If parentElement.Attributes("disabled") IsNot Nothing Then _
                                .Disabled = GetBoolean(parentElement, "disabled")

                            If parentElement.Attributes("local") IsNot Nothing Then _
                                .Local = CType(GetInteger(parentElement, "local"), Users.Group.GroupTypes)
                            If parentElement.Attributes("synchronizeSource") IsNot Nothing Then _
                                .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), SynchronizeSource)
                        End With

                End Select

                'Read attributes
                If localParentElement.Attributes("partId") IsNot Nothing Then _
                    resultPart.PartId = GetInteger(parentElement, "partId")
                If localParentElement.Attributes("partName") IsNot Nothing Then _
                    resultPart.DisplayName = GetString(parentElement, "partName")
                If localParentElement.Attributes("recordId") IsNot Nothing Then _
                    resultPart.RecordId = GetInteger(parentElement, "recordId")
                If localParentElement.Attributes("tableId") IsNot Nothing Then _
                    resultPart.TableId = CType(GetInteger(parentElement, "tableId"), TableId)
                If localParentElement.Attributes("partrecordId") IsNot Nothing Then _
                    resultPart.PartRecordId = GetInteger(parentElement, "partrecordId")
                If localParentElement.Attributes("parttableId") IsNot Nothing Then _
                    resultPart.PartTableId = CType(GetInteger(parentElement, "parttableId"), TableId)
                If localParentElement.Attributes("formFieldId") IsNot Nothing Then _
                    resultPart.FormFieldId = GetInteger(parentElement, "formFieldId")
                If localParentElement.Attributes("fieldName") IsNot Nothing Then _
                    resultPart.FieldName = GetString(parentElement, "fieldName")
                If localParentElement.Attributes("contactTypeId") IsNot Nothing Then _
                    resultPart.ContactTypeId = GetInteger(parentElement, "contactTypeId")
                If localParentElement.Attributes("iconId") IsNot Nothing Then _
                    resultPart.IconId() = GetInteger(parentElement, "iconId")
                If localParentElement.Attributes("order") IsNot Nothing Then _
                    resultPart.Order = GetInteger(parentElement, "order")
                If localParentElement.Attributes("shortcutContactTypeList") IsNot Nothing Then _
                    resultPart.ShortcutContactTypeList = GetString(parentElement, "shortcutContactTypeList")
                If localParentElement.Attributes("fieldLabel") IsNot Nothing Then _
                    resultPart.FieldLabel = GetString(parentElement, "fieldLabel")
                If localParentElement.Attributes("sortingType") IsNot Nothing Then _
                    resultPart.SortingType = GetInteger(parentElement, "sortingType")
                If localParentElement.Attributes("addressFormatType") IsNot Nothing Then _
                    resultPart.AddressFormatType = CType(GetInteger(parentElement, "addressFormatType"), AddressFormatType)
                If localParentElement.Attributes("addressTypeId") IsNot Nothing Then _
                    resultPart.AddressTypeId = CInt(GetInteger(parentElement, "addressTypeId"))
                If localParentElement.Attributes("addressSourceContactId") IsNot Nothing Then _
                    resultPart.AddressSourceContactId = CInt(GetInteger(parentElement, "addressSourceContactId"))
                If localParentElement.Attributes("contactListName") IsNot Nothing Then _
                    resultPart.ContactListName = GetString(parentElement, "contactListName")

                ' Applied after partName, so displayName wins when both are present.
                If localParentElement.Attributes("displayName") IsNot Nothing Then _
                    resultPart.DisplayName = GetString(parentElement, "displayName")

                If localParentElement.Attributes("formattedDisplayName") IsNot Nothing Then _
                    resultPart.FormattedDisplayName = GetString(parentElement, "formattedDisplayName")

                If localParentElement.Attributes("modificationDate") IsNot Nothing Then _
                    resultPart.ModificationDate = GetDate(parentElement, "modificationDate")

                Return resultPart
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Two-argument variant of FromXml_Basic. childElement must not be Nothing, since its Name
        ''' is read without a check, and it must be named after one of the four subtypes. The
        ''' attributes from partId to contactTypeId, plus disabled and local for groups, are read
        ''' without a presence check, so every element is expected to carry them. This overload does
        ''' not read sortingType.
        ''' </summary>
        Public Shared Function FromXml_Basic(provider As Provider, childElement As System.Xml.XmlElement) As Part

            Dim resultPart As GartaNia.Fundamentals.Model.Part.Part = Nothing

            Select Case childElement.Name
                Case GetType(PersonPart).Name
                    resultPart = New PersonPart(provider)
                    With CType(resultPart, PersonPart)
                        If childElement.Attributes("firstName") IsNot Nothing Then _
                            .FirstName = GetString(childElement, "firstName")
                        If childElement.Attributes("lastName") IsNot Nothing Then _
                            .LastName = GetString(childElement, "lastName")
                        If childElement.Attributes("parentContactId") IsNot Nothing Then _
                            .ParentContactId = GetInteger(childElement, "parentContactId")
                        If childElement.Attributes("position") IsNot Nothing Then _
                            .ContactPosition = GetString(childElement, "position")
                        If childElement.Attributes("isPrimary") IsNot Nothing Then
                            .IsPrimary = CBool(GetInteger(childElement, "isPrimary"))
                        Else
                            .IsPrimary = False
                        End If
                        If childElement.Attributes("companyName") IsNot Nothing Then
                            .CompanyName = GetString(childElement, "companyName")
                        End If
                    End With

                Case GetType(CompanyPart).Name
                    resultPart = New CompanyPart(provider)
                    With CType(resultPart, CompanyPart)
                        If childElement.Attributes("parentContactId") IsNot Nothing Then _
                            .ParentContactId = GetInteger(childElement, "parentContactId")
                        If childElement.Attributes("isPrimary") IsNot Nothing Then
                            .IsPrimary = CBool(GetInteger(childElement, "isPrimary"))
                        Else
                            .IsPrimary = False
                        End If
                        ' AddressBookId is read without a presence check here, unlike in the
                        ' three-argument overload.
                        .AddressBookId = GetInteger(childElement, "addressBookId")
                    End With

                Case GetType(UserPart).Name
                    resultPart = New UserPart(provider)
                    With CType(resultPart, UserPart)
                        If childElement.Attributes("firstName") IsNot Nothing Then _
                            .FirstName = GetString(childElement, "firstName")
                        If childElement.Attributes("lastName") IsNot Nothing Then _
                            .LastName = GetString(childElement, "lastName")
                        If childElement.Attributes("disabled") IsNot Nothing Then _
                            .Disabled = GetBoolean(childElement, "disabled")

                    End With


                Case GetType(GroupPart).Name
                    resultPart = New GroupPart(provider)
                    With CType(resultPart, GroupPart)
                        .Disabled = GetBoolean(childElement, "disabled")
                        .Local = CType(GetInteger(childElement, "local"), GartaNia.Fundamentals.Model.Users.Group.GroupTypes)
                    End With


            End Select

            With resultPart
                .PartId = GetInteger(childElement, "partId")
                .DisplayName = GetString(childElement, "partName")
                .RecordId = GetInteger(childElement, "recordId")
                .TableId = CType(GetInteger(childElement, "tableId"), TableId)
                .PartRecordId = GetInteger(childElement, "partrecordId")
                .PartTableId = CType(GetInteger(childElement, "parttableId"), TableId)
                .FormFieldId = GetInteger(childElement, "formFieldId")
                .FieldName = GetString(childElement, "fieldName")
                .ContactTypeId = GetInteger(childElement, "contactTypeId")
                If childElement.Attributes("iconId") IsNot Nothing Then
                    ' The True argument has no effect on the setter; the value is stored as given.
                    .IconId(True) = GetInteger(childElement, "iconId")
                End If
                If childElement.Attributes("order") IsNot Nothing Then _
                    .Order = GetInteger(childElement, "order")
                If childElement.Attributes("shortcutContactTypeList") IsNot Nothing Then _
                    .ShortcutContactTypeList = GetString(childElement, "shortcutContactTypeList")
                If childElement.Attributes("fieldLabel") IsNot Nothing Then _
                    .FieldLabel = GetString(childElement, "fieldLabel")
                If childElement.Attributes("addressFormatType") IsNot Nothing Then _
                    .AddressFormatType = CType(GetInteger(childElement, "addressFormatType"), AddressFormatType)
                If childElement.Attributes("addressTypeId") IsNot Nothing Then _
                    .AddressTypeId = CType(GetInteger(childElement, "addressTypeId"), Integer)
                If childElement.Attributes("addressSourceContactId") IsNot Nothing Then _
                    .AddressSourceContactId = CType(GetInteger(childElement, "addressSourceContactId"), Integer)
                If childElement.Attributes("contactListName") IsNot Nothing Then _
                    .ContactListName = GetString(childElement, "contactListName")
                If childElement.Attributes("displayName") IsNot Nothing Then _
                    .DisplayName = GetString(childElement, "displayName")

                If childElement.Attributes("formattedDisplayName") IsNot Nothing Then _
                    .FormattedDisplayName = GetString(childElement, "formattedDisplayName")

                If childElement.Attributes("modificationDate") IsNot Nothing Then _
                    .ModificationDate = GetDate(childElement, "modificationDate")
            End With


            Return resultPart
        End Function

        ''' <summary>
        ''' Full serializer, read back by FromXml. Beyond the ToXml_Basic attributes, it writes
        ''' language, validationType and localization and nests the address, e-mail and phone lists
        ''' and the primary address when already loaded. For company and person parts it adds
        ''' identifiers and nested contact elements. As in ToXml_Basic, the Select downcasts Me by
        ''' PartTableId.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "partId", PartId)
            SetAttribute(currentElement, "partName", DisplayName)
            SetAttribute(currentElement, "recordId", RecordId)
            SetAttribute(currentElement, "tableId", CInt(TableId))
            SetAttribute(currentElement, "partrecordId", PartRecordId)
            SetAttribute(currentElement, "parttableId", CInt(PartTableId))
            SetAttribute(currentElement, "formFieldId", FormFieldId)
            SetAttribute(currentElement, "fieldName", FieldName)
            SetAttribute(currentElement, "contactTypeId", ContactTypeId)
            SetAttribute(currentElement, "sortingType", SortingType)
            SetAttribute(currentElement, "displayName", DisplayName)
            SetAttribute(currentElement, "formattedDisplayName", FormattedDisplayName)
            SetAttribute(currentElement, "language", Language)
            SetAttribute(currentElement, "validationType", ValidationType)


            ' The backing fields are tested so unloaded lists are not fetched just to be written.
            ' When the element is omitted, FromXml leaves e-mails and phones Nothing for lazy
            ' loading; a written empty list comes back as an empty list.
            If _Addresses IsNot Nothing Then _Addresses.ToXml(currentElement, "addresses")
            If _PrimaryAddress IsNot Nothing Then _PrimaryAddress.ToXml(currentElement, "primaryAddress")
            If _EmailAddresses IsNot Nothing Then _EmailAddresses.ToXml(currentElement, "emailAddresses")
            If _Phones IsNot Nothing Then _Phones.ToXml(currentElement, "phones")

            Select Case PartTableId
                Case TableId.Company
                    SetAttribute(currentElement, "addressBookId", CType(Me, CompanyPart).AddressBookId)
                    SetAttribute(currentElement, "contactPersonsCount", CType(Me, CompanyPart).ContactPersonsCount)
                    SetAttribute(currentElement, "disabled", CType(Me, CompanyPart).Disabled)
                    SetAttribute(currentElement, "isPrimary", IsPrimary)
                    SetAttribute(currentElement, "parentContactId", ParentContactId)
                    SetAttribute(currentElement, "cvr", CType(Me, CompanyPart).CVR)
                    SetAttribute(currentElement, "synchronizeSource", CInt(CType(Me, CompanyPart).SynchronizeSource))
                    SetAttribute(currentElement, "synchronizeIdentifier", CType(Me, CompanyPart).SynchronizeIdentifier)
                    ' The nested contact is written as a company element, which FromXml reads back
                    ' through Contact.FromXml.
                    If CType(Me, CompanyPart).Company IsNot Nothing Then CType(Me, CompanyPart).Company.ToXml(currentElement, "company")
                Case TableId.Person
                    With CType(Me, PersonPart)
                        SetAttribute(currentElement, "firstName", .FirstName)
                        SetAttribute(currentElement, "lastName", .LastName)
                        If .CompanyNameIsLoaded Then SetAttribute(currentElement, "companyName", .CompanyName)
                        ' companyPrimaryAddress follows the same loaded-only rule as companyName.
                        If .CompanyPrimaryAddressIsLoaded Then SetAttribute(currentElement, "companyPrimaryAddress", .CompanyPrimaryAddress)
                        SetAttribute(currentElement, "position", ContactPosition)
                        SetAttribute(currentElement, "disabled", .Disabled)
                        SetAttribute(currentElement, "isPrimary", IsPrimary)
                        SetAttribute(currentElement, "parentContactId", ParentContactId)
                        ' The person's company and the person itself are nested as primaryCompany
                        ' and person elements, which FromXml reassigns through AssignCompany and
                        ' AssignPerson.
                        If .Company IsNot Nothing Then .Company.ToXml(currentElement, "primaryCompany")
                        If .Person IsNot Nothing Then .Person.ToXml(currentElement, "person")
                        SetAttribute(currentElement, "cpr", .CPR)
                        SetAttribute(currentElement, "synchronizeSource", CInt(.SynchronizeSource))
                        SetAttribute(currentElement, "synchronizeIdentifier", .SynchronizeIdentifier)
                    End With

                Case TableId.User
                    SetAttribute(currentElement, "firstName", CType(Me, UserPart).FirstName)
                    SetAttribute(currentElement, "lastName", CType(Me, UserPart).LastName)
                    If CType(Me, UserPart).Disabled.HasValue = True Then SetAttribute(currentElement, "disabled", CType(Me, UserPart).Disabled.Value)
                    SetAttribute(currentElement, "synchronizeSource", CInt(CType(Me, UserPart).SynchronizeSource))

                Case TableId.Group
                    With CType(Me, GroupPart)
                        SetAttribute(currentElement, "disabled", .Disabled)
                        SetAttribute(currentElement, "local", CInt(.Local))
                        SetAttribute(currentElement, "synchronizeSource", CInt(.SynchronizeSource))
                    End With

            End Select


            SetAttribute(currentElement, "iconId", IconId)
            SetAttribute(currentElement, "order", Order)
            SetAttribute(currentElement, "shortcutContactTypeList", ShortcutContactTypeList)
            SetAttribute(currentElement, "fieldLabel", FieldLabel)
            SetAttribute(currentElement, "addressFormatType", CInt(AddressFormatType))
            SetAttribute(currentElement, "addressTypeId", AddressTypeId)
            SetAttribute(currentElement, "addressSourceContactId", AddressSourceContactId)
            If _ContactListName IsNot Nothing Then
                SetAttribute(currentElement, "contactListName", _ContactListName)
            End If
            SetAttribute(currentElement, "modificationDate", ModificationDate)
            SetAttribute(currentElement, "localization", Localization)
            parentElement.AppendChild(currentElement)
            Return currentElement

        End Function

        ''' <summary>
        ''' This method tries to generate user friendly XML for the inherited part type.
        ''' </summary>
        ''' <remarks>
        ''' 1. No user friendliness is defined on this level for variables available for users.
        ''' 2. Provider. Note that this property is never part of XML.
        ''' </remarks>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            ' Produces exactly the ToXml output, so FromUserFriendlyXmlVersion1_0 can read it back
            ' with FromXml.
            Return ToXml(parentElement)
        End Function

        ''' <summary>
        ''' Reverses ToXml. The subtype is chosen by the element Name, as in FromXml_Basic. Nested
        ''' contacts are parsed inside Try blocks whose exceptions are discarded, so a malformed
        ''' contact leaves the part without it instead of failing the whole read. The nested lists
        ''' are restored afterwards, then the common attributes, several of them without a presence
        ''' check.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As Part
            Dim resultPart As Part = Nothing
            'Part
            Dim LocalParentElement As System.Xml.XmlElement = parentElement
            If LocalParentElement IsNot Nothing Then

                Select Case LocalParentElement.Name
                    Case GetType(PersonPart).Name
                        resultPart = New PersonPart(provider)
                        With CType(resultPart, PersonPart)

                            .FirstName = GetString(parentElement, "firstName")
                            .LastName = GetString(parentElement, "lastName")
                            If parentElement.Attributes("parentContactId") IsNot Nothing Then _
                                .ParentContactId = GetInteger(parentElement, "parentContactId")

                            .ContactPosition = GetString(parentElement, "position")
                            If parentElement.Attributes("disabled") IsNot Nothing Then
                                .Disabled = GetBoolean(parentElement, "disabled")
                            Else
                                .Disabled = False
                            End If
                            If parentElement.Attributes("isPrimary") IsNot Nothing Then
                                .IsPrimary = CBool(GetInteger(parentElement, "isPrimary"))
                            Else
                                .IsPrimary = False
                            End If

                            If parentElement.Attributes("companyPrimaryAddress") IsNot Nothing Then
                                .CompanyPrimaryAddress = GetString(parentElement, "companyPrimaryAddress")
                            End If
                            If parentElement.Attributes("companyName") IsNot Nothing Then
                                .CompanyName = GetString(parentElement, "companyName")
                            End If

                            ' The XmlNode indexer returns the first child element named
                            ' primaryCompany, or Nothing when there is none.
                            If parentElement("primaryCompany") IsNot Nothing Then
                                Try
                                    .AssignCompany(CType(GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(provider, parentElement, "primaryCompany"), AddressBook.Company))
                                Catch ex As Exception

                                End Try
                            End If

                            If parentElement("person") IsNot Nothing Then
                                Try
                                    .AssignPerson(CType(GartaNia.Fundamentals.Model.AddressBook.Person.FromXml(provider, parentElement, "person"), AddressBook.Person))
                                Catch ex As Exception

                                End Try
                            End If

                            If parentElement.Attributes("cpr") IsNot Nothing Then
                                .CPR = GetString(parentElement, "cpr")
                            End If

                            If parentElement.Attributes("synchronizeIdentifier") IsNot Nothing Then
                                .SynchronizeIdentifier = GetString(parentElement, "synchronizeIdentifier")

                            End If
                            If parentElement.Attributes("synchronizeSource") IsNot Nothing Then _
                                .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), SynchronizeSource)

                        End With

                    Case GetType(CompanyPart).Name

                        resultPart = New CompanyPart(provider)
                        With CType(resultPart, CompanyPart)
                            If parentElement.Attributes("addressBookId") IsNot Nothing Then _
                                .AddressBookId = GetInteger(parentElement, "addressBookId")
                            ' Wrapped in Try so that a missing or unreadable contactPersonsCount
                            ' leaves the count at its default.
                            Try
                                .ContactPersonsCount = GetInteger(parentElement, "contactPersonsCount")
                            Catch ex As Exception

                            End Try

                            If parentElement.Attributes("disabled") IsNot Nothing Then
                                .Disabled = GetBoolean(parentElement, "disabled")
                            Else
                                .Disabled = False
                            End If
                            If parentElement.Attributes("parentContactId") IsNot Nothing Then _
                                .ParentContactId = GetInteger(parentElement, "parentContactId")
                            If parentElement.Attributes("isPrimary") IsNot Nothing Then
                                .IsPrimary = CBool(GetInteger(parentElement, "isPrimary"))
                            Else
                                .IsPrimary = False
                            End If

                            ' GetElementsByTagName returns an empty list rather than Nothing and
                            ' searches all descendants, so this branch runs for every company
                            ' part. When no company element exists, the outcome depends on
                            ' Contact.FromXml, and any exception it throws is discarded.
                            If parentElement.GetElementsByTagName("company") IsNot Nothing Then
                                Try
                                    .Company = CType(GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(provider, parentElement, "company"), AddressBook.Company)
                                Catch ex As Exception

                                End Try
                            End If

                            If parentElement.Attributes("synchronizeIdentifier") IsNot Nothing Then
                                .SynchronizeIdentifier = GetString(parentElement, "synchronizeIdentifier")
                            End If
                            If parentElement.Attributes("synchronizeSource") IsNot Nothing Then
                                .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), GartaNia.Fundamentals.Enums.SynchronizeSource)
                            End If
                            If parentElement.Attributes("cvr") IsNot Nothing Then
                                .CVR = GetString(parentElement, "cvr")
                            End If
                        End With

                    Case GetType(UserPart).Name

                        resultPart = New UserPart(provider)
                        With CType(resultPart, UserPart)
                            ' firstName, lastName and synchronizeSource are read without a
                            ' presence check, unlike disabled.
                            .FirstName = GetString(parentElement, "firstName")
                            .LastName = GetString(parentElement, "lastName")
                            If parentElement.Attributes("disabled") IsNot Nothing Then _
                                .Disabled = GetBoolean(parentElement, "disabled")

                            .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), SynchronizeSource)
                        End With

                    Case GetType(GroupPart).Name

                        resultPart = New GroupPart(provider)
                        With CType(resultPart, GroupPart)
                            If parentElement.Attributes("disabled") IsNot Nothing Then _
                                .Disabled = GetBoolean(parentElement, "disabled")
                            If parentElement.Attributes("local") IsNot Nothing Then _
                                .Local = CType(GetInteger(parentElement, "local"), Users.Group.GroupTypes)
                            If parentElement.Attributes("synchronizeSource") IsNot Nothing Then _
                                .SynchronizeSource = CType(GetInteger(parentElement, "synchronizeSource"), SynchronizeSource)
                        End With
                End Select

                'Read attributes
                resultPart._PrimaryAddress = GartaNia.Fundamentals.Model.Users.Address.FromXml(provider, LocalParentElement, "primaryAddress")
                ' Addresses always end up as a list, empty when the element is absent, so a part
                ' read here never loads its addresses from the provider.
                resultPart._Addresses = GartaNiaObjectList(Of Address).FromXml(provider.Address, LocalParentElement, "addresses")
                If resultPart._Addresses Is Nothing Then
                    resultPart._Addresses = New GartaNiaObjectList(Of Address)
                End If
                resultPart._EmailAddresses = GartaNiaObjectList(Of EmailAddress).FromXml(provider.EmailAddress, LocalParentElement, "emailAddresses")
                ' E-mail addresses become an empty list only when a direct child element named
                ' emailAddresses exists. Otherwise the field stays Nothing and the getter loads
                ' from the provider on first read.
                If resultPart._EmailAddresses Is Nothing AndAlso
                        LocalParentElement.ChildNodes IsNot Nothing AndAlso
                            LocalParentElement.ChildNodes.Count > 0 Then
                    For Each currChild As System.Xml.XmlElement In LocalParentElement.ChildNodes
                        If currChild.Name = "emailAddresses" Then
                            resultPart._EmailAddresses = New GartaNiaObjectList(Of EmailAddress)
                        End If
                    Next
                End If
                ' Phones follow the same rule as e-mail addresses.
                resultPart._Phones = GartaNiaObjectList(Of Phone).FromXml(provider.Phone, LocalParentElement, "phones")
                If resultPart._Phones Is Nothing AndAlso
                        LocalParentElement.ChildNodes IsNot Nothing AndAlso
                            LocalParentElement.ChildNodes.Count > 0 Then
                    For Each currChild As System.Xml.XmlElement In LocalParentElement.ChildNodes
                        If currChild.Name = "phones" Then
                            resultPart._Phones = New GartaNiaObjectList(Of Phone)
                        End If
                    Next
                End If
                ' The attributes from partId to contactTypeId are read without a presence check;
                ' ToXml always writes them.
                resultPart.PartId = GetInteger(LocalParentElement, "partId")
                resultPart.DisplayName = GetString(LocalParentElement, "partName")
                resultPart.RecordId = GetInteger(LocalParentElement, "recordId")
                resultPart.TableId = CType(GetInteger(LocalParentElement, "tableId"), TableId)
                resultPart.PartRecordId = GetInteger(LocalParentElement, "partrecordId")
                resultPart.PartTableId = CType(GetInteger(LocalParentElement, "parttableId"), TableId)
                resultPart.FormFieldId = GetInteger(LocalParentElement, "formFieldId")
                resultPart.FieldName = GetString(LocalParentElement, "fieldName")
                resultPart.ContactTypeId = GetInteger(LocalParentElement, "contactTypeId")
                If LocalParentElement.Attributes("iconId") IsNot Nothing Then
                    ' Stored raw through the setter; without the attribute the icon is resolved
                    ' lazily later.
                    resultPart.IconId() = GetInteger(LocalParentElement, "iconId")
                End If
                If LocalParentElement.Attributes("order") IsNot Nothing Then _
                    resultPart.Order = GetInteger(LocalParentElement, "order")
                If LocalParentElement.Attributes("shortcutContactTypeList") IsNot Nothing Then _
                    resultPart.ShortcutContactTypeList = GetString(LocalParentElement, "shortcutContactTypeList")
                If LocalParentElement.Attributes("fieldLabel") IsNot Nothing Then _
                    resultPart.FieldLabel = GetString(LocalParentElement, "fieldLabel")
                If LocalParentElement.Attributes("sortingType") IsNot Nothing Then _
                    resultPart.SortingType = GetInteger(LocalParentElement, "sortingType")
                If LocalParentElement.Attributes("addressFormatType") IsNot Nothing Then _
                    resultPart.AddressFormatType = CType(GetInteger(LocalParentElement, "addressFormatType"), AddressFormatType)
                If LocalParentElement.Attributes("addressTypeId") IsNot Nothing Then _
                    resultPart.AddressTypeId = CInt(GetInteger(LocalParentElement, "addressTypeId"))
                If LocalParentElement.Attributes("addressSourceContactId") IsNot Nothing Then _
                    resultPart.AddressSourceContactId = CInt(GetInteger(LocalParentElement, "addressSourceContactId"))
                If LocalParentElement.Attributes("contactListName") IsNot Nothing Then _
                    resultPart.ContactListName = GetString(LocalParentElement, "contactListName")
                ' Applied after partName, so displayName wins.
                If LocalParentElement.Attributes("displayName") IsNot Nothing Then _
                    resultPart.DisplayName = GetString(LocalParentElement, "displayName")
                If LocalParentElement.Attributes("formattedDisplayName") IsNot Nothing Then _
                    resultPart.FormattedDisplayName = GetString(LocalParentElement, "formattedDisplayName")

                If LocalParentElement.Attributes("modificationDate") IsNot Nothing Then _
                    resultPart.ModificationDate = GetDate(LocalParentElement, "modificationDate")
                If LocalParentElement.Attributes("localization") IsNot Nothing Then _
                    resultPart.Localization = GetString(LocalParentElement, "localization")
                If LocalParentElement.Attributes("language") IsNot Nothing Then _
                    resultPart.Language = GetInteger(LocalParentElement, "language")
                If LocalParentElement.Attributes("validationType") IsNot Nothing Then _
                    resultPart.ValidationType = GetInteger(LocalParentElement, "validationType")
                Return resultPart
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Two-argument variant of FromXml that reads only attributes. Unlike the three-argument
        ''' overload, it restores no address, e-mail or phone lists and no primary address, and it
        ''' does not read sortingType. For person and company parts it skips disabled and the
        ''' synchronize attributes. childElement must be non-Nothing and named after one of the four
        ''' subtypes.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, childElement As System.Xml.XmlElement) As Part

            Dim resultPart As GartaNia.Fundamentals.Model.Part.Part = Nothing

            Select Case childElement.Name
                Case GetType(PersonPart).Name
                    resultPart = New PersonPart(provider)
                    With CType(resultPart, PersonPart)
                        .FirstName = GetString(childElement, "firstName")
                        .LastName = GetString(childElement, "lastName")
                        If childElement.Attributes("parentContactId") IsNot Nothing Then _
                            .ParentContactId = GetInteger(childElement, "parentContactId")
                        .ContactPosition = GetString(childElement, "position")

                        If childElement.Attributes("isPrimary") IsNot Nothing Then
                            .IsPrimary = CBool(GetInteger(childElement, "isPrimary"))
                        Else
                            .IsPrimary = False
                        End If
                        If childElement.Attributes("companyName") IsNot Nothing Then
                            .CompanyName = GetString(childElement, "companyName")
                        End If

                        ' Nested contacts are parsed as in the three-argument overload, with
                        ' exceptions discarded.
                        If childElement("primaryCompany") IsNot Nothing Then
                            Try
                                .AssignCompany(CType(GartaNia.Fundamentals.Model.AddressBook.Contact.FromXml(provider, childElement, "primaryCompany"), AddressBook.Company))
                            Catch ex As Exception

                            End Try
                        End If

                        If childElement("person") IsNot Nothing Then
                            Try
                                .AssignPerson(CType(GartaNia.Fundamentals.Model.AddressBook.Person.FromXml(provider, childElement, "person"), AddressBook.Person))
                            Catch ex As Exception

                            End Try
                        End If
                        If childElement.Attributes("cpr") IsNot Nothing Then
                            .CPR = GetString(childElement, "cpr")
                        End If

                    End With


                Case GetType(CompanyPart).Name
                    resultPart = New CompanyPart(provider)

                    If childElement.Attributes("parentContactId") IsNot Nothing Then _
                        CType(resultPart, CompanyPart).ParentContactId = GetInteger(childElement, "parentContactId")
                    If childElement.Attributes("isPrimary") IsNot Nothing Then
                        CType(resultPart, CompanyPart).IsPrimary = CBool(GetInteger(childElement, "isPrimary"))
                    Else
                        CType(resultPart, CompanyPart).IsPrimary = False
                    End If
                    CType(resultPart, CompanyPart).AddressBookId = GetInteger(childElement, "addressBookId")
                    Try
                        CType(resultPart, CompanyPart).ContactPersonsCount = GetInteger(childElement, "contactPersonsCount")
                    Catch ex As Exception

                    End Try

                    If childElement.Attributes("cvr") IsNot Nothing Then
                        CType(resultPart, CompanyPart).CVR = GetString(childElement, "cvr")
                    End If

                Case GetType(UserPart).Name

                    resultPart = New UserPart(provider)

                    CType(resultPart, UserPart).FirstName = GetString(childElement, "firstName")
                    CType(resultPart, UserPart).LastName = GetString(childElement, "lastName")
                    If childElement.Attributes("disabled") IsNot Nothing Then _
                        CType(resultPart, UserPart).Disabled = GetBoolean(childElement, "disabled")


                Case GetType(GroupPart).Name

                    resultPart = New GroupPart(provider)

                    With CType(resultPart, GroupPart)
                        .Disabled = GetBoolean(childElement, "disabled")
                        .Local = CType(GetInteger(childElement, "local"), GartaNia.Fundamentals.Model.Users.Group.GroupTypes)

                    End With


            End Select

            'Read attributes
            resultPart.PartId = GetInteger(childElement, "partId")
            resultPart.DisplayName = GetString(childElement, "partName")
            resultPart.RecordId = GetInteger(childElement, "recordId")
            resultPart.TableId = CType(GetInteger(childElement, "tableId"), TableId)
            resultPart.PartRecordId = GetInteger(childElement, "partrecordId")
            resultPart.PartTableId = CType(GetInteger(childElement, "parttableId"), TableId)
            resultPart.FormFieldId = GetInteger(childElement, "formFieldId")
            resultPart.FieldName = GetString(childElement, "fieldName")
            resultPart.ContactTypeId = GetInteger(childElement, "contactTypeId")
            If childElement.Attributes("iconId") IsNot Nothing Then
                resultPart.IconId() = GetInteger(childElement, "iconId")
            End If
            If childElement.Attributes("order") IsNot Nothing Then _
                resultPart.Order = GetInteger(childElement, "order")
            If childElement.Attributes("shortcutContactTypeList") IsNot Nothing Then _
                resultPart.ShortcutContactTypeList = GetString(childElement, "shortcutContactTypeList")
            If childElement.Attributes("fieldLabel") IsNot Nothing Then _
                resultPart.FieldLabel = GetString(childElement, "fieldLabel")
            If childElement.Attributes("addressFormatType") IsNot Nothing Then _
                resultPart.AddressFormatType = CType(GetInteger(childElement, "addressFormatType"), AddressFormatType)
            If childElement.Attributes("addressTypeId") IsNot Nothing Then _
                resultPart.AddressTypeId = CType(GetInteger(childElement, "addressTypeId"), Integer)
            If childElement.Attributes("addressSourceContactId") IsNot Nothing Then _
                resultPart.AddressSourceContactId = CType(GetInteger(childElement, "addressSourceContactId"), Integer)
            If childElement.Attributes("contactListName") IsNot Nothing Then _
                resultPart.ContactListName = GetString(childElement, "contactListName")
            If childElement.Attributes("displayName") IsNot Nothing Then _
                resultPart.DisplayName = GetString(childElement, "displayName")
            If childElement.Attributes("formattedDisplayName") IsNot Nothing Then _
                resultPart.FormattedDisplayName = GetString(childElement, "formattedDisplayName")

            If childElement.Attributes("modificationDate") IsNot Nothing Then _
                resultPart.ModificationDate = GetDate(childElement, "modificationDate")
            If childElement.Attributes("localization") IsNot Nothing Then _
                   resultPart.Localization = GetString(childElement, "localization")
            If childElement.Attributes("language") IsNot Nothing Then _
                   resultPart.Language = GetInteger(childElement, "language")

            If childElement.Attributes("validationType") IsNot Nothing Then _
                   resultPart.ValidationType = GetInteger(childElement, "validationType")

            Return resultPart
        End Function

        ''' <summary>
        ''' Dispatches on the format version. Only "1.0" is handled, and it reads the ToXml form.
        ''' Any other string, including Nothing, throws NotImplementedException naming the type and
        ''' the version.
        ''' </summary>
        Public Shared Function FromUserFriendlyXml(provider As Provider, currentElement As System.Xml.XmlElement, version As String) As Part

            Select Case version
                Case "1.0"
                    Return FromUserFriendlyXmlVersion1_0(provider, currentElement)
                Case Else
                    Throw New NotImplementedException("Parsing is not implemented for type """ & GetType(Part).Name & """ in  version " & version)
            End Select
        End Function

        ''' <summary>
        ''' Uses the two-argument FromXml, so nested lists in the element are ignored.
        ''' </summary>
        Protected Shared Function FromUserFriendlyXmlVersion1_0(provider As Provider, currentElement As System.Xml.XmlElement) As Part
            Return FromXml(provider, currentElement)
        End Function

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Two parts are equal when FormFieldId, PartTableId, PartRecordId and DisplayName all
        ''' match. DisplayName is compared with String.Equals, which is ordinal and case-sensitive,
        ''' so "Acme" and "ACME" differ. PartId, RecordId and TableId are not compared, so the same
        ''' link saved under different PartIds counts as equal.
        ''' </summary>
        Public Overloads Function Equals(otherPart As Part) As Boolean Implements IEquatable(Of Part).Equals
            If otherPart Is Nothing Then Return False
            If Me Is otherPart Then Return True

            Return FormFieldId.Equals(otherPart.FormFieldId) AndAlso PartTableId.Equals(otherPart.PartTableId) AndAlso _
                    PartRecordId.Equals(otherPart.PartRecordId) AndAlso DisplayName.Equals(otherPart.DisplayName)
        End Function

        ''' <summary>
        ''' XORs the three keys and leaves out DisplayName, so equal parts always hash alike, while
        ''' parts differing only in name collide. XOR is symmetric: for the same table, FormFieldId
        ''' 3 with PartRecordId 5 hashes like FormFieldId 5 with PartRecordId 3.
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            Return FormFieldId.GetHashCode Xor PartTableId.GetHashCode Xor PartRecordId.GetHashCode
        End Function

        ''' <summary>
        ''' Indexes parts by "table-record-formField", with the table as its integer value:
        ''' PartTableId 4, PartRecordId 42 and FormFieldId 7 give "4-42-7". Dictionary.Add throws
        ''' ArgumentException on a repeated key, so the list must not hold two parts with the same
        ''' triple. Nothing or an empty list gives an empty dictionary.
        ''' </summary>
        Private Shared Function ConvertListToDictionary(listOfParts As GartaNiaObjectList(Of Part)) As Dictionary(Of String, Part)
            Dim result As New Dictionary(Of String, Part)

            If listOfParts Is Nothing OrElse listOfParts.Count = 0 Then Return result

            For Each currPart In listOfParts
                Dim key As String = CType(currPart.PartTableId, Integer).ToString & "-" & currPart.PartRecordId.ToString & "-" & currPart.FormFieldId.ToString
                result.Add(key, currPart)
            Next

            Return result
        End Function

        ''' <summary>
        ''' True when the copy computation finds at least one part to copy and at least one picker
        ''' set to Ask. The core method empties the Ask list when nothing is to be copied, so Ask
        ''' pickers alone do not count. The controls dictionary is used as given and must not be
        ''' Nothing once a part is examined.
        ''' </summary>
        Public Shared Function GetNecessityAskAboutCopyPartsToParentFile(provider As Provider, document As Document, documentParts As GartaNiaObjectList(Of Part),
                                                           metaformXamlControlsDict As Dictionary(Of String, XamlControl),
                                                           parentFileParts As GartaNiaObjectList(Of Part)) As Boolean
            If document Is Nothing Then Return False

            If documentParts Is Nothing OrElse documentParts.Count = 0 Then Return False

            If document Is Nothing OrElse document.FileId <= 0 Then
                Return False
            End If

            Dim listPickersForAskAboutCopy As New List(Of GartaNia.Fundamentals.Model.Designer.XamlControl)
            GetCopyDocumentPartsToParentFile(provider, listPickersForAskAboutCopy, document, documentParts, metaformXamlControlsDict, parentFileParts)
            If listPickersForAskAboutCopy IsNot Nothing AndAlso listPickersForAskAboutCopy.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Loads the parent file of the document and the metaform controls of the document type's
        ''' design, then runs the core computation against the parent file's parts. parentFile is
        ''' assigned as soon as the file loads, even when Nothing is returned later. Any missing
        ''' prerequisite returns Nothing rather than an empty list.
        ''' </summary>
        Public Shared Function GetCopyDocumentPartsToParentFile(ByVal provider As Provider, document As Document, ByRef parentFile As File, copyPartsToParentFile As CopyPartsFromDocumentToParentFile) As List(Of Part)
            If document Is Nothing OrElse
                document.PartList Is Nothing OrElse
                document.PartList.Count = 0 OrElse
                document.FileId <= 0 OrElse
                document.DocumentType Is Nothing OrElse
                document.DocumentType.DesignId <= 0 Then
                Return Nothing
            End If

            parentFile = File.LoadById(provider, document.FileId, True)
            If parentFile Is Nothing Then Return Nothing

            Dim metaformXamlControlsDict As Dictionary(Of String, XamlControl) = Form.LoadAllXamlControlsByFormId(provider, document.DocumentType.DesignId)
            If metaformXamlControlsDict Is Nothing OrElse metaformXamlControlsDict.Count = 0 Then Return Nothing

            Dim listPickersForAskAboutCopy As New List(Of GartaNia.Fundamentals.Model.Designer.XamlControl)

            Dim parentFileParts As GartaNiaObjectList(Of Part) = parentFile.PartList
            Dim necessaryPartsForCopy As List(Of Part) = GetCopyDocumentPartsToParentFile(provider, listPickersForAskAboutCopy, document, document.PartList, metaformXamlControlsDict, parentFileParts)
            If necessaryPartsForCopy Is Nothing OrElse necessaryPartsForCopy.Count = 0 Then Return Nothing

            ' Only CopyButNotFromPickersAsk changes the result here, by removing the parts of Ask
            ' pickers. Every other value returns the full list, leaving any further choice to the
            ' caller.
            If copyPartsToParentFile = CopyPartsFromDocumentToParentFile.CopyButNotFromPickersAsk AndAlso
                listPickersForAskAboutCopy IsNot Nothing AndAlso
                listPickersForAskAboutCopy.Count > 0 Then

                FilterListCopyPartsToParentFile(necessaryPartsForCopy, listPickersForAskAboutCopy)
            End If

            Return necessaryPartsForCopy
        End Function


        ''' <summary>
        ''' Core of the copy decision. For each document part, in Order, it finds the part's picker
        ''' control, skips the part when the parent file already has it, and applies the picker's
        ''' CopyDocumentPartsToParent setting, falling back to the system setting for the part's
        ''' table. It returns the parts to copy, adds each picker whose effective setting is Ask to
        ''' listPickersForAskAboutCopy once, and returns Nothing when no part qualifies.
        ''' </summary>
        Private Shared Function GetCopyDocumentPartsToParentFile(provider As Provider, ByRef listPickersForAskAboutCopy As List(Of GartaNia.Fundamentals.Model.Designer.XamlControl),
                                                                 document As Document, documentParts As GartaNiaObjectList(Of Part),
                                                                 metaformXamlControlsDict As Dictionary(Of String, XamlControl),
                                                                 parentFileParts As GartaNiaObjectList(Of Part)) As List(Of Part)
            If document Is Nothing Then Return Nothing

            If documentParts Is Nothing OrElse documentParts.Count = 0 Then Return Nothing

            If document Is Nothing OrElse document.FileId <= 0 Then
                Return Nothing
            End If

            ' All three start at UseSystemSetting and are handed to
            ' Values.CopyDocumentPartsToParentGetAllSettings, which supplies the configured system
            ' values.
            Dim copyAllPartsFromPickersToParentFile As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting
            Dim copyAllPartsFromStandardPickersToParentFileInAdministratorMode As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting
            Dim copyAllPartsFromStandardPickersToParentFileInAnonymousMode As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting
            Values.CopyDocumentPartsToParentGetAllSettings(copyAllPartsFromPickersToParentFile, copyAllPartsFromStandardPickersToParentFileInAdministratorMode, copyAllPartsFromStandardPickersToParentFileInAnonymousMode)


            Dim parentFileDict As Dictionary(Of String, Part) = ConvertListToDictionary(parentFileParts)
            Dim necessaryPartsForCopy As New List(Of Part)
            If listPickersForAskAboutCopy Is Nothing Then listPickersForAskAboutCopy = New List(Of GartaNia.Fundamentals.Model.Designer.XamlControl)

            ' Sorts the caller's list in place, so the result and the Ask list follow Order, and
            ' documentParts stays sorted afterwards.
            documentParts.Sort("Order", ComponentModel.ListSortDirection.Ascending)

            For Each currPart In documentParts
                Dim ctrl As GartaNia.Fundamentals.Model.Designer.XamlControl = Nothing
                ' A part whose FieldName is not a control of this metaform is matched to a
                ' built-in picker only when its FormFieldId is zero or below. The Identity field
                ' goes to Distribution, and any other name, including an empty one, goes to
                ' OrganizationalUnit. Parts left without a control are skipped.
                If String.IsNullOrEmpty(currPart.FieldName) OrElse Not metaformXamlControlsDict.ContainsKey(currPart.FieldName) Then
                    If currPart.FormFieldId <= 0 Then
                        If currPart.FieldName <> IDENTITY_FIELD_NAME Then
                            ctrl = Form.FindBuiltInXamlControlInDictionary(metaformXamlControlsDict, Enums.Designer.BuiltInField.OrganizationalUnit)
                        ElseIf currPart.FieldName = IDENTITY_FIELD_NAME Then
                            ctrl = Form.FindBuiltInXamlControlInDictionary(metaformXamlControlsDict, Enums.Designer.BuiltInField.Distribution)
                        End If
                    End If
                    If ctrl Is Nothing Then Continue For
                End If
                ' Two keys are checked against the parent file: one with FormFieldId -1 and one
                ' with the part's own FormFieldId. For table 4, record 42 and field 7, the part is
                ' skipped when the parent has "4-42--1" or "4-42-7", so a parent part stored with
                ' FormFieldId -1 covers the record in every field.
                Dim partFullKey As String = CType(currPart.PartTableId, Integer).ToString & "-" & currPart.PartRecordId.ToString & "-" & (-1).ToString
                Dim partFormFieldIdKey As String = CType(currPart.PartTableId, Integer).ToString & "-" & currPart.PartRecordId.ToString & "-" & currPart.FormFieldId.ToString
                If parentFileDict.ContainsKey(partFullKey) = False AndAlso parentFileDict.ContainsKey(partFormFieldIdKey) = False Then

                    ' Still Nothing here means FieldName matched a metaform control directly, so
                    ' that control is taken.
                    If ctrl Is Nothing Then
                        If metaformXamlControlsDict.ContainsKey(currPart.FieldName) = False Then
                            Continue For
                        Else
                            ctrl = metaformXamlControlsDict(currPart.FieldName)
                        End If
                    End If

                    If ctrl IsNot Nothing Then
                        ' Only picker controls that support copying to the parent take part; any
                        ' other control, or a picker whose SupportCopyPartsToParent is False,
                        ' drops the part.
                        If TypeOf ctrl Is IXamlPartsPickers AndAlso CType(ctrl, IXamlPartsPickers).SupportCopyPartsToParent = True Then

                            ' The picker's own setting decides first. No skips the part, Ask
                            ' records the picker and still copies the part, and any value other
                            ' than UseSystemSetting copies it directly.
                            Select Case CType(ctrl, IXamlPartsPickers).CopyDocumentPartsToParent
                                Case SettingDropDownItemNew.No
                                    Continue For
                                Case SettingDropDownItemNew.Ask
                                    If listPickersForAskAboutCopy.Contains(ctrl) = False Then
                                        listPickersForAskAboutCopy.Add(ctrl)
                                    End If
                                Case SettingDropDownItemNew.UseSystemSetting
                                    Dim alwaysUseSystem As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting

                                    ' Person, company and contact parts use the general picker
                                    ' setting, user parts the administrator-mode setting and group
                                    ' parts the anonymous-mode setting; parts of any other table
                                    ' are skipped.
                                    Select Case currPart.PartTableId
                                        Case TableId.Person, TableId.Company, TableId.Contact
                                            alwaysUseSystem = copyAllPartsFromPickersToParentFile
                                        Case TableId.User
                                            alwaysUseSystem = copyAllPartsFromStandardPickersToParentFileInAdministratorMode
                                        Case TableId.Group
                                            alwaysUseSystem = copyAllPartsFromStandardPickersToParentFileInAnonymousMode
                                        Case Else
                                            Continue For
                                    End Select

                                    ' A system value of No skips the part, Ask records the picker
                                    ' and copies, and anything else copies.
                                    Select Case alwaysUseSystem
                                        Case SettingDropDownItemNew.No
                                            Continue For
                                        Case SettingDropDownItemNew.Ask
                                            If listPickersForAskAboutCopy.Contains(ctrl) = False Then
                                                listPickersForAskAboutCopy.Add(ctrl)
                                            End If
                                    End Select


                            End Select
                            necessaryPartsForCopy.Add(currPart)
                        End If
                    End If
                End If
            Next

            ' Clearing the Ask list when nothing qualifies keeps callers from asking about pickers
            ' that have no part to copy.
            If necessaryPartsForCopy Is Nothing OrElse necessaryPartsForCopy.Count = 0 Then
                listPickersForAskAboutCopy.Clear()
                Return Nothing
            End If

            Return necessaryPartsForCopy
        End Function

        ''' <summary>
        ''' Removes in place every part that belongs to a picker in listPickersForAskAboutCopy, plus
        ''' any Nothing entries, leaving the parts that are copied without asking. Nothing or empty
        ''' inputs leave the list as it is.
        ''' </summary>
        Public Shared Sub FilterListCopyPartsToParentFile(ByRef partsForCopyToParentFile As List(Of Part), listPickersForAskAboutCopy As List(Of GartaNia.Fundamentals.Model.Designer.XamlControl))
            If partsForCopyToParentFile Is Nothing OrElse partsForCopyToParentFile.Count = 0 OrElse
            listPickersForAskAboutCopy Is Nothing OrElse listPickersForAskAboutCopy.Count = 0 Then
                Return
            End If


            ' Walks backwards so RemoveAt does not shift the indexes still to visit: removing
            ' index 2 of 4 leaves indexes 0 and 1 where they were.
            For i = partsForCopyToParentFile.Count - 1 To 0 Step -1
                Dim currentPart As Part = partsForCopyToParentFile(i)

                If currentPart IsNot Nothing Then
                    ' Built-in parts, with FormFieldId zero or below, are removed when an Ask
                    ' picker is the built-in field they map to: Distribution for the Identity
                    ' field, OrganizationalUnit otherwise. Other parts are matched by
                    ' comparing the picker's BaseFieldAlias with the part's FieldName.
                    If currentPart.FormFieldId <= 0 Then
                        Dim askBuiltInField As Enums.Designer.BuiltInField = Enums.Designer.BuiltInField.OrganizationalUnit
                        If currentPart.FieldName = IDENTITY_FIELD_NAME Then askBuiltInField = Enums.Designer.BuiltInField.Distribution
                        If listPickersForAskAboutCopy.Exists(Function(ctrl As XamlControl) ctrl.BuiltInField = askBuiltInField) Then
                            partsForCopyToParentFile.RemoveAt(i)
                        End If
                    Else
                        ' Non-built-in parts are matched by exact string equality of FieldName
                        ' with the picker's BaseFieldAlias; a part with an empty FieldName is
                        ' kept.
                        If String.IsNullOrEmpty(currentPart.FieldName) = False AndAlso
                            listPickersForAskAboutCopy.Exists(Function(cntrl As XamlControl) cntrl.BaseFieldAlias = currentPart.FieldName) Then
                            partsForCopyToParentFile.RemoveAt(i)
                            Continue For
                        End If
                    End If
                Else
                    partsForCopyToParentFile.RemoveAt(i)
                End If

            Next

        End Sub

        Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
            If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
        End Sub

        ''' <summary>
        ''' Diagnostic text: a "Title: ...; Id: ..." line for the document, then one
        ''' Debug_GetPartToString line per part. A Nothing document gives "Document is null". The
        ''' parts are read through document.Parts(False, False, False) each time they are needed.
        ''' </summary>
        Public Shared Function Gebug_GetDocumentPartsToString(document As Model.Document) As String
            If document Is Nothing Then Return "Document is null"

            Dim sb As New StringBuilder
            sb.AppendLine(String.Format("Title: {0}; Id: {1}", document.Title, document.Id))

            If document.Parts(False, False, False) IsNot Nothing AndAlso document.Parts(False, False, False).Count > 0 Then
                For Each currPart As Part In document.Parts(False, False, False)
                    sb.AppendLine(Debug_GetPartToString(currPart))
                Next
            End If

            Return sb.ToString
        End Function

        ''' <summary>
        ''' String.Format prints PartTableId by its enum name, e.g. "PartTableId: Person;
        ''' PartRecordId: 42; FormFieldId: 7; Order: 1; DisplayName: Acme"; the display name is
        ''' appended only when it is not empty.
        ''' </summary>
        Public Shared Function Debug_GetPartToString(currPart As GartaNia.Fundamentals.Model.Part.Part) As String

            If currPart Is Nothing Then Return "Part is null"

            Dim str As String = String.Format("PartTableId: {0}; PartRecordId: {1}; FormFieldId: {2}; Order: {3}", currPart.PartTableId, currPart.PartRecordId, currPart.FormFieldId, currPart.Order)
            If String.IsNullOrEmpty(currPart.DisplayName) = False Then
                str = str & "; DisplayName: " & currPart.DisplayName
            End If
            Return str
        End Function

        ''' <summary>
        ''' One Debug_GetPartToString line per part, each ended by a line break; Nothing or an empty
        ''' list gives "Empty list".
        ''' </summary>
        Public Shared Function Debug_GetListOfPartsToString(parts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)) As String
            If parts Is Nothing OrElse parts.Count = 0 Then Return "Empty list"

            Dim sb As New StringBuilder

            For Each currPart As GartaNia.Fundamentals.Model.Part.Part In parts
                sb.AppendLine(Debug_GetPartToString(currPart))
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Returns 0 when both lists have the same count and every part of list1 equals some part
        ''' of list2 under Equals; otherwise it returns 1, including when either list is Nothing. No
        ''' negative value is ever returned. Matches are not consumed, so [A, A] compared with [A,
        ''' B] gives 0.
        ''' </summary>
        Public Shared Function CompareLists(list1 As GartaNiaObjectList(Of Part), list2 As GartaNiaObjectList(Of Part)) As Integer
            If list1 Is Nothing Or list2 Is Nothing Then Return 1

            If list1.Count <> list2.Count Then
                Return 1
            Else
                For Each part1 As Part In list1
                    Dim result As Boolean = False

                    For Each part2 In list2
                        If part1.Equals(part2) = True Then
                            result = True
                            Exit For
                        End If
                    Next

                    If result = False Then Return 1
                Next
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Groups parts by lower-cased FieldName, keeping each group in list order. FieldName never
        ''' returns Nothing, so parts without a field name group under the empty string. ToLower
        ''' uses the current culture. Nothing gives an empty dictionary.
        ''' </summary>
        Public Shared Function ConvertListToFieldNameDictionary(partList As GartaNiaObjectList(Of Part)) As Dictionary(Of String, GartaNiaObjectList(Of Part))
            Dim result As New Dictionary(Of String, GartaNiaObjectList(Of Part))

            If partList Is Nothing Then Return result

            For Each currPart As Part In partList
                If result.ContainsKey(currPart.FieldName.ToLower) = False Then
                    result.Add(currPart.FieldName.ToLower, New GartaNiaObjectList(Of Part))
                End If
                result(currPart.FieldName.ToLower).Add(currPart)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Builds an unsaved GroupPart from a group, with GroupId as PartRecordId, Name as
        ''' DisplayName and GroupType as Local; PartId, RecordId and FormFieldId stay 0. group must
        ''' not be Nothing, because its Provider is read first.
        ''' </summary>
        Public Shared Function ConvertGroupToPart(group As GartaNia.Fundamentals.Model.Users.Group) As Part
            Dim newGroupPart As New GroupPart(group.Provider)
            With newGroupPart
                .PartRecordId = group.GroupId
                .PartTableId = TableId.Group
                .DisplayName = group.Name
                .Disabled = group.Disabled
                .Local = group.GroupType
                .SynchronizeSource = group.SynchronizeSource
            End With

            Return newGroupPart
        End Function

#End Region

#Region "Nested Types"

        ''' <summary>
        ''' Chosen by the caller of the public GetCopyDocumentPartsToParentFile. Undefined = 0 is
        ''' the value an unassigned variable of this enum holds.
        ''' </summary>
        Public Enum CopyPartsFromDocumentToParentFile
            Undefined = 0
            NoCopy = 1
            CopyButNotFromPickersAsk = 2
            CopyAll = 3
            ' Further members that callers use, numbered after the last value in order of first use.
            CopyAndAddMissing = 4
            CopyAndReplace = 5
            ConsiderOnlyTheFirst = 6
        End Enum

#End Region

    End Class

End Namespace
