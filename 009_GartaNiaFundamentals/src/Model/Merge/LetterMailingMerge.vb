' Builds mail-merge data for one letter mailing list as a dictionary from field name to a list of
' strings, with one string per list entry in entry order. ExtractMergeValues runs only when the
' list has entries. It first fills the built-in columns named by BaseLetterMergeFiled, then adds
' custom-field columns prefixed for person and company sources. Lazy properties load the entries,
' fields, countries, address format and a design cache from Provider on first read and keep them
' for later calls. Columns whose values are all empty are left out. Address text is composed
' through OfficeInteractionBase, using the culture, offset hours and address format given to the
' constructor.
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.LetterMailing
Imports GartaNia.Fundamentals.Model.Designer

Namespace Model.Merge
    Public Class LetterMailingMerge

        ''' <summary>
        ''' These prefixes keep the person and company columns of the same custom field apart in the
        ''' result; a field named Size yields the keys Person_Size and Company_Size.
        ''' </summary>
        Private Const PERSON_FIELD_NAME_TAG As String = "Person_"
        Private Const COMPANY_FIELD_NAME_TAG As String = "Company_"

#Region "Properties"
        Public Property Provider As Provider
        ''' <summary>
        ''' Both offset values are only handed on to OfficeInteractionBase.GetAddressString when a
        ''' full address string is built.
        ''' </summary>
        Public Property LocalOffsetHoursSummer As Integer = 0
        Public Property LocalOffsetHoursWinter As Integer

        Private Property CultureName As String
        Private Property AddressFormatId As Integer
        Private _AddressFormat As AddressFormat
        ''' <summary>
        ''' The format is loaded by AddressFormatId on first read, but only when the id is above
        ''' zero. With no format, GetAddressString passes an empty template string on. A load that
        ''' returns Nothing is tried again on the next read.
        ''' </summary>
        Public Property AddressFormat As AddressFormat
            Get
                If (_AddressFormat Is Nothing) AndAlso (AddressFormatId > 0) Then
                    _AddressFormat = AddressBook.AddressFormat.LoadById(Provider, AddressFormatId)
                End If
                Return _AddressFormat
            End Get
            Set(ByVal Value As AddressFormat)
                _AddressFormat = Value
            End Set
        End Property
        Private Property LetterMailingListId As Integer
        Private _Entries As GartaNiaObjectList(Of LetterMailingListEntry)
        ''' <summary>
        ''' Loaded once for LetterMailingListId, and replaced by an empty list when the load returns
        ''' Nothing, so the loops below need no null check. Every value list built here follows the
        ''' order of this list, so index i in any column belongs to entry i.
        ''' </summary>
        Private Property Entries As GartaNiaObjectList(Of LetterMailingListEntry)
            Get
                If (_Entries Is Nothing) Then
                    _Entries = GartaNia.Fundamentals.Model.LetterMailing.LetterMailingListEntry.LoadByLetterMailingListId(Provider, LetterMailingListId)

                    If (_Entries Is Nothing) Then
                        _Entries = New GartaNiaObjectList(Of LetterMailingListEntry)()
                    End If
                End If
                Return _Entries
            End Get
            Set(ByVal Value As GartaNiaObjectList(Of LetterMailingListEntry))
                _Entries = Value
            End Set
        End Property

        ''' <summary>
        ''' The backing field is Shared, so the first instance that reads Fields loads it with its
        ''' own Provider, and later instances reuse that list unchanged.
        ''' </summary>
        Private Shared _Fields As GartaNiaObjectList(Of Field)
        Private ReadOnly Property Fields As GartaNiaObjectList(Of Field)
            Get
                If (_Fields Is Nothing) Then
                    _Fields = Field.LoadAll(Provider)

                    If (_Fields Is Nothing) Then
                        _Fields = New GartaNiaObjectList(Of Field)()
                    End If
                End If
                Return _Fields
            End Get
        End Property

        Private _ContactDesignCollectionCache As ContactDesignCollectionCache
        ''' <summary>
        ''' Created on first use and then reused by GetFormat and GetAddressString, so design
        ''' lookups share one cache for the whole merge.
        ''' </summary>
        Private ReadOnly Property ContactDesignCollectionCache As ContactDesignCollectionCache
            Get
                If (_ContactDesignCollectionCache Is Nothing) Then
                    _ContactDesignCollectionCache = New ContactDesignCollectionCache(Provider)
                End If
                Return _ContactDesignCollectionCache
            End Get
        End Property

        Private _ContactPositionList As GartaNiaObjectList(Of ContactPosition)
        ''' <summary>
        ''' On first load a dummy position from ContactPosition.CreateDummyPosition is inserted at
        ''' index 0, ahead of the loaded positions; an empty load still ends up with that one item.
        ''' </summary>
        Private ReadOnly Property ContactPositionList As GartaNiaObjectList(Of ContactPosition)
            Get
                If (_ContactPositionList Is Nothing) Then
                    _ContactPositionList = ContactPosition.LoadAll(Provider)

                    If (_ContactPositionList Is Nothing) Then
                        _ContactPositionList = New GartaNiaObjectList(Of ContactPosition)()
                    End If

                    _ContactPositionList.Insert(0, ContactPosition.CreateDummyPosition(Provider))
                End If
                Return _ContactPositionList
            End Get
        End Property

        Private _AllCountries As GartaNiaObjectList(Of Country)
        ''' <summary>
        ''' Loaded once and passed to every address-format and address-string call in
        ''' GetAddressString.
        ''' </summary>
        Protected ReadOnly Property AllCountries As GartaNiaObjectList(Of Country)
            Get
                If (_AllCountries Is Nothing) Then
                    _AllCountries = Country.LoadAll(Provider, True)

                    If (_AllCountries Is Nothing) Then
                        _AllCountries = New GartaNiaObjectList(Of Country)()
                    End If
                End If
                Return _AllCountries
            End Get
        End Property

        ''' <summary>
        ''' Chooses whose custom data a custom-field column reads. GetCustomFieldValue acts only on
        ''' Person and Company and returns an empty string for any other value.
        ''' </summary>
        Private Enum SourceType
            Person
            Company
            Both
        End Enum
