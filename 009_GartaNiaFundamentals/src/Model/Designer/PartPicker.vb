' Describes a contact picker field for the designer and saves it to, and loads it from, XML
' attributes. ToXml writes this control's settings on top of the base XamlControl output. The
' shared FromXml rebuilds an instance and checks for each optional attribute, so missing ones keep
' their defaults. The default-value and contact-list settings seed one default entry when read
' while empty, and they keep a display string in step; assigning the contact list can also switch
' SearchMethod to Search, depending on RelatedTo. The nested ContactsFromContactListValue holds an
' id and name pair with its own delimited text format, while the *String properties and the two
' label arrays translate enums and booleans to and from localized labels for editing.
Imports System.Xml
Imports GartaNia.Fundamentals.Objects.Designer.Xaml
Imports GartaNia.Fundamentals.Enums.Designer.Xaml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Enums.Designer.Picker
Imports GartaNia.Fundamentals.Objects.Designer
Imports GartaNia.Fundamentals.Enums.Designer.UserInterfaceDesigner
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Designer

    ''' <summary>
    ''' Instances come from the constructor or from FromXml; a setting with no XML attribute keeps
    ''' the initializer declared here, except the booleans that FromXml sets explicitly when their
    ''' attribute is absent.
    ''' </summary>
    Public Class PartPicker
        Inherits XamlControl
        Implements IXamlPartsPickers

        ''' <summary>
        ''' When this has text, the ContactsFromContactList setter's own check leaves SearchMethod
        ''' alone; FromXml therefore reads it before the contact list.
        ''' </summary>
        Public Property RelatedTo As String

        ''' <summary>
        ''' The PROPERTYNAME_ constant values double as XML attribute names in ToXml and FromXml, so
        ''' changing one stops existing XML from loading that setting.
        ''' </summary>
        Public Const PROPERTYNAME_SUBSTITUTECONTACTPICKER As String = "SubstituteContactPicker"
        Public Property SubstituteContactPicker As String

        ''' <summary>
        ''' Both entry limits default to 0 and are stored as plain integer attributes; neither is
        ''' checked against the other here.
        ''' </summary>
        Public Property MinimumNumberOfEntries As Integer = 0

        Public Property MaximumNumberOfEntries As Integer = 0

        Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
        ''' <summary>
        ''' Starts empty so that the first read of DefaultValue seeds it.
        ''' </summary>
        Private _DefaultValue As New GartaNiaObjectList(Of PickerDefaultValue)
        ''' <summary>
        ''' Reading an empty list adds one PickerDefaultValue(-101) entry and refreshes the
        ''' DefaultValueString backing field, so a get never returns an empty list. The setter
        ''' stores the given list by reference and recomputes the string, so a later seeding adds
        ''' the entry into the very list that was assigned.
        ''' </summary>
        Public Property DefaultValue As GartaNiaObjectList(Of PickerDefaultValue)
            Get
                If _DefaultValue.Count = 0 Then
                    _DefaultValue.Add(New PickerDefaultValue(-101))
                    _DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
                End If
                Return _DefaultValue
            End Get
            Set(value As GartaNiaObjectList(Of PickerDefaultValue))
                _DefaultValue = value
                _DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
            End Set
        End Property

        Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
        ''' <summary>
        ''' True only when there is exactly one default entry and its Name equals the not-set label;
        ''' reading DefaultValue here may seed the list first.
        ''' </summary>
        Public ReadOnly Property DefaultValueNotSet As Boolean
            Get
                If DefaultValue.Count = 1 AndAlso DefaultValue(0).Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue") Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property
        ''' <summary>
        ''' Display text for DefaultValue; the DefaultValue getter and setter overwrite it through
        ''' its backing field, so a direct assignment lasts only until the list is next set or
        ''' seeded.
        ''' </summary>
        Public Property DefaultValueString As String = String.Empty

        Public Const PROPERTYNAME_CONTACTSFROMCONTACTLIST As String = "ContactsFromContactList"
        ''' <summary>
        ''' Starts empty so that the first read of ContactsFromContactList seeds the all entry.
        ''' </summary>
        Private _ContactsFromContactList As New GartaNiaObjectList(Of ContactsFromContactListValue)
        ''' <summary>
        ''' On an empty read, the getter adds the all entry (Id -1), sets the display string to the
        ''' all label and forces SearchMethod to Search whatever RelatedTo holds. The setter stores
        ''' the list and rebuilds the display string from the names. It then indexes the list
        ''' through the getter, so an empty list that is assigned is seeded at that point.
        ''' </summary>
        Public Property ContactsFromContactList As GartaNiaObjectList(Of ContactsFromContactListValue)
            Get
                If _ContactsFromContactList.Count = 0 Then
                    _ContactsFromContactList.Add(New ContactsFromContactListValue(-1))
                    _ContactsFromContactListString = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                    _SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.Search
                End If
                Return _ContactsFromContactList
            End Get
            Set(value As GartaNiaObjectList(Of ContactsFromContactListValue))
                _ContactsFromContactList = value
                _ContactsFromContactListString = ContactsFromContactListValue.ToContactsFromContactListValueString(_ContactsFromContactList)
                ' Example: assigning an empty list seeds the -1 entry through the getter and sets
                ' Search; assigning [5 A] with RelatedTo empty leaves SearchMethod unchanged; and
                ' [5 A, 7 B] sets Search unless RelatedTo has text.
                If ContactsFromContactList(0).Id = -1 OrElse ContactsFromContactList.Count > 1 Then
                    If String.IsNullOrEmpty(RelatedTo) Then
                        _SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.Search
                    End If
                End If
            End Set
        End Property

