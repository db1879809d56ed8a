' Turns stored record data into text for office merge output. Custom-field values held as XML
' under a customdata element are formatted per field type, using the pattern found in the form
' design. Formula fields are evaluated over the numeric values in that data. Address blocks are
' built by filling <contact.*> and <company.*> tags in an address template. Lookups are cached
' lazily on the instance (field list, numeric names, countries, permissions, design dictionaries
' and extractor caches), while subclasses supply per-source custom data, design collections and
' the merge format through the overridable members.
Imports System.Globalization
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Formula
Imports GartaNia.Fundamentals.Objects.Designer
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Merge
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Currency

Namespace Model.Merge
    Public Class OfficeInteractionBase

#Region " enums "
        Public Enum SourceType
            Unknown
            Document
            File
            Contact
        End Enum
        ''' <summary>
        ''' Selects which design collection supplies patterns and controls; in this class only
        ''' AddressContact maps to a collection, and the other values yield Nothing unless a
        ''' subclass overrides GetDesignCollectionByObjectType or
        ''' GetNewDesignCollectionByObjectType.
        ''' </summary>
        Public Enum ObjectType
            File
            Document
            Contact
            AddressContact
            ParentFile
        End Enum
#End Region

#Region " variables "

        Private _Provider As Provider
        Private _LocalOffsetHoursSummer As Integer = 0

        Private _AllSupportedCultures As CultureInfo()
        ''' <summary>
        ''' Stays Nothing until AllNumericFields is first read; then holds bracketed field names
        ''' such as "[Amount]".
        ''' </summary>
        Private _AllNumericFields As List(Of String) = Nothing
        ''' <summary>
        ''' Name, value and currency-code entries of the numeric custom fields of the record
        ''' currently being evaluated; RecalcNumericFields replaces the whole list before each
        ''' formula evaluation.
        ''' </summary>
        Private _NumericFields As GartaNiaObjectList(Of FormulaField)
        Protected _AllCountries As GartaNiaObjectList(Of Country)
        Private _GeneralPermission As PermissionHashTable
        Private _DocumentStore As DocumentStore
        Private _AllFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
        ''' <summary>
        ''' Index from lower-cased field name to Field over AllFields; reset to Nothing whenever
        ''' AllFields is assigned, so it is rebuilt from the new list on the next read.
        ''' </summary>
        Private _AllFieldsHashtable As Hashtable
        Private _AllFieldsHashtableLock As String = "lock"

        ''' <summary>
        ''' Contact for which the address design dictionaries were last built; compared by reference
        ''' with _AddressContact to decide whether a rebuild is needed.
        ''' </summary>
        Private _AddressContactControlObject As Contact
        Private _AddressContact As Contact
        ''' <summary>
        ''' Old-style design controls of the current address contact's form, keyed by base field
        ''' alias; built only when that form is not flagged as a new design.
        ''' </summary>
        Protected _AddressContactDesignCollection As Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl)
        ''' <summary>
        ''' New-style design controls keyed by base field alias; built only when the contact form is
        ''' flagged IsNewDesign, so after a rebuild at most one of the two dictionaries is filled.
        ''' </summary>
        Protected _NewAddressContactDesignCollection As Dictionary(Of String, XamlControl)
        Private _ContactDesignCollectionCache As ContactDesignCollectionCache

        Private _FieldExtractorCache As FieldExtractorCache
#End Region

#Region " constructor "
        ''' <summary>
        ''' Only stores the provider; every cache in the class is filled lazily on first access.
        ''' </summary>
        Public Sub New(provider As Provider)
            Me.Provider = provider
        End Sub

        ''' <summary>
        ''' Lets a caller hand in an already loaded country list so AllCountries does not call
        ''' Country.LoadAll.
        ''' </summary>
        Public Sub New(provider As Provider, allCountries As GartaNiaObjectList(Of Country))
            Me.New(provider)
            _AllCountries = allCountries
        End Sub
#End Region

#Region " public properties "
        Protected Property Provider() As Provider
            Get
                Return _Provider
            End Get
            Set(value As Provider)
                _Provider = value
            End Set
        End Property

        ''' <summary>
        ''' The summer and winter offsets are passed to FieldExtractorCache when it is first
        ''' created, so they must be set before the first ParseContactTags call to have any effect.
        ''' </summary>
        Public Property LocalOffsetHoursSummer() As Integer
            Get
                Return _LocalOffsetHoursSummer
            End Get
            Set(value As Integer)
                _LocalOffsetHoursSummer = value
            End Set
        End Property
        Public Property _LocalOffsetHoursWinter As Integer = 0
        Public Property LocalOffsetHoursWinter() As Integer
            Get
                Return Me._LocalOffsetHoursWinter
            End Get
            Set(value As Integer)
                Me._LocalOffsetHoursWinter = value
            End Set
        End Property
#End Region

#Region " protected properties "
        ''' <summary>
        ''' Word by default. When a subclass returns another format, Integer and Double custom
        ''' fields keep their raw stored text instead of being reformatted with the design pattern,
        ''' except for sub values.
        ''' </summary>
        Protected Overridable ReadOnly Property DocumentMergeFormat() As MergeFormat
            Get
                Return MergeFormat.Word
            End Get
        End Property
        ''' <summary>
        ''' Specific cultures only, fetched once and used to resolve a merge field's CultureLCID to
        ''' a CultureInfo when formatting dates; falls back to an empty array if the lookup gives
        ''' Nothing.
        ''' </summary>
        Protected ReadOnly Property AllSupportedCultures() As CultureInfo()
            Get
                If _AllSupportedCultures Is Nothing Then
                    _AllSupportedCultures = System.Globalization.CultureInfo.GetCultures(CultureTypes.SpecificCultures)
                    If _AllSupportedCultures Is Nothing Then
                        _AllSupportedCultures = New CultureInfo(-1) {}
                    End If
                End If
                Return _AllSupportedCultures
            End Get
        End Property
#End Region

#Region " public properties "
        ''' <summary>
        ''' Built once from the default AllFields indexer: each Double or Integer field contributes
        ''' its name in square brackets, e.g. a field Amount gives "[Amount]". The list is not
        ''' rebuilt when AllFields is assigned later. MathExpression.Evaluate receives it next to
        ''' NumericFields, and RecalcNumericFields strips the brackets off again.
        ''' </summary>
        Public ReadOnly Property AllNumericFields() As List(Of String)
            Get
                If _AllNumericFields Is Nothing Then
                    _AllNumericFields = New List(Of String)
                    ' Me(Provider) reads the default AllFields property, whose getter replaces a
                    ' Nothing result with an empty list.
                    If Me(Provider) IsNot Nothing Then
                        For Each designerField As GartaNia.Fundamentals.Model.MetaForms.Field In Me(Provider)
                            If designerField.Type = BaseFieldType.Double OrElse designerField.Type = BaseFieldType.Integer Then
                                _AllNumericFields.Add("[" & designerField.Name & "]")
                            End If
                        Next
                    End If
                End If
                Return _AllNumericFields
            End Get
        End Property
#End Region

#Region " protected properties "
        ''' <summary>
        ''' The getter creates an empty list on demand so callers never receive Nothing;
        ''' RecalcNumericFields assigns a fresh list for each evaluation.
        ''' </summary>
        Protected Property NumericFields() As GartaNiaObjectList(Of FormulaField)
            Get
                If _NumericFields Is Nothing Then
                    _NumericFields = New GartaNiaObjectList(Of FormulaField)
                End If
                Return _NumericFields
            End Get
            Set(value As GartaNiaObjectList(Of FormulaField))
                _NumericFields = value
            End Set
        End Property
        ''' <summary>
        ''' Loaded once through Country.LoadAll unless the two-argument constructor supplied a list;
        ''' an empty list replaces a Nothing result. GetCountryString reads it to find the default
        ''' country's aliases.
        ''' </summary>
        Protected ReadOnly Property AllCountries() As GartaNiaObjectList(Of Country)
            Get
                If _AllCountries Is Nothing Then
                    _AllCountries = Country.LoadAll(Provider, True)
                    If _AllCountries Is Nothing Then
                        _AllCountries = New GartaNiaObjectList(Of Country)
                    End If
                End If
                Return _AllCountries
            End Get
        End Property

        ''' <summary>
        ''' Not cached: each read fetches the default-country user setting and converts it to
        ''' Integer. A value of 0 or less turns off country suppression in GetCountryString.
        ''' </summary>
        Protected ReadOnly Property ExcludeCountryId As Integer
            Get
                Return CInt(Settings.AllSettings(SettingEnum.DefaultCountry).Value(TypeSetting.UserSetting, False))
            End Get
        End Property
#End Region

#Region " public properties "
        ''' <summary>
        ''' Loaded on first read for the provider's current user; an empty table replaces a Nothing
        ''' result so callers can query it without null checks.
        ''' </summary>
        Public ReadOnly Property GeneralPermission() As PermissionHashTable
            Get
                If _GeneralPermission Is Nothing Then
                    _GeneralPermission = Provider.Permission.LoadPermission(TableId.GartaNia, 1, Provider.UserId)
                    If _GeneralPermission Is Nothing Then
                        _GeneralPermission = New PermissionHashTable
                    End If
                End If
                Return _GeneralPermission
            End Get
        End Property
        ''' <summary>
        ''' Falls back to the provider's default store on first read. An assigned store overrides
        ''' it, and assigning Nothing makes the next read fetch the default again.
        ''' </summary>
        Public Property DocumentStore As DocumentStore
            Get
                If _DocumentStore Is Nothing Then
                    _DocumentStore = Provider.DocumentStore.GetDefault
                End If
                Return _DocumentStore
            End Get
            Set(value As DocumentStore)
                _DocumentStore = value
            End Set
        End Property
        ''' <summary>
        ''' Default property, so Me(provider) elsewhere reads it. The provider argument matters only
        ''' on the first load; afterwards the cached list is returned whichever provider is passed.
        ''' Assigning a list clears the name index so AllFieldsHashtable rebuilds from it.
        ''' </summary>
        Default Public Property AllFields(ByVal provider As Provider) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
            Get
                If _AllFields Is Nothing Then
                    _AllFields = MergeFieldData.AllFields(provider, False)
                End If
                If _AllFields Is Nothing Then
                    _AllFields = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
                End If
                Return _AllFields
            End Get
            Set(value As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field))
                _AllFields = value
                _AllFieldsHashtable = Nothing
            End Set
        End Property
        ''' <summary>
        ''' Case-insensitive lookup built by lower-casing each name. When two fields share a name
        ''' ignoring case, the first one in AllFields wins. Rebuilt only after AllFields has been
        ''' assigned.
        ''' </summary>
        Public ReadOnly Property AllFieldsHashtable(ByVal provider As Provider) As Hashtable
            Get
                If _AllFieldsHashtable Is Nothing Then
                    _AllFieldsHashtable = New Hashtable
                    For Each designerField As GartaNia.Fundamentals.Model.MetaForms.Field In Me(provider)
                        If Not _AllFieldsHashtable.ContainsKey(designerField.Name.ToLower) Then
                            _AllFieldsHashtable.Add(designerField.Name.ToLower, designerField)
                        End If
                    Next
                End If
                Return _AllFieldsHashtable
            End Get
        End Property
#End Region

#Region " Custom Data "
        ''' <summary>
        ''' The base version has no record data. Subclasses return the customdata XML of the
        ''' document or file being merged so formula fields can read their numeric inputs.
        ''' </summary>
        Protected Overridable Function GetCustomDataBySourceType(sourceType As MergeFieldData.MergeSourceType) As String
            Return String.Empty
        End Function
#End Region

#Region " Custom Design "
        ''' <summary>
        ''' The base version returns Nothing, which makes GetFormulaFieldValue return an empty
        ''' string; subclasses supply the new-style controls of the document or file form.
        ''' </summary>
        Protected Overridable Function GetDesignCollectionBySourceType(sourceType As MergeFieldData.MergeSourceType) As Dictionary(Of String, Model.Designer.XamlControl)
            Return Nothing
        End Function
        ''' <summary>
        ''' Only address contacts have a design in the base class; reading
        ''' AddressContactDesignCollection rebuilds the dictionary if AddressContact has changed
        ''' since the last read.
        ''' </summary>
        Protected Overridable Function GetDesignCollectionByObjectType(objectType As ObjectType) As Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl)
            If objectType = ObjectType.AddressContact Then
                Return AddressContactDesignCollection
            End If
            Return Nothing
        End Function
        Protected Overridable Function GetNewDesignCollectionByObjectType(objectType As ObjectType) As Dictionary(Of String, Model.Designer.XamlControl)
            If objectType = ObjectType.AddressContact Then
                Return NewAddressContactDesignCollection
            End If
            Return Nothing
        End Function