#End Region

#Region "Constructor"
        ''' <summary>
        ''' Only stores the arguments; nothing is loaded from Provider until ExtractMergeValues or a
        ''' lazy property runs.
        ''' </summary>
        Public Sub New(ByVal provider As Provider,
                       ByVal letterMailingListId As Integer,
                       ByVal cultureName As String,
                       ByVal localOffsetHoursSummer As Integer,
                       ByVal localOffsetHoursWinter As Integer,
                       ByVal addressFormatId As Integer)
            Me.Provider = provider
            Me.LetterMailingListId = letterMailingListId
            Me.CultureName = cultureName
            Me.LocalOffsetHoursSummer = localOffsetHoursSummer
            Me.LocalOffsetHoursWinter = localOffsetHoursWinter
            Me.AddressFormatId = addressFormatId
        End Sub
#End Region

#Region "Public Functions"
        ''' <summary>
        ''' Returns an empty dictionary when the list has no entries. Base fields go in before
        ''' custom fields, so a custom key that matches a base name is skipped.
        ''' </summary>
        Public Function ExtractMergeValues() As GartaNiaDictionary(Of String, GartaNiaObjectList(Of String))
            Dim values As GartaNiaDictionary(Of String, GartaNiaObjectList(Of String)) = New GartaNiaDictionary(Of String, GartaNiaObjectList(Of String))()

            If (Not Entries Is Nothing) AndAlso (Entries.Count > 0) Then
                ExtractBaseFields(values)
                ExtractCustomFields(values)
            End If

            Return values
        End Function

        Private Sub ExtractBaseFields(ByRef mergeValues As GartaNiaDictionary(Of String, GartaNiaObjectList(Of String)))
            ' Walks the enum's numeric range from 1 up to one below Contact_LastItem, so 0 and
            ' Contact_LastItem itself are never merged. Enum.GetName returns Nothing for a number
            ' with no named member, which skips gaps in the numbering.
            For enumItem As BaseLetterMergeFiled = CType(1, BaseLetterMergeFiled) To BaseLetterMergeFiled.Contact_LastItem - 1

                Dim fieldName As String = System.Enum.GetName(GetType(BaseLetterMergeFiled), enumItem)

                If fieldName IsNot Nothing Then
                    Dim fieldValues As GartaNiaObjectList(Of String) = GetSystemFieldValues(enumItem)

                    ' A column is kept only if at least one entry has a non-empty value. For three
                    ' entries giving "", "", "Berlin" the column is added; if all three are empty
                    ' or Nothing it is dropped.
                    If fieldValues.Where(Function(v) Not String.IsNullOrEmpty(v)).Count > 0 Then
                        mergeValues.Add(fieldName, fieldValues)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds one value per entry, empty strings included, so the column stays aligned with
        ''' Entries.
        ''' </summary>
        Private Function GetSystemFieldValues(ByVal enumItem As BaseLetterMergeFiled) As GartaNiaObjectList(Of String)
            Dim res As GartaNiaObjectList(Of String) = New GartaNiaObjectList(Of String)()

            For Each entry As LetterMailingListEntry In Entries
                res.Add(GetSystemFieldValue(enumItem, entry))
            Next

            Return res
        End Function

        Private Function GetSystemFieldValue(ByVal enumItem As BaseLetterMergeFiled, ByVal entry As LetterMailingListEntry) As String
            ' An entry without a contact yields an empty string for every base field, which keeps
            ' its slot in each column.
            If entry.Contact Is Nothing Then
                Return String.Empty
            End If

            Dim value As String = String.Empty

            Select Case enumItem
                Case BaseLetterMergeFiled.Sender
                    value = entry.Sender_DisplayName

                Case BaseLetterMergeFiled.Contact_Address
                    ' Every address-based case needs entry.Address; without it the value stays
                    ' empty.
                    If entry.Address IsNot Nothing Then value = GetAddressString(entry)

                Case BaseLetterMergeFiled.Contact_Street
                    ' The street is trimmed, and its line breaks become spaces so a multi-line
                    ' street fits in one merge value.
                    If entry.Address IsNot Nothing Then value = entry.Address.Street.Trim().Replace(vbNewLine, " ")

                Case BaseLetterMergeFiled.Contact_Region
                    If entry.Address IsNot Nothing Then value = entry.Address.Region

                Case BaseLetterMergeFiled.Contact_Zipcode
                    If entry.Address IsNot Nothing Then value = entry.Address.ZipCode

                Case BaseLetterMergeFiled.Contact_City
                    If entry.Address IsNot Nothing Then value = entry.Address.City

                Case BaseLetterMergeFiled.Contact_Country
                    If entry.Address IsNot Nothing Then value = entry.Address.Country

                Case BaseLetterMergeFiled.Contact_Account
                    value = entry.Contact.Account

                Case BaseLetterMergeFiled.Contact_Name
                    ' Company contacts use the entry's ContactReplacement here, not the contact's
                    ' DisplayName.
                    If entry.Contact.TableId = TableId.Company Then
                        value = entry.ContactReplacement
                    Else
                        value = entry.Contact.DisplayName
                    End If

                Case BaseLetterMergeFiled.Contact_URL
                    value = entry.Contact.UrlAddress

                Case BaseLetterMergeFiled.Contact_PrimaryPhone
                    If entry.Contact.PrimaryPhoneNumber IsNot Nothing Then value = entry.Contact.PrimaryPhoneNumber.PhoneNumber

                Case BaseLetterMergeFiled.Contact_PrimaryEmail
                    If entry.Contact.PrimaryEmailAddress IsNot Nothing Then value = entry.Contact.PrimaryEmailAddress.Address

                Case BaseLetterMergeFiled.Contact_CompanyName
                    If entry.Contact.TableId = TableId.Company Then
                        value = entry.Contact.DisplayName
                    Else
                        ' Any contact whose TableId is not Company must be a Person at runtime, or
                        ' CType throws an InvalidCastException.
                        value = CType(entry.Contact, Person).CompanyName
                    End If

                Case BaseLetterMergeFiled.Contact_SourceContactList
                    value = entry.Contact.ContactType.Description

                Case BaseLetterMergeFiled.Contact_Relation
                    If entry.Contact.TableId = TableId.Company Then
                        value = String.Empty
                    Else
                        value = CType(entry.Contact, Person).PrimaryCompanyRelationName
                    End If
            End Select

            Return value
        End Function

        ''' <summary>
        ''' Makes two passes over Fields, first all person columns and then all company columns. The
        ''' ContainsKey check keeps a key that is already present and skips the new values.
        ''' </summary>
        Private Sub ExtractCustomFields(ByRef mergeValues As GartaNiaDictionary(Of String, GartaNiaObjectList(Of String)))
            If Fields.Count > 0 Then
                Dim fieldName As String
                Dim fieldValues As GartaNiaObjectList(Of String)

                For Each field As Field In Fields
                    fieldName = PERSON_FIELD_NAME_TAG + field.Name

                    If Not mergeValues.ContainsKey(fieldName) Then
                        fieldValues = GetCustomFieldValues(field, SourceType.Person)

                        If fieldValues.Where(Function(v) Not String.IsNullOrEmpty(v)).Count > 0 Then
                            mergeValues.Add(fieldName, fieldValues)
                        End If
                    End If
                Next


                For Each field As Field In Fields
                    fieldName = COMPANY_FIELD_NAME_TAG + field.Name

                    If Not mergeValues.ContainsKey(fieldName) Then
                        fieldValues = GetCustomFieldValues(field, SourceType.Company)

                        If fieldValues.Where(Function(v) Not String.IsNullOrEmpty(v)).Count > 0 Then
                            mergeValues.Add(fieldName, fieldValues)
                        End If
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Like GetSystemFieldValues, returns one value per entry, empty ones included, to keep the
        ''' columns aligned.
        ''' </summary>
        Private Function GetCustomFieldValues(ByVal field As Field, ByVal sourceType As SourceType) As GartaNiaObjectList(Of String)
            Dim res As GartaNiaObjectList(Of String) = New GartaNiaObjectList(Of String)()

            For Each entry As LetterMailingListEntry In Entries
                res.Add(GetCustomFieldValue(field, entry, sourceType))
            Next

            Return res
        End Function

        Private Function GetCustomFieldValue(ByVal field As Field, ByVal entry As LetterMailingListEntry, ByVal sourceType As SourceType) As String
            If entry.Contact Is Nothing Then
                Return String.Empty
            End If

            Dim value As String = String.Empty

            ' Person columns read only person contacts. Company columns read a company contact
            ' itself, or else the entry's ParentCompany when there is one. For a person with a
            ' parent company, Person_X comes from the person and Company_X from the parent
            ' company.
            If sourceType = SourceType.Person Then
                If entry.Contact.TableId = TableId.Person Then
                    ' The format comes from the design of the same contact whose CustomData is
                    ' read, so the field is formatted the way that contact type shows it.
                    value = FieldExtractor.GetCustomFieldValue(Provider, entry.Contact.CustomData, field, entry.Contact.PartList, True, GetFormat(field, entry.Contact))
                End If
            ElseIf sourceType = SourceType.Company Then
                If entry.Contact.TableId = TableId.Company Then
                    value = FieldExtractor.GetCustomFieldValue(Provider, entry.Contact.CustomData, field, entry.Contact.PartList, True, GetFormat(field, entry.Contact))
                Else
                    If entry.ParentCompany IsNot Nothing Then
                        ' The format is taken from the parent company's design, not from the
                        ' person's.
                        value = FieldExtractor.GetCustomFieldValue(Provider, entry.ParentCompany.CustomData, field, entry.ParentCompany.PartList, True, GetFormat(field, entry.ParentCompany))
                    End If
                End If
            End If

            Return value
        End Function

        ''' <summary>
        ''' Compares names after lowering both sides, so "Size" matches "SIZE". Returns the first
        ''' match in Fields order, or Nothing when no field matches.
        ''' </summary>
        Public Function GetFieldByName(ByVal name As String) As Field
            For Each field As Field In Fields
                If field.Name.ToLower() = name.ToLower() Then
                    Return field
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Looks up the control designed under the field's name for this contact's type id and
        ''' type. Only Double, Integer and DateTimePicker controls give a Pattern; any other
        ''' control, or no control at all, gives an empty format.
        ''' </summary>
        Private Function GetFormat(ByVal field As Field, ByVal contact As Contact) As String
            Dim format As String = String.Empty

            Dim contactDesignCollection As Dictionary(Of String, XamlControl) = ContactDesignCollectionCache.ContactDesignCollection(contact.ContactTypeId, contact.Type)
            If contactDesignCollection IsNot Nothing AndAlso contactDesignCollection.ContainsKey(field.Name) Then
                Dim controlItem As XamlControl = contactDesignCollection(field.Name)

                If TypeOf controlItem Is Fundamentals.Model.Designer.Double Then
                    format = CType(controlItem, Fundamentals.Model.Designer.Double).Pattern
                ElseIf TypeOf controlItem Is [Integer] Then
                    format = CType(controlItem, [Integer]).Pattern
                ElseIf TypeOf controlItem Is DateTimePicker Then
                    format = CType(controlItem, DateTimePicker).Pattern
                End If
            End If

            Return format
        End Function

        ''' <summary>
        ''' Returns an empty string unless the entry has both a contact and an address. Otherwise it
        ''' resolves a person and company pair, picks a template by AddressType, and passes all of
        ''' it to OfficeInteractionBase.GetAddressString.
        ''' </summary>
        Private Function GetAddressString(ByVal entry As LetterMailingListEntry) As String
            Dim person As Person
            Dim company As Company

            If entry.Contact Is Nothing OrElse entry.Address Is Nothing Then
                Return String.Empty
            End If

            ' Exactly one of person and company starts out set, according to the contact's runtime
            ' type; the other stays Nothing.
            If TypeOf entry.Contact Is Person Then
                person = entry.Contact
            ElseIf TypeOf entry.Contact Is Company Then
                company = entry.Contact
            End If

            Dim formattedPersonAddress As Users.Address
            Dim formattedCompanyAddress As Users.Address
            Dim addressFormatString As String = ""

            ' AddressType picks the slot and the template. Company-side types fill
            ' formattedCompanyAddress and use CompanyTemplate; person-side types fill
            ' formattedPersonAddress and use ContactTemplate. The other slot stays Nothing, and an
            ' unmatched type leaves both empty with no template.
            If entry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.CompanyAddress Then
                formattedCompanyAddress = entry.Address
                If AddressFormat IsNot Nothing Then addressFormatString = OfficeInteractionBase.GetAddressFormatString(AddressFormat, AddressBook.AddressFormatBase.TemplateType.CompanyTemplate, formattedPersonAddress, formattedCompanyAddress, AllCountries)

            ElseIf entry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PersonAddress Then
                formattedPersonAddress = entry.Address
                If AddressFormat IsNot Nothing Then addressFormatString = OfficeInteractionBase.GetAddressFormatString(AddressFormat, AddressBook.AddressFormatBase.TemplateType.ContactTemplate, formattedPersonAddress, formattedCompanyAddress, AllCountries)

            ElseIf entry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PrimaryPersonAddress Then
                formattedPersonAddress = entry.Address
                If AddressFormat IsNot Nothing Then addressFormatString = OfficeInteractionBase.GetAddressFormatString(AddressFormat, AddressBook.AddressFormatBase.TemplateType.ContactTemplate, formattedPersonAddress, formattedCompanyAddress, AllCountries)

                ' When a company entry uses its primary person's address, person becomes the
                ' company's primary person, so the relation and address can name that person.
                If Not company Is Nothing Then person = company.PrimaryPerson

            ElseIf entry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.ParentCompanyAddress Then
                formattedCompanyAddress = entry.Address
                If AddressFormat IsNot Nothing Then addressFormatString = OfficeInteractionBase.GetAddressFormatString(AddressFormat, AddressBook.AddressFormatBase.TemplateType.CompanyTemplate, formattedPersonAddress, formattedCompanyAddress, AllCountries)

                ' TryCast gives Nothing when the parent company is not a Company, so company is
                ' then cleared, not left as it was.
                company = TryCast(entry.ParentCompany, Company)

            End If

            ' Formatting is stripped from the template before it is used to compose the plain
            ' merge text.
            addressFormatString = FormattedText.RemoveFormatting(addressFormatString)

            ' The relation text is computed from the resolved pair, so it reflects any primary
            ' person or parent company chosen above.
            Dim contactRelationString As String = OfficeInteractionBase.GetCompanyPersonRelation(person, company)
            Return OfficeInteractionBase.GetAddressString(Provider, LocalOffsetHoursSummer, LocalOffsetHoursWinter, CultureName, person, company, formattedPersonAddress, formattedCompanyAddress, addressFormatString, contactRelationString, ContactDesignCollectionCache, AllCountries)
        End Function
#End Region

    End Class
End Namespace