#Region "ContactsFromContactListValue"
        ''' <summary>
        ''' An id and display name for one selected contact list, written as Id|||Name per item with
        ''' ~~~ between items; Id -1 marks the all choice.
        ''' </summary>
        Public Class ContactsFromContactListValue

            Public Property Id As Integer = 0

            Public Property Name As String = String.Empty

            ''' <summary>
            ''' A name containing this text splits into more than two parts, and the string
            ''' constructor then yields the all entry.
            ''' </summary>
            Private Const PropertyDelimiter As String = "|||"

            Private Const ListDelimiter As String = "~~~"

            ''' <summary>
            ''' Only Id -1 gets a name here; any other id keeps an empty Name.
            ''' </summary>
            Public Sub New(id As Integer)
                Me.Id = id
                If id = -1 Then
                    Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                End If
            End Sub

            Public Sub New(id As Integer, name As String)
                Me.Id = id
                Me.Name = name
            End Sub

            ''' <summary>
            ''' The per-item form that the string constructor reads back; Id 5 named A gives 5|||A.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.Id.ToString & PropertyDelimiter & Me.Name
            End Function

            ''' <summary>
            ''' Anything that does not split into exactly two parts, such as text without the
            ''' delimiter, becomes the all entry with Id -1.
            ''' </summary>
            Public Sub New(serializedPropertyString As String)
                Dim stringArray = serializedPropertyString.Split({PropertyDelimiter}, StringSplitOptions.None)

                If stringArray.Count = 2 Then

                    ' An Id of 0 is normalized to -1 with the "all" label. For example,
                    ' "5|||Suppliers" gives Id 5 and Name "Suppliers", while "0|||x" gives Id -1.
                    ' A non-numeric first part makes System.Convert.ToInt32 throw FormatException.
                    If System.Convert.ToInt32(stringArray(0)) = 0 Then
                        Me.Id = -1
                        Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                    Else
                        Me.Id = System.Convert.ToInt32(stringArray(0))
                        Me.Name = stringArray(1)
                    End If
                Else
                    Me.Id = -1
                    Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                End If
            End Sub

            ''' <summary>
            ''' Splits on ~~~ and drops empty pieces, so an empty string gives an empty list and
            ''' 5|||A~~~7|||B gives two items; each piece goes through the string constructor.
            ''' </summary>
            Public Shared Function ConvertStringToContactsFromContactListValueList(value As String) As GartaNiaObjectList(Of ContactsFromContactListValue)

                Dim returnList As New GartaNiaObjectList(Of ContactsFromContactListValue)

                returnList.AddRange(value.Split({ListDelimiter}, StringSplitOptions.RemoveEmptyEntries).Select(Function(item) New ContactsFromContactListValue(item)))

                Return returnList

            End Function

            ''' <summary>
            ''' Inverse of ConvertStringToContactsFromContactListValueList; an empty list gives an
            ''' empty string.
            ''' </summary>
            Public Shared Function ConvertContactsFromContactListValueListToString(value As GartaNiaObjectList(Of ContactsFromContactListValue)) As String

                Dim returnString As String = String.Empty

                For Each item As ContactsFromContactListValue In value

                    returnString = returnString & item.ToString & ListDelimiter

                Next

                ' Only the final delimiter is removed, so a trailing '~' of the last name is kept.
                ' For example, ids 5 and 7 named A and B give "5|||A~~~7|||B".
                If returnString.EndsWith(ListDelimiter) Then returnString = returnString.Substring(0, returnString.Length - ListDelimiter.Length)
                Return returnString

            End Function

            ''' <summary>
            ''' Joins the ids with the given delimiter, so ids 5 and 7 with "," give "5,7" and an
            ''' empty list gives an empty string. TrimEnd removes any trailing characters that occur
            ''' in the delimiter, rather than the delimiter as one whole string.
            ''' </summary>
            Public Shared Function ConvertContactsFromContactListValueListToIdString(value As GartaNiaObjectList(Of ContactsFromContactListValue), delimiter As String) As String

                Dim returnString As String = String.Empty

                For Each item As ContactsFromContactListValue In value

                    returnString = returnString & item.Id.ToString & delimiter

                Next

                Return returnString.TrimEnd(delimiter.ToCharArray)

            End Function

            ''' <summary>
            ''' Builds display text from the names only, so A and B give "A; B"; TrimEnd strips any
            ''' trailing run of semicolons and spaces, including ones that end the last name.
            ''' </summary>
            Public Shared Function ToContactsFromContactListValueString(value As GartaNiaObjectList(Of ContactsFromContactListValue)) As String

                Dim returnString As String = String.Empty

                For Each item As ContactsFromContactListValue In value

                    returnString = returnString & item.Name & "; "

                Next

                returnString = returnString.TrimEnd("; ".ToCharArray)

                Return returnString

            End Function
        End Class