#End Region

#Region " Custom Design And Custom Data for Address contacts "
        ''' <summary>
        ''' Setting this marks which contact the address design dictionaries describe; the rebuild
        ''' happens lazily on the next read of either design collection property.
        ''' </summary>
        Protected Property AddressContact() As Contact
            Get
                Return _AddressContact
            End Get
            Set(value As Contact)
                _AddressContact = value
            End Set
        End Property
        ''' <summary>
        ''' Rebuilds both design dictionaries only when _AddressContact differs by reference from
        ''' the contact they were last built for; a Nothing contact clears them. A missing contact
        ''' type is filled from the cache, then the contact form's XAML is parsed as a new or an old
        ''' design. Old-style controls are gathered from every container of every tab, skipping
        ''' built-in fields and keeping the first control per alias. New-style controls with a
        ''' non-empty alias are added directly, so a repeated alias there makes Dictionary.Add
        ''' throw.
        ''' </summary>
        Protected Sub FillAddressContactDesignCollections()
            If _AddressContact Is Nothing Then
                _NewAddressContactDesignCollection = Nothing
                _AddressContactDesignCollection = Nothing
            ElseIf _AddressContact IsNot _AddressContactControlObject Then
                _NewAddressContactDesignCollection = Nothing
                _AddressContactDesignCollection = Nothing
                If Not _AddressContact.ContactTypeIsLoaded Then
                    _AddressContact.ContactType = ContactDesignCollectionCache.ContactType(_AddressContact.ContactTypeId)
                End If
                Dim contactForm As MetaForms.Form = ContactDesignCollectionCache.ContactForm(_AddressContact.ContactTypeId, _AddressContact.Type, Nothing)
                If contactForm IsNot Nothing Then
                    Dim newTabControl As Model.Designer.TabControl = Nothing
                    Dim tabControl As Fundamentals.Objects.Designer.Xaml.TabControl = Nothing
                    If contactForm.IsNewDesign Then
                        newTabControl = Model.Designer.TabControl.FromXmlString(_Provider, contactForm.Xaml)
                    Else
                        tabControl = New Fundamentals.Objects.Designer.Xaml.TabControl(contactForm.Xaml)
                    End If
                    If tabControl IsNot Nothing Then
                        _AddressContactDesignCollection = New Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl)
                        For Each tabItem As Fundamentals.Objects.Designer.Xaml.TabItem In tabControl.Items
                            For Each controls As Fundamentals.Objects.Designer.Xaml.XamlContainerControl In tabItem.Controls
                                For Each buttonDesignerField As Fundamentals.Objects.Designer.Xaml.XamlControl In controls.Controls
                                    If buttonDesignerField.BuiltInField = BuiltInField.None AndAlso Not _AddressContactDesignCollection.ContainsKey(buttonDesignerField.BaseFieldAlias) Then
                                        _AddressContactDesignCollection.Add(buttonDesignerField.BaseFieldAlias, buttonDesignerField)
                                    End If
                                Next
                            Next
                        Next
                    End If
                    If newTabControl IsNot Nothing Then
                        _NewAddressContactDesignCollection = New Dictionary(Of String, Model.Designer.XamlControl)
                        For Each tabItem As Model.Designer.TabItem In newTabControl.Items
                            For Each xamlControl As Model.Designer.XamlControl In tabItem.Controls
                                If Not String.IsNullOrEmpty(xamlControl.BaseFieldAlias) Then
                                    _NewAddressContactDesignCollection.Add(xamlControl.BaseFieldAlias, xamlControl)
                                End If
                            Next
                        Next
                    End If
                End If
            End If
            ' Recorded even when no form was found, so a contact without a form does not cause a
            ' rebuild on every read.
            _AddressContactControlObject = _AddressContact
        End Sub
        ''' <summary>
        ''' Reading this may rebuild both dictionaries as a side effect, so the result always
        ''' describes whichever contact AddressContact currently holds.
        ''' </summary>
        Protected ReadOnly Property AddressContactDesignCollection() As Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl)
            Get
                FillAddressContactDesignCollections()
                Return _AddressContactDesignCollection
            End Get
        End Property
        Protected ReadOnly Property NewAddressContactDesignCollection() As Dictionary(Of String, Model.Designer.XamlControl)
            Get
                FillAddressContactDesignCollections()
                Return _NewAddressContactDesignCollection
            End Get
        End Property
#End Region

#Region " ContactDesignCollectionCache "
        ''' <summary>
        ''' Created on first use for this provider. The shared GetAddressString lets a caller pass
        ''' in an existing cache so forms and contact types are reused across calls.
        ''' </summary>
        Protected Property ContactDesignCollectionCache() As ContactDesignCollectionCache
            Get
                If _ContactDesignCollectionCache Is Nothing Then
                    _ContactDesignCollectionCache = New ContactDesignCollectionCache(Provider)
                End If
                Return _ContactDesignCollectionCache
            End Get
            Set(value As ContactDesignCollectionCache)
                _ContactDesignCollectionCache = value
            End Set
        End Property

        ''' <summary>
        ''' Created once with the offsets current at that moment; later changes to
        ''' LocalOffsetHoursSummer or LocalOffsetHoursWinter do not reach an existing cache.
        ''' </summary>
        Private Property FieldExtractorCache() As FieldExtractorCache
            Get
                If _FieldExtractorCache Is Nothing Then
                    _FieldExtractorCache = New FieldExtractorCache(Provider, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
                End If
                Return _FieldExtractorCache
            End Get
            Set(value As FieldExtractorCache)
                _FieldExtractorCache = value
            End Set
        End Property
#End Region

#Region " Get Field Value And Format "

        ''' <summary>
        ''' Gets the format from design for field.
        ''' </summary>
        ''' <param name="field">The field.</param>
        ''' <param name="objectType">Type of the object.</param>
        Protected Function GetFormat(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, objectType As ObjectType) As String
            ' Resolves both design dictionaries for the object type; for AddressContact this can
            ' rebuild them from the current AddressContact.
            Return GetFormat(field, GetDesignCollectionByObjectType(objectType), GetNewDesignCollectionByObjectType(objectType))
        End Function
        ''' <summary>
        ''' The old-style collection wins whenever it holds any entry; the new-style one is
        ''' consulted only when the old one is Nothing or empty. Lookups use the exact field name as
        ''' key. Only Double, Integer and date-time picker controls carry a pattern, so any other
        ''' control type, a missing key or two empty collections give an empty string.
        ''' </summary>
        Protected Shared Function GetFormat(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, ByVal designCollection As Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl), newDesignCollection As Dictionary(Of String, Model.Designer.XamlControl)) As String
            If designCollection IsNot Nothing AndAlso designCollection.Count > 0 Then
                If designCollection.ContainsKey(field.Name) Then
                    Dim designerField As Fundamentals.Objects.Designer.Xaml.XamlControl = designCollection.Item(field.Name)
                    If TypeOf designerField Is Fundamentals.Objects.Designer.Xaml.Double Then
                        Return DirectCast(designerField, Fundamentals.Objects.Designer.Xaml.Double).Pattern
                    ElseIf TypeOf designerField Is Fundamentals.Objects.Designer.Xaml.Integer Then
                        Return DirectCast(designerField, Fundamentals.Objects.Designer.Xaml.Integer).Pattern
                    ElseIf TypeOf designerField Is Fundamentals.Objects.Designer.Xaml.DateTimePicker Then
                        Return DirectCast(designerField, Fundamentals.Objects.Designer.Xaml.DateTimePicker).Pattern
                    End If
                End If
            ElseIf newDesignCollection IsNot Nothing AndAlso newDesignCollection.Count > 0 Then
                If newDesignCollection.ContainsKey(field.Name) Then
                    Dim designerField As Model.Designer.XamlControl = newDesignCollection.Item(field.Name)
                    If TypeOf designerField Is Model.Designer.Double Then
                        Return DirectCast(designerField, Model.Designer.Double).Pattern
                    ElseIf TypeOf designerField Is Model.Designer.Integer Then
                        Return DirectCast(designerField, Model.Designer.Integer).Pattern
                    ElseIf TypeOf designerField Is Model.Designer.DateTimePicker Then
                        Return DirectCast(designerField, Model.Designer.DateTimePicker).Pattern
                    End If
                End If
            Else
                Return String.Empty
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Determines whether [is field present in design] [the specified field].
        ''' </summary>
        ''' <param name="field">The field.</param>
        ''' <param name="objectType">Type of the object.</param>
        Protected Function IsFieldPresentInDesign(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, objectType As ObjectType) As Boolean
            Return IsFieldPresentInDesign(field, GetDesignCollectionByObjectType(objectType), GetNewDesignCollectionByObjectType(objectType))
        End Function

        ''' <summary>
        ''' Unlike GetFormat, a non-null but empty old-style collection is still the one checked, so
        ''' the new-style collection is used only when the old one is Nothing.
        ''' </summary>
        Protected Function IsFieldPresentInDesign(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, ByVal designCollection As Dictionary(Of String, Fundamentals.Objects.Designer.Xaml.XamlControl), ByVal newDesignCollection As Dictionary(Of String, Model.Designer.XamlControl)) As Boolean
            If designCollection IsNot Nothing Then
                If designCollection.ContainsKey(field.Name) Then
                    Return True
                End If
            ElseIf newDesignCollection IsNot Nothing Then
                If newDesignCollection.ContainsKey(field.Name) Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Only formula fields produce a value; every other type returns an empty string. Document
        ''' and File objects try the document-level data and design first, and fall back to the
        ''' file-level ones when the result is empty. Contact objects use the passed customData with
        ''' the contact's new design. A pattern reformats the result as a Double: a value 1234.5
        ''' with pattern "N2" and culture "de-DE" becomes "1.234,50", and without a culture name the
        ''' thread's current culture applies.
        ''' </summary>
        Friend Function GetCustomFieldValue(ByVal customData As String, ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, ByVal objectType As ObjectType, ByVal pattern As String, ByVal cultureName As String, ByVal objectDocument As Document, objectFile As File, objectContact As Contact, showDisplayValue As Boolean) As String
            If field.Type = BaseFieldType.Formula Then
                Dim value As String = String.Empty
                If objectType = ObjectType.Document OrElse objectType = ObjectType.File Then
                    value = GetFormulaFieldValue(field.Name, GetCustomDataBySourceType(MergeFieldData.MergeSourceType.Document), GetDesignCollectionBySourceType(MergeFieldData.MergeSourceType.Document), objectDocument, objectFile, objectContact, showDisplayValue)
                    If String.IsNullOrEmpty(value) Then
                        value = GetFormulaFieldValue(field.Name, GetCustomDataBySourceType(MergeFieldData.MergeSourceType.File), GetDesignCollectionBySourceType(MergeFieldData.MergeSourceType.File), objectDocument, objectFile, objectContact, showDisplayValue)
                    End If
                ElseIf objectType = ObjectType.Contact Then
                    value = GetFormulaFieldValue(field.Name, customData, GetNewDesignCollectionByObjectType(objectType), objectDocument, objectFile, objectContact, showDisplayValue)
                End If
                If Not String.IsNullOrEmpty(pattern) Then
                    Dim cultureInfo As CultureInfo = If(String.IsNullOrEmpty(cultureName), System.Globalization.CultureInfo.CurrentCulture, New CultureInfo(cultureName))
                    If Not String.IsNullOrEmpty(value) Then
                        ' The evaluated text is parsed with the current culture; text that is not
                        ' a number in that culture throws here and reaches the caller.
                        Dim dblVal As Double = Double.Parse(value)
                        If Not String.IsNullOrEmpty(cultureName) Then
                            Return dblVal.ToString(pattern, cultureInfo)
                        End If
                        Return dblVal.ToString(pattern)
                    End If
                    Return String.Empty
                End If
                Return value
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Fills mergeFieldData from one custom field and returns whether the field was found. A
        ''' merge field that is already defined returns True untouched. Formula fields are
        ''' evaluated, File-type fields read a referenced field's list value, and all other types
        ''' are found by case-insensitive element name under the first customdata element of data
        ''' and converted per type. XML and conversion errors are swallowed, leaving whatever was
        ''' set before the failure. isSubValue marks calls from ParseContactTags.
        ''' </summary>
        Protected Function GetCustomFieldValue(ByVal data As String, ByVal mergeFieldData As MergeFieldData, ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field, ByVal objectType As ObjectType, isSubValue As Boolean, ByVal designCollection As Dictionary(Of String, Model.Designer.XamlControl), ByVal objectDocument As Document, objectFile As File, objectContact As Contact, showDisplayValue As Boolean) As Boolean
            Dim fieldFound As Boolean = False
            If mergeFieldData.IsDefined Then
                Return True
            Else
                If field.Type = BaseFieldType.Formula Then
                    fieldFound = True
                    Dim value As String = String.Empty
                    ' An explicit design collection, as ParseContactTags passes, wins. Otherwise
                    ' the source type picks the subclass-supplied data and design, and
                    ' DocumentOrFile tries the document first and the file second.
                    If designCollection IsNot Nothing Then
                        value = GetFormulaFieldValue(field.Name, data, designCollection, objectDocument, objectFile, objectContact, showDisplayValue)
                    Else
                        Select Case mergeFieldData.SourceType
                            Case MergeFieldData.MergeSourceType.DocumentOrFile
                                value = GetFormulaFieldValue(field.Name, GetCustomDataBySourceType(MergeFieldData.MergeSourceType.Document), GetDesignCollectionBySourceType(MergeFieldData.MergeSourceType.Document), objectDocument, objectFile, objectContact, showDisplayValue)
                                If String.IsNullOrEmpty(value) Then
                                    value = GetFormulaFieldValue(field.Name, GetCustomDataBySourceType(MergeFieldData.MergeSourceType.File), GetDesignCollectionBySourceType(MergeFieldData.MergeSourceType.File), objectDocument, objectFile, objectContact, showDisplayValue)
                                End If
                            Case Else
                                value = GetFormulaFieldValue(field.Name, GetCustomDataBySourceType(mergeFieldData.SourceType), GetDesignCollectionBySourceType(mergeFieldData.SourceType), objectDocument, objectFile, objectContact, showDisplayValue)
                        End Select
                    End If
                    ' Formula results are always stored and reported as found, even when empty.
                    mergeFieldData.SetValue(value, MergeValueType.Unformatted)
                    Return fieldFound
                ElseIf field.Type = BaseFieldType.File Then
                    fieldFound = False
                    ' A positive FieldId points at another field whose stored value is compared
                    ' with this field's first value id. A match yields that value's text, any
                    ' other positive id yields an empty string, and a zero or negative stored id
                    ' sets nothing. Without a FieldId, the first value's text is used directly.
                    If field.FieldId > 0 Then
                        Dim userField As GartaNia.Fundamentals.Model.MetaForms.Field
                        userField = Field.LoadByFieldId(Provider, field.FieldId)
                        If userField IsNot Nothing Then
                            Dim document As New Xml.XmlDocument
                            Try
                                If Not String.IsNullOrEmpty(data) Then
                                    document.LoadXml(data)
                                    Dim TagList As XmlNodeList = document.GetElementsByTagName("customdata")
                                    Dim TagItem As XmlNode = TagList.Item(0)
                                    If TagItem IsNot Nothing Then
                                        For Each customNode As XmlNode In TagItem.ChildNodes
                                            If customNode.Name.ToLower = userField.Name.ToLower Then
                                                fieldFound = True
                                                If userField.Type = BaseFieldType.ListSingle Then
                                                    If CType(customNode.InnerText, Integer) > 0 Then
                                                        If CType(customNode.InnerText, Integer) = field.Values(0).ValueId Then
                                                            mergeFieldData.SetValue(field.Values(0).Text, MergeValueType.Text)
                                                        Else
                                                            mergeFieldData.SetValue("", MergeValueType.Text)
                                                        End If
                                                    End If
                                                ElseIf userField.Type = BaseFieldType.ComboBox Then
                                                    If Not String.IsNullOrEmpty(customNode.InnerText) Then
                                                        If CType(customNode.InnerText, Integer) > 0 Then
                                                            If field.Values.Count > 0 AndAlso CType(customNode.InnerText, Integer) = field.Values(0).ValueId Then
                                                                mergeFieldData.SetValue(field.Values(0).Text, MergeValueType.Text)
                                                            Else
                                                                mergeFieldData.SetValue("", MergeValueType.Text)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        End If
                    Else
                        mergeFieldData.SetValue(field.Values(0).Text, MergeValueType.Text)
                        fieldFound = True
                    End If
                    Return fieldFound
                Else
                    Dim document As New Xml.XmlDocument
                    Try
                        If Not String.IsNullOrEmpty(data) Then
                            document.LoadXml(data)
                            Dim TagList As XmlNodeList = document.GetElementsByTagName("customdata")
                            ' Only the first customdata element in the document is searched. Child
                            ' names are compared lower-cased, so <Amount> and <amount> both match
                            ' a field named Amount.
                            Dim TagItem As XmlNode = TagList.Item(0)
                            If TagItem IsNot Nothing Then
                                For Each customNode As XmlNode In TagItem.ChildNodes
                                    If customNode.Name.ToLower = field.Name.ToLower Then
                                        fieldFound = True
                                        ' YesNo stores "0" for no; any other text, including an
                                        ' empty one, becomes the Yes label.
                                        If field.Type = BaseFieldType.YesNo Then
                                            If customNode.InnerText = "0" Then
                                                mergeFieldData.SetValue(Label.GetLabel("@general_No"), MergeValueType.Unformatted)
                                            Else
                                                mergeFieldData.SetValue(Label.GetLabel("@general_Yes"), MergeValueType.Unformatted)
                                            End If
                                        ElseIf field.Type = BaseFieldType.ListSingle Then
                                            ' Ids of 0 or less set nothing here, and the empty
                                            ' value is assigned further down; a positive id with
                                            ' no matching list value also yields an empty string.
                                            If CType(customNode.InnerText, Integer) > 0 Then
                                                Dim listValue As Model.MetaForms.Value = field.GetValueById(CType(customNode.InnerText, Integer))
                                                If listValue IsNot Nothing Then
                                                    mergeFieldData.SetValue(Label.GetLabel(listValue.Text, Provider), MergeValueType.Unformatted)
                                                Else
                                                    mergeFieldData.SetValue(String.Empty, MergeValueType.Unformatted)
                                                End If
                                            End If
                                        ElseIf field.Type = BaseFieldType.DatePicker Then
                                            Try
                                                Dim doubleValue As Double
                                                ' Date pickers store an OLE Automation date number.
                                                ' Dots are swapped for the current decimal separator
                                                ' before parsing, so "45000.5" also parses under a
                                                ' comma culture. Text that does not parse is stored
                                                ' unformatted.
                                                If Double.TryParse(customNode.InnerText.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowExponent, CultureInfo.CurrentCulture, doubleValue) Then
                                                    Dim datePattern As String = mergeFieldData.Pattern
                                                    If String.IsNullOrEmpty(datePattern) Then
                                                        datePattern = GetFormat(field, objectType)
                                                    End If
                                                    ' Numbers of 3 or less set no date; the field stays
                                                    ' undefined and is blanked after the type switch.
                                                    If CType(customNode.InnerText.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double) > 3 Then
                                                        Dim tempDate As Date = Date.FromOADate(CType(customNode.InnerText.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double))
                                                        Dim dateString As String
                                                        Dim mergeCulture As CultureInfo = Nothing
                                                        ' A positive CultureLCID selects the matching
                                                        ' specific culture; when none matches, the thread's
                                                        ' current culture is used.
                                                        If mergeFieldData.CultureLCID > 0 Then
                                                            mergeCulture = AllSupportedCultures.Where(Function(o As CultureInfo) o.LCID = mergeFieldData.CultureLCID).FirstOrDefault
                                                        End If
                                                        If String.IsNullOrEmpty(datePattern) Then
                                                            If mergeCulture IsNot Nothing Then
                                                                dateString = tempDate.ToString("d", mergeCulture)
                                                            Else
                                                                dateString = tempDate.ToShortDateString
                                                            End If
                                                        Else
                                                            ' An invalid custom pattern throws FormatException,
                                                            ' and the catch falls back to the short date form of
                                                            ' the same culture.
                                                            Try
                                                                If mergeCulture IsNot Nothing Then
                                                                    dateString = tempDate.ToString(datePattern, mergeCulture)
                                                                Else
                                                                    dateString = tempDate.ToString(datePattern, CultureInfo.CurrentCulture)
                                                                End If
                                                            Catch
                                                                If mergeCulture IsNot Nothing Then
                                                                    dateString = tempDate.ToString("d", mergeCulture)
                                                                Else
                                                                    dateString = tempDate.ToShortDateString
                                                                End If
                                                            End Try
                                                        End If
                                                        mergeFieldData.SetValue(dateString, MergeValueType.Date)
                                                    End If
                                                Else
                                                    mergeFieldData.SetValue(customNode.InnerText, MergeValueType.Unformatted)
                                                End If
                                            Catch ex As Exception
                                                mergeFieldData.SetValue(customNode.InnerText, MergeValueType.Unformatted)
                                            End Try
                                        ElseIf field.Type = BaseFieldType.ComboBox Then
                                            ' Empty text sets nothing. A non-numeric value throws,
                                            ' the outer Try swallows it, and the method then
                                            ' returns True with no value set.
                                            If Not String.IsNullOrEmpty(customNode.InnerText) Then
                                                Dim listValue As Model.MetaForms.Value = field.GetValueById(CType(customNode.InnerText, Integer))
                                                If listValue IsNot Nothing Then
                                                    mergeFieldData.SetValue(Label.GetLabel(listValue.Text, Provider), MergeValueType.Unformatted)
                                                Else
                                                    mergeFieldData.SetValue(String.Empty, MergeValueType.Unformatted)
                                                End If
                                            End If
                                        ElseIf field.Type = BaseFieldType.User Then
                                            ' The stored text is passed unchanged to
                                            ' LoadUsersByUserIdList. The user names are joined
                                            ' with semicolons and the trailing one is removed, so
                                            ' two users give "u1;u2".
                                            Dim users As GartaNiaObjectList(Of User) = User.LoadUsersByUserIdList(Provider, customNode.InnerText)
                                            If users IsNot Nothing Then
                                                Dim sb As New System.Text.StringBuilder
                                                For Each currentUser As User In users
                                                    sb.Append(currentUser.UserName)
                                                    sb.Append(";")
                                                Next
                                                If sb.ToString.EndsWith(";") Then
                                                    sb.Remove(sb.Length - 1, 1)
                                                End If
                                                mergeFieldData.SetValue(sb.ToString, MergeValueType.Unformatted)
                                            End If
                                        ElseIf field.Type = BaseFieldType.[Integer] OrElse field.Type = BaseFieldType.Double Then
                                            ' An explicit merge-field pattern wins over the design
                                            ' pattern. For Double fields, the currency code is
                                            ' read from a sibling element named after the field.
                                            Dim format As String = mergeFieldData.Pattern
                                            If String.IsNullOrEmpty(format) Then
                                                format = GetFormat(field, objectType)
                                            End If
                                            Dim currencyCodeText As String = String.Empty
                                            If field.Type = BaseFieldType.Double Then
                                                currencyCodeText = GetCurrencyCodeFieldValueFromCustomData(field, TagItem)
                                            End If
                                            Dim text As String
                                            If Not String.IsNullOrEmpty(customNode.InnerText) AndAlso Not String.IsNullOrEmpty(format) Then
                                                ' With Word output or a sub value, the stored number
                                                ' is reformatted; other merge formats keep the
                                                ' stored text. For zero every "#" becomes "0" so the
                                                ' value does not vanish: "#.##" formats 0 as an
                                                ' empty string, while "0.00" gives "0.00".
                                                If DocumentMergeFormat = MergeFormat.Word OrElse isSubValue Then
                                                    ' Stored numbers use a dot, which is swapped for the
                                                    ' current decimal separator before conversion.
                                                    Dim value As Double = CType(customNode.InnerText.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double)
                                                    If value = 0 Then
                                                        format = format.Replace("#", "0")
                                                    End If
                                                    text = value.ToString(format, CultureInfo.CurrentCulture)
                                                Else
                                                    text = customNode.InnerText
                                                End If
                                            Else
                                                text = customNode.InnerText
                                            End If
                                            ' The code is added only when this field's design
                                            ' control is a Double marked IsCurrency. For example,
                                            ' text "12.50" with code "EUR" becomes "EUR 12.50" for
                                            ' Prefix and "12.50 EUR" for Suffix. The check reads
                                            ' designCollection, so without one no code is added.
                                            If field.Type = BaseFieldType.Double AndAlso Not String.IsNullOrEmpty(currencyCodeText) AndAlso Not String.IsNullOrEmpty(text) Then
                                                Dim correctArguments As Boolean = True, isCurrencyControl As Boolean = False
                                                Dim whereShowCurrencyCode As Model.Designer.Double.TypeShowCurrencyCode = Model.Designer.Double.TypeShowCurrencyCode.Prefix
                                                whereShowCurrencyCode = GetDoubleControlWhereShowCurrencyCode(field, designCollection, isCurrencyControl, correctArguments)
                                                If isCurrencyControl Then
                                                    Select Case whereShowCurrencyCode
                                                        Case Model.Designer.Double.TypeShowCurrencyCode.Prefix
                                                            text = String.Format("{0} {1}", currencyCodeText, text)
                                                        Case Model.Designer.Double.TypeShowCurrencyCode.Suffix
                                                            text = String.Format("{0} {1}", text, currencyCodeText)
                                                    End Select
                                                End If
                                            End If
                                            mergeFieldData.SetValue(text, MergeValueType.Formatted)
                                        ElseIf field.Type = BaseFieldType.[DateTime] OrElse field.Type = BaseFieldType.[Date] Then
                                            ' Plain date and date-time fields pass their stored
                                            ' text through unchanged.
                                            mergeFieldData.SetValue(customNode.InnerText, MergeValueType.Unformatted)
                                        ElseIf field.Type = BaseFieldType.Serviceidentifier Then
                                            mergeFieldData.SetValue(customNode.InnerText, MergeValueType.DisplayedOnForms)
                                        ElseIf field.Type = BaseFieldType.QueryResult Then
                                            ' Query results are stored as XML; the key column and
                                            ' headers are stripped and the root element is renamed
                                            ' before storing.
                                            mergeFieldData.SetValue(RemoveFromXmlKeyColumn(customNode.InnerText), MergeValueType.DisplayedOnForms)
                                        ElseIf field.Type = BaseFieldType.MultipleListIds Then
                                            If Not String.IsNullOrEmpty(customNode.InnerText) Then
                                                ' Ids are space separated, and non-numeric, zero or
                                                ' unknown ids are skipped. For "3 x 7" with labels
                                                ' Red and Blue, the text is built as "Red, Blue, ",
                                                ' and Trim plus TrimEnd turn it into "Red, Blue".
                                                Dim arr() As String = customNode.InnerText.Split(" "c)
                                                Dim result As String = String.Empty
                                                For Each item As String In arr
                                                    Dim intItem As Integer
                                                    If Integer.TryParse(item, NumberStyles.Integer, CultureInfo.InvariantCulture, intItem) Then
                                                        If intItem > 0 Then
                                                            Dim listValue As Model.MetaForms.Value = field.GetValueById(intItem)
                                                            If listValue IsNot Nothing Then
                                                                result &= Label.GetLabel(listValue.Text, Provider) + ", "
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                                mergeFieldData.SetValue(result.Trim.TrimEnd(","c), MergeValueType.Unformatted)
                                            End If
                                        Else
                                            ' Field types without a case here are flagged
                                            ' incorrect, and ParseContactTags then leaves their
                                            ' tag in the text.
                                            mergeFieldData.IsFieldCorrect = False
                                        End If
                                        ' A matched field that ended without a value is set to
                                        ' empty text, except for sub values already flagged
                                        ' incorrect.
                                        If Not mergeFieldData.IsDefined Then
                                            If Not isSubValue OrElse mergeFieldData.IsFieldCorrect Then mergeFieldData.SetValue(String.Empty, MergeValueType.Unformatted)
                                        End If
                                        Return fieldFound
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
            Return fieldFound
        End Function
        ''' <summary>
        ''' Looks for a child element named after the field plus "_servcustdatecurrencycode",
        ''' compared lower-cased (e.g. "price_servcustdatecurrencycode" for a field Price). Returns
        ''' its text, or an empty string when the element is absent or the field is not a Double.
        ''' </summary>
        Private Function GetCurrencyCodeFieldValueFromCustomData(field As GartaNia.Fundamentals.Model.MetaForms.Field, customDataNode As XmlNode) As String
            If field Is Nothing OrElse field.Type <> BaseFieldType.Double OrElse String.IsNullOrEmpty(field.Name) Then
                Return String.Empty
            End If
            If customDataNode Is Nothing OrElse customDataNode.ChildNodes Is Nothing OrElse customDataNode.ChildNodes.Count = 0 Then
                Return String.Empty
            End If
            Dim currencyCodeNodeName As String = field.Name.ToLower + "_servcustdatecurrencycode"
            For Each currentNode As XmlNode In customDataNode.ChildNodes
                If currentNode IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentNode.Name) AndAlso currentNode.Name.ToLower = currencyCodeNodeName Then
                    Return currentNode.InnerText
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' Returns Prefix unless the field's design control is a Double, in which case that
        ''' control's own placement is returned. isCurrencyControl is set only from a found Double
        ''' control and otherwise keeps the caller's value; isCorrectArguments is cleared when the
        ''' field or control is missing or of another type.
        ''' </summary>
        Private Function GetDoubleControlWhereShowCurrencyCode(field As GartaNia.Fundamentals.Model.MetaForms.Field, designCollection As Dictionary(Of String, Model.Designer.XamlControl), ByRef isCurrencyControl As Boolean, ByRef isCorrectArguments As Boolean) As Model.Designer.Double.TypeShowCurrencyCode
            Dim defaultResult As Model.Designer.Double.TypeShowCurrencyCode = Model.Designer.Double.TypeShowCurrencyCode.Prefix
            If field Is Nothing OrElse String.IsNullOrEmpty(field.Name) OrElse designCollection Is Nothing OrElse designCollection.Count = 0 OrElse Not designCollection.ContainsKey(field.Name) Then
                isCorrectArguments = False
                Return defaultResult
            End If
            Dim currentControl As Model.Designer.XamlControl = designCollection(field.Name)
            If currentControl IsNot Nothing AndAlso TypeOf currentControl Is Model.Designer.Double Then
                Dim currentDoubleControl As Model.Designer.Double = TryCast(currentControl, Model.Designer.Double)
                If currentDoubleControl IsNot Nothing Then
                    isCurrencyControl = currentDoubleControl.IsCurrency
                    defaultResult = currentDoubleControl.WhereShowCurrencyCode
                Else
                    isCorrectArguments = False
                End If
            Else
                isCorrectArguments = False
            End If
            Return defaultResult
        End Function

        ''' <summary>
        ''' Evaluates a formula control from the given design. The control's expression is computed
        ''' over the numeric fields found in customData, using currency rates from the provider's
        ''' rate cache. A missing collection or control gives an empty string. On OfficeInteraction
        ''' instances whose expression mentions CurrencyBuiltinField, a currency code is resolved
        ''' first from the reloaded file's or document's currency, else from the default currency of
        ''' the design's Currency built-in control.
        ''' </summary>
        Protected Function GetFormulaFieldValue(ByVal fieldname As String, ByVal customData As String, ByVal designCollection As Dictionary(Of String, Model.Designer.XamlControl), ByVal objectDocument As Document, objectFile As File, objectContact As Contact, showDisplayValue As Boolean) As String
            Dim field As Model.Designer.Formula = Nothing
            If designCollection IsNot Nothing AndAlso designCollection.ContainsKey(fieldname) Then
                field = designCollection.Item(fieldname)
            End If
            If field Is Nothing Then
                Return String.Empty
            Else
                ' Must run before Evaluate, because NumericFields is replaced here with the values
                ' of this customData.
                RecalcNumericFields(customData)

                Dim exceptionType As MathExpression.ExceptionType = MathExpression.ExceptionType.NoException
                Dim allCurrenciesRatesList As List(Of PseudoTuples.PseudoTuple(Of Integer, String, Decimal)) = CurrenciesRatesCache.Instance(Provider).AllCurrenciesRatesList
                Dim currencyCode As String = String.Empty
                If TypeOf Me Is OfficeInteraction Then
                    Dim officeInteraction As OfficeInteraction = TryCast(Me, OfficeInteraction)
                    If officeInteraction IsNot Nothing Then
                        If Not String.IsNullOrEmpty(field.MathExpression) AndAlso field.MathExpression.Contains("CurrencyBuiltinField") Then
                            Dim findedCurrencyByFieldXmlData As Boolean = False
                            Dim currencyId As Integer = -1
                            Dim designId As Integer = 0
                            ' The design id comes from the file type first, then the document
                            ' type, then the contact type's company or person design, depending on
                            ' the contact's table.
                            If objectFile IsNot Nothing AndAlso objectFile.FileType IsNot Nothing Then
                                designId = objectFile.FileType.DesignId
                            ElseIf objectDocument IsNot Nothing AndAlso objectDocument.DocumentType(True) IsNot Nothing Then
                                designId = objectDocument.DocumentType(True).DesignId
                            ElseIf objectContact IsNot Nothing AndAlso objectContact.ContactType IsNot Nothing Then
                                If objectContact.TableId = TableId.Company Then
                                    designId = objectContact.ContactType.CompanyDesignId
                                ElseIf objectContact.TableId = TableId.Person Then
                                    designId = objectContact.ContactType.PersonDesignId
                                End If
                            End If
                            ' The file or document is reloaded by id to read its currency, and the
                            ' reloaded object can also supply a design id when none was found
                            ' above.
                            If objectFile IsNot Nothing Then
                                Dim file As File = File.LoadById(Provider, objectFile.Id, False, False, True, True, False, False)
                                If file IsNot Nothing Then
                                    currencyId = file.CurrencyId
                                    If designId <= 0 AndAlso file.FileType IsNot Nothing Then
                                        designId = file.FileType.DesignId
                                    End If
                                End If
                            ElseIf objectDocument IsNot Nothing Then
                                Dim document As Document = Document.LoadById(Provider, objectDocument.Id, False, False, False, False, False, False, False)
                                If document IsNot Nothing Then
                                    currencyId = document.CurrencyId
                                    If designId <= 0 AndAlso document.DocumentType(True) IsNot Nothing Then
                                        designId = document.DocumentType(True).DesignId
                                    End If
                                End If
                            End If
                            Dim currency As Currency.Currency = Nothing
                            If currencyId > 0 Then
                                currency = Model.Currency.Currency.LoadById(Provider, currencyId)
                            End If
                            If currency IsNot Nothing Then
                                currencyCode = currency.CurrencyCode
                                findedCurrencyByFieldXmlData = True
                            End If
                            ' Without a record currency, the design id may fall back to this
                            ' interaction's own document or model file, and the Currency built-in
                            ' control's default currency then supplies the code.
                            If Not findedCurrencyByFieldXmlData Then
                                If designId <= 0 Then
                                    If officeInteraction IsNot Nothing AndAlso officeInteraction.Document IsNot Nothing AndAlso officeInteraction.Document.DocumentType(True) IsNot Nothing Then
                                        designId = officeInteraction.Document.DocumentType(True).DesignId
                                    ElseIf officeInteraction IsNot Nothing AndAlso officeInteraction.ModelFile IsNot Nothing AndAlso officeInteraction.ModelFile.FileType IsNot Nothing Then
                                        designId = officeInteraction.ModelFile.FileType.DesignId
                                    End If
                                End If
                                Dim fields As Dictionary(Of String, Model.Designer.XamlControl) = Nothing
                                If designId > 0 Then
                                    fields = MetaForms.Form.LoadAllXamlControlsByFormId(Provider, designId)
                                End If
                                Dim localCurrencyId As Integer = -1
                                If fields IsNot Nothing AndAlso fields.Count > 0 Then
                                    Dim buildInControl As Model.Designer.XamlControl = MetaForms.Form.FindBuiltInXamlControlInDictionary(fields, BuiltInField.Currency)
                                    If buildInControl IsNot Nothing AndAlso TypeOf buildInControl Is BuiltInControl Then
                                        Dim currentControl As BuiltInControl = TryCast(buildInControl, BuiltInControl)
                                        If currentControl IsNot Nothing AndAlso currentControl.BuiltInField = BuiltInField.Currency Then
                                            localCurrencyId = currentControl.DefaultCurrencyId
                                        End If
                                    End If
                                End If
                                If localCurrencyId > 0 Then
                                    Dim localCurrency As Currency.Currency = Nothing
                                    localCurrency = Model.Currency.Currency.LoadById(Provider, localCurrencyId)
                                    If localCurrency IsNot Nothing Then
                                        currencyCode = localCurrency.CurrencyCode
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' When showDisplayValue is False, the pattern is dropped so Evaluate returns the
                ' unformatted result.
                Dim format As String = field.Pattern
                If Not showDisplayValue Then
                    format = ""
                End If
                Return MathExpression.Evaluate(field.MathExpression, format, NumericFields, AllNumericFields, allCurrenciesRatesList, currencyCode, exceptionType)
            End If
        End Function
        ''' <summary>
        ''' Reads one field's value and its optional currency code from customdata XML whose root is
        ''' &lt;customdata&gt;. Elements are looked up under lower-cased names, which match because
        ''' RecalcNumericFields passes lower-cased XML; values, currency codes included, therefore
        ''' arrive lower-cased as well. Parse errors are swallowed and add nothing.
        ''' </summary>
        Protected Sub AddNumericFieldValue(ByVal customdata As String, ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field)
            Dim document As New Xml.XmlDocument
            Try
                document.LoadXml(customdata)
                Dim TagItem As XmlElement = TryCast(document.SelectSingleNode("customdata"), XmlElement)
                If TagItem IsNot Nothing Then
                    Dim fieldNode As XmlElement = TryCast(TagItem.SelectSingleNode(field.Name.ToLower), XmlElement)
                    If fieldNode IsNot Nothing Then
                        Dim fieldValue As String = fieldNode.InnerText
                        Dim codeFieldName As String = (field.Name & "_servcustdatecurrencycode").ToLower
                        Dim currencyNode As XmlElement = TryCast(TagItem.SelectSingleNode(codeFieldName), XmlElement)
                        Dim codeValue As String = String.Empty
                        If currencyNode IsNot Nothing Then
                            codeValue = currencyNode.InnerText
                        End If
                        Dim formulaField As New FormulaField
                        formulaField.FieldName = field.Name
                        formulaField.FieldValue = fieldValue
                        formulaField.FieldCurrencyCode = codeValue
                        ' Entries that FormulaField's own equality finds already present are not
                        ' added again.
                        If Not NumericFields.Contains(formulaField) Then
                            NumericFields.Add(formulaField)
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces NumericFields with the values found in customData. Each bracketed name is
        ''' unwrapped, so "[Amount]" gives "Amount", and is read only when "&lt;amount&gt;" appears
        ''' in the lower-cased XML; an element written with attributes fails this text test. Empty
        ''' data leaves the list empty.
        ''' </summary>
        Protected Sub RecalcNumericFields(ByVal customData As String)
            NumericFields = New GartaNiaObjectList(Of FormulaField)
            If Not String.IsNullOrEmpty(customData) Then
                Dim lowerCustomData As String = customData.ToLower
                If AllNumericFields IsNot Nothing AndAlso AllNumericFields.Count > 0 Then
                    For Each formulaFieldName As String In AllNumericFields
                        Dim newName As String = formulaFieldName.Remove(formulaFieldName.Length - 1, 1).Remove(0, 1)
                        If lowerCustomData.Contains("<" & newName.ToLower & ">") Then
                            Dim field As New GartaNia.Fundamentals.Model.MetaForms.Field(Provider)
                            field.Type = BaseFieldType.Double
                            field.Name = newName
                            AddNumericFieldValue(lowerCustomData, field)
                        End If
                    Next
                End If
            End If
        End Sub
