' Describes a designer field for picking user groups and saves its settings as attributes of an
' XML element named GroupPicker. ToXml writes the entry limits, default value, searchable groups
' and search method, and FromXml reads them back. Each list is flattened into one attribute string
' by the nested SearchableGroupsValue helpers. The DefaultValue and SearchableGroups getters
' refill an empty list with a placeholder entry on read and keep the matching display string in
' step. SearchableGroupsWithChildren caches loaded groups and is cleared whenever SearchableGroups
' is assigned or refilled.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Designer

    ''' <summary>
    ''' An entity class.
    ''' </summary>
    Public Class GroupPicker
        Inherits XamlControl
        Implements Interfaces.IXamlPartsPickers

#Region " Constructors "

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Xml "

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            BaseToXml(element)

            SetAttribute(element, "minimumNumberOfEntries", Me.MinimumNumberOfEntries)
            SetAttribute(element, "maximumNumberOfEntries", Me.MaximumNumberOfEntries)
            ' Reading Me.DefaultValue runs its getter first, so an empty list reaches the
            ' converter as the single not-set placeholder.
            SetAttribute(element, PROPERTYNAME_DEFAULTVALUE, XamlControl.PickerDefaultValue.ConvertPickerDefaultValueListToString(Me.DefaultValue))
            ' The getter runs here too, so an empty list is saved as the all-groups entry, whose
            ' ToString gives -1, the "all" label and 0 joined by "|||".
            SetAttribute(element, PROPERTYNAME_SEARCHABLEGROUPS, GroupPicker.SearchableGroupsValue.ConvertSearchableGroupsValueListToString(Me.SearchableGroups))
            ' The enum is saved as its integer value and cast back to SearchMethod in FromXml.
            SetAttribute(element, PROPERTYNAME_SEARCHMETHOD, CInt(Me.SearchMethod))

            Return element
        End Function

        ''' <summary>
        ''' The element name must equal the class name, or an ArgumentException is thrown. Every
        ''' attribute is optional, and a missing one leaves the default: 0 for both limits,
        ''' NoSearch, and placeholder lists.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As GroupPicker
            If currentElement.Name = GetType(GroupPicker).Name Then
                Dim Control As New GroupPicker(provider)
                XamlControl.BaseFromXml(provider, currentElement, Control)

                If currentElement.HasAttribute("minimumNumberOfEntries") Then
                    Control.MinimumNumberOfEntries = GetInteger(currentElement, "minimumNumberOfEntries")
                End If
                If currentElement.HasAttribute("maximumNumberOfEntries") Then
                    Control.MaximumNumberOfEntries = GetInteger(currentElement, "maximumNumberOfEntries")
                End If
                If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then
                    Control.DefaultValue = XamlControl.PickerDefaultValue.ConvertStringToPickerDefaultValueList(GetString(currentElement, PROPERTYNAME_DEFAULTVALUE))
                End If
                If currentElement.HasAttribute(PROPERTYNAME_SEARCHABLEGROUPS) Then
                    ' Each list item goes through the SearchableGroupsValue string constructor,
                    ' which also accepts two-part strings and a Boolean third part.
                    Control.SearchableGroups = GroupPicker.SearchableGroupsValue.ConvertStringToSearchableGroupsValueList(GetString(currentElement, PROPERTYNAME_SEARCHABLEGROUPS))
                End If

                If currentElement.HasAttribute(PROPERTYNAME_SEARCHMETHOD) Then
                    Control.SearchMethod = CType(GetInteger(currentElement, PROPERTYNAME_SEARCHMETHOD), Enums.Designer.Picker.SearchMethod)
                End If

                Return Control
            Else
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(GroupPicker).Name}. Was {currentElement.Name}.")
            End If
        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' An instance of the BaseFieldType parseable to string holding the value of this object (field type).
        ''' </summary>
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.GroupPicker
            End Get
        End Property

        Public Overrides Sub Reload()
        End Sub

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@General_GroupPicker")
            End Get
        End Property

        Public Overrides ReadOnly Property TagName As String
            Get
                Return NameOf(GroupPicker)
            End Get
        End Property

        ''' <summary>
        ''' Assigning Nothing to an Integer gives 0, so both limits start at 0.
        ''' </summary>
        Public Property MinimumNumberOfEntries As Integer = Nothing
        Public Property MaximumNumberOfEntries As Integer = Nothing

        Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
        Private _DefaultValue As GartaNiaObjectList(Of XamlControl.PickerDefaultValue) = New GartaNiaObjectList(Of XamlControl.PickerDefaultValue)
        ''' <summary>
        ''' The getter has a side effect: an empty list gets one NotSet entry, and
        ''' DefaultValueString is rebuilt. The setter stores the list as given and rebuilds the
        ''' string from it.
        ''' </summary>
        Public Property DefaultValue As GartaNiaObjectList(Of XamlControl.PickerDefaultValue)
            Get
                If _DefaultValue.Count = 0 Then
                    _DefaultValue.Add(New XamlControl.PickerDefaultValue(XamlControl.PickerDefaultValue.ValueType.NotSet))
                    _DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
                End If
                Return _DefaultValue
            End Get
            Set(value As GartaNiaObjectList(Of XamlControl.PickerDefaultValue))
                _DefaultValue = value
                _DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
            End Set
        End Property

        Public ReadOnly Property DefaultValueNotSet As Boolean
            Get
                ' Compares against the label looked up now, so the result follows the current
                ' label text for the not-set value.
                If Me.DefaultValue.Count = 1 AndAlso Me.DefaultValue(0).Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue") Then
                    Return True
                End If
                Return False
            End Get
        End Property

        Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
        Private _DefaultValueString As String = String.Empty
        Public Property DefaultValueString As String
            Get
                Return _DefaultValueString
            End Get
            Set(value As String)
                _DefaultValueString = value
            End Set
        End Property

        Public Const PROPERTYNAME_SEARCHABLEGROUPS As String = "SearchableGroups"
        Private _SearchableGroups As GartaNiaObjectList(Of SearchableGroupsValue) = New GartaNiaObjectList(Of SearchableGroupsValue)
        ''' <summary>
        ''' An empty list is refilled on read with the VALUE_ALL entry, so SearchableGroups(0)
        ''' exists after any read.
        ''' </summary>
        Public Property SearchableGroups As GartaNiaObjectList(Of SearchableGroupsValue)
            Get
                If _SearchableGroups.Count = 0 Then
                    _SearchableGroups.Add(New SearchableGroupsValue(GroupPicker.VALUE_ALL))
                    ' Sets the implicit backing field of the SearchableGroupsString auto-property
                    ' directly, using the "all" label as the display text.
                    _SearchableGroupsString = GartaNia.Fundamentals.Label.GetLabel("@general_all")

                    ' Clearing the cache makes SearchableGroupsWithChildren rebuild from the
                    ' current list on its next read.
                    _SearchableGroupsWithChildren = Nothing
                End If
                Return _SearchableGroups
            End Get
            Set(value As GartaNiaObjectList(Of SearchableGroupsValue))
                _SearchableGroups = value
                _SearchableGroupsString = SearchableGroupsValue.ToStringFromGroupListValueString(_SearchableGroups)

                _SearchableGroupsWithChildren = Nothing
            End Set
        End Property

        Private _SearchableGroupsWithChildren As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
        Public ReadOnly Property SearchableGroupsWithChildren As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
            Get
                ' Loaded once and reused until SearchableGroups is set or refilled.
                If _SearchableGroupsWithChildren Is Nothing Then
                    ' Only the first entry is checked. If it is VALUE_ALL, an empty list is cached
                    ' and no groups are loaded.
                    If SearchableGroups(0).Id = GroupPicker.VALUE_ALL Then
                        _SearchableGroupsWithChildren = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Group)
                    Else
                        ' The IDs are joined with VALUE_DELIMITER. For example, IDs 3 and 7 give
                        ' "3 7 " with a trailing space, and that string is passed to
                        ' Group.LoadWithChildrenByIdList.
                        _SearchableGroupsWithChildren = GartaNia.Fundamentals.Model.Users.Group.LoadWithChildrenByIdList(Provider, SearchableGroupsValue.ConverContactsFromContactListValueListToIdString(SearchableGroups, VALUE_DELIMITER))
                    End If
                End If

                Return _SearchableGroupsWithChildren
            End Get
        End Property

        Public Const PROPERTYNAME_SEARCHABLEGROUPSSTRING As String = "SearchableGroupsString"
        Public Property SearchableGroupsString As String = String.Empty

        Public Const PROPERTYNAME_SEARCHMETHOD As String = "SearchMethod"
        Public Property SearchMethod As Enums.Designer.Picker.SearchMethod = Enums.Designer.Picker.SearchMethod.NoSearch
        Public Const PROPERTYNAME_SEARCHMETHODSTRING As String = "SearchMethodString"
        ''' <summary>
        ''' Holds no state of its own; it reads and writes SearchMethod through the inherited
        ''' converters.
        ''' </summary>
        Public Property SearchMethodString As String
            Get
                Return ConvertPickerSearchMethodToString(Me.SearchMethod)
            End Get
            Set(value As String)
                Me.SearchMethod = ConvertStringToPickerSearchMethod(value)
            End Set
        End Property

        Public Const PROPERTYNAME_COPYDOCUMENTPARTSTOPARENT As String = "CopyDocumentPartsToParent"
        Public Property CopyDocumentPartsToParent As SettingDropDownItemNew = SettingDropDownItemNew.UseSystemSetting Implements Interfaces.IXamlPartsPickers.CopyDocumentPartsToParent


        ''' <summary>
        ''' Used only to join group IDs for the loader in SearchableGroupsWithChildren.
        ''' </summary>
        Public Const VALUE_DELIMITER As String = " "
        ''' <summary>
        ''' Marks the entry that stands for all groups. The string constructor also maps a leading 0
        ''' in a three-part string to it.
        ''' </summary>
        Public Const VALUE_ALL As Integer = -1

        ''' <summary>
        ''' One searchable group entry, saved as Id, Name and type number separated by "|||", with
        ''' "~~~" between entries in a list.
        ''' </summary>
        Public Class SearchableGroupsValue

            Public Property Id As Integer = Nothing
            Public Property Name As String = String.Empty
            ''' <summary>
            ''' Holds a GroupTypes value, 0 by default, and is saved as its integer.
            ''' </summary>
            Public Property IsLocalGroup As GartaNia.Fundamentals.Model.Users.Group.GroupTypes = 0


            Private Const PropertyDelimiter As String = "|||"
            Private Const ListDelimiter As String = "~~~"


            ''' <summary>
            ''' Only VALUE_ALL gets a name here; any other ID keeps an empty Name.
            ''' </summary>
            Public Sub New(ByVal id As Integer)
                Me.Id = id
                If id = GroupPicker.VALUE_ALL Then
                    Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                End If
            End Sub

            Public Sub New(id As Integer, name As String)
                Me.Id = id
                Me.Name = name
            End Sub

            Public Sub New(id As Integer, name As String, isLocalGroup As GartaNia.Fundamentals.Model.Users.Group.GroupTypes)
                Me.New(id, name)
                Me.IsLocalGroup = isLocalGroup
            End Sub

            ''' <summary>
            ''' For example, Id 12, Name "Sales" and type value 1 give "12|||Sales|||1".
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.Id.ToString() & PropertyDelimiter & Me.Name & PropertyDelimiter & CInt(Me.IsLocalGroup).ToString()
            End Function

            ''' <summary>
            ''' Parses a string made by ToString. Convert.ToInt32 throws FormatException if the
            ''' first part is not a number.
            ''' </summary>
            Public Sub New(serializedPropertyString As String)

                Dim properties() = serializedPropertyString.Split(New String() {PropertyDelimiter}, StringSplitOptions.None)
                ' Two parts such as "12|||Sales" set only Id and Name, leaving the type at 0.
                If properties.Count = 2 Then
                    Me.Id = System.Convert.ToInt32(properties(0))
                    Me.Name = properties(1)
                ElseIf properties.Count = 3 Then
                    ' A three-part string whose ID is 0 becomes the all-groups entry, and its Name
                    ' and type are ignored.
                    If System.Convert.ToInt32(properties(0)) = 0 Then
                        Me.Id = GroupPicker.VALUE_ALL
                        Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                    Else
                        Me.Id = System.Convert.ToInt32(properties(0))
                        Me.Name = properties(1)
                        Dim isLocalProjectString As String = properties(2)
                        Dim value As Integer = Nothing
                        ' The third part is either a type number, for example "5|||Ops|||1" gives
                        ' type value 1, or Boolean text. "True" maps to Local and "False" maps to
                        ' AD; any other text makes the Boolean conversion throw.
                        If Int32.TryParse(isLocalProjectString, value) Then
                            Me.IsLocalGroup = CType(CType(properties(2), Integer), GartaNia.Fundamentals.Model.Users.Group.GroupTypes)
                        Else
                            If CType(properties(2), Boolean) Then
                                Me.IsLocalGroup = GartaNia.Fundamentals.Model.Users.Group.GroupTypes.Local
                            Else
                                Me.IsLocalGroup = GartaNia.Fundamentals.Model.Users.Group.GroupTypes.AD
                            End If

                        End If
                    End If
                Else
                    ' Any other part count, including a string with no "|||", becomes the
                    ' all-groups entry.
                    Me.Id = GroupPicker.VALUE_ALL
                    Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
                End If
            End Sub

            Public Shared Function ConvertStringToSearchableGroupsValueList(value As String) As GartaNiaObjectList(Of SearchableGroupsValue)
                Dim List As GartaNiaObjectList(Of SearchableGroupsValue) = New GartaNiaObjectList(Of SearchableGroupsValue)
                ' Empty pieces are dropped, so an empty string yields an empty list, which the
                ' SearchableGroups getter then refills with the all-groups entry.
                List.AddRange(value.Split(New String() {ListDelimiter}, StringSplitOptions.RemoveEmptyEntries).Select(Function(item As String) New SearchableGroupsValue(item)))
                Return List
            End Function

            Public Shared Function ConvertSearchableGroupsValueListToString(value As GartaNiaObjectList(Of SearchableGroupsValue)) As String
                Dim result As String = String.Empty
                For Each item As SearchableGroupsValue In value
                    result += item.ToString() + ListDelimiter
                Next
                ' TrimEnd removes every trailing '~' character. Each item ends with its type
                ' number, so this strips only the final "~~~".
                Return result.TrimEnd(ListDelimiter.ToCharArray())
            End Function

            ''' <summary>
            ''' Each ID is followed by the delimiter, and the last one is kept. For example, IDs 3
            ''' and 7 with " " give "3 7 ".
            ''' </summary>
            Public Shared Function ConverContactsFromContactListValueListToIdString(value As GartaNiaObjectList(Of SearchableGroupsValue), delimiter As String) As String
                Dim result As String = String.Empty
                For Each item As SearchableGroupsValue In value
                    result += item.Id.ToString() + delimiter
                Next
                Return result
            End Function

            ''' <summary>
            ''' Variant of the GroupListValueToString function to convert a String representation from the table to be displayed in the UI or in summary box.
            ''' </summary>
            ''' <param name="value">Table field representation of SearchableGroup to be converted to readable String.</param>
            ''' <returns>Readable String representation of the SearchableGroup for the UI or summary box.</returns>
            Public Shared Function ToStringFromGroupListValueString(value As GartaNiaObjectList(Of SearchableGroupsValue)) As String
                Dim result As String = String.Empty
                For Each item As SearchableGroupsValue In value
                    result += item.Name + "; "
                Next
                ' TrimEnd removes trailing ';' and ' ' characters, so "Sales; Ops; " becomes
                ' "Sales; Ops".
                result = result.TrimEnd("; ".ToCharArray())
                Return result
            End Function

        End Class


#End Region

        ''' <summary>
        ''' Always reports True; the setter discards its value.
        ''' </summary>
        Public Property SupportCopyPartsToParent As Boolean Implements Interfaces.IXamlPartsPickers.SupportCopyPartsToParent
            Get
                Return True
            End Get
            Set(value As Boolean)
            End Set
        End Property

        ''' <summary>
        ''' Always reports TableId.Group; the setter discards its value.
        ''' </summary>
        Public Property PartTableId As Enums.TableId Implements Interfaces.IXamlPartsPickers.PartTableId
            Get
                Return TableId.Group
            End Get
            Set(value As Enums.TableId)
            End Set
        End Property


    End Class

End Namespace