#End Region

        Public Const PROPERTYNAME_CONTACTSFROMCONTACTLISTSTRING As String = "ContactsFromContactListString"
        ''' <summary>
        ''' Shown in place of the list; the ContactsFromContactList getter and setter keep it in
        ''' step.
        ''' </summary>
        Public Property ContactsFromContactListString As String = String.Empty

        Public Const PROPERTYNAME_SEARCHMETHOD As String = "SearchMethod"
        ''' <summary>
        ''' Defaults to ContactList, but reading an empty contact list or assigning one may change
        ''' it to Search.
        ''' </summary>
        Public Property SearchMethod As GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.ContactList

        Public Const PROPERTYNAME_SEARCHMETHODSTRING As String = "SearchMethodString"
        ''' <summary>
        ''' Label form of SearchMethod for the designer; both conversions are inherited from
        ''' XamlControl.
        ''' </summary>
        Public Property SearchMethodString As String
            Get
                Return Me.ConvertPickerSearchMethodToString(Me.SearchMethod)
            End Get
            Set(value As String)
                Me.SearchMethod = Me.ConvertStringToPickerSearchMethod(value)
            End Set
        End Property

        Public Const PROPERTYNAME_FILTER As String = "Filter"
        ''' <summary>
        ''' Stored in XML as its integer value and cast back on load, so the enum's numbering must
        ''' stay stable.
        ''' </summary>
        Public Property Filter As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType = GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.All

        Public Const PROPERTYNAME_FILTERSTRING As String = "FilterString"
        ''' <summary>
        ''' Label form of Filter; a label that matches no case makes ConvertStringToFilter return
        ''' the enum's zero value.
        ''' </summary>
        Public Property FilterString As String
            Get
                Return Me.ConvertFilterToString(Me.Filter)
            End Get
            Set(value As String)
                Me.Filter = Me.ConvertStringToFilter(value)
            End Set
        End Property

        Public Const PROPERTYNAME_HANDLECONTACTSWITHOUTADDRESSTYPE As String = "HandleContactsWithoutAddressType"
        ''' <summary>
        ''' AlwaysAllow for new instances and whenever the XML attribute is missing.
        ''' </summary>
        Public Property HandleContactsWithoutAddressType As GartaNia.Fundamentals.Enums.HandleContactsWithoutAddressType = Enums.HandleContactsWithoutAddressType.AlwaysAllow

        Public Const PROPERTYNAME_HANDLECONTACTSWITHOUTADDRESSTYPESTRING As String = "HandleContactsWithoutAddressTypeString"
        ''' <summary>
        ''' The getter labels through EnumValueToLabel; the setter matches against the three labels
        ''' listed in HowToHandleArray.
        ''' </summary>
        Public Property HandleContactsWithoutAddressTypeString As String
            Get
                Return Me.ConvertHandleContactsToString(HandleContactsWithoutAddressType)
            End Get
            Set(value As String)
                Me.HandleContactsWithoutAddressType = Me.ConvertStringToHandleContacts(value)
            End Set
        End Property

        Public Const PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLE As String = "ButtonAddContactVisible"
        ''' <summary>
        ''' True for new instances, but FromXml sets it to False when the attribute is missing, so
        ''' XML without it loads with the button hidden.
        ''' </summary>
        Public Property ButtonAddContactVisible As Boolean = True

        Public Const PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLESTRING As String = "ButtonAddContactVisibleString"
        Public Property ButtonAddContactVisibleString As String
            Get
                Return XamlControl.StringFromBoolean(Me.ButtonAddContactVisible)
            End Get
            Set(value As String)
                Me.ButtonAddContactVisible = XamlControl.BooleanFromString(value)
            End Set
        End Property

        ''' <summary>
        ''' Attribute name for AllowQuickContact; unlike ButtonAddContactVisible, a missing
        ''' attribute loads as True.
        ''' </summary>
        Public Const PROPERTYNAME_BUTTON_AllowQuickContact_VISIBLE As String = "AllowQuickContact"
        Public Property AllowQuickContact As Boolean = True

        Public Const PROPERTYNAME_AllowQuickContact_VISIBLESTRING As String = "AllowQuickContactString"
        Public Property AllowQuickContactString As String
            Get
                Return XamlControl.StringFromBoolean(Me.AllowQuickContact)
            End Get
            Set(value As String)
                Me.AllowQuickContact = XamlControl.BooleanFromString(value)
            End Set
        End Property

        ''' <summary>
        ''' Written to XML even when empty, and read back only if the attribute exists.
        ''' </summary>
        Public Property ContactNamePattern As String = ""
        Public Const PROPERTYNAME_CONTACTNAMEPATTERN As String = "ContactNamePattern"


        ''' <summary>
        ''' Writes the base output first, then BaseToXml, then this control's attributes on the same
        ''' element. DefaultValue and ContactsFromContactList are read here, which seeds them when
        ''' empty. The contact list is read before SearchMethod is written, so a switch to Search
        ''' caused by seeding is already in the saved value.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element = MyBase.ToXml(parentElement)

            Me.BaseToXml(element)

            Me.SetAttribute(element, "relatedTo", Me.RelatedTo)
            Me.SetAttribute(element, "minimumNumberOfEntries", Me.MinimumNumberOfEntries)
            Me.SetAttribute(element, "maximumNumberOfEntries", Me.MaximumNumberOfEntries)
            Me.SetAttribute(element, PROPERTYNAME_DEFAULTVALUE, PickerDefaultValue.ConvertPickerDefaultValueListToString(Me.DefaultValue))
            Me.SetAttribute(element, PROPERTYNAME_CONTACTSFROMCONTACTLIST, ContactsFromContactListValue.ConvertContactsFromContactListValueListToString(ContactsFromContactList))
            ' The three enums are written as integers and cast back with CType in FromXml.
            Me.SetAttribute(element, PROPERTYNAME_SEARCHMETHOD, CInt(Me.SearchMethod))
            Me.SetAttribute(element, PROPERTYNAME_FILTER, CInt(Me.Filter))
            Me.SetAttribute(element, PROPERTYNAME_HANDLECONTACTSWITHOUTADDRESSTYPE, CInt(Me.HandleContactsWithoutAddressType))
            Me.SetAttribute(element, "ButtonAddContactVisible", Me.ButtonAddContactVisible)
            Me.SetAttribute(element, "AllowQuickContact", Me.AllowQuickContact)
            Me.SetAttribute(element, PROPERTYNAME_CONTACTNAMEPATTERN, Me.ContactNamePattern)
            Me.SetAttribute(element, PROPERTYNAME_SUBSTITUTECONTACTPICKER, Me.SubstituteContactPicker)
            ' These three use private name constants that FromXml reads as well, so both sides
            ' must stay in step.
            Me.SetAttribute(element, PROPERTYNAME_MUST_CONTAIN_GEOMETRY, Me.MustContainGeometry)
            Me.SetAttribute(element, PROPERTYNAME_RELATEDTOMAP, Me.RelatedToMap)
            Me.SetAttribute(element, PROPERTYNAME_USEASFILEGEOMETRYAUTOMATICALLY, Me.UseAsFileGeometryAutomatically)
            Return element
        End Function

        ''' <summary>
        ''' Rejects any element whose name is not the class name PartPicker, which is the same text
        ''' as TagName. Base properties load first. Each setting then overrides the constructor
        ''' default only when its attribute exists, except relatedTo, which is always read, and the
        ''' booleans, which get explicit fallbacks.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As PartPicker

            If currentElement.Name <> GetType(PartPicker).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PartPicker).Name, currentElement.Name))
            End If

            Dim returnValue As New PartPicker(provider)

            XamlControl.BaseFromXml(provider, currentElement, returnValue)

            If currentElement.HasAttribute("minimumNumberOfEntries") = True Then
                returnValue.MinimumNumberOfEntries = SerializableObject.GetInteger(currentElement, "minimumNumberOfEntries")
            End If

            If currentElement.HasAttribute("maximumNumberOfEntries") = True Then
                returnValue.MaximumNumberOfEntries = SerializableObject.GetInteger(currentElement, "maximumNumberOfEntries")
            End If

            If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) = True Then
                ' Assigning through the property refreshes DefaultValueString; if the parsed list
                ' is empty, the next read seeds it.
                returnValue.DefaultValue = PickerDefaultValue.ConvertStringToPickerDefaultValueList(SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUE))
            End If

            ' The contact-list setter below may replace this with Search, so the stored
            ' SearchMethod survives only when that setter's conditions do not apply.
            If currentElement.HasAttribute(PROPERTYNAME_SEARCHMETHOD) = True Then
                returnValue.SearchMethod = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_SEARCHMETHOD), GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod)
            End If

            ' Must come before the contact list so that its setter sees the loaded RelatedTo.
            returnValue.RelatedTo = SerializableObject.GetString(currentElement, "relatedTo")

            ' Without this attribute the list stays empty until it is first read, and that read
            ' forces Search.
            If currentElement.HasAttribute(PROPERTYNAME_CONTACTSFROMCONTACTLIST) = True Then
                returnValue.ContactsFromContactList = ContactsFromContactListValue.ConvertStringToContactsFromContactListValueList(SerializableObject.GetString(currentElement, PROPERTYNAME_CONTACTSFROMCONTACTLIST))
            End If

            If currentElement.HasAttribute(PROPERTYNAME_FILTER) = True Then
                returnValue.Filter = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_FILTER), GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType)
            End If

            If currentElement.HasAttribute(PROPERTYNAME_HANDLECONTACTSWITHOUTADDRESSTYPE) = True Then
                returnValue.HandleContactsWithoutAddressType = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_HANDLECONTACTSWITHOUTADDRESSTYPE), GartaNia.Fundamentals.Enums.HandleContactsWithoutAddressType)
            End If

            ' A missing attribute means hidden, not the True from the property initializer.
            If currentElement.HasAttribute("ButtonAddContactVisible") = True Then
                returnValue.ButtonAddContactVisible = SerializableObject.GetBoolean(currentElement, "ButtonAddContactVisible")
            Else
                returnValue.ButtonAddContactVisible = False
            End If

            If currentElement.HasAttribute("AllowQuickContact") = True Then
                returnValue.AllowQuickContact = SerializableObject.GetBoolean(currentElement, "AllowQuickContact")
            Else
                returnValue.AllowQuickContact = True
            End If

            If currentElement.HasAttribute(PROPERTYNAME_CONTACTNAMEPATTERN) = True Then
                returnValue.ContactNamePattern = SerializableObject.GetString(currentElement, PROPERTYNAME_CONTACTNAMEPATTERN)
            End If

            If currentElement.HasAttribute(PROPERTYNAME_SUBSTITUTECONTACTPICKER) = True Then
                returnValue.SubstituteContactPicker = SerializableObject.GetString(currentElement, PROPERTYNAME_SUBSTITUTECONTACTPICKER)
            End If

            ' Missing geometry flags load as False, matching the field initializers.
            If currentElement.HasAttribute(PROPERTYNAME_MUST_CONTAIN_GEOMETRY) = True Then
                returnValue.MustContainGeometry = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_MUST_CONTAIN_GEOMETRY)
            Else
                returnValue.MustContainGeometry = False
            End If

            If currentElement.HasAttribute(PROPERTYNAME_RELATEDTOMAP) = True Then
                returnValue.RelatedToMap = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_RELATEDTOMAP)
            Else
                returnValue.RelatedToMap = False
            End If

            If currentElement.HasAttribute(PROPERTYNAME_USEASFILEGEOMETRYAUTOMATICALLY) = True Then
                returnValue.UseAsFileGeometryAutomatically = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_USEASFILEGEOMETRYAUTOMATICALLY)
            Else
                returnValue.UseAsFileGeometryAutomatically = False
            End If

            Return returnValue

        End Function

        Public Overrides Sub Reload()
        End Sub

        Public Overrides ReadOnly Property FieldType As BaseFieldType
            Get
                Return BaseFieldType.Partpicker
            End Get
        End Property

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@Partpicker_Partpicker")
            End Get
        End Property

        ''' <summary>
        ''' The same text as the class name that FromXml compares element names against.
        ''' </summary>
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "PartPicker"
            End Get
        End Property

        Public Property CopyDocumentPartsToParent As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting Implements IXamlPartsPickers.CopyDocumentPartsToParent

        ''' <summary>
        ''' Always reports True; assigned values are discarded.
        ''' </summary>
        Public Overloads Property SupportCopyPartsToParent As Boolean Implements IXamlPartsPickers.SupportCopyPartsToParent
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Fixed to TableId.Contact; assigned values are discarded.
        ''' </summary>
        Public Overloads Property PartTableId As TableId Implements IXamlPartsPickers.PartTableId
            Get
                Return TableId.Contact
            End Get
            Set(value As TableId)
            End Set
        End Property

        ''' <summary>
        ''' The private constant is the XML attribute name; the public _STRING constant names the
        ''' string-form property.
        ''' </summary>
        Private Const PROPERTYNAME_MUST_CONTAIN_GEOMETRY As String = "MustContainGeometry"
        Private _MustContainGeometry As Boolean = False
        Public Const PROPERTYNAME_MUST_CONTAIN_GEOMETRY_STRING As String = "MustContainGeometryString"
        Private _MustContainGeometryString As String

        Public Property MustContainGeometry As Boolean
            Get
                Return _MustContainGeometry
            End Get
            Set(value As Boolean)
                _MustContainGeometry = value
            End Set
        End Property

        ''' <summary>
        ''' String form for the designer, converted through the XamlControl boolean helpers; it
        ''' reads and writes the same field as MustContainGeometry.
        ''' </summary>
        Public Property MustContainGeometryString As String
            Get
                Return XamlControl.StringFromBoolean(_MustContainGeometry)
            End Get
            Set(value As String)
                _MustContainGeometry = XamlControl.BooleanFromString(value)
            End Set
        End Property

        Private Const PROPERTYNAME_RELATEDTOMAP As String = "RelatedToMap"
        Private _RelatedToMap As Boolean = False
        Public Const PROPERTYNAME_RELATEDTOMAP_STRING As String = "RelatedToMapString"
        Private _RelatedToMapString As String

        Public Property RelatedToMap As Boolean
            Get
                Return _RelatedToMap
            End Get
            Set(value As Boolean)
                _RelatedToMap = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as MustContainGeometryString, over the RelatedToMap field.
        ''' </summary>
        Public Property RelatedToMapString As String
            Get
                Return XamlControl.StringFromBoolean(_RelatedToMap)
            End Get
            Set(value As String)
                _RelatedToMap = XamlControl.BooleanFromString(value)
            End Set
        End Property

        Private Const PROPERTYNAME_USEASFILEGEOMETRYAUTOMATICALLY As String = "UseAsFileGeometryAutomatically"
        Private _UseAsFileGeometryAutomatically As Boolean = False
        Public Const PROPERTYNAME_USEASFILEGEOMETRYAUTOMATICALLY_STRING As String = "UseAsFileGeometryAutomaticallyString"
        Private _UseAsFileGeometryAutomaticallyString As String

        Public Property UseAsFileGeometryAutomatically As Boolean
            Get
                Return _UseAsFileGeometryAutomatically
            End Get
            Set(value As Boolean)
                _UseAsFileGeometryAutomatically = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern again, over the UseAsFileGeometryAutomatically field.
        ''' </summary>
        Public Property UseAsFileGeometryAutomaticallyString As String
            Get
                Return XamlControl.StringFromBoolean(_UseAsFileGeometryAutomatically)
            End Get
            Set(value As String)
                _UseAsFileGeometryAutomatically = XamlControl.BooleanFromString(value)
            End Set
        End Property

        Public Const DEFAULT_WIDTH As Integer = 600
        Public Const VALUE_DELIMITER As String = " "

        Public Const WEBFORM_CONTROL_MIN_HEIGHT As Integer = 24
        Public Const WEBFORM_CONTROL_MIN_HEIGHT_MULTILINE As Integer = 41

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The provider.</param>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Cache for FilterArray, filled on first read.
        ''' </summary>
        Private _FilterArray() As String

        ''' <summary>
        ''' Maps each FilterType to its label; a value outside the four cases returns Nothing.
        ''' </summary>
        Protected Function ConvertFilterToString(value As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType) As String

            Dim result As String = Nothing

            Select Case value

                Case GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.All
                    result = GartaNia.Fundamentals.Label.GetLabel("@Partpicker_SearchBoth")

                Case GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.OnlyCompanies
                    result = GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesign_SearchCompanies")

                Case GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.OnlyPersons
                    result = GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesigner_SearchPersons")

                Case GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.RelatedCompanies
                    result = GartaNia.Fundamentals.Label.GetLabel("@PartPicker_SearchRelatedCompanies")

            End Select

            Return result

        End Function


        ''' <summary>
        ''' Reverse of ConvertFilterToString. The cases compare against labels fetched at call time
        ''' and run in order, so the first equal label wins, and no match leaves the enum's zero
        ''' value.
        ''' </summary>
        Protected Function ConvertStringToFilter(value As String) As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType

            Dim result As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType

            Select Case value

                Case GartaNia.Fundamentals.Label.GetLabel("@Partpicker_SearchBoth")
                    result = GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.All

                Case GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesign_SearchCompanies")
                    result = GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.OnlyCompanies

                Case GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesigner_SearchPersons")
                    result = GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.OnlyPersons

                Case GartaNia.Fundamentals.Label.GetLabel("@PartPicker_SearchRelatedCompanies")
                    result = GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl.FilterType.RelatedCompanies

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Holds the four filter labels in the same order as the cases in ConvertStringToFilter, so
        ''' assigning entry 2 to FilterString yields OnlyPersons. Only null or empty slots are
        ''' refilled, so each label stays as first fetched.
        ''' </summary>
        Public ReadOnly Property FilterArray As String()
            Get

                ' Recreates the array when it is missing or shorter than four; ReDim without
                ' Preserve drops any earlier entries.
                If _FilterArray Is Nothing OrElse _FilterArray.Count < 4 Then
                    ReDim _FilterArray(3)
                End If

                If String.IsNullOrEmpty(_FilterArray(0)) Then
                    _FilterArray(0) = GartaNia.Fundamentals.Label.GetLabel("@Partpicker_SearchBoth")
                End If

                If String.IsNullOrEmpty(_FilterArray(1)) Then
                    _FilterArray(1) = GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesign_SearchCompanies")
                End If

                If String.IsNullOrEmpty(_FilterArray(2)) Then
                    _FilterArray(2) = GartaNia.Fundamentals.Label.GetLabel("@PartpickerDesigner_SearchPersons")
                End If

                If String.IsNullOrEmpty(_FilterArray(3)) Then
                    _FilterArray(3) = GartaNia.Fundamentals.Label.GetLabel("@PartPicker_SearchRelatedCompanies")
                End If

                Return _FilterArray

            End Get
        End Property


        ''' <summary>
        ''' Cache for HowToHandleArray, filled on first read.
        ''' </summary>
        Private _HowToHandleArray() As String

        ''' <summary>
        ''' The label text comes from the shared EnumValueToLabel helper, not from the labels
        ''' matched in ConvertStringToHandleContacts.
        ''' </summary>
        Protected Function ConvertHandleContactsToString(value As GartaNia.Fundamentals.Enums.HandleContactsWithoutAddressType) As String

            Return Fundamentals.EnumValueToLabel.EnumValueToString(value)

        End Function


        ''' <summary>
        ''' Compares the text against the three labels in order; any other text leaves the enum's
        ''' zero value.
        ''' </summary>
        Protected Function ConvertStringToHandleContacts(value As String) As GartaNia.Fundamentals.Enums.HandleContactsWithoutAddressType

            Dim result As GartaNia.Fundamentals.Enums.HandleContactsWithoutAddressType

            Select Case value

                Case GartaNia.Fundamentals.Label.GetLabel("@General_WarnOnInput")
                    result = Enums.HandleContactsWithoutAddressType.WarnOnInput

                Case GartaNia.Fundamentals.Label.GetLabel("@General_AlwaysAllow")
                    result = Enums.HandleContactsWithoutAddressType.AlwaysAllow

                Case GartaNia.Fundamentals.Label.GetLabel("@General_AlwaysDecline")
                    result = Enums.HandleContactsWithoutAddressType.AlwaysDecline

            End Select

            Return result

        End Function

        ''' <summary>
        ''' Filled in the same way as FilterArray, in the order WarnOnInput, AlwaysAllow,
        ''' AlwaysDecline that ConvertStringToHandleContacts matches.
        ''' </summary>
        Public ReadOnly Property HowToHandleArray As String()
            Get

                If _HowToHandleArray Is Nothing OrElse _HowToHandleArray.Count < 3 Then
                    ReDim _HowToHandleArray(2)
                End If

                If String.IsNullOrEmpty(_HowToHandleArray(0)) Then
                    _HowToHandleArray(0) = GartaNia.Fundamentals.Label.GetLabel("@General_WarnOnInput")
                End If

                If String.IsNullOrEmpty(_HowToHandleArray(1)) Then
                    _HowToHandleArray(1) = GartaNia.Fundamentals.Label.GetLabel("@General_AlwaysAllow")
                End If

                If String.IsNullOrEmpty(_HowToHandleArray(2)) Then
                    _HowToHandleArray(2) = GartaNia.Fundamentals.Label.GetLabel("@General_AlwaysDecline")
                End If

                Return _HowToHandleArray

            End Get
        End Property

    End Class

End Namespace