#End Region

#Region " contacts tags "
        ''' <summary>
        ''' Case-insensitive lookup through AllFieldsHashtable; returns Nothing when no field has
        ''' that name.
        ''' </summary>
        Protected Function GetDesignerFieldByName(ByVal fieldName As String) As GartaNia.Fundamentals.Model.MetaForms.Field
            If AllFieldsHashtable(Provider).ContainsKey(fieldName.ToLower) Then
                Return DirectCast(AllFieldsHashtable(Provider)(fieldName.ToLower), GartaNia.Fundamentals.Model.MetaForms.Field)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Company pickers, contact fields, user fields and file pickers count as picker fields.
        ''' </summary>
        Protected Function IsPickerField(ByVal field As GartaNia.Fundamentals.Model.MetaForms.Field) As Boolean
            If field Is Nothing Then
                Return False
            Else
                Dim isPicker As Boolean = False
                If field.Type = BaseFieldType.CompanyPicker OrElse field.Type = BaseFieldType.Contact OrElse field.Type = BaseFieldType.User OrElse field.Type = BaseFieldType.FilePicker Then
                    isPicker = True
                End If
                Return isPicker
            End If
        End Function
        ''' <summary>
        ''' True for picker fields whose merge field asks for the address or the company address,
        ''' except when the part type is ContactCompany. Contact part types and all other part types
        ''' give the same answer.
        ''' </summary>
        Public Function IsAddressFromPickerMergeField(ByVal mergeFieldData As MergeFieldData) As Boolean
            Dim designField As GartaNia.Fundamentals.Model.MetaForms.Field = mergeFieldData.FieldByName(mergeFieldData.FieldName)
            If designField Is Nothing Then
                Return False
            End If
            If Not IsPickerField(designField) Then
                Return False
            End If
            If mergeFieldData.PartType = TableId.Contact Then
                If mergeFieldData.ContactMergeProperty = ContactMergeProperty.Address Then
                    Return True
                ElseIf mergeFieldData.ContactMergeProperty = ContactMergeProperty.CompanyAddress Then
                    Return True
                End If
            ElseIf mergeFieldData.PartType = TableId.ContactCompany Then
                Return False
            Else
                If mergeFieldData.ContactMergeProperty = ContactMergeProperty.Address Then
                    Return True
                ElseIf mergeFieldData.ContactMergeProperty = ContactMergeProperty.CompanyAddress Then
                    Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Date pickers, doubles, formulas and integers carry a pattern; every other type, and an
        ''' unknown field, returns False.
        ''' </summary>
        Public Function IsMergeFieldWithPattern(ByVal mergeFieldData As MergeFieldData) As Boolean
            Dim designField As GartaNia.Fundamentals.Model.MetaForms.Field = mergeFieldData.FieldByName(mergeFieldData.FieldName)
            If designField Is Nothing Then
                Return False
            End If
            Select Case designField.Type
                Case BaseFieldType.DatePicker
                    Return True
                Case BaseFieldType.Double
                    Return True
                Case BaseFieldType.Formula
                    Return True
                Case BaseFieldType.Integer
                    Return True
                Case BaseFieldType.YesNo, BaseFieldType.ListSingle
                    Return False
            End Select
            Return False
        End Function
        ''' <summary>
        ''' Numeric and date-picker fields prefer the merge field's own pattern over the design
        ''' pattern. Formula fields take the pattern of the formula control in the document design
        ''' when objectType is Document, and in the file design otherwise. Anything else gives an
        ''' empty string.
        ''' </summary>
        Public Function GetMergeFieldPattern(ByVal mergeFieldData As MergeFieldData, objectType As ObjectType) As String
            Dim designField As GartaNia.Fundamentals.Model.MetaForms.Field = mergeFieldData.FieldByName(mergeFieldData.FieldName)
            If designField Is Nothing Then
                Return String.Empty
            End If
            Select Case designField.Type
                Case BaseFieldType.[Integer], BaseFieldType.Double, BaseFieldType.DatePicker
                    Dim format As String = mergeFieldData.Pattern
                    If String.IsNullOrEmpty(format) Then
                        format = GetFormat(designField, objectType)
                    End If
                    Return format
                Case BaseFieldType.Formula
                    Dim sourceType As MergeFieldData.MergeSourceType
                    If objectType = ObjectType.Document Then
                        sourceType = MergeFieldData.MergeSourceType.Document
                    Else
                        sourceType = MergeFieldData.MergeSourceType.File
                    End If
                    Dim designCollection As Dictionary(Of String, Model.Designer.XamlControl) = GetDesignCollectionBySourceType(sourceType)
                    If designCollection Is Nothing Then
                        Return String.Empty
                    End If
                    Dim field As Model.Designer.Formula = Nothing
                    If designCollection IsNot Nothing AndAlso designCollection.ContainsKey(designField.Name) Then
                        field = designCollection.Item(designField.Name)
                    End If
                    If field Is Nothing Then
                        Return String.Empty
                    End If
                    Return field.Pattern
            End Select
            Return String.Empty
        End Function
        ''' <summary>
        ''' Fills custom tags such as &lt;contact.phone&gt; in the address text for one contact.
        ''' Each tag becomes a MergeFieldData named by the text between the prefix dot and the
        ''' closing bracket: for "&lt;contact.phone&gt;", the start is 7+2 and the length 15-7-3,
        ''' giving "phone". Built-in fields come from the contact's FieldExtractor; custom fields
        ''' are read from the contact's customdata as sub values. The unescaped dot in the pattern
        ''' matches any character.
        ''' </summary>
        Protected Sub ParseContactTags(ByVal prefix As String, ByVal addressBuilder As StringBuilder, ByVal addressContact As Contact, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal designCollection As Dictionary(Of String, Model.Designer.XamlControl))
            Dim regex As New Regex(String.Format("<{0}.\w+>", prefix))
            Dim matches As MatchCollection = regex.Matches(addressBuilder.ToString)
            If matches.Count > 0 Then
                Dim mergeFieldDataDictionary As New Dictionary(Of String, MergeFieldData)
                For Each match As Match In matches
                    Dim stringName As String = match.Value
                    ' Each distinct tag text is processed once even if it occurs several times,
                    ' and Replace below substitutes every occurrence.
                    If Not mergeFieldDataDictionary.ContainsKey(stringName) Then
                        mergeFieldDataDictionary.Add(stringName, New MergeFieldData(addressContact.Provider, stringName.Substring(prefix.Length + 2, stringName.Length - prefix.Length - 3)))
                    End If
                Next
                ' Form and extractor come from caches, so repeated address blocks for the same
                ' contact type reuse them.
                Dim form As MetaForms.Form = ContactDesignCollectionCache.ContactForm(addressContact.ContactTypeId, addressContact.Type, Nothing)
                Dim fieldExtractor As FieldExtractor = FieldExtractorCache.FieldExtractor(addressContact, form)
                For Each mergeFieldData As MergeFieldData In mergeFieldDataDictionary.Values
                    ' Merge fields already flagged incorrect skip the lookup and keep their tag in
                    ' the text.
                    If mergeFieldData.IsFieldCorrect Then
                        If mergeFieldData.FieldType = MicrosoftOfficeProperty.GartaNiaFieldType.BuiltIn Then
                            mergeFieldData.SetValue(fieldExtractor.GetSystemFieldValue(mergeFieldData.BuiltInField), MergeValueType.Unformatted)
                        Else
                            Dim designerField As GartaNia.Fundamentals.Model.MetaForms.Field = Nothing
                            ' Field names are compared trimmed and lower-cased against the merge
                            ' field name.
                            For Each field As GartaNia.Fundamentals.Model.MetaForms.Field In Me(addressContact.Provider)
                                If field.Name.Trim.ToLower = mergeFieldData.FieldName.ToLower Then
                                    designerField = field
                                    Exit For
                                End If
                            Next
                            If designerField IsNot Nothing Then
                                Select Case designerField.Type
                                    ' Picker-typed fields are flagged incorrect, so their tag
                                    ' stays in the text.
                                    Case BaseFieldType.User, BaseFieldType.Contact, BaseFieldType.CompanyPicker
                                        mergeFieldData.IsFieldCorrect = False
                                    Case Else
                                        ' Only simple names are read from the contact's own data;
                                        ' dotted names are flagged incorrect.
                                        If mergeFieldData.NameDotSeparatedList.Length = 1 Then
                                            GetCustomFieldValue(addressContact.CustomData, mergeFieldData, designerField, ObjectType.AddressContact, True, designCollection, Nothing, Nothing, Nothing, True)
                                        Else
                                            mergeFieldData.IsFieldCorrect = False
                                        End If
                                End Select
                            Else
                                ' Unknown names stay undefined, and the step below blanks their
                                ' tag only if the merge field still counts as correct.
                                mergeFieldData.IsDefined = False
                            End If
                        End If
                    End If
                    ' Defined fields are replaced by their value and correct but empty fields by
                    ' nothing; incorrect ones keep their tag.
                    If mergeFieldData.IsDefined Then
                        addressBuilder.Replace(String.Format("<{0}.{1}>", prefix, mergeFieldData.Name), mergeFieldData.Value)
                    ElseIf mergeFieldData.IsFieldCorrect Then
                        addressBuilder.Replace(String.Format("<{0}.{1}>", prefix, mergeFieldData.Name), String.Empty)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills an address template in a fixed order: person tags, then custom &lt;contact.*&gt;
        ''' tags with AddressContact set to the person, then the same for the company, and finally
        ''' user tags for any &lt;contact.*&gt; still left. A present person uses up the contact
        ''' tags, so a user name does not override them. Afterwards, runs of spaces collapse to one,
        ''' and blank lines left by empty tags are removed when the template itself has no blank
        ''' line.
        ''' </summary>
        Protected Function GetAddressString(ByVal person As Contact, company As Contact, personAddress As Users.Address, companyAddress As Users.Address, userAddress As Users.Address, ByVal userName As String, ByVal addressFormat As String, companyPersonRelation As String) As String
            Dim sb As New StringBuilder
            sb.Append(addressFormat)
            If person IsNot Nothing Then
                sb.Replace("<contact.displayname>", person.DisplayName)
                sb.Replace("<contact.relation>", companyPersonRelation)
                sb.Replace("<contact.position>", person.Position)
                If personAddress IsNot Nothing Then
                    sb.Replace("<contact.street>", personAddress.Street)
                    sb.Replace("<contact.region>", personAddress.Region)
                    sb.Replace("<contact.zipcode>", personAddress.ZipCode)
                    sb.Replace("<contact.city>", personAddress.City)
                    sb.Replace("<contact.country>", GetCountryString(personAddress.Country))
                Else
                    sb.Replace("<contact.street>", "")
                    sb.Replace("<contact.region>", "")
                    sb.Replace("<contact.zipcode>", "")
                    sb.Replace("<contact.city>", "")
                    sb.Replace("<contact.country>", "")
                End If
                ' AddressContact has to be set before NewAddressContactDesignCollection is read,
                ' so the collection describes the person's form.
                AddressContact = person
                ' Custom tags are parsed only after the fixed tags have been replaced, so names
                ' such as street never reach the custom-field lookup.
                ParseContactTags("contact", sb, person, LocalOffsetHoursSummer, LocalOffsetHoursWinter, NewAddressContactDesignCollection)
            Else
                ' Without a person, relation and position have no source; the display name and
                ' address tags are left for the user branch below.
                sb.Replace("<contact.relation>", "")
                sb.Replace("<contact.position>", "")
            End If
            If company IsNot Nothing Then
                sb.Replace("<company.displayname>", company.DisplayName)
                If companyAddress IsNot Nothing Then
                    sb.Replace("<company.street>", companyAddress.Street)
                    sb.Replace("<company.region>", companyAddress.Region)
                    sb.Replace("<company.zipcode>", companyAddress.ZipCode)
                    sb.Replace("<company.city>", companyAddress.City)
                    sb.Replace("<company.country>", GetCountryString(companyAddress.Country))
                Else
                    sb.Replace("<company.street>", "")
                    sb.Replace("<company.region>", "")
                    sb.Replace("<company.zipcode>", "")
                    sb.Replace("<company.city>", "")
                    sb.Replace("<company.country>", "")
                End If
                ' Switching AddressContact to the company makes the next read of
                ' NewAddressContactDesignCollection rebuild from the company's form.
                AddressContact = company
                ParseContactTags("company", sb, company, LocalOffsetHoursSummer, LocalOffsetHoursWinter, NewAddressContactDesignCollection)
            Else
                sb.Replace("<company.displayname>", "")
                sb.Replace("<company.street>", "")
                sb.Replace("<company.region>", "")
                sb.Replace("<company.zipcode>", "")
                sb.Replace("<company.city>", "")
                sb.Replace("<company.country>", "")
            End If

            ' An empty user name still takes this branch; only Nothing skips it.
            If userName IsNot Nothing Then
                sb.Replace("<contact.displayname>", userName)
                If userAddress IsNot Nothing Then
                    sb.Replace("<contact.street>", userAddress.Street)
                    sb.Replace("<contact.region>", userAddress.Region)
                    sb.Replace("<contact.zipcode>", userAddress.ZipCode)
                    sb.Replace("<contact.city>", userAddress.City)
                    sb.Replace("<contact.country>", GetCountryString(userAddress.Country))
                Else
                    sb.Replace("<contact.street>", "")
                    sb.Replace("<contact.region>", "")
                    sb.Replace("<contact.zipcode>", "")
                    sb.Replace("<contact.city>", "")
                    sb.Replace("<contact.country>", "")
                End If
            ElseIf person Is Nothing Then
                sb.Replace("<contact.displayname>", "")
                sb.Replace("<contact.street>", "")
                sb.Replace("<contact.region>", "")
                sb.Replace("<contact.zipcode>", "")
                sb.Replace("<contact.city>", "")
                sb.Replace("<contact.country>", "")
                sb.Replace("<contact.position>", "")
            End If
            Dim tempStr As String = sb.ToString.Trim
            ' Repeated until no double space remains, because one Replace pass turns three spaces
            ' into two.
            While tempStr.Contains("  ")
                tempStr = tempStr.Replace("  ", " ")
            End While
            ' Applied only when the template has no blank line of its own. For the template
            ' "<contact.displayname>", "<contact.street>" and "<contact.city>" joined by CRLF with
            ' an empty street, "Name\r\n\r\nCity" becomes "Name\r\nCity".
            If Not addressFormat.Contains(vbCrLf & vbCrLf) Then
                While tempStr.Contains(vbCrLf & " " & vbCrLf)
                    tempStr = tempStr.Replace(vbCrLf & " " & vbCrLf, vbCrLf)
                End While
                While tempStr.Contains(vbCrLf & vbCrLf)
                    tempStr = tempStr.Replace(vbCrLf & vbCrLf, vbCrLf)
                End While
            End If

            Return tempStr
        End Function
        ''' <summary>
        ''' Chooses the template by the merge field's table. Address uses the part's table to pick
        ''' the company or contact template, CompanyAddress uses the company-contact template, and
        ''' Person or Contact use the contact template. Returns an empty string when no format is
        ''' given.
        ''' </summary>
        Protected Function GetAddressString(ByVal person As Contact, company As Contact, personAddress As Users.Address, companyAddress As Users.Address, userAddress As Users.Address, ByVal addressFormat As AddressFormat, ByVal fieldTableId As TableId, partTableId As TableId, ByVal userName As String, companyPersonRelation As String) As String
            If addressFormat Is Nothing Then
                Return String.Empty
            End If
            Dim addresTemplateFormat As String
            Select Case fieldTableId
                Case TableId.Address
                    If partTableId = TableId.Company Then
                        addresTemplateFormat = addressFormat.CompanyTemplate
                    ElseIf partTableId = TableId.Person Then
                        addresTemplateFormat = addressFormat.ContactTemplate
                    End If
                Case TableId.Person
                    addresTemplateFormat = addressFormat.ContactTemplate
                Case TableId.Company
                    addresTemplateFormat = addressFormat.CompanyTemplate
                Case TableId.CompanyAddress
                    addresTemplateFormat = addressFormat.CompanyContactTemplate
                Case TableId.Contact
                    addresTemplateFormat = addressFormat.ContactTemplate
            End Select
            Return GetAddressString(person, company, personAddress, companyAddress, userAddress, userName, addresTemplateFormat, companyPersonRelation)
        End Function
        ''' <summary>
        ''' Renders a user's address: only the user's display name and address fill the contact
        ''' tags, and the person and company tags are cleared.
        ''' </summary>
        Protected Function GetAddressString(ByVal userInformation As UserInformation, userAddress As Users.Address, addressFormat As AddressFormat, fieldTableId As TableId, partTableId As TableId) As String
            Dim userName As String = Nothing
            If userInformation IsNot Nothing Then
                userName = userInformation.DisplayName
            End If

            Dim companyPersonRelation As String = ""
            Return GetAddressString(Nothing, Nothing, Nothing, Nothing, userAddress, addressFormat, fieldTableId, partTableId, userName, companyPersonRelation)
        End Function
        ''' <param name="provider">The provider.</param>
        ''' <param name="localOffsetHoursSummer">The local offset hours summer.</param>
        ''' <param name="localOffsetHoursWinter">The local offset hours winter.</param>
        ''' <param name="cultureName">Name of the culture.</param>
        ''' <param name="person">The person.</param>
        ''' <param name="company">The company.</param>
        ''' <param name="personAddress">The person address.</param>
        ''' <param name="companyAddress">The company address.</param>
        ''' <param name="addressFormat">The address format.</param>
        ''' <param name="companyPersonRelation">The company person relation.</param>
        ''' <param name="contactDesignCollectionCache">The contact design collection cache.</param>
        ''' <param name="allCountries">The local all countries collection.</param>
        Public Shared Function GetAddressString(ByVal provider As Provider, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String, ByVal person As Contact, company As Contact, personAddress As Users.Address, companyAddress As Users.Address, ByVal addressFormat As String, companyPersonRelation As String, contactDesignCollectionCache As ContactDesignCollectionCache, allCountries As GartaNiaObjectList(Of Country)) As String
            ' Builds a throwaway instance for callers that have none. The offsets and optional
            ' cache are set before GetAddressString runs, so the FieldExtractorCache is created
            ' with them. A Nothing cache or country list is filled lazily by the instance.
            Dim pageInteraction As New OfficeInteractionBase(provider, allCountries)
            pageInteraction.LocalOffsetHoursSummer = localOffsetHoursSummer
            pageInteraction.LocalOffsetHoursWinter = localOffsetHoursWinter
            pageInteraction.ContactDesignCollectionCache = contactDesignCollectionCache
            ' The culture is changed on the calling thread and stays changed after this method
            ' returns.
            If Not String.IsNullOrEmpty(cultureName) Then
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(cultureName)
            End If
            Return pageInteraction.GetAddressString(person, company, personAddress, companyAddress, Nothing, String.Empty, addressFormat, companyPersonRelation)
        End Function
        ''' <param name="provider">The provider.</param>
        ''' <param name="localOffsetHoursSummer">The local offset hours summer.</param>
        ''' <param name="localOffsetHoursWinter">The local offset hours winter.</param>
        ''' <param name="cultureName">Name of the culture.</param>
        ''' <param name="person">The person.</param>
        ''' <param name="company">The company.</param>
        ''' <param name="personAddress">The person address.</param>
        ''' <param name="companyAddress">The company address.</param>
        ''' <param name="addressFormat">The address format.</param>
        ''' <param name="companyPersonRelation">The company person relation.</param>
        Public Shared Function GetAddressString(ByVal provider As Provider, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, ByVal cultureName As String, ByVal person As Contact, company As Contact, personAddress As Users.Address, companyAddress As Users.Address, ByVal addressFormat As String, companyPersonRelation As String) As String
            ' Same as the overload above, with a new contact design cache and countries loaded on
            ' demand.
            Return GetAddressString(provider, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, person, company, personAddress, companyAddress, addressFormat, companyPersonRelation, Nothing, Nothing)
        End Function
        ''' <summary>
        ''' Returns the person's position at the given company, matched by ContactId among
        ''' ContactCompanies. Returns an empty string when either side is missing, when no entry
        ''' matches, or when the matching entry has no position.
        ''' </summary>
        Public Shared Function GetCompanyPersonRelation(ByVal person As Person, company As Company) As String
            If person Is Nothing OrElse company Is Nothing Then
                Return String.Empty
            Else
                Dim position As String = String.Empty
                If person.ContactCompanies IsNot Nothing Then
                    For Each contactCompany As Company In person.ContactCompanies.Keys
                        If contactCompany IsNot Nothing AndAlso contactCompany.ContactId = company.ContactId Then
                            Dim companyPosition As ContactPosition = person.ContactCompanies(contactCompany)
                            If companyPosition Is Nothing Then
                                Exit For
                            End If
                            position = companyPosition.Position
                            Return position
                        End If
                    Next
                End If
                Return position
            End If
        End Function
        ''' <summary>
        ''' Hides the country line for the user's default country. If the input matches any alias of
        ''' that country, compared trimmed and lower-cased (" Xland " matches "xland"), an empty
        ''' string is returned; any other country is returned unchanged.
        ''' </summary>
        Protected Function GetCountryString(ByVal country As String) As String
            If String.IsNullOrEmpty(country) Then
                Return String.Empty
            End If
            If ExcludeCountryId > 0 Then
                Dim excludedCountry As Country = AllCountries.Where(Function(o As Country) o.CountryId = ExcludeCountryId).FirstOrDefault
                If excludedCountry IsNot Nothing AndAlso excludedCountry.CountryAliases(True) IsNot Nothing AndAlso excludedCountry.CountryAliases(True).Count > 0 AndAlso 0 < excludedCountry.CountryAliases(True).Where(Function(o As CountryAlias) o.CountryAlias.ToLower.Trim = country.ToLower.Trim).Count Then
                    Return String.Empty
                End If
            End If
            Return country
        End Function

