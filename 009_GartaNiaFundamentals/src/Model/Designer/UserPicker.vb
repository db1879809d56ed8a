' Models a designer user picker: entry limits, default values, a restriction to members of user
' groups, search method, whether disabled users appear, and which user types are included. Lists
' of defaults and of groups are persisted as delimited strings through PickerDefaultValue and the
' nested MembersOfUserGroupListValue. The getters of DefaultValue and MembersOfUserGroupList fill
' an empty list on first read, and the group getter also switches the search method, so reading
' can change state. MembersOfUserGroupListGroupsWithChildren caches a group load and is cleared
' whenever the group list is replaced. It also reports itself as a parts picker over the Users
' table.
Imports Newtonsoft.Json
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Utilities.File

Namespace Model.Designer
	Public Class UserPicker
		Inherits XamlControl
		Implements IXamlPartsPickers

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub
		''' <summary>
		''' The search method is written before MembersOfUserGroupList is first read. On an object
		''' whose group list is still empty, that later read adds the "all" entry and sets the
		''' search method to OptionMembers only after the value has been written.
		''' </summary>
		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
			Dim newElement = MyBase.ToXml(parentElement)
			BaseToXml(newElement)
			' The field is written directly, so a RelatedTo that was never set is passed as
			' Nothing.
			SetAttribute(newElement, "relatedTo", _RelatedTo)
			SetAttribute(newElement, "minimumNumberOfEntries", MinimumNumberOfEntries)
			SetAttribute(newElement, "maximumNumberOfEntries", MaximumNumberOfEntries)
			' Reading DefaultValue here may first add the PickerDefaultValue(-101) entry, so a
			' fresh picker writes that entry rather than an empty list.
			SetAttribute(newElement, PROPERTYNAME_DEFAULTVALUE, PickerDefaultValue.ConvertPickerDefaultValueListToString(DefaultValue))
			SetAttribute(newElement, PROPERTYNAME_SEARCHMETHOD, CInt(Me.SearchMethod))

			SetAttribute(newElement, PROPERTYNAME_MEMBERSOFUSERGROUPLIST, MembersOfUserGroupListValue.ConvertMembersOfUserGroupListValueListToString(MembersOfUserGroupList))
			SetAttribute(newElement, PROPERTYNAME_SHOWDISABLEDINSEARCHRESULT, Me.ShowDisabledInSearchResult)

			SetAttribute(newElement, PROPERTYNAME_INCLUDE_USERS, CInt(Me.IncludeUsers))
			Return newElement
		End Function
		''' <summary>
		''' Throws ArgumentException unless the element is named "UserPicker". Every picker
		''' attribute after the base state is optional and keeps its property default when absent.
		''' </summary>
		Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As UserPicker
			If (Not currentElement.Name = GetType(UserPicker).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(UserPicker).Name, currentElement.Name))
			Dim newObject = New UserPicker(provider)
			XamlControl.BaseFromXml(provider, currentElement, newObject)
			If currentElement.HasAttribute("minimumNumberOfEntries") Then
				newObject.MinimumNumberOfEntries = SerializableObject.GetInteger(currentElement, "minimumNumberOfEntries")
			End If
			If currentElement.HasAttribute("maximumNumberOfEntries") Then
				newObject.MaximumNumberOfEntries = SerializableObject.GetInteger(currentElement, "maximumNumberOfEntries")
			End If
			If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then
				newObject.DefaultValue = PickerDefaultValue.ConvertStringToPickerDefaultValueList(SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUE))
			End If
			If currentElement.HasAttribute("relatedTo") Then
				newObject.RelatedTo = SerializableObject.GetString(currentElement, "relatedTo")
			End If
			' This reads the single-group attribute and loads that group. When no group with that
			' id is found, nothing changes.
			If currentElement.HasAttribute(PROPERTYNAME_MEMBERSOFUSERGROUP) Then
				Dim selectedGroupId = SerializableObject.GetInteger(currentElement, PROPERTYNAME_MEMBERSOFUSERGROUP)
				Dim selectedGroup = Group.LoadById(provider, selectedGroupId)
				If (selectedGroup IsNot Nothing) Then
					' The Count check goes through the getter, which fills an empty list with the
					' "all" entry first. On a new object the entry at index 0 is therefore the one
					' replaced.
					If newObject.MembersOfUserGroupList.Count = 0 Then
						newObject.MembersOfUserGroupList.Add(New MembersOfUserGroupListValue(selectedGroup.GroupId, selectedGroup.Name))
					ElseIf newObject.MembersOfUserGroupList.Count = 1 Then
						' Assigning through the indexer bypasses the property setter: the display
						' string is not refreshed, and neither the cache nor the search method is
						' touched. That is why the string is rebuilt on the next line.
						newObject.MembersOfUserGroupList(0) = New MembersOfUserGroupListValue(selectedGroup.GroupId, selectedGroup.Name)
					End If
					newObject.MembersOfUserGroupListString = MembersOfUserGroupListValue.ToMembersOfUserGroupValueString(newObject.MembersOfUserGroupList)
				End If
			End If

			' The stored search method overrides the OptionMembers value that the group-list
			' getter may have set above.
			If currentElement.HasAttribute(PROPERTYNAME_SEARCHMETHOD) Then
				newObject.SearchMethod = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_SEARCHMETHOD), GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod)
			End If

			' Read after the search method so the list wins over the single-group attribute. Its
			' setter also forces OptionMembers again when the first entry is "all". An empty
			' attribute value gives an empty list, which the setter's index-0 read refills with
			' "all".
			If currentElement.HasAttribute(PROPERTYNAME_MEMBERSOFUSERGROUPLIST) Then
				newObject.MembersOfUserGroupList = MembersOfUserGroupListValue.ConvertStringToMembersOfUserGroupListValueList(SerializableObject.GetString(currentElement, PROPERTYNAME_MEMBERSOFUSERGROUPLIST))
			End If
			If currentElement.HasAttribute(PROPERTYNAME_SHOWDISABLEDINSEARCHRESULT) Then
				newObject.ShowDisabledInSearchResult = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_SHOWDISABLEDINSEARCHRESULT)
			End If
			If currentElement.HasAttribute(PROPERTYNAME_INCLUDE_USERS) Then
				newObject.IncludeUsers = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_INCLUDE_USERS), GartaNia.Fundamentals.Enums.IncludeUsersType)
			End If

			Return newObject
		End Function
		Public Overrides Sub Reload()

		End Sub
		Public Overrides ReadOnly Property FieldType As BaseFieldType
			Get
				Return BaseFieldType.UserPicker
			End Get
		End Property
		Public Overrides ReadOnly Property FieldTypeLabel As String
			Get
				Return GartaNia.Fundamentals.Label.GetLabel("@designer_userpicker")
			End Get
		End Property
		Public Overrides ReadOnly Property TagName As String
			Get
				Return "UserPicker"
			End Get
		End Property
		Public Property MinimumNumberOfEntries() As Integer = 0
		Public Property MaximumNumberOfEntries() As Integer = 0

		Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
		''' <summary>
		''' The list is never left empty on read: the getter inserts PickerDefaultValue(-101) and
		''' refreshes _DefaultValueString in the same step.
		''' </summary>
		Private _DefaultValue As New GartaNiaObjectList(Of PickerDefaultValue)
		Public Property DefaultValue() As GartaNiaObjectList(Of PickerDefaultValue)
			Get
				If _DefaultValue.Count = 0 Then
					_DefaultValue.Add(New PickerDefaultValue(-101))
					_DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
				End If
				Return _DefaultValue
			End Get
			Set(ByVal value As GartaNiaObjectList(Of PickerDefaultValue))
				' Replacing the list also rebuilds _DefaultValueString, keeping the two in step.
				' Edits made through the returned list object do not rebuild it.
				_DefaultValue = value
				_DefaultValueString = PickerDefaultValue.ToDefaultValueString(_DefaultValue)
			End Set
		End Property
		Public ReadOnly Property DefaultValueNotSet() As Boolean
			Get
				' True only for a single entry whose Name equals the translated
				' "@general_notsetvalue" label, so the test compares translated text rather than
				' an id.
				If DefaultValue.Count = 1 AndAlso DefaultValue.Item(0).Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue") Then
					Return True
				Else
					Return False
				End If
			End Get
		End Property
		Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
		Private _DefaultValueString As String = String.Empty
		''' <summary>
		''' Not written to XML. It is kept in step by DefaultValue, but assigning it directly does
		''' not change the list.
		''' </summary>
		Public Property DefaultValueString() As String
			Get
				Return _DefaultValueString
			End Get
			Set(ByVal value As String)
				_DefaultValueString = value
			End Set
		End Property

		Public Const PROPERTYNAME_MEMBERSOFUSERGROUP As String = "MembersOfUserGroup"
		Public Const PROPERTYNAME_MEMBERSOFUSERGROUPLIST As String = "MembersOfUserGroupList"
		Private _MembersOfUserGroupList As New GartaNiaObjectList(Of MembersOfUserGroupListValue)
		''' <summary>
		''' Cache of loaded groups for the current list. Nothing means not loaded yet; both the
		''' setter and the empty-list fill reset it.
		''' </summary>
		Private _MembersOfUserGroupListGroupsWithChildren As GartaNiaObjectList(Of Group)
		Public Property MembersOfUserGroupList() As GartaNiaObjectList(Of MembersOfUserGroupListValue)
			Get
				' Reading an empty list turns it into the single "all" entry, sets the display
				' string to the "@general_all" label, drops the cache and forces OptionMembers,
				' all without calling the setter.
				If _MembersOfUserGroupList.Count = 0 Then
					_MembersOfUserGroupList.Add(New MembersOfUserGroupListValue(MembersOfUserGroupListValue.VALUE_ALL))
					_MembersOfUserGroupListString = GartaNia.Fundamentals.Label.GetLabel("@general_all")
					_MembersOfUserGroupListGroupsWithChildren = Nothing
					_SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.OptionMembers
				End If
				Return _MembersOfUserGroupList
			End Get
			Set(ByVal value As GartaNiaObjectList(Of MembersOfUserGroupListValue))
				_MembersOfUserGroupList = value
				_MembersOfUserGroupListString = MembersOfUserGroupListValue.ToMembersOfUserGroupValueString(_MembersOfUserGroupList)
				_MembersOfUserGroupListGroupsWithChildren = Nothing
				' Reading index 0 goes through the getter, so assigning an empty list ends as the
				' "all" entry. For example, an empty list gives a display string of "" at first,
				' then the getter fills "all", sets the label and selects OptionMembers.
				If MembersOfUserGroupList(0).Id = MembersOfUserGroupListValue.VALUE_ALL Then _SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.OptionMembers
			End Set
		End Property
		Public ReadOnly Property MembersOfUserGroupListGroupsWithChildren As GartaNiaObjectList(Of Group)
			Get
				' Loaded lazily and kept until the list is replaced. For "all" no load happens and
				' an empty list is cached. Otherwise the ids are joined with VALUE_DELIMITER, for
				' example ids 4 and 9 give "4 9".
				If _MembersOfUserGroupListGroupsWithChildren Is Nothing Then
					If MembersOfUserGroupList(0).Id = MembersOfUserGroupListValue.VALUE_ALL Then
						_MembersOfUserGroupListGroupsWithChildren = New GartaNiaObjectList(Of Group)
					Else
						_MembersOfUserGroupListGroupsWithChildren = Group.LoadWithChildrenByIdList(Provider, MembersOfUserGroupListValue.ConvertMembersOfUserGroupValueListToIdString(MembersOfUserGroupList, VALUE_DELIMITER))
					End If
				End If
				Return _MembersOfUserGroupListGroupsWithChildren
			End Get
		End Property
		Public Const PROPERTYNAME_MEMBERSOFUSERGROUPLISTSTRING As String = "MembersOfUserGroupListString"
		Private _MembersOfUserGroupListString As String = String.Empty
		''' <summary>
		''' Display text of the group list, set from entry names by the list setter and FromXml; it
		''' is not written to XML.
		''' </summary>
		Public Property MembersOfUserGroupListString() As String
			Get
				Return _MembersOfUserGroupListString
			End Get
			Set(ByVal value As String)
				_MembersOfUserGroupListString = value
			End Set
		End Property
		Public Const PROPERTYNAME_SEARCHMETHOD As String = "SearchMethod"
		''' <summary>
		''' Starts as ListMembers, but any read of an empty group list switches it to OptionMembers.
		''' </summary>
		Private _SearchMethod As GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod = GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod.ListMembers
		Public Property SearchMethod() As GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod
			Get
				Return _SearchMethod
			End Get
			Set(ByVal value As GartaNia.Fundamentals.Enums.Designer.Picker.SearchMethod)
				_SearchMethod = value
			End Set
		End Property
		Public Const PROPERTYNAME_SEARCHMETHODSTRING As String = "SearchMethodString"
		''' <summary>
		''' This is a text view of SearchMethod, converted in both directions with no state of its
		''' own.
		''' </summary>
		Public Property SearchMethodString() As String
			Get
				Return ConvertPickerSearchMethodToString(Me.SearchMethod)
			End Get
			Set(value As String)
				Me.SearchMethod = ConvertStringToPickerSearchMethod(value)
			End Set
		End Property
		''' <summary>
		''' The XML attribute is named after the string property, although ToXml passes the Boolean.
		''' </summary>
		Public Const PROPERTYNAME_SHOWDISABLEDINSEARCHRESULT As String = "ShowDisabledInSearchResultString"
		Private _ShowDisabledInSearchResult As Boolean
		Public Property ShowDisabledInSearchResult() As Boolean
			Get
				Return _ShowDisabledInSearchResult
			End Get
			Set(ByVal value As Boolean)
				_ShowDisabledInSearchResult = value
			End Set
		End Property
		Public Property ShowDisabledInSearchResultString() As String
			Get
				Return XamlControl.StringFromBoolean(ShowDisabledInSearchResult)
			End Get
			Set(ByVal value As String)
				ShowDisabledInSearchResult = XamlControl.BooleanFromString(value)
			End Set
		End Property
		Public Const PROPERTYNAME_INCLUDE_USERS As String = "IncludeUsers"
		Private _IncludeUsers As GartaNia.Fundamentals.Enums.IncludeUsersType = GartaNia.Fundamentals.Enums.IncludeUsersType.All
		Public Property IncludeUsers() As GartaNia.Fundamentals.Enums.IncludeUsersType
			Get
				Return _IncludeUsers
			End Get
			Set(ByVal value As GartaNia.Fundamentals.Enums.IncludeUsersType)
				_IncludeUsers = value
			End Set
		End Property
		''' <summary>
		''' Maps IncludeUsers one to one onto UserTypeFilter. An integer from XML that matches no
		''' member falls back to All.
		''' </summary>
		Public ReadOnly Property UserTypeFilter As GartaNia.Fundamentals.Enums.UserTypeFilter
			Get
				Select Case Me.IncludeUsers
					Case GartaNia.Fundamentals.Enums.IncludeUsersType.All
						Return GartaNia.Fundamentals.Enums.UserTypeFilter.All
					Case GartaNia.Fundamentals.Enums.IncludeUsersType.Internal
						Return GartaNia.Fundamentals.Enums.UserTypeFilter.Internal
					Case GartaNia.Fundamentals.Enums.IncludeUsersType.External
						Return GartaNia.Fundamentals.Enums.UserTypeFilter.External
					Case Else
						Return GartaNia.Fundamentals.Enums.UserTypeFilter.All
				End Select
			End Get
		End Property
		Public Const PROPERTYNAME_INCLUDE_USERS_STRING As String = "IncludeUsersString"
		Public Property IncludeUsersString() As String
			Get
				Return XamlControl.ConvertIncludeUsersTypeToString(Me.IncludeUsers)
			End Get
			Set(value As String)
				Me.IncludeUsers = XamlControl.ConvertStringToIncludeUsersType(value)
			End Set
		End Property
		Private _RelatedTo As String
		Public Property RelatedTo As String
			Get
				Return _RelatedTo
			End Get
			Set(value As String)
				_RelatedTo = value
			End Set
		End Property

		''' <summary>
		''' Not written to XML, so it returns to UseSystemSetting after a round trip.
		''' </summary>
		Private _CopyDocumentPartsToParent As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew = GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew.UseSystemSetting
		Public Property CopyDocumentPartsToParent As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew Implements IXamlPartsPickers.CopyDocumentPartsToParent
			Get
				Return _CopyDocumentPartsToParent
			End Get
			Set(value As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew)
				_CopyDocumentPartsToParent = value
			End Set
		End Property

		''' <summary>
		''' Always reports True; assigned values are ignored.
		''' </summary>
		Public Property SupportCopyPartsToParent As Boolean Implements IXamlPartsPickers.SupportCopyPartsToParent
			Get
				Return True
			End Get
			Set(value As Boolean)

			End Set
		End Property
		''' <summary>
		''' Always reports the Users table; assigned values are ignored.
		''' </summary>
		Public Property PartTableId As TableId Implements IXamlPartsPickers.PartTableId
			Get
				Return TableId.Users
			End Get
			Set(value As TableId)

			End Set
		End Property
		''' <summary>
		''' Separates ids in the string passed to Group.LoadWithChildrenByIdList.
		''' </summary>
		Public Const VALUE_DELIMITER As String = " "
		''' <summary>
		''' A group id and name pair. One entry is serialized as "id|||name" and a list joins
		''' entries with "~~~", for example "12|||Sales~~~15|||HR".
		''' </summary>
		Public Class MembersOfUserGroupListValue
			Public Property Id As Integer = 0
			Public Property Name As String = String.Empty
			Const PropertyDelimiter As String = "|||"
			Const ListDelimiter As String = "~~~"
			Public Const VALUE_ALL As Integer = -1
			Public Sub New(id As Integer)
				Me.Id = id
				If id = VALUE_ALL Then
					Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
				End If
			End Sub
			Public Sub New(id As Integer, name As String)
				Me.Id = id
				Me.Name = name
			End Sub
			Public Overrides Function ToString() As String
				Return Me.Id.ToString() & PropertyDelimiter & Name
			End Function
			Public Sub New(serializedPropertyString As String)
				' Anything other than exactly two parts, including a name that contains "|||",
				' becomes "all". A non-numeric id makes System.Convert.ToInt32 throw.
				Dim valuePair As String() = serializedPropertyString.Split(New String() {PropertyDelimiter}, StringSplitOptions.None)
				If valuePair.Count() = 2 Then
					' A stored id of 0 is read as "all". For example, "0|||x" gives Id -1 with the
					' translated label, while "-1|||All" keeps the stored text "All" as its name.
					If System.Convert.ToInt32(valuePair(0)) = 0 Then
						Me.Id = MembersOfUserGroupListValue.VALUE_ALL
						Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
					Else
						Me.Id = System.Convert.ToInt32(valuePair(0))
						Me.Name = valuePair(1)
					End If
				Else
					Me.Id = MembersOfUserGroupListValue.VALUE_ALL
					Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_all")
				End If
			End Sub
			Public Shared Function ConvertStringToMembersOfUserGroupListValueList(value As String) As GartaNiaObjectList(Of MembersOfUserGroupListValue)
				Dim result As New GartaNiaObjectList(Of MembersOfUserGroupListValue)
				' RemoveEmptyEntries drops empty pieces, so "" gives an empty list and
				' "12|||Sales~~~~~~15|||HR" gives two entries.
				result.AddRange((value.Split(New String() {ListDelimiter}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(item) New MembersOfUserGroupListValue(item)))
				Return result
			End Function
			''' <summary>
			''' Only the final delimiter is removed, so a trailing "~" of the last name is kept.
			''' </summary>
			Public Shared Function ConvertMembersOfUserGroupListValueListToString(value As GartaNiaObjectList(Of MembersOfUserGroupListValue)) As String
				' An empty list yields "", which converts back to an empty list.
				Dim result As String = String.Empty
				For Each groupListValue In value
					result = result & groupListValue.ToString() & ListDelimiter
				Next
				'Remove last delimiter
				If result.EndsWith(ListDelimiter) Then result = result.Substring(0, result.Length - ListDelimiter.Length)

				Return result
			End Function
			''' <summary>
			''' For example, ids 4 and 9 with delimiter " " build "4 9 " and trim to "4 9". TrimEnd
			''' strips every trailing character found in the delimiter, not only one copy of it.
			''' </summary>
			Public Shared Function ConvertMembersOfUserGroupValueListToIdString(value As GartaNiaObjectList(Of MembersOfUserGroupListValue), delimiter As String) As String
				Dim result As String = String.Empty
				For Each groupListValue In value
					result = result & groupListValue.Id.ToString() & delimiter
				Next
				'Remove last delimiter
				result = result.TrimEnd(delimiter.ToCharArray())
				Return result
			End Function
			''' <summary>
			''' For example, names Sales and HR give "Sales; HR; " and then "Sales; HR". Any
			''' trailing ';' or space of the last name is stripped as well.
			''' </summary>
			Public Shared Function ToMembersOfUserGroupValueString(value As GartaNiaObjectList(Of MembersOfUserGroupListValue)) As String
				Dim result As String = String.Empty
				For Each groupListValue In value
					result = result & groupListValue.Name & "; "
				Next
				'Remove last delimiter
				result = result.TrimEnd(("; ".ToCharArray()))
				Return result
			End Function

		End Class
	End Class
End Namespace
