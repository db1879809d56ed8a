' Represents one filled-in instance of a form as an object that can be stored: plain fields, a raw
' custom-data XML string, and lazily loaded links to its Form, its parent object and its attached
' parts, plus conversation items. Loading, saving, moving, deleting, name checks and next-form
' lookup are all passed on to Provider.FormData. ToXml and FromXml round-trip the object through
' XML attributes. CreateCustomDataAndParts reads the Form's Xaml layout and writes one default
' value per field into a customdata string. It also turns picker defaults into Part objects on
' PartList. SaveParts replaces PartList and then calls Save, which hands the whole object to the
' provider.
Option Strict On

Imports System.Xml
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Interfaces
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Enums.Convert
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Model.Notification
Imports System.IO

Namespace Model.WFForm
    Partial Public Class FormData
        Inherits GartaNiaObject
        Implements ICustomData, Interfaces.Designer.IEditableObject, IObjectWithParts, IObjectWithConversations

        ''' <summary>
        ''' Only code in this assembly can construct an instance directly; others go through Create,
        ''' LoadById or FromXml. CustomData starts as an empty string rather than Nothing, so string
        ''' operations on a new object do not meet a null.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            _CustomData = ""
        End Sub

#Region " Interface "

        ''' <summary>
        ''' An id of zero marks an object that has not been stored yet; Save replaces it with the id
        ''' the provider returns.
        ''' </summary>
        Public Overrides ReadOnly Property IsNewObject As Boolean
            Get
                Return FormDataId = 0
            End Get
        End Property

        Public Property FormDataId As Integer
        Public Const NameMaxLength As Integer = 255
        Public Property Name As String
        Public Property ParentId As Integer
        Public Property ParentType As NodeType

        ''' <summary>
        ''' Cached parent. It is filled on first read of ParentObject or by SetParentObject, and is
        ''' not reset when ParentId or ParentType change after it has been loaded.
        ''' </summary>
        Private _ParentObject As GartaNiaObject
        <Browsable(False)>
        <XmlIgnore()>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ParentObject As GartaNiaObject
            Get
                ' Parents of type Conversation, and a ParentId of zero or below, are never loaded.
                ' In that case the cache is cleared, so a value given to SetParentObject is
                ' dropped on the next read.
                If (_ParentId > 0) AndAlso (ParentType <> NodeType.Conversation) Then
                    If _ParentObject Is Nothing Then
                        ' The parent is looked up generically by id and by the table id mapped
                        ' from ParentType. A failed lookup leaves the cache empty, so the load is
                        ' tried again on every read.
                        Dim parentIcustom = LoadICustomDataObjectById(Me.Provider, ParentId, Enums.Convert.NodeTypeToTableId(ParentType))
                        If (Not parentIcustom Is Nothing) Then
                            _ParentObject = CType(parentIcustom, GartaNiaObject)

                            'Fix RT-1724
                            If TypeOf _ParentObject Is Notification.Notification Then
                                Dim parentNotification As Notification.Notification = CType(_ParentObject, Notification.Notification)
                                ' A notification that references another record is replaced by
                                ' that record. If the referenced record cannot be loaded,
                                ' ParentObject returns Nothing rather than the notification
                                ' itself. A notification with ReferenceId of zero or below is kept
                                ' as the parent.
                                If parentNotification.ReferenceId > 0 Then
                                    ' Get the real object BUG-GET-NOTIFICATION
                                    _ParentObject = Nothing
                                    parentIcustom = LoadICustomDataObjectById(Me.Provider, parentNotification.ReferenceId, parentNotification.ReferenceTableId)
                                    If (Not parentIcustom Is Nothing) Then
                                        _ParentObject = CType(parentIcustom, GartaNiaObject)
                                    End If
                                End If
                                parentNotification = Nothing
                            End If
                        End If
                    End If
                Else
                    _ParentObject = Nothing
                End If
                Return _ParentObject
            End Get
        End Property
        ''' <summary>
        ''' Lets callers supply an already loaded parent to avoid a lookup. The getter still clears
        ''' it when ParentId is not positive or the type is Conversation.
        ''' </summary>
        Public Sub SetParentObject(parentObject As GartaNiaObject)
            _ParentObject = parentObject
        End Sub

        Public Property Created As Date
        ''' <summary>
        ''' A view of Created in local time; the setter converts back to UTC, so Created itself is
        ''' meant to hold UTC. A Date whose Kind is Unspecified is treated as UTC by ToLocalTime and
        ''' as local by ToUniversalTime.
        ''' </summary>
        Public Property Created_LocalTime As Date
            Get
                Return Created.ToLocalTime()
            End Get
            Set(value As Date)
                Created = value.ToUniversalTime()
            End Set
        End Property
        Public Property CreatedBy As Integer
        Public Property CreatedBy_Name As String
        Public Property CreatedBy_DisplayName As String

        Public Property LastEdited As Date
        ''' <summary>
        ''' Same conversion pair as Created_LocalTime, over LastEdited.
        ''' </summary>
        Public Property LastEdited_LocalTime As Date
            Get
                Return LastEdited.ToLocalTime()
            End Get
            Set(value As Date)
                LastEdited = value.ToUniversalTime()
            End Set
        End Property
        Public Property LastEditedBy As Integer
        Public Property LastEditedBy_Name As String
        Public Property LastEditedBy_DisplayName As String

        Public Property CustomData As String Implements ICustomData.CustomData
        Public Property FileId As Integer

        Public Property FormId As Integer

        Private _Form As Form
        ''' <summary>
        ''' Loaded on first read from FormId and then cached. Changing FormId afterwards does not
        ''' reload it, and a form set through the setter is returned even if FormId differs.
        ''' </summary>
        Public Property Form As Form
            Get
                If _Form Is Nothing Then
                    _Form = Form.LoadById(Provider, _FormId)
                End If
                Return _Form
            End Get
            Set(value As Form)
                _Form = value
            End Set
        End Property

        Private _Parts As GartaNiaObjectList(Of Part.Part)
        ''' <summary>
        ''' The argument only matters while nothing is cached. For a stored object it decides
        ''' whether parts are fetched from the provider. In every other case an empty list is
        ''' created and cached, so a first call with False on a stored object hides its stored parts
        ''' from all later calls, including ones with True.
        ''' </summary>
        Public Property Parts(IsLoadParts As Boolean) As GartaNiaObjectList(Of Part.Part)
            Get
                If (_Parts Is Nothing) AndAlso (_FormDataId > 0) Then
                    If IsLoadParts Then
                        _Parts = Provider.Part.LoadByParent(_FormDataId, TableId.FormData, False, False)
                    End If
                End If
                If (_Parts Is Nothing) Then
                    _Parts = New GartaNiaObjectList(Of Part.Part)
                End If
                Return _Parts
            End Get
            Set(value As GartaNiaObjectList(Of Part.Part))
                _Parts = value
            End Set
        End Property

        ''' <summary>
        ''' Interface view that always asks for a load. For a stored object, the first read fetches
        ''' its parts unless a list is already cached.
        ''' </summary>
        Public Property PartList As GartaNiaObjectList(Of Part.Part) Implements IObjectWithParts.PartList
            Get
                Return Parts(True)
            End Get
            Set(value As GartaNiaObjectList(Of Part.Part))
                Parts(True) = value
            End Set
        End Property

        ''' <summary>
        ''' Reads backing fields instead of properties, so serializing never triggers the lazy loads
        ''' of Parts, Form or ParentObject. Parts are written only when already loaded, and Form and
        ''' ParentObject are not written at all. The attribute names, including the capitalised
        ''' LastEditedByDisplayName, must match those read in FromXml.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "formDataId", FormDataId)
            SetAttribute(element, "name", _Name)
            SetAttribute(element, "created", _Created)
            SetAttribute(element, "createdBy", _CreatedBy)
            SetAttribute(element, "createdByName", _CreatedBy_Name)
            SetAttribute(element, "createdByDisplayName", _CreatedBy_DisplayName)
            SetAttribute(element, "lastEdited", _LastEdited)
            SetAttribute(element, "lastEditedBy", _LastEditedBy)
            SetAttribute(element, "lastEditedByName", _LastEditedBy_Name)
            SetAttribute(element, "LastEditedByDisplayName", _LastEditedBy_DisplayName)
            SetAttribute(element, "parentId", _ParentId)
            SetAttribute(element, "parentType", CInt(_ParentType))
            SetAttribute(element, "customData", _CustomData)
            SetAttribute(element, "fileId", _FileId)
            SetAttribute(element, "formId", _FormId)
            If Not _Parts Is Nothing Then
                _Parts.ToXml(element, "parts")
            End If
            Return element
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As FormData
            ' The element name must equal the class name, FormData, exactly; any other tag is
            ' rejected before any attribute is read.
            If currentElement.Name <> GetType(FormData).Name Then
                Throw New ArgumentException(
                    String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                        GetType(FormData).Name, currentElement.Name))
            End If
            ' Setting the _Parts field directly avoids the Parts getter, which could otherwise
            ' create an empty list or call the provider while the object is still being built.
            Dim instance = New FormData(provider) With {
                .FormDataId = GetInteger(currentElement, "formDataId"),
                .Name = GetString(currentElement, "name"),
                .Created = GetDate(currentElement, "created"),
                .CreatedBy = GetInteger(currentElement, "createdBy"),
                .CreatedBy_Name = GetString(currentElement, "createdByName"),
                .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName"),
                .LastEdited = GetDate(currentElement, "lastEdited"),
                .LastEditedBy = GetInteger(currentElement, "lastEditedBy"),
                .LastEditedBy_Name = GetString(currentElement, "lastEditedByName"),
                .LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName"),
                .ParentId = GetInteger(currentElement, "parentId"),
                .ParentType = CType(GetInteger(currentElement, "parentType"), NodeType),
                .CustomData = GetString(currentElement, "customData"),
                .FileId = GetInteger(currentElement, "fileId"),
                .FormId = GetInteger(currentElement, "formId"),
                ._Parts = GartaNiaObjectList(Of Part.Part).FromXml(provider.Part, currentElement, "parts")
            }
            Return instance
        End Function

        ''' <summary>
        ''' Returns an unsaved object with id zero; the provider is checked here because the
        ''' constructor does not check it.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As FormData
            Dim instance As FormData
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            instance = New FormData(provider)
            Return instance
        End Function

        Public Shared Function LoadById(provider As Provider, formDataId As Integer, Optional isLoadParts As Boolean = False) As FormData
            Dim loadedFormData As FormData
            ' Zero means no record and returns Nothing before the provider is even checked.
            ' Negative ids throw.
            If formDataId = 0 Then Return Nothing
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If formDataId <= 0 Then Throw New ArgumentOutOfRangeException("formDataId", formDataId, "The parameter has the value of 0 or below")
            loadedFormData = provider.FormData.LoadById(formDataId, isLoadParts)
            ' When parts were requested, a non-null list is guaranteed. A later Parts read then
            ' returns this list instead of querying again or replacing it.
            If isLoadParts AndAlso (loadedFormData._Parts Is Nothing) Then
                loadedFormData._Parts = New GartaNiaObjectList(Of Part.Part)
            End If
            Return loadedFormData
        End Function

        ''' <summary>
        ''' The provider returns the stored id. A new object therefore stops being new after its
        ''' first Save, and later calls update the same record.
        ''' </summary>
        Public Sub Save()
            FormDataId = Provider.FormData.Save(Me)
        End Sub

        ''' <summary>
        ''' Both Move overloads pass the target id and type first and the form data id last to the
        ''' provider.
        ''' </summary>
        Public Sub Move(moveToId As Integer, moveToNodeType As NodeType)
            Provider.FormData.Move(moveToId, moveToNodeType, FormDataId)
        End Sub
        Public Shared Sub Move(provider As Provider, formDataId As Integer, moveToId As Integer, moveToNodeType As NodeType)
            provider.FormData.Move(moveToId, moveToNodeType, formDataId)
        End Sub

        Public Shared Sub Delete(provider As Provider, formDataId As Integer)
            provider.FormData.Delete(formDataId)
        End Sub

        Public Sub Delete()
            Provider.FormData.Delete(FormDataId)
        End Sub

        Public Function InUse() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Checks run in the same order as LoadById: zero returns early, then provider null, then
        ''' negative ids throw.
        ''' </summary>
        Public Shared Function InUse(provider As Provider, formDataId As Integer) As Boolean
            If formDataId = 0 Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If formDataId <= 0 Then Throw New ArgumentOutOfRangeException("formDataId", formDataId, "The parameter has the value of 0 or below")
            Return False
        End Function

        Public Shared Function CheckName(provider As Provider, formDataId As Integer, parentId As Integer, parentType As NodeType, name As String) As Boolean
            ' The two trailing arguments are always empty strings here; the result is whatever the
            ' provider reports for this name under the given parent.
            Return provider.FormData.CheckName(formDataId, parentId, parentType, name, String.Empty, String.Empty)
        End Function
