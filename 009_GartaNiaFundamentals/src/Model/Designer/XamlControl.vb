Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces

Namespace Model.Designer
	Public MustInherit Class XamlControl
		Inherits GartaNiaObject
		Implements IXamlLinkedToInfoField
		Public Delegate Sub UpdatePropertyNeededEventHandler(ByVal sender As Object, ByVal e As NeedUpdatePropertyArgument)
		Public Event UpdatePropertyNeeded As UpdatePropertyNeededEventHandler
		Public Sub UpdateProperty(ByVal propertyName As String, ByVal propertyValue As Object)
			Dim temp As New NeedUpdatePropertyArgument(propertyName, propertyValue)
			RaiseEvent UpdatePropertyNeeded(Me, temp)
		End Sub
#Region "New"
		Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
			MyBase.New(provider)
			Me.IsMirrorField = False
			If String.IsNullOrEmpty(Me._DebugGuid) Then Me._DebugGuid = Guid.NewGuid.ToString
		End Sub
#End Region


#Region "IsMirrorField"
		Private _IsMirrorField As Boolean
		Public Property IsMirrorField As Boolean
			Get
				Return _IsMirrorField
			End Get
			Set(value As Boolean)
				_IsMirrorField = value
			End Set
		End Property

		Private _MirrorredFieldSource As MirrorExistingField.SourceParentField = MirrorExistingField.SourceParentField.CurrentMetaform
		Public Property MirrorredFieldSource As MirrorExistingField.SourceParentField
			Get
				Return _MirrorredFieldSource
			End Get
			Set(value As MirrorExistingField.SourceParentField)
				_MirrorredFieldSource = value
			End Set
		End Property
#End Region

#Region "BaseField To/From Xml"
		Protected Shared Sub BaseFromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement, ByVal xamlControl As XamlControl)
			xamlControl.BaseFieldAlias = GetString(currentElement, "baseFieldAlias")
			xamlControl.BuiltInField = CType(GetInteger(currentElement, "builtInField"), BuiltInField)
			xamlControl.DisplayRowCount = GetInteger(currentElement, "displayRowCount")
			xamlControl.Height = GetInteger(currentElement, "height")
			xamlControl.IsMandatory = GetBoolean(currentElement, "isMandatory")
			If (currentElement.HasAttribute("isMandatoryWhenClosing")) Then xamlControl.IsMandatoryWhenClosing = GetBoolean(currentElement, "isMandatoryWhenClosing")
			If (currentElement.HasAttribute("includeInCopy")) Then xamlControl.IncludeInCopy = GetBoolean(currentElement, "includeInCopy")
			xamlControl.Label = GetString(currentElement, "label")
			If (currentElement.HasAttribute("visible")) Then xamlControl.Visible = GetBoolean(currentElement, "visible")
			xamlControl.ToolTip = GetString(currentElement, "toolTip")
			xamlControl.VisibleRowCount = getInteger(currentElement, "visibleRowCount")
			xamlControl.Width = getInteger(currentElement, "width")
			xamlControl.X = getInteger(currentElement, "x")
			xamlControl.Y = getInteger(currentElement, "y")
			xamlControl.IsMirrorField = False
			If (currentElement.HasAttribute("labelLength")) Then
				xamlControl.LabelWidth = GetInteger(currentElement, "labelLength")
			Else
				xamlControl.LabelWidth = GetDefaultLabelWidth(xamlControl.BuiltInField)
			End If
			If (currentElement.HasAttribute("readOnly")) Then
				xamlControl.ReadOnly = GetBoolean(currentElement, "readOnly")
			Else
				xamlControl.ReadOnly = False
			End If
			If currentElement.HasAttribute(PROPERTYNAME_CPRLOOKUP) Then
				xamlControl.CPRLookup = GetBoolean(currentElement, PROPERTYNAME_CPRLOOKUP)
			End If
			If currentElement.HasAttribute(PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLE) Then
				xamlControl.ButtonAddContactVisible = GetBoolean(currentElement, PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLE)
			End If
			If currentElement.HasAttribute(PROPERTYNAME_BUTTON_AllowQuickContact_VISIBLE) Then
				xamlControl.AllowQuickContact = GetBoolean(currentElement, PROPERTYNAME_BUTTON_AllowQuickContact_VISIBLE)
			End If
			If (currentElement.HasAttribute(PROPERTYNAME_READONLYWHENCREATING_STRING)) Then xamlControl.ReadonlyWhenCreating = GetBoolean(currentElement, PROPERTYNAME_READONLYWHENCREATING_STRING)
			If TypeOf xamlControl Is ISuperGridCellBinding Then
				If currentElement.HasAttribute(PROPERTYNAME_SUPERGRIDNAME) Then
					DirectCast(xamlControl, ISuperGridCellBinding).SuperGridName = GetString(currentElement, PROPERTYNAME_SUPERGRIDNAME)
				End If
				If currentElement.HasAttribute(PROPERTYNAME_SUPERGRIDCOLUMNNAME) Then
					DirectCast(xamlControl, ISuperGridCellBinding).ColumnName = GetString(currentElement, PROPERTYNAME_SUPERGRIDCOLUMNNAME)
				End If
				If currentElement.HasAttribute(PROPERTYNAME_SUPERGRIDROWINDEX) Then
					DirectCast(xamlControl, ISuperGridCellBinding).RowIndex = GetInteger(currentElement, PROPERTYNAME_SUPERGRIDROWINDEX)
				End If
			End If

			If (currentElement.HasAttribute("permissionsGranted")) Then
				xamlControl.PermissionsGranted = GetBoolean(currentElement, "permissionsGranted")
			Else
				xamlControl.PermissionsGranted = False
			End If

			If (xamlControl.PermissionsGranted AndAlso currentElement("permissionList") IsNot Nothing) Then
				xamlControl.PermissionGartaNiaList = GartaNiaObjectList(Of Permission.Permission).FromXml(provider.Permission, currentElement, "permissionList")
			End If
			xamlControl._Controls = GartaNiaObjectList(Of XamlControl).FromXml(provider.XamlControl, currentElement, "controls")
		End Sub

		Protected Sub BaseToXml(ByRef currentElement As System.Xml.XmlElement)
			SetAttribute(currentElement, "baseFieldAlias", Me.BaseFieldAlias)
			SetAttribute(currentElement, "builtInField", CInt(Me.BuiltInField))
			SetAttribute(currentElement, "displayRowCount", DisplayRowCount)
			SetAttribute(currentElement, "height", Me.Height)
			SetAttribute(currentElement, "isMandatory", Me.IsMandatory)
			SetAttribute(currentElement, "isMandatoryWhenClosing", Me.IsMandatoryWhenClosing)
			SetAttribute(currentElement, "includeInCopy", Me.IncludeInCopy)
			SetAttribute(currentElement, "label", Me.Label)
			SetAttribute(currentElement, "visible", Me.Visible)
			SetAttribute(currentElement, "toolTip", Me.ToolTip)
			SetAttribute(currentElement, "visibleRowCount", Me.VisibleRowCount)
			SetAttribute(currentElement, "width", Me.Width)
			SetAttribute(currentElement, "x", Me.X)
			SetAttribute(currentElement, "y", Me.Y)
			SetAttribute(currentElement, "labelLength", Me.LabelWidth)
			SetAttribute(currentElement, "readOnly", Me.ReadOnly)
			If TypeOf Me Is IXamlPartsPickers AndAlso DirectCast(Me, IXamlPartsPickers).SupportCopyPartsToParent Then
				SetAttribute(currentElement, PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT, CInt(DirectCast(Me, IXamlPartsPickers).CopyDocumentPartsToParent))
			End If
			If TypeOf Me Is IXamlLinkedToInfoField AndAlso DirectCast(Me, IXamlLinkedToInfoField).SupportLinkToInformationField Then
				SetAttribute(currentElement, PROPERTYNAME_INFO_FIELD_SYSTEM_NAME, DirectCast(Me, IXamlLinkedToInfoField).InfoFieldSystemName)
				SetAttribute(currentElement, PROPERTYNAME_INFO_FIELD_TEXT, DirectCast(Me, IXamlLinkedToInfoField).InfoFieldText)
			End If

			If TypeOf Me Is ISuperGridCellBinding Then
				SetAttribute(currentElement, PROPERTYNAME_SUPERGRIDNAME, DirectCast(Me, ISuperGridCellBinding).SuperGridName)
				SetAttribute(currentElement, PROPERTYNAME_SUPERGRIDCOLUMNNAME, DirectCast(Me, ISuperGridCellBinding).ColumnName)
				SetAttribute(currentElement, PROPERTYNAME_SUPERGRIDROWINDEX, DirectCast(Me, ISuperGridCellBinding).RowIndex.ToString())
			End If
			If (HasCPRLookup) Then SetAttribute(currentElement, PROPERTYNAME_CPRLOOKUP, Me.CPRLookup)
			If (Me.BuiltInField = Enums.Designer.BuiltInField.CaseWorkerInternal) Then SetAttribute(currentElement, PROPERTYNAME_READONLYWHENCREATING_STRING, Me.ReadonlyWhenCreating)
			If Me.BuiltInField = Enums.Designer.BuiltInField.Contact OrElse Me.BuiltInField = Enums.Designer.BuiltInField.ContactCompanyPerson Then
				SetAttribute(currentElement, PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLE, Me.ButtonAddContactVisible)
				SetAttribute(currentElement, PROPERTYNAME_BUTTON_AllowQuickContact_VISIBLE, Me.AllowQuickContact)
			End If

			SetAttribute(currentElement, "permissionsGranted", Me.PermissionsGranted)
			If Me.PermissionsGranted AndAlso Me.PermissionList IsNot Nothing AndAlso Me.PermissionList.Count > 0 AndAlso currentElement.SelectSingleNode("permissionList") Is Nothing Then
				Me.PermissionGartaNiaList.ToXml(currentElement, "permissionList")
			End If
			If Controls IsNot Nothing Then Controls.ToXml(currentElement, "controls")
		End Sub