#End Region

#Region " address with picker field "
        ''' <summary>
        ''' Fills person and/or company from the part according to the merge field's part type;
        ''' ByRef arguments a branch does not assign keep the values passed in. For a person part
        ''' with CompanyAddress, the primary company is taken only when the person has no primary
        ''' address (addressTypeId 0) or no address of the requested type.
        ''' </summary>
        Protected Sub FillContactsFromPart(ByVal mergeFieldData As MergeFieldData, part As Model.Part.Part, ByVal addressTypeId As Integer, ByRef person As Person, ByRef company As Company)
            Select Case mergeFieldData.PartType
                Case TableId.Person
                    If part.PartTableId = TableId.Company Then
                        company = CType(part, Model.Part.CompanyPart)(True)
                    Else
                        person = CType(part, Model.Part.PersonPart)(True)
                    End If
                Case TableId.Company
                    If part.PartTableId = TableId.Company Then
                        company = CType(part, Model.Part.CompanyPart)(True)
                    Else
                        person = CType(part, PersonPart)(True)
                        company = person.PrimaryCompany
                    End If
                Case TableId.CompanyAddress
                    If part.PartTableId = TableId.Company Then
                        company = CType(part, CompanyPart)(True)
                    Else
                        person = CType(part, PersonPart)(True)
                        If addressTypeId = 0 Then
                            If person.PrimaryAddress Is Nothing Then
                                company = person.PrimaryCompany
                            End If
                        Else
                            If GetContactAddress(person, addressTypeId) Is Nothing Then
                                company = person.PrimaryCompany
                            End If
                        End If
                    End If
                Case TableId.Address
                    If part.PartTableId = TableId.Company Then
                        company = CType(part, CompanyPart)(True)
                    Else
                        person = CType(part, PersonPart)(True)
                        company = person.PrimaryCompany
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Chooses the template that fits the contacts FillContactsFromPart found; a company part
        ''' gets the company template in every listed part type.
        ''' </summary>
        Protected Function GetAddressFormatTemplateType(ByVal mergeFieldData As MergeFieldData, part As Model.Part.Part, person As Person, company As Company, personAddress As Users.Address) As AddressFormatBase.TemplateType
            Select Case mergeFieldData.PartType
                Case TableId.Person
                    If part.PartTableId = TableId.Company Then
                        Return AddressFormatBase.TemplateType.CompanyTemplate
                    End If
                    Return AddressFormatBase.TemplateType.ContactTemplate
                Case TableId.Company
                    If part.PartTableId = TableId.Company Then
                        Return AddressFormatBase.TemplateType.CompanyTemplate
                    Else
                        ' For a person part, a real company (ContactId above 0) gives the
                        ' company-contact template and otherwise the contact template. A person
                        ' without a primary address switches to the company template whenever a
                        ' company object exists, and otherwise to the contact template.
                        Dim templateType As AddressFormatBase.TemplateType
                        If company IsNot Nothing AndAlso company.ContactId > 0 Then
                            templateType = AddressFormatBase.TemplateType.CompanyContactTemplate
                        Else
                            templateType = AddressFormatBase.TemplateType.ContactTemplate
                        End If
                        If person.PrimaryAddress Is Nothing Then
                            If company IsNot Nothing Then
                                templateType = AddressFormatBase.TemplateType.CompanyTemplate
                            Else
                                templateType = AddressFormatBase.TemplateType.ContactTemplate
                            End If
                        End If
                        Return templateType
                    End If
                ' A person address found takes precedence; only without one does a saved company
                ' switch to the company template.
                Case TableId.CompanyAddress
                    If part.PartTableId = TableId.Company Then
                        Return AddressFormatBase.TemplateType.CompanyTemplate
                    End If
                    If personAddress IsNot Nothing Then
                        Return AddressFormatBase.TemplateType.ContactTemplate
                    ElseIf company IsNot Nothing AndAlso company.ContactId > 0 Then
                        Return AddressFormatBase.TemplateType.CompanyTemplate
                    Else
                        Return AddressFormatBase.TemplateType.ContactTemplate
                    End If
                Case TableId.Address
                    If part.PartTableId = TableId.Company Then
                        Return AddressFormatBase.TemplateType.CompanyTemplate
                    End If
                    If company IsNot Nothing AndAlso company.ContactId > 0 Then
                        Return AddressFormatBase.TemplateType.CompanyContactTemplate
                    End If
                    Return AddressFormatBase.TemplateType.ContactTemplate
            End Select
        End Function
        ''' <summary>
        ''' Returns the first address whose type id matches exactly, or Nothing.
        ''' </summary>
        Protected Function GetContactAddress(contact As Contact, addressTypeId As Integer) As Users.Address
            Dim address As Users.Address = Nothing
            If contact IsNot Nothing AndAlso contact.Addresses IsNot Nothing Then
                For Each currentAddress As Users.Address In contact.Addresses
                    If currentAddress.AddressTypeId = addressTypeId Then
                        address = currentAddress
                        Exit For
                    End If
                Next
            End If
            Return address
        End Function
        ''' <summary>
        ''' Uses PrimaryAddress, and when that is Nothing, the first address flagged Primary.
        ''' </summary>
        Protected Function GetContactPrimaryAddress(ByVal contact As Contact) As Users.Address
            Dim contactAddress As Users.Address = Nothing
            If contact IsNot Nothing Then
                contactAddress = contact.PrimaryAddress
                If contactAddress Is Nothing AndAlso contact.Addresses IsNot Nothing AndAlso contact.Addresses.Count > 0 Then
                    contactAddress = contact.Addresses.Where(Function(o As Users.Address) o.Primary).FirstOrDefault
                End If
            End If
            Return contactAddress
        End Function
        ''' <summary>
        ''' Gets the address format string.
        ''' </summary>
        ''' <param name="addressFormat">The address format.</param>
        ''' <param name="templateType">Type of the template.</param>
        ''' <param name="personAddress">The person address.</param>
        ''' <param name="companyAddress">The company address.</param>
        ''' <param name="allCountries">The local all countries collection.</param>
        Public Shared Function GetAddressFormatString(ByVal addressFormat As AddressFormat, ByVal templateType As AddressFormatBase.TemplateType, ByVal personAddress As Users.Address, ByVal companyAddress As Users.Address, allCountries As GartaNiaObjectList(Of Country)) As String
            ' Prefers an active country-specific template for the address's country and otherwise
            ' falls back to the format's general template of the same type. An unknown or empty
            ' country resolves to id 0 and so uses the general template.
            If addressFormat Is Nothing Then
                Return String.Empty
            End If
            Dim country As String = GetCountry(templateType, personAddress, companyAddress)
            Dim addressFormatCountry As AddressFormatCountry = GetAddressFormatCountry(addressFormat, country, allCountries)
            If addressFormatCountry IsNot Nothing Then
                Return addressFormatCountry.Template(templateType)
            End If
            Return addressFormat.Template(templateType)
        End Function
        ''' <summary>
        ''' The person's country wins when it is non-empty; otherwise the company's country is
        ''' returned, which may be Nothing. The template type is not consulted.
        ''' </summary>
        Public Shared Function GetCountry(ByVal templateType As AddressFormatBase.TemplateType, ByVal personAddress As Users.Address, ByVal companyAddress As Users.Address) As String
            Dim personCountry As String
            If personAddress IsNot Nothing Then
                personCountry = personAddress.Country
            End If
            Dim companyCountry As String
            If companyAddress IsNot Nothing Then
                companyCountry = companyAddress.Country
            End If
            If Not String.IsNullOrEmpty(personCountry) Then
                Return personCountry
            End If
            Return companyCountry
        End Function
        Public Shared Function GetAddressFormatCountry(ByVal addressFormat As AddressFormat, ByVal country As String, allCountries As GartaNiaObjectList(Of Country)) As AddressFormatCountry
            ' The alias lookup yields 0 for empty or unknown countries, meaning no
            ' country-specific template; otherwise the first active entry for that country id is
            ' returned.
            Dim countryId As Integer = GetCountryIdByAlias(allCountries, country)
            If countryId = 0 Then
                Return Nothing
            End If
            If addressFormat.AddressFormatCountries(True) IsNot Nothing AndAlso addressFormat.AddressFormatCountries(True).Count > 0 Then
                Return addressFormat.AddressFormatCountries(True).Where(Function(o As AddressFormatCountry) o.CountryId = countryId AndAlso o.Active).FirstOrDefault
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Matches the alias over all countries, ignoring case and surrounding whitespace; the
        ''' first country with a matching alias wins, and no match or an empty list gives 0.
        ''' </summary>
        Public Shared Function GetCountryIdByAlias(allCountries As GartaNiaObjectList(Of Country), ByVal country As String) As Integer
            If String.IsNullOrEmpty(country) Then
                Return 0
            End If
            country = country.Trim.ToLower
            Dim result As Integer = 0
            If allCountries IsNot Nothing AndAlso allCountries.Count > 0 Then
                For Each currentCountry As Country In allCountries
                    If currentCountry.CountryAliases(True) IsNot Nothing AndAlso currentCountry.CountryAliases(True).Count > 0 Then
                        Dim countryAlias As CountryAlias = currentCountry.CountryAliases(True).Where(Function(o As CountryAlias) o.CountryAlias.ToLower.Trim = country).FirstOrDefault
                        If countryAlias IsNot Nothing Then
                            result = countryAlias.CountryId
                            Exit For
                        End If
                    End If
                Next
            End If
            Return result
        End Function