#End Region

#Region " ICustomData "

        Public Sub CustomDataObjectSave() Implements ICustomData.CustomDataObjectSave
            Save()
        End Sub

        Public Sub CustomDataObjectSaveByUserId(userId As Integer) Implements ICustomData.CustomDataObjectSaveByUserId
            Throw New NotImplementedException("CustomDataObjectSaveByUserId")
        End Sub

#End Region

        ''' <summary>
        ''' The PartList read may first fetch stored parts, which are then discarded by Clear. The
        ''' list passed in must be a different list object from PartList, because Clear runs before
        ''' AddRange and would empty it. Save then sends the object with its new parts to the
        ''' provider.
        ''' </summary>
        Public Sub SaveParts(parts As GartaNiaObjectList(Of Part.Part)) Implements IObjectWithParts.SaveParts
            PartList.Clear()
            PartList.AddRange(parts)
            Save()
        End Sub

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Same value as FormDataId, exposed for the designer interface; zero for an unsaved
        ''' object.
        ''' </summary>
        Public Function GetPrimaryKey() As Integer Implements Interfaces.Designer.IEditableObject.GetPrimaryKey
            Return _FormDataId
        End Function

        ''' <summary>
        ''' The inverse of IsNewObject.
        ''' </summary>
        Public Function ObjectIsCreated() As Boolean Implements Interfaces.Designer.IEditableObject.ObjectIsCreated
            Return _FormDataId <> 0
        End Function

        ''' <summary>
        ''' Only the provider is validated; the ids and customData go to
        ''' Provider.FormData.GetNextFormId as given.
        ''' </summary>
        Public Shared Function GetNextFormId(provider As Provider, formDataId As Integer, mainFormId As Integer, currentFormId As Integer, customData As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.FormData.GetNextFormId(formDataId, mainFormId, currentFormId, customData)
        End Function

#Region "Conversation"
        ''' <summary>
        ''' Not lazily loaded: it stays Nothing until a caller assigns it.
        ''' </summary>
        Private _ConversationItems As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ConversationV2.Conversation)
        Public Property ConversationItems As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ConversationV2.Conversation) Implements IObjectWithConversations.ConversationItems
            Get
                Return _ConversationItems
            End Get
            Set(value As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ConversationV2.Conversation))
                _ConversationItems = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' The form layout is loaded fresh by id rather than through the cached Form. It is then
        ''' parsed from its Xaml into tabs and controls, and each control adds an element to the
        ''' output string.
        ''' </summary>
        Public Shared Sub CreateCustomDataAndParts(provider As Provider, ByRef formData As FormData, extraCustomData As String)
            Dim currentForm As Form = Form.LoadById(provider, formData.Form.FormId)
            Dim d As TabControl = TabControl.FromXmlString(provider, currentForm.Xaml)
            Dim sw As New StringWriter
            ' With an empty NewLine, any WriteLine on this writer adds no line break, which keeps
            ' the generated customdata on one line.
            sw.NewLine = ""
            sw.Write("<customdata>")
            AddEmptyValue(sw, "row", extraCustomData)

            If Not String.IsNullOrEmpty(extraCustomData) Then
                ' Only the literal wrapper tags and the exact text "<row />" are removed, by plain
                ' string replacement. For example "<customdata><row /><a>1</a></customdata>"
                ' becomes "<a>1</a>", written after the row element. A wrapper with attributes or
                ' "<row/>" without the space would be kept as is.
                sw.Write(extraCustomData.Replace("<customdata>", "").Replace("<row />", "").Replace("</customdata>", ""))
            End If

            ' Fields of the form keyed by alias. Lookups below use the alias with its original
            ' case, while element names written to the string are lower-cased.
            Dim dic As GartaNiaDictionary(Of String, Field) = Field.LoadByFormIdToDictionary(provider, formData.Form.FormId)

            For Each item As TabItem In d.Items
                For Each contr As XamlControl In item.Controls
                    ' Picture fields add neither a value nor parts. Every other type falls through
                    ' to the value chain and then to the picker handling.
                    If contr.FieldType <> BaseFieldType.Picture Then
                        If contr.FieldType = BaseFieldType.Decimal Then
                            AddControlValue(sw, CType(contr, Designer.[Double]).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, Designer.[Double]).DefaultValue), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.Integer Then
                            AddControlValue(sw, CType(contr, Designer.[Integer]).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, Designer.[Integer]).DefaultValue), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.MultiLineText Then
                            AddControlValue(sw, CType(contr, MultiLineText).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, MultiLineText).DefaultValue), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.Text Then
                            AddControlValue(sw, CType(contr, Textbox).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, Textbox).DefaultValue), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.CheckBox Then
                            ' A checked default is written as "-1" and an unchecked one as "0".
                            ' Any other DefaultValue writes nothing for this field.
                            If CType(contr, CheckBox).DefaultValue = 1 Then
                                AddControlValue(sw, CType(contr, CheckBox).BaseFieldAlias.ToLower(), "-1", extraCustomData)
                            ElseIf CType(contr, CheckBox).DefaultValue = 0 Then
                                AddControlValue(sw, CType(contr, CheckBox).BaseFieldAlias.ToLower(), "0", extraCustomData)
                            End If
                        ElseIf contr.FieldType = BaseFieldType.RadioButtonList Then
                            AddControlValue(sw, CType(contr, RadioButtonList).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, RadioButtonList).DefaultValue), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.ItemSelector Then
                            Dim radiobuttonSelectedIndexes As String = String.Empty
                            ' Selected ids are joined with single spaces. For example ids 3 and 7
                            ' give "3 7"; no selection gives an empty string.
                            For Each selectedId As Integer In CType(contr, ItemSelector).DefaultValue
                                radiobuttonSelectedIndexes &= selectedId.ToString & " "
                            Next
                            radiobuttonSelectedIndexes = radiobuttonSelectedIndexes.TrimEnd(" "c)
                            AddControlValue(sw, CType(contr, ItemSelector).BaseFieldAlias.ToLower(), radiobuttonSelectedIndexes, extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.Link Then
                            AddLinkValue(sw, CType(contr, Link).BaseFieldAlias.ToLower(), CType(contr, Link).DefaultValueType, CType(contr, Link).DefaultValueLinkPath, extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.DateTimePicker Then
                            ' The default is resolved from its type and stored value, with
                            ' Date.FromOADate(3) passed as the third argument. It is then written
                            ' as an OLE Automation number, so noon on any day gives a fraction of
                            ' .5.
                            Dim defaultDateTime As Date = DateTimePicker.GetDateTime(CType(contr, DateTimePicker).DefaultValueType, CType(contr, DateTimePicker).DefaultValue, Date.FromOADate(3))
                            AddControlValue(sw, CType(contr, DateTimePicker).BaseFieldAlias.ToLower(), System.Convert.ToString(defaultDateTime.ToOADate()), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.ComboBox Then
                            AddControlValue(sw, CType(contr, ComboBox).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(contr, ComboBox).DefaultValue), extraCustomData)
                        End If

                        ' Picker controls
                        If contr.FieldType = BaseFieldType.UserPicker Then
                            AddEmptyValue(sw, CType(contr, UserPicker).BaseFieldAlias.ToLower(), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.PartPicker Then
                            AddEmptyValue(sw, CType(contr, PartPicker).BaseFieldAlias.ToLower(), extraCustomData)
                        ElseIf contr.FieldType = BaseFieldType.GroupPicker Then
                            AddEmptyValue(sw, CType(contr, GroupPicker).BaseFieldAlias.ToLower(), extraCustomData)
                        End If

                        If contr.FieldType = BaseFieldType.UserPicker Then
                            For Each selectedUser As XamlControl.PickerDefaultValue In CType(contr, UserPicker).DefaultValue
                                ' Entries with Id -101 are skipped. Id -103 takes the current
                                ' user's manager, -102 takes the current user, 0 is skipped, and
                                ' any other id is used as given. For example, a -103 entry whose
                                ' manager id is 0 adds no part, because of the PartRecordId check
                                ' at the end.
                                If selectedUser.Id <> -101 Then ' Special AddedUser user.
                                    Dim userPart = Part.UserPart.Create(provider)
                                    Select Case selectedUser.Id
                                        Case -103
                                            userPart.PartRecordId = provider.CurrentUser.ManagerId
                                            userPart.DisplayName = provider.CurrentUser.ManagerName
                                        Case -102
                                            userPart.PartRecordId = provider.CurrentUser.UserId
                                            userPart.DisplayName = provider.CurrentUser.UserName
                                        Case 0 ' Do not set the PartRecordId to 0
                                            Continue For
                                        Case Else
                                            userPart.PartRecordId = selectedUser.Id
                                            userPart.DisplayName = selectedUser.Name
                                    End Select
                                    userPart.PartTableId = TableId.User
                                    userPart.TableId = TableId.CustomData
                                    ' The control's Field is set from the alias dictionary so the
                                    ' part records which form field it belongs to.
                                    CType(contr, UserPicker).Field = dic(CType(contr, UserPicker).BaseFieldAlias)
                                    userPart.FormFieldId = CType(contr, UserPicker).Field.FieldId
                                    userPart.FieldName = CType(contr, UserPicker).Field.Name
                                    userPart.FieldLabel = CType(contr, UserPicker).Field.Label
                                    If userPart.PartRecordId <> 0 Then AddPartToParts(userPart, formData.PartList)
                                End If
                            Next
                        ElseIf contr.FieldType = BaseFieldType.PartPicker Then
                            For Each selectedPart As XamlControl.PickerDefaultValue In CType(contr, PartPicker).DefaultValue
                                If selectedPart.Id <> -101 Then ' Special AddedUser user.
                                    ' Only Person and Company entries become parts; picker
                                    ' defaults from any other table are ignored.
                                    If selectedPart.TableId = TableId.Person Then
                                        Dim personPart = Part.PersonPart.Create(provider)
                                        personPart.PartRecordId = selectedPart.Id
                                        personPart.PartTableId = TableId.Person
                                        personPart.DisplayName = selectedPart.Name
                                        personPart.TableId = TableId.CustomData
                                        CType(contr, PartPicker).Field = dic(CType(contr, PartPicker).BaseFieldAlias)
                                        personPart.FormFieldId = CType(contr, PartPicker).Field.FieldId
                                        personPart.FieldName = CType(contr, PartPicker).Field.Name
                                        personPart.FieldLabel = CType(contr, PartPicker).Field.Label
                                        personPart.IconId = selectedPart.IconId
                                        AddPartToParts(personPart, formData.PartList)
                                    ElseIf selectedPart.TableId = TableId.Company Then
                                        Dim companyPart = Part.CompanyPart.Create(provider)
                                        companyPart.PartRecordId = selectedPart.Id
                                        companyPart.PartTableId = TableId.Company
                                        companyPart.DisplayName = selectedPart.Name
                                        companyPart.TableId = TableId.CustomData
                                        CType(contr, PartPicker).Field = dic(CType(contr, PartPicker).BaseFieldAlias)
                                        companyPart.FormFieldId = CType(contr, PartPicker).Field.FieldId
                                        companyPart.FieldName = CType(contr, PartPicker).Field.Name
                                        companyPart.FieldLabel = CType(contr, PartPicker).Field.Label
                                        companyPart.IconId = selectedPart.IconId
                                        AddPartToParts(companyPart, formData.PartList)
                                    End If
                                End If
                            Next
                        ElseIf contr.FieldType = BaseFieldType.GroupPicker Then
                            For Each selectedGroup As XamlControl.PickerDefaultValue In CType(contr, GroupPicker).DefaultValue
                                If selectedGroup.Id <> -101 Then

                                    Dim groupPart = Part.GroupPart.Create(provider)
                                    groupPart.PartRecordId = selectedGroup.Id
                                    groupPart.PartTableId = TableId.Group
                                    groupPart.DisplayName = selectedGroup.Name
                                    groupPart.TableId = TableId.CustomData
                                    CType(contr, GroupPicker).Field = dic(CType(contr, GroupPicker).BaseFieldAlias)
                                    groupPart.FormFieldId = CType(contr, GroupPicker).Field.FieldId
                                    groupPart.FieldName = CType(contr, GroupPicker).Field.Name
                                    groupPart.FieldLabel = CType(contr, GroupPicker).Field.Label
                                    ' Group parts also carry whether the chosen group is local;
                                    ' otherwise they are filled the same way as person and company
                                    ' parts.
                                    groupPart.Local = selectedGroup.IsLocalGroup
                                    AddPartToParts(groupPart, formData.PartList)

                                End If
                            Next
                        End If
                    End If
                Next contr
            Next item
            sw.Write("</customdata>")
            ' The whole string, wrapper included, replaces CustomData. Any extra data that was
            ' passed in is already embedded in it.
            formData.CustomData = sw.ToString()
        End Sub

        ''' <summary>
        ''' Uses the object's current CustomData as the extra data, so its existing inner elements
        ''' are kept after the generated defaults.
        ''' </summary>
        Public Shared Sub CreateCustomDataAndParts(provider As Provider, ByRef formData As FormData)
            CreateCustomDataAndParts(provider, formData, formData.CustomData)
        End Sub

    End Class
End Namespace