#End Region

#Region "FromXml / ToXml"
		Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal currentElement As System.Xml.XmlElement) As XamlControl
			Dim result As XamlControl
			Select Case currentElement.Name
				Case GetType(BuiltInControl).Name
					result = BuiltInControl.FromXml(provider, currentElement)
				Case GetType(CheckBox).Name
					result = CheckBox.FromXml(provider, currentElement)
				Case GetType(ComboBox).Name
					result = ComboBox.FromXml(provider, currentElement)
				Case GetType(DateTimePicker).Name
					result = DateTimePicker.FromXml(provider, currentElement)
				Case GetType([Double]).Name
					result = [Double].FromXml(provider, currentElement)
				Case GetType([Integer]).Name
					result = [Integer].FromXml(provider, currentElement)
				Case GetType(Designer.Label).Name
					result = Designer.Label.FromXml(provider, currentElement)
				Case GetType(MultiLineText).Name
					result = MultiLineText.FromXml(provider, currentElement)
				Case GetType(PartPicker).Name
					result = PartPicker.FromXml(provider, currentElement)
				Case GetType(RadioButtonList).Name
					result = RadioButtonList.FromXml(provider, currentElement)
				Case GetType(TabControl).Name
					result = TabControl.FromXml(provider, currentElement)
				Case GetType(TabItem).Name
					result = TabItem.FromXml(provider, currentElement)
				Case GetType(Textbox).Name
					result = Textbox.FromXml(provider, currentElement)
				Case GetType(GroupPicker).Name
					result = GroupPicker.FromXml(provider, currentElement)
				Case GetType(UserPicker).Name
					result = UserPicker.FromXml(provider, currentElement)
				Case GetType(Link).Name
					result = Link.FromXml(provider, currentElement)
				Case GetType(ContactSelector).Name
					result = ContactSelector.FromXml(provider, currentElement)
				Case GetType(ItemSelector).Name
					result = ItemSelector.FromXml(provider, currentElement)
				Case GetType(SimpleGrid).Name
					result = SimpleGrid.FromXml(provider, currentElement)
				Case GetType(Designer.Formula).Name
					result = Formula.FromXml(provider, currentElement)
				Case GetType(Designer.LinkButton).Name
					result = LinkButton.FromXml(provider, currentElement)
				Case GetType(MirrorExistingField).Name
					result = MirrorExistingField.FromXml(provider, currentElement)
				Case GetType(AutomaticDiscardingCode).Name
					result = AutomaticDiscardingCode.FromXml(provider, currentElement)
				Case GetType(IdentityControl).Name
					result = IdentityControl.FromXml(provider, currentElement)
				Case GetType(Subject).Name
					result = Subject.FromXml(provider, currentElement)
				Case GetType(Activity).Name
					result = Activity.FromXml(provider, currentElement)
				Case GetType(NearestOUName).Name
					result = NearestOUName.FromXml(provider, currentElement)
				Case GetType(Account).Name
					result = Account.FromXml(provider, currentElement)
				Case GetType(ExternalLookup).Name
					result = ExternalLookup.FromXml(provider, currentElement)
				Case GetType(Localization).Name
					result = Localization.FromXml(provider, currentElement)
				Case GetType(PublicAccess).Name
					result = PublicAccess.FromXml(provider, currentElement)
				Case GetType(Report).Name
					result = Report.FromXml(provider, currentElement)
				Case GetType(SuperGrid).Name
					result = SuperGrid.FromXml(provider, currentElement)
				Case Else : Throw New System.NotImplementedException("No implementation XamlControl type: " & currentElement.Name)
			End Select

			If result IsNot Nothing AndAlso TypeOf result Is IXamlPartsPickers AndAlso DirectCast(result, IXamlPartsPickers).SupportCopyPartsToParent AndAlso currentElement.HasAttribute(PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT) Then
				Dim copyDocumentsToParentValue As Integer = GetInteger(currentElement, PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT)
				DirectCast(result, IXamlPartsPickers).CopyDocumentPartsToParent = copyDocumentsToParentValue
			End If


			If result IsNot Nothing AndAlso TypeOf result Is IXamlLinkedToInfoField AndAlso DirectCast(result, IXamlLinkedToInfoField).SupportLinkToInformationField Then
				If currentElement.HasAttribute(PROPERTYNAME_INFO_FIELD_SYSTEM_NAME) Then
					Dim infoFieldSystemNameValue As String = GetString(currentElement, PROPERTYNAME_INFO_FIELD_SYSTEM_NAME)
					DirectCast(result, IXamlLinkedToInfoField).InfoFieldSystemName = infoFieldSystemNameValue
				End If

				If currentElement.HasAttribute(PROPERTYNAME_INFO_FIELD_TEXT) Then
					Dim infoFieldTextValue As String = GetString(currentElement, PROPERTYNAME_INFO_FIELD_TEXT)
					DirectCast(result, IXamlLinkedToInfoField).InfoFieldText = infoFieldTextValue
				End If
			End If

			Return result
		End Function

		Public Shared Function FromXml(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As XamlControl
			If parentElement.HasChildNodes Then
				For Each currentNode As System.Xml.XmlNode In parentElement.ChildNodes
					If currentNode.Name = name Then
						If TypeOf currentNode Is System.Xml.XmlElement Then
							Dim xmlElementNode As System.Xml.XmlElement = CType(currentNode, System.Xml.XmlElement)
							Dim xmlElement As System.Xml.XmlElement = CType(xmlElementNode.FirstChild, System.Xml.XmlElement)
							If xmlElement IsNot Nothing Then
								Return FromXml(provider, xmlElement)
							End If
						End If
					End If
				Next
			End If

			Return Nothing
		End Function

		Public Overrides Function ToString() As String
			Return TranslatedLabel
		End Function
#End Region

#Region "HasCPRLookup"
		Private ReadOnly Property HasCPRLookup() As Boolean
			Get
				If Me.BuiltInField = Enums.Designer.BuiltInField.IdentityControl Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.Contact OrElse Me.BuiltInField = Enums.Designer.BuiltInField.ContactCompanyPerson Then
					Return True
				ElseIf TypeOf Me Is PartPicker Then
					Return True
				End If

				Return False
			End Get
		End Property

#End Region


#Region "IsMandatory"
		Private _IsMandatory As Boolean
		Private Shared _BooleanArray As String()
		Public Shared ReadOnly Property BooleanArray() As String()
			Get
				If _BooleanArray Is Nothing OrElse _BooleanArray.Length < 2 Then ReDim _BooleanArray(1)
				If String.IsNullOrEmpty(_BooleanArray(BoolEnum.FalseItem)) Then _BooleanArray(BoolEnum.FalseItem) = GartaNia.Fundamentals.Label.GetLabel("@General_No")
				If String.IsNullOrEmpty(_BooleanArray(BoolEnum.TrueItem)) Then _BooleanArray(BoolEnum.TrueItem) = GartaNia.Fundamentals.Label.GetLabel("@General_Yes")
				Return _BooleanArray
			End Get
		End Property

		Public Property IsMandatory() As Boolean
			Get
				Return _IsMandatory
			End Get
			Set(ByVal value As Boolean)
				_IsMandatory = value
			End Set
		End Property

		Public Const PROPERTYNAME_ISMANDATORYSTRING As String = "IsMandatoryString"

		Public Property IsMandatoryString() As String
			Get
				Return StringFromBoolean(IsMandatory)
			End Get
			Set(ByVal value As String)
				IsMandatory = BooleanFromString(value)
			End Set
		End Property

		Public Shared Function BooleanFromString(ByVal value As String) As Boolean
			If (value = BooleanArray(BoolEnum.FalseItem)) Then
				Return False
			ElseIf (value = BooleanArray(BoolEnum.TrueItem)) Then
				Return True
			End If

			Throw New System.Exception("@FindResults_NotPossibleToConvertStringToBoolean")
		End Function

		Public Shared Function StringFromBoolean(ByVal value As Boolean) As String
			If value Then
				Return BooleanArray(BoolEnum.TrueItem)
			End If
			Return BooleanArray(BoolEnum.FalseItem)
		End Function

		Public Const PROPERTYNAME_ISMANDATORY_WHEN_CLOSING As String = "IsMandatoryStringWhenClosing"
		Public Property IsMandatoryStringWhenClosing() As String
			Get
				Return StringFromBoolean(IsMandatoryWhenClosing)
			End Get
			Set(ByVal value As String)
				IsMandatoryWhenClosing = BooleanFromString(value)
			End Set
		End Property
		Private _IsMandatoryWhenClosing As Boolean
		Public Property IsMandatoryWhenClosing() As Boolean
			Get
				Return _IsMandatoryWhenClosing
			End Get
			Set(ByVal value As Boolean)
				_IsMandatoryWhenClosing = value
			End Set
		End Property
		Public Const PROPERTYNAME_VISIBLED As String = "VisibleString"
		Public Property VisibleString() As String
			Get
				Return StringFromBoolean(Visible)
			End Get
			Set(ByVal value As String)
				Visible = BooleanFromString(value)
			End Set
		End Property

		Public Const PROPERTYNAME_INCLUDE_IN_COPY As String = "IncludeInCopyString"
		Public Property IncludeInCopyString() As String
			Get
				Return StringFromBoolean(IncludeInCopy)
			End Get
			Set(ByVal value As String)
				IncludeInCopy = BooleanFromString(value)
			End Set
		End Property

		Private _IncludeInCopy As Boolean = False
		Public Property IncludeInCopy As Boolean
			Get
				Return _IncludeInCopy
			End Get
			Set(value As Boolean)
				_IncludeInCopy = value
			End Set
		End Property


		Public Property IsSupportIsMandatoryWhenClosing As Boolean
			Get
				Select Case Me.BuiltInField
					Case 0
						Select Case Me.FieldType
							Case BaseFieldType.Integer, BaseFieldType.Double, BaseFieldType.RadioButtonList, BaseFieldType.DateTimePicker, BaseFieldType.ComboBox, BaseFieldType.Textbox, BaseFieldType.MultiLineText, BaseFieldType.Link
								Return True
							Case Else
								Return False
						End Select
					Case Enums.Designer.BuiltInField.CaseWorker, Enums.Designer.BuiltInField.IdentityControl, Enums.Designer.BuiltInField.Account, Enums.Designer.BuiltInField.CaseResponsible
						Return True
					Case Else
						Return False
				End Select
			End Get
			Set(value As Boolean)
			End Set
		End Property

		Public Property IsSupportIncludeInCopy As Boolean
			Get
				Select Case Me.BuiltInField
					Case 0
						Return True
					Case 1, 3, 4, 5, 6, 7, Enums.Designer.BuiltInField.ContactSelectorProjectSubscribers, Enums.Designer.BuiltInField.PartOfTheDay, Enums.Designer.BuiltInField.MeetingTime, Enums.Designer.BuiltInField.Municipality, Enums.Designer.BuiltInField.IdentityControl
						Return False
					Case Else
						Return True
				End Select
			End Get
			Set(value As Boolean)
			End Set
		End Property

		Public Property IsMandatoryWhenClosingAddedValidationHandler As Boolean = False
#End Region

#Region "PickerSearchMethod"
		Protected Function ConvertPickerSearchMethodToString(ByVal value As Enums.Designer.Picker.SearchMethod) As String
			Select Case value
				Case Enums.Designer.Picker.SearchMethod.Search
					Return GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehavioursearch")
				Case Enums.Designer.Picker.SearchMethod.List
					Return GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehaviourlist")
			End Select
		End Function

		Protected Function ConvertStringToPickerSearchMethod(ByVal value As String) As Enums.Designer.Picker.SearchMethod
			Select Case value
				Case GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehaviourlist")
					Return Enums.Designer.Picker.SearchMethod.List
				Case GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehavioursearch")
					Return Enums.Designer.Picker.SearchMethod.Search
			End Select
		End Function

#End Region

#Region "IncludeUsersType"
		Private _PickerSearchMethodArray As String()
		Public ReadOnly Property PickerSearchMethodArray() As String()
			Get
				If _PickerSearchMethodArray Is Nothing OrElse _PickerSearchMethodArray.Length < 2 Then ReDim _PickerSearchMethodArray(1)
				If String.IsNullOrEmpty(_PickerSearchMethodArray(Enums.Designer.Picker.SearchMethod.List)) Then _PickerSearchMethodArray(Enums.Designer.Picker.SearchMethod.List) = GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehaviourlist")
				If String.IsNullOrEmpty(_PickerSearchMethodArray(Enums.Designer.Picker.SearchMethod.Search)) Then _PickerSearchMethodArray(Enums.Designer.Picker.SearchMethod.Search) = GartaNia.Fundamentals.Label.GetLabel("@userpicker_propbuttbehavioursearch")
				Return _PickerSearchMethodArray
			End Get
		End Property
		Public Shared Function ConvertIncludeUsersTypeToString(ByVal value As Enums.IncludeUsersType) As String
			Select Case value
				Case Enums.IncludeUsersType.all
					Return GartaNia.Fundamentals.Label.GetLabel("@general_all")
				Case Enums.IncludeUsersType.InternalOnly
					Return GartaNia.Fundamentals.Label.GetLabel("@General_InternalOnly")
				Case Enums.IncludeUsersType.ExternalOnly
					Return GartaNia.Fundamentals.Label.GetLabel("@General_ExternalOnly")
			End Select
		End Function

		Public Shared Function ConvertStringToIncludeUsersType(ByVal value As String) As Enums.IncludeUsersType
			Select Case value
				Case GartaNia.Fundamentals.Label.GetLabel("@general_all")
					Return Enums.IncludeUsersType.all
				Case GartaNia.Fundamentals.Label.GetLabel("@General_InternalOnly")
					Return Enums.IncludeUsersType.InternalOnly
				Case GartaNia.Fundamentals.Label.GetLabel("@General_ExternalOnly")
					Return Enums.IncludeUsersType.ExternalOnly
			End Select
		End Function

		Private _IncludeUsersTypeArray As String()
		Public ReadOnly Property IncludeUsersTypeArray() As String()
			Get
				If _IncludeUsersTypeArray Is Nothing OrElse _IncludeUsersTypeArray.Length < 3 Then ReDim _IncludeUsersTypeArray(2)
				If String.IsNullOrEmpty(_IncludeUsersTypeArray(Enums.IncludeUsersType.all)) Then _IncludeUsersTypeArray(Enums.IncludeUsersType.all) = GartaNia.Fundamentals.Label.GetLabel("@general_all")
				If String.IsNullOrEmpty(_IncludeUsersTypeArray(Enums.IncludeUsersType.InternalOnly)) Then _IncludeUsersTypeArray(Enums.IncludeUsersType.InternalOnly) = GartaNia.Fundamentals.Label.GetLabel("@General_InternalOnly")
				If String.IsNullOrEmpty(_IncludeUsersTypeArray(Enums.IncludeUsersType.ExternalOnly)) Then _IncludeUsersTypeArray(Enums.IncludeUsersType.ExternalOnly) = GartaNia.Fundamentals.Label.GetLabel("@General_ExternalOnly")
				Return _IncludeUsersTypeArray
			End Get
		End Property
#End Region

#Region "Readonly"
		Private _ReadOnly As Boolean
		Public Property [ReadOnly]() As Boolean
			Get
				Return _ReadOnly
			End Get
			Set(ByVal value As Boolean)
				_ReadOnly = value
			End Set
		End Property
		Public Const PROPERTYNAME_READONLYSTRING As String = "ReadOnlyString"
		Public Property ReadOnlyString() As String
			Get
				Return StringFromBoolean(Me.ReadOnly)
			End Get
			Set(ByVal value As String)
				Me.ReadOnly = BooleanFromString(value)
			End Set
		End Property

		Private _ReadonlyWhenCreating As Boolean
		Public Property ReadonlyWhenCreating() As Boolean
			Get
				Return _ReadonlyWhenCreating
			End Get
			Set(ByVal value As Boolean)
				_ReadonlyWhenCreating = value
			End Set
		End Property

		Public Const PROPERTYNAME_READONLYWHENCREATING_STRING As String = "ReadonlyWhenCreatingString"
		Public Property ReadonlyWhenCreatingString() As String
			Get
				Return StringFromBoolean(Me.ReadonlyWhenCreating)
			End Get
			Set(ByVal value As String)
				Me.ReadonlyWhenCreating = BooleanFromString(value)
			End Set
		End Property
#End Region

#Region "Dirty"
		Private _Dirty As Boolean
		Public Property Dirty() As Boolean
			Get
				Return _Dirty
			End Get
			Set(ByVal value As Boolean)
				_Dirty = value
			End Set
		End Property

#End Region

#Region "Tooltip"
		Private _ToolTip As String = String.Empty
		Public Property ToolTip() As String
			Get
				Return _ToolTip
			End Get
			Set(ByVal value As String)
				_ToolTip = value
			End Set
		End Property

#End Region

#Region "Label"
		Private _Label As String = String.Empty
		Public Property Label() As String
			Get
				Return _Label
			End Get
			Set(ByVal value As String)
				_Label = value
			End Set
		End Property
#End Region

#Region "Visible"
		Private _Visible As Boolean = True
		Public Property Visible() As Boolean
			Get
				Return _Visible
			End Get
			Set(ByVal value As Boolean)
				_Visible = value
			End Set
		End Property
#End Region

#Region "TranslatedLabel"
		Public Const TRANSLATED_LABEL_MAX_LENGTH As Integer = 40
		Public _TranslatedLabel As String = Nothing
		Public ReadOnly Property TranslatedLabel() As String
			Get
				If _TranslatedLabel Is Nothing Then
					If Me.BuiltInField = 0 Then
						_TranslatedLabel = GartaNia.Fundamentals.Label.GetLabel(Me.Label, Me.Provider) & " (" & BaseFieldAlias & ")"

						If _TranslatedLabel.Length > TRANSLATED_LABEL_MAX_LENGTH Then
							_TranslatedLabel = _TranslatedLabel.Remove(37)
							_TranslatedLabel &= "..."
						End If
					Else
						_TranslatedLabel = Me.BuiltInField.ToString
					End If
				End If

				Return _TranslatedLabel
			End Get
		End Property

		Public Const PARENTFILE_CUSTOMDATA_NODE_NAME_PREFIX As String = "prntflfrmrfld_"
		Public Const CONTACTPICER_CUSTOMDATA_NODE_NAME_PREFIX As String = "cntprfrmrfld_"
#End Region

#Region "BaseFieldAlias"
		Private _BaseFieldAlias As String
		Public Property BaseFieldAlias() As String
			Get
				Return _BaseFieldAlias
			End Get
			Set(ByVal value As String)
				_BaseFieldAlias = value
			End Set
		End Property

#End Region


#Region "BuiltInField"
		Private _BuiltInField As BuiltInField
		Public Property BuiltInField() As BuiltInField
			Get
				Return _BuiltInField
			End Get
			Set(ByVal value As BuiltInField)
				_BuiltInField = value
			End Set
		End Property


		Public Shared Function GetIfIsGlobalField(ByVal builtInField As BuiltInField) As Boolean
			Return builtInField = Enums.Designer.BuiltInField.Folder OrElse builtInField = Enums.Designer.BuiltInField.AddressBook OrElse builtInField = Enums.Designer.BuiltInField.MirrorExistingfield OrElse builtInField = Enums.Designer.BuiltInField.CloseButton OrElse builtInField = Enums.Designer.BuiltInField.Report
		End Function

		Public Shared Function GetIfIsSupportReadOnlyProperty(ByVal currXamlControl As XamlControl, ByVal form As Form) As Boolean
			If currXamlControl Is Nothing Or form Is Nothing Then
				Return False
			ElseIf currXamlControl.FieldType = Enums.Designer.BaseFieldType.Line OrElse currXamlControl.FieldType = Enums.Designer.BaseFieldType.PasswordChange OrElse currXamlControl.FieldType = Enums.Designer.BaseFieldType.Formula Then
				Return False
			ElseIf currXamlControl.FieldType = BaseFieldType.BuiltInfield Then
				Return Enums.Convert.IsBuiltInFieldSupportsReadOnly(currXamlControl.BuiltInField)
			Else
				Return True
			End If
		End Function


		Public ReadOnly Property IsGlobalField() As Boolean
			Get
				Return GetIfIsGlobalField(BuiltInField)
			End Get
		End Property

		Public ReadOnly Property IsPickerField() As Boolean
			Get
				Return (Not (Me.Field Is Nothing)) AndAlso (Me.Field.Type = Enums.Designer.BaseFieldType.Contact OrElse Me.Field.Type = Enums.Designer.BaseFieldType.Group OrElse Me.Field.Type = Enums.Designer.BaseFieldType.User)
			End Get
		End Property


#End Region

#Region "VisibleRowCount"
		Private _VisibleRowCount As Integer
		Public Property VisibleRowCount() As Integer
			Get
				If _VisibleRowCount = 0 Then _VisibleRowCount = 3
				Return _VisibleRowCount
			End Get
			Set(ByVal value As Integer)
				_VisibleRowCount = value
			End Set
		End Property
#End Region

#Region "DisplayRowCount"
		Private _DisplayRowCount As Integer = 2
		Public Property DisplayRowCount() As Integer
			Get
				If _DisplayRowCount = 0 Then _DisplayRowCount = 1
				Return _DisplayRowCount
			End Get
			Set(ByVal value As Integer)
				_DisplayRowCount = value
			End Set
		End Property
#End Region

#Region "FieldType..."
		Public MustOverride ReadOnly Property FieldType() As BaseFieldType

		Public MustOverride ReadOnly Property FieldTypeLabel() As String

		Public MustOverride ReadOnly Property TagName() As String

		Private Shared Function GetXamlControl(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal xml As System.Xml.XmlNode) As XamlControl
			Select Case xml.Name
				Case GetType(TabItem).Name : Return New TabItem(provider)
				Case GetType(Designer.Label).Name : Return New Designer.Label(provider)
				Case GetType(Textbox).Name : Return New Textbox(provider)
				Case GetType([Integer]).Name : Return New [Integer](provider)
				Case GetType([Double]).Name : Return New [Double](provider)
				Case GetType(MultiLineText).Name : Return New MultiLineText(provider)
				Case GetType(RadioButtonList).Name : Return New RadioButtonList(provider)
				Case GetType(CheckBox).Name : Return New CheckBox(provider)
				Case GetType(ComboBox).Name : Return New ComboBox(provider)
				Case GetType(DateTimePicker).Name : Return New DateTimePicker(provider)
				Case GetType(GroupPicker).Name : Return New GroupPicker(provider)
				Case GetType(UserPicker).Name : Return New UserPicker(provider)
				Case GetType(PartPicker).Name : Return New PartPicker(provider)
				Case GetType(ContactSelector).Name : Return New ContactSelector(provider)
				Case GetType(ItemSelector).Name : Return New ItemSelector(provider)
				Case GetType(Link).Name : Return New Link(provider)
				Case GetType(SimpleGrid).Name : Return New SimpleGrid(provider)
				Case GetType(BuiltInControl).Name : Return New BuiltInControl(provider)
				Case GetType(LinkButton).Name : Return New LinkButton(provider)
				Case GetType(MirrorExistingField).Name : Return New MirrorExistingField(provider)
				Case Else : Throw New System.Exception(String.Format("Control type {0} not implemented in GetXamlControl method", xml.Name))
			End Select
		End Function

		Public Shared Function GetXamlControl(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal type As BaseFieldType, ByVal fieldName As String, ByVal builtInField As BuiltInField) As XamlControl
			Select Case type
				Case Enums.Designer.BaseFieldType.Textbox : Return New Textbox(provider)
				Case Enums.Designer.BaseFieldType.Integer : Return New [Integer](provider)
				Case Enums.Designer.BaseFieldType.Double : Return New [Double](provider)
				Case Enums.Designer.BaseFieldType.MultiLineText : Return New MultiLineText(provider)
				Case Enums.Designer.BaseFieldType.RadioButtonList : Return New RadioButtonList(provider)
				Case Enums.Designer.BaseFieldType.CheckBox : Return New CheckBox(provider)
				Case Enums.Designer.BaseFieldType.ComboBox : Return New ComboBox(provider)
				Case Enums.Designer.BaseFieldType.DateTimePicker : Return New DateTimePicker(provider)
				Case Enums.Designer.BaseFieldType.Group : Return New GroupPicker(provider)
				Case Enums.Designer.BaseFieldType.User : Return New UserPicker(provider)
				Case Enums.Designer.BaseFieldType.Contact : Return New PartPicker(provider)
				Case Enums.Designer.BaseFieldType.BuiltInfield
					Select Case builtInField
						Case Enums.Designer.BuiltInField.CloseButton : Return New LinkButton(provider)
						Case Enums.Designer.BuiltInField.MirrorExistingfield : Return New MirrorExistingField(provider)
						Case Enums.Designer.BuiltInField.AutomaticDiscardingCode : Return New AutomaticDiscardingCode(provider)
						Case Enums.Designer.BuiltInField.IdentityControl : Return New IdentityControl(provider)
						Case Enums.Designer.BuiltInField.Subject : Return New Subject(provider)
						Case Enums.Designer.BuiltInField.Activity : Return New Activity(provider)
						Case Enums.Designer.BuiltInField.NearestOu : Return New NearestOUName(provider)
						Case Enums.Designer.BuiltInField.Account : Return New Account(provider)
						Case Enums.Designer.BuiltInField.Localization : Return New Localization(provider)
						Case Enums.Designer.BuiltInField.AccessToPublicMetaform : Return New PublicAccess(provider)
						Case Enums.Designer.BuiltInField.Report : Return New Report(provider)
						Case Else : Return New BuiltInControl(provider, builtInField)
					End Select
				Case Enums.Designer.BaseFieldType.Link : Return New Link(provider)
				Case Enums.Designer.BaseFieldType.ContactSelector : Return New ContactSelector(provider)
				Case Enums.Designer.BaseFieldType.ItemSelector : Return New ItemSelector(provider)
				Case Enums.Designer.BaseFieldType.SimpleGrid : Return New SimpleGrid(provider)
				Case Enums.Designer.BaseFieldType.ExternalLookupConsumer : Return New ExternalLookup(provider)
				Case Enums.Designer.BaseFieldType.SuperGrid : Return New SuperGrid(provider)
				Case Enums.Designer.BaseFieldType.Formula : Return New Formula(provider)
				Case Else : Return Nothing
			End Select
		End Function
#End Region

#Region "FieldTypeSupportsSpanning"
		Public ReadOnly Property FieldTypeSupportsSpanning() As Boolean
			Get
				Select Case Me.BuiltInField
					Case Enums.Designer.BuiltInField.Project, Enums.Designer.BuiltInField.Agenda, Enums.Designer.BuiltInField.Contact, Enums.Designer.BuiltInField.Document, Enums.Designer.BuiltInField.ContactCompanyPerson, Enums.Designer.BuiltInField.ContactSelectorProjectSubscribers,
						Enums.Designer.BuiltInField.SharingToExternalOrg, Enums.Designer.BuiltInField.MinutesOfMeeting, Enums.Designer.BuiltInField.Conference, Enums.Designer.BuiltInField.ConferenceUrl, Enums.Designer.BuiltInField.DocumentLocation,
						Enums.Designer.BuiltInField.Folder, Enums.Designer.BuiltInField.AddressBook
						Return True
					Case Else
						Return False
				End Select
			End Get
		End Property
#End Region

#Region "Size and placement"

#Region "Width"
		Private _Width As Integer
		Public Property Width() As Integer
			Get
				Return _Width
			End Get
			Set(ByVal value As Integer)
				_Width = value
			End Set
		End Property
#End Region

#Region "Height"
		Private _Height As Integer
		Public Property Height() As Integer
			Get
				Return _Height
			End Get
			Set(ByVal value As Integer)
				_Height = value
			End Set
		End Property
#End Region

#Region "X"
		Private _X As Integer
		Public Property X() As Integer
			Get
				Return _X
			End Get
			Set(ByVal value As Integer)
				_X = value
			End Set
		End Property
#End Region

#Region "Y"
		Private _Y As Integer
		Public Property Y() As Integer
			Get
				Return _Y
			End Get
			Set(ByVal value As Integer)
				_Y = value
			End Set
		End Property
#End Region

#Region "AlreadyOnForm"
		Private _AlreadyOnForm As Boolean
		Public Property AlreadyOnForm() As Boolean
			Get
				Return _AlreadyOnForm
			End Get
			Set(ByVal value As Boolean)
				_AlreadyOnForm = value
			End Set
		End Property

#End Region

#Region "Controls"
		Private _Controls As GartaNiaObjectList(Of XamlControl)
		Public Property Controls() As GartaNiaObjectList(Of XamlControl)
			Get
				If _Controls Is Nothing Then _Controls = New GartaNiaObjectList(Of XamlControl)
				Return _Controls
			End Get
			Set(ByVal value As GartaNiaObjectList(Of XamlControl))
				_Controls = value
			End Set
		End Property
#End Region

#Region "Field"
		Private _Field As GartaNia.Fundamentals.Model.MetaForms.Field
		Public Property Field() As GartaNia.Fundamentals.Model.MetaForms.Field
			Get
				Return _Field
			End Get
			Set(ByVal value As GartaNia.Fundamentals.Model.MetaForms.Field)
				_Field = value
			End Set
		End Property
#End Region

#Region "LabelWidth"
		Public Const LABEL_WIDTH_DEFAULT_100 As Integer = 100
		Public Const LABEL_WIDTH_0 As Integer = 0
		Public Const LABEL_WIDTH_120 As Integer = 120
		Public Const LABEL_WIDTH_130 As Integer = 130
		Public Const LABEL_WIDTH_140 As Integer = 140
		Public Const LABEL_WIDTH_150 As Integer = 150
		Public Const LABEL_WIDTH_180 As Integer = 180

		Private _LabelWidth As Integer
		Public Property LabelWidth() As Integer
			Get
				Return _LabelWidth
			End Get
			Set(ByVal value As Integer)
				_LabelWidth = value
			End Set
		End Property
#End Region

#Region "Has Cpr Lookup"
		Public Const PROPERTYNAME_CPRLOOKUP As String = "CPRLookup"
		Private _CPRLookup As Boolean = False
		Public Property CPRLookup As Boolean
			Get
				Return _CPRLookup
			End Get
			Set(value As Boolean)
				_CPRLookup = value
			End Set
		End Property

		Public Const PROPERTYNAME_CPRLOOKUP_STRING As String = "CPRLookupString"
		Public Property CPRLookupString As String
			Get
				Return StringFromBoolean(CPRLookup)
			End Get
			Set(value As String)
				CPRLookup = BooleanFromString(value)
			End Set
		End Property

#End Region

#Region "button add contact"
		Public Const PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLE As String = "ButtonAddContactVisible"
		Private _ButtonAddContactVisible As Boolean = False
		Public Property ButtonAddContactVisible As Boolean
			Get
				Return _ButtonAddContactVisible
			End Get
			Set(value As Boolean)
				_ButtonAddContactVisible = value
			End Set
		End Property

		Public Const PROPERTYNAME_BUTTON_ADDCONTACT_VISIBLESTRING As String = "ButtonAddContactVisibleString"
		Public Property ButtonAddContactVisibleString As String
			Get
				Return StringFromBoolean(ButtonAddContactVisible)
			End Get
			Set(value As String)
				ButtonAddContactVisible = BooleanFromString(value)
			End Set
		End Property
#End Region

#Region "  button quick add contact  "
		Public Const PROPERTYNAME_BUTTON_AllowQuickContact_VISIBLE As String = "AllowQuickContact"
		Private _AllowQuickContact As Boolean = False
		Public Property AllowQuickContact As Boolean
			Get
				Return _AllowQuickContact
			End Get
			Set(value As Boolean)
				_AllowQuickContact = value
			End Set
		End Property

		Public Const PROPERTYNAME_AllowQuickContact_VISIBLESTRING As String = "AllowQuickContactString"
		Public Property AllowQuickContactString As String
			Get
				Return StringFromBoolean(AllowQuickContact)
			End Get
			Set(value As String)
				AllowQuickContact = BooleanFromString(value)
			End Set
		End Property
#End Region

#Region "SuperGrid cell binding"

		Public Const PROPERTYNAME_SUPERGRIDMODESUPPORT As String = "SuperGridModeSupport"


		Public Const PROPERTYNAME_SUPERGRIDNAME As String = "SuperGridName"
		Public Const PROPERTYNAME_SUPERGRIDCOLUMNNAME As String = "ColumnName"
		Public Const PROPERTYNAME_SUPERGRIDROWINDEX As String = "RowIndex"
#End Region

#Region "CopyDocumentsToParent"
		Public Const PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT As String = "CopyDocumentPartsToParent"

		Public Shared ReadOnly Property PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT_Attribute As String
			Get
				Return PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT.Substring(0, 1).ToLower & PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT.Substring(1)
			End Get
		End Property

#End Region

#Region "InfoField System Name and Text"
		Public Const PROPERTYNAME_INFO_FIELD_SYSTEM_NAME As String = "InfoFieldSystemName"
		Public Const PROPERTYNAME_INFO_FIELD_TEXT As String = "InfoFieldText"
		Public Const PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD As String = "SystemName"
		Public Shared ReadOnly Property PROPERTYNAME_INFO_FIELD_SYSTEM_NAME_Attribute As String
			Get
				Return PROPERTYNAME_INFO_FIELD_SYSTEM_NAME.Substring(0, 1).ToLower & PROPERTYNAME_INFO_FIELD_SYSTEM_NAME.Substring(1)
			End Get
		End Property
		Public Shared ReadOnly Property PROPERTYNAME_INFO_FIELD_TEXT_Attribute As String
			Get
				Return PROPERTYNAME_INFO_FIELD_TEXT.Substring(0, 1).ToLower & PROPERTYNAME_INFO_FIELD_TEXT.Substring(1)
			End Get
		End Property
		Public Shared ReadOnly Property PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD_Attribute As String
			Get
				Return PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD.Substring(0, 1).ToLower & PROPERTYNAME_SYSTEM_NAME_OF_INFO_FIELD.Substring(1)
			End Get
		End Property

		Private _InfoFieldSystemName As String = String.Empty
		Public Property InfoFieldSystemName As String Implements IXamlLinkedToInfoField.InfoFieldSystemName
			Get
				Return _InfoFieldSystemName
			End Get
			Set(value As String)
				_InfoFieldSystemName = value
			End Set
		End Property

		Private _InfoFieldText As String = String.Empty
		Public Property InfoFieldText As String Implements IXamlLinkedToInfoField.InfoFieldText
			Get
				Return _InfoFieldText
			End Get
			Set(value As String)
				_InfoFieldText = value
			End Set
		End Property

		Public Property SupportLinkToInformationField As Boolean Implements IXamlLinkedToInfoField.SupportLinkToInformationField
			Get
				Select Case Me.FieldType
					Case BaseFieldType.Integer, BaseFieldType.Double, BaseFieldType.Textbox, BaseFieldType.MultiLineText, BaseFieldType.Contact, BaseFieldType.Link, BaseFieldType.Group,
					BaseFieldType.User, BaseFieldType.ContactSelector, BaseFieldType.ItemSelector, BaseFieldType.ComboBox, BaseFieldType.CheckBox, BaseFieldType.DateTimePicker, BaseFieldType.RadioButtonList,
					BaseFieldType.SimpleGrid, BaseFieldType.Formula, BaseFieldType.ExternalLookupConsumer, BaseFieldType.SuperGrid
						Return True
					Case BaseFieldType.BuiltInfield
						Select Case Me.BuiltInField
							Case 0, Enums.Designer.BuiltInField.Folder, Enums.Designer.BuiltInField.AddressBook, Enums.Designer.BuiltInField.MirrorExistingfield
								Return False
							Case Else
								Return True
						End Select
					Case Else
						Return False
				End Select
			End Get
			Set(value As Boolean)

			End Set
		End Property
#End Region

		Public Shared Function ControlShouldBeHidden(xamlControl As XamlControl, isAgendaItemTemplate As Boolean, templateSupportsDocumentTypeField As Boolean) As Boolean
			If xamlControl.BuiltInField = Enums.Designer.BuiltInField.ConferenceRecordingUrl OrElse xamlControl.BuiltInField = Enums.Designer.BuiltInField.ExternalConference OrElse xamlControl.BuiltInField = Enums.Designer.BuiltInField.ExternalConferenceAccess OrElse xamlControl.BuiltInField = Enums.Designer.BuiltInField.ConferenceComputer OrElse xamlControl.BuiltInField = Enums.Designer.BuiltInField.SmsId Then Return True

			If isAgendaItemTemplate AndAlso xamlControl.BuiltInField = Enums.Designer.BuiltInField.PlaceOfMeeting Then Return True
			If Not templateSupportsDocumentTypeField AndAlso xamlControl.BuiltInField = Enums.Designer.BuiltInField.Kvh Then Return True

			Dim mirrorField As MirrorExistingField = TryCast(xamlControl, MirrorExistingField)

			If mirrorField IsNot Nothing AndAlso mirrorField.ParentField IsNot Nothing Then
				If mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.ConferenceRecordingUrl OrElse mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.ExternalConference OrElse mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.ExternalConferenceAccess OrElse mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.ConferenceComputer OrElse mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.SmsId Then Return True
				If isAgendaItemTemplate AndAlso mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.PlaceOfMeeting Then Return True
				If Not templateSupportsDocumentTypeField AndAlso mirrorField.ParentField.BuiltInField = Enums.Designer.BuiltInField.Kvh Then Return True
			End If

			Return False
		End Function

#End Region

#Region "Command properties"

		Public Shared Function IsAllowPhoneNumberDialingSupported(ByVal currXamlControl As XamlControl, ByVal form As Form) As Boolean
			If currXamlControl Is Nothing Or form Is Nothing Then
				Return False
			ElseIf Not currXamlControl.FieldType = Enums.Designer.BaseFieldType.Textbox Then
				Return False
			ElseIf Not {Enums.Designer.FormKind.CaseForm, Enums.Designer.FormKind.ActivitiesForm}.Contains(form.FormKind) Then
				Return False
			Else
				Return True
			End If
		End Function

#End Region


		Public Shared Function GetDefaultLabelWidth(ByVal bltInField As Enums.Designer.BuiltInField) As Integer
			Dim result As Integer = XamlControl.LABEL_WIDTH_DEFAULT_100

			Select Case bltInField
				Case Enums.Designer.BuiltInField.SignerCpr,
					Enums.Designer.BuiltInField.JournalizingSubject,
					Enums.Designer.BuiltInField.JournalizingNumber,
					Enums.Designer.BuiltInField.ExternalSigner,
					Enums.Designer.BuiltInField.VideoConferencingEndpoint,
					Enums.Designer.BuiltInField.CaseResponsible
					result = XamlControl.LABEL_WIDTH_120
				Case Enums.Designer.BuiltInField.DateTimeControl : result = XamlControl.LABEL_WIDTH_130
				Case Enums.Designer.BuiltInField.ConferenceView : result = XamlControl.LABEL_WIDTH_150
				Case Enums.Designer.BuiltInField.CaseAccess : result = XamlControl.LABEL_WIDTH_180
				Case Enums.Designer.BuiltInField.ContactSelectorProjectSubscribers,
						 Enums.Designer.BuiltInField.Folder, Enums.Designer.BuiltInField.AddressBook
					result = 0
			End Select

			Return result
		End Function

		Public Function InNameCreatePattern(nameCreatePattern As String) As Boolean
			Return Me.Field IsNot Nothing AndAlso (
					nameCreatePattern.Contains(String.Format("[{0}]", Me.Field.Name)) OrElse
					nameCreatePattern.Contains(String.Format("[{0}(", Me.Field.Name)))
		End Function

#Region "Debug Information"
		Private _DebugGuid As String = String.Empty
		Public ReadOnly Property DebugGuid As String
			Get
				If String.IsNullOrEmpty(Me._DebugGuid) Then Me._DebugGuid = Guid.NewGuid.ToString
				Return Me._DebugGuid
			End Get
		End Property

		Public Shared Function DebugGetXamlControlInfo(ByVal xamlControl As XamlControl, ByVal identLevel As Integer) As String
			Return String.Empty
		End Function

		Private Shared Function DebugGetSingleXamlControlInfo(ByVal control As XamlControl, ByVal identLevel As Integer) As String
			Return String.Empty
		End Function

#End Region

#Region "Permissions"

		Public ReadOnly Property PermissionsSupported As Boolean
			Get
				If Me.Field IsNot Nothing Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.Form Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.ContactSelectorProjectSubscribers Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.AutomaticDiscardingCode Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.IdentityControl Then
					Return True
				ElseIf Me.BuiltInField = Enums.Designer.BuiltInField.KleConspect Then
					Return True
				Else
					Return False
				End If
			End Get
		End Property

		Private _PermissionRecordId As Integer = 0
		Public Property PermissionRecordId As Integer
			Get
				Return _PermissionRecordId
			End Get
			Set(value As Integer)
				_PermissionRecordId = value
			End Set
		End Property

		Private _PermissionsGranted As Boolean = False
		Public Property PermissionsGranted As Boolean
			Get
				Return _PermissionsGranted
			End Get
			Set(value As Boolean)
				_PermissionsGranted = value
			End Set
		End Property

		Private _PermissionsChanged As Boolean = False
		Public Property PermissionsChanged As Boolean
			Get
				Return _PermissionsChanged
			End Get
			Set(value As Boolean)
				_PermissionsChanged = value
			End Set
		End Property
		Public Const PROPERTYNAME_PERMISSIONS As String = "PermissionList"
		Private _PermissionList As List(Of Permission.Permission)
		Public Property PermissionList As List(Of Permission.Permission)
			Get
				If _PermissionList Is Nothing Then _PermissionList = New List(Of Permission.Permission)
				Return _PermissionList
			End Get
			Set(value As List(Of Permission.Permission))
				_PermissionList = value
			End Set
		End Property

		Public Property PermissionGartaNiaList As GartaNiaObjectList(Of Permission.Permission)
			Get
				Dim dnList As New GartaNiaObjectList(Of Permission.Permission)
				If PermissionList IsNot Nothing AndAlso PermissionList.Count > 0 Then
					For Each currentPermission As Permission.Permission In PermissionList
						dnList.Add(currentPermission)
					Next
				End If

				Return dnList
			End Get
			Set(value As GartaNiaObjectList(Of Permission.Permission))
				_PermissionList = New List(Of Permission.Permission)

				If value IsNot Nothing AndAlso value.Count > 0 Then

					For Each currentPermission As Permission.Permission In value
						_PermissionList.Add(currentPermission)
					Next
				End If
			End Set
		End Property

		Public Const PROPERTYNAME_PERMISSIONS_STRING As String = "PermissionListString"
		Private _PermissionListString As String = String.Empty
		Public Property PermissionListString As String
			Get
				Return _PermissionListString
			End Get
			Set(value As String)
				_PermissionListString = value
			End Set
		End Property

#Region "PickerDefaultValue"
		Public Class PickerDefaultValue
			Public Enum ValueType
				NotSet = -101
				CurrentUser = -102
				CurrentUsersManager = -103
				DefaultUserIsSet = -104
			End Enum

			Private Const PropertyDelimiter As String = "|||"
			Private Const ListDelimiter As String = "~~~"

			Public Property Id() As Integer
			Public Property TableId() As TableId = TableId.None
			Public Property Name() As String = String.Empty

			Public Property IconId() As Integer = 0
			Public Property IsLocalGroup() As Model.Users.Group.GroupTypes = Model.Users.Group.GroupTypes.AD
			Public Property Domain() As String
			Public Property Account() As String


			Public Sub New(ByVal id As Integer, ByVal tableId As TableId, ByVal name As String, ByVal iconId As Integer)
				Me.New(id, tableId, name)
				Me.IconId = iconId
			End Sub

			Public Sub New(ByVal id As Integer, ByVal name As String, ByVal isLocalGroup As Model.Users.Group.GroupTypes)
				Me.New(id, name, "", "")
				Me.IsLocalGroup = isLocalGroup
			End Sub

			Public Sub New(ByVal id As Integer, ByVal tableId As TableId, ByVal name As String)
				Me.Id = id
				Me.TableId = tableId
				Me.Name = name
			End Sub

			Public Sub New(ByVal id As Integer, ByVal name As String, ByVal domain As String, ByVal account As String)
				Me.Id = id
				Me.Name = name
				Me.Domain = domain
				Me.Account = account
			End Sub

			Public Sub New(ByVal id As Integer)
				Me.Id = id
				Select Case id
					Case XamlControl.PickerDefaultValue.ValueType.NotSet
						Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue")
					Case XamlControl.PickerDefaultValue.ValueType.CurrentUser
						Me.Name = GartaNia.Fundamentals.Label.GetLabel("@User_CurrentUser")
					Case XamlControl.PickerDefaultValue.ValueType.CurrentUsersManager
						Me.Name = GartaNia.Fundamentals.Label.GetLabel("@General_CurrentUserManager")
				End Select
			End Sub

			Public Sub New(serializedPropertyString As String)
				Dim splitChar As String() = serializedPropertyString.Split(New String() {PropertyDelimiter}, StringSplitOptions.None)
				Dim isLocalGroupOut As Integer = 0

				Select Case splitChar.Count
					Case 5
						If System.Convert.ToInt32(splitChar(0)) = 0 Then
							Me.Id = XamlControl.PickerDefaultValue.ValueType.NotSet
							Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue")
						Else
							Me.Id = System.Convert.ToInt32(splitChar(0))
							Me.TableId = System.Convert.ToInt32(splitChar(1))
							Me.Name = splitChar(2)
							Me.IconId = System.Convert.ToInt32(splitChar(3))
							If Integer.TryParse(splitChar(4), isLocalGroupOut) Then
								Me.IsLocalGroup = splitChar(4)
							Else
								If CBool(splitChar(4)) Then
									Me.IsLocalGroup = Model.Users.Group.GroupTypes.Local
								Else
									Me.IsLocalGroup = Model.Users.Group.GroupTypes.AD
								End If
							End If
						End If
					Case 7
						Me.Id = System.Convert.ToInt32(splitChar(0))
						Me.TableId = System.Convert.ToInt32(splitChar(1))
						Me.Name = splitChar(2)
						Me.IconId = System.Convert.ToInt32(splitChar(3))

						If Integer.TryParse(splitChar(4), isLocalGroupOut) Then
							Me.IsLocalGroup = splitChar(4)
						Else
							If CBool(splitChar(4)) Then
								Me.IsLocalGroup = Model.Users.Group.GroupTypes.Local
							Else
								Me.IsLocalGroup = Model.Users.Group.GroupTypes.AD
							End If
						End If

						Me.Domain = splitChar(5)
						Me.Account = splitChar(6)

					Case Else
						Me.Id = XamlControl.PickerDefaultValue.ValueType.NotSet
						Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue")
				End Select
			End Sub

			Public Overrides Function ToString() As String
				Return Me.Id.ToString + XamlControl.PickerDefaultValue.PropertyDelimiter + System.Convert.ToInt32(CInt(Me.TableId)).ToString + XamlControl.PickerDefaultValue.PropertyDelimiter + Me.Name + XamlControl.PickerDefaultValue.PropertyDelimiter + Me.IconId.ToString + XamlControl.PickerDefaultValue.PropertyDelimiter + CInt(Me.IsLocalGroup).ToString + XamlControl.PickerDefaultValue.PropertyDelimiter + Me.Domain + XamlControl.PickerDefaultValue.PropertyDelimiter + Me.Account
			End Function

			Public Shared Function ConvertPickerDefaultValueListToString(ByVal value As GartaNiaObjectList(Of PickerDefaultValue)) As String
				Dim result As String = String.Empty

				For Each item As PickerDefaultValue In value
					result += item.ToString + XamlControl.PickerDefaultValue.ListDelimiter
				Next
				Return result.TrimEnd(XamlControl.PickerDefaultValue.ListDelimiter.ToCharArray)
			End Function

			Public Shared Function ConvertStringToPickerDefaultValueList(ByVal value As String) As GartaNiaObjectList(Of PickerDefaultValue)
				Dim result As New GartaNiaObjectList(Of PickerDefaultValue)
				result.AddRange(From item In value.Split(New String() {XamlControl.PickerDefaultValue.ListDelimiter}, StringSplitOptions.RemoveEmptyEntries) Select New XamlControl.PickerDefaultValue(item))
				Return result
			End Function

			Public Shared Function ToDefaultValueString(ByVal value As GartaNiaObjectList(Of PickerDefaultValue)) As String
				Dim result As String = String.Empty
				For Each item As PickerDefaultValue In value
					result += item.Name + "; "
				Next
				result = result.TrimEnd("; ".ToCharArray)
				Return result
			End Function
		End Class

		Public Class NeedUpdatePropertyArgument
			Inherits System.EventArgs
			Public Sub New(ByVal propertyName As String, ByVal propertyValue As Object)
				_PropertyName = propertyName
				_PropertyValue = propertyValue
			End Sub
			Private _PropertyName As String = String.Empty
			Public ReadOnly Property PropertyName As String
				Get
					Return _PropertyName
				End Get
			End Property
			Private _PropertyValue As Object = Nothing
			Public ReadOnly Property PropertyValue As Object
				Get
					Return _PropertyValue
				End Get
			End Property
		End Class

		Public Enum BoolEnum
			FalseItem = 0
			TrueItem = 1
		End Enum

#End Region

#End Region
		Public Function Clone() As XamlControl
			Return DirectCast(MyBase.Clone, XamlControl)
		End Function

		Public Function DefaultValueStringForCustomData(ByVal defaultValue As GartaNiaObjectList(Of Integer), ByVal delimiter As String) As String
			Return Converter.IntegerListToString(defaultValue, delimiter)
		End Function
	End Class
End Namespace