#End Region

#Region " Cpr "
        ''' <summary>
        ''' Gets the CPR value.
        ''' </summary>
        ''' <param name="gartaniaObject">The gartania object.</param>
        Protected Function GetCprValue(ByVal gartaniaObject As GartaNiaObject) As String
            ' Loads the stored CPR for a user or contact and inserts a hyphen before the last four
            ' characters: the 10 characters "1234567890" become "123456-7890", and 12 characters
            ' split 8 plus 4. Other lengths are returned as loaded; other object types and empty
            ' values give an empty string.
            If gartaniaObject Is Nothing Then
                Return String.Empty
            End If
            Dim cpr As String = ""
            Dim objectId As Integer = gartaniaObject.GetGartaNiaObjectId
            If TypeOf gartaniaObject Is User Then
                cpr = User.LoadCpr(Provider, objectId, False)
            ElseIf TypeOf gartaniaObject Is Contact Then
                cpr = Contact.LoadCpr(Provider, objectId, False)
            End If
            If Not String.IsNullOrEmpty(cpr) Then
                If cpr.Length = 10 Then
                    Dim firstHalf As String = cpr.Substring(0, 6)
                    Dim secondHalf As String = cpr.Substring(6, 4)
                    cpr = String.Concat(firstHalf, "-", secondHalf)
                End If
                ' After the 10-character case the string has 11 characters, so only inputs of
                ' exactly 12 reach this branch.
                If cpr.Length = 12 Then
                    Dim firstHalf As String = cpr.Substring(0, 8)
                    Dim secondHalf As String = cpr.Substring(8, 4)
                    cpr = String.Concat(firstHalf, "-", secondHalf)
                End If
            Else
                cpr = String.Empty
            End If
            Return cpr
        End Function
#End Region

        ''' <summary>
        ''' Removes the XML key collumn. Minimizing xml.
        ''' </summary>
        ''' <param name="initialString">The initial string.</param>
        Private Function RemoveFromXmlKeyColumn(ByVal initialString As String) As String
            ' Empty or Nothing input is returned unchanged. Otherwise the query result XML loses
            ' its key column and headers, and its queryResult root tags are renamed to simplegrid.
            If String.IsNullOrEmpty(initialString) Then
                Return initialString
            End If
            Return Model.DatabaseConnection.QueryResultItem.FromXmlString(Provider, initialString).GetQueryResultItemWithoutKeyColumnAndHeaders.ToXmlString.Replace("<queryResult>", "<simplegrid>").Replace("</queryResult>", "</simplegrid>")
        End Function
    End Class
End Namespace
