' Decides which fields on a document type's form must be filled in and checks a document's custom
' data, parts, mail list and built-in values against them.
' CheckIfThereAreMandatoryFieldsAndFillLists reads the form of the given document type and fills a
' shared list of required controls. CheckMandatoryFields and CheckDateTimeFields then both walk
' that same list, so the list must be filled first; ValidateDocument runs that sequence in one
' call. The CustomData, Parts, DocumentMailList and Document state that the checks read is copied
' from a document by UpdatePropertiesByDocument. GetNecessityAskAboutCopyPartsToParentFile stands
' apart: it validates a document and its file, then hands the decision to the Part class.
Imports System.Collections.ObjectModel
Imports System.Linq
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MailList
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part

Public Class MandatoryFieldsHelper
    Private Property Provider As Provider
    Public Property CustomData As String = ""
    ''' <summary>
    ''' Backing field for Parts; the getter creates it on first read, so the part-counting helpers
    ''' never see Nothing even before a document is assigned.
    ''' </summary>
    Private _parts As GartaNiaObjectList(Of Part)
    Public Property Parts As GartaNiaObjectList(Of Part)
        Get
            If _parts Is Nothing Then _parts = New GartaNiaObjectList(Of Part)
            Return _parts
        End Get
        Set(value As GartaNiaObjectList(Of Part))
            _parts = value
        End Set
    End Property

    Public Property DocumentMailList As DocumentMailList
    ''' <summary>
    ''' Can be set from outside but only read inside this class; while filling the list it decides
    ''' whether the mail list field can become mandatory.
    ''' </summary>
    Private _mailList_CanEditFieldContent As Boolean
    Public Property MailList_CanEditFieldContent As Boolean
        Private Get
            Return _mailList_CanEditFieldContent
        End Get
        Set(value As Boolean)
            _mailList_CanEditFieldContent = value
        End Set
    End Property
    ''' <summary>
    ''' The required controls found by the last fill. CheckMandatoryFields and CheckDateTimeFields
    ''' read it, and each fill clears it first. The same control can appear twice, for example when
    ''' it is flagged mandatory and also has fewer entries than its minimum.
    ''' </summary>
    Private ReadOnly Property MandatoryFieldsListNewDesigner As New Collection(Of XamlControl)
    ''' <summary>
    ''' Custom field definitions of the current form, keyed by field alias. It is only replaced when
    ''' a form is found, and the picker and checkbox checks use it to skip controls that have no
    ''' matching custom field.
    ''' </summary>
    Private _customFields As GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field)
    ''' <summary>
    ''' Set only through UpdatePropertiesByDocument. Whether it is Nothing changes how the document
    ''' direction field is treated while the list is filled.
    ''' </summary>
    Private Property Document As Fundamentals.Model.Document
    Public Property CurrentDocumentTypeId As Integer = 0

    Public Sub New(provider As Provider)
        Me.Provider = provider
        ' Both caches are cleared whenever a helper is created, so forms and custom fields are
        ' read again rather than reused from entries an earlier helper loaded.
        MetaFormCache.ClearCache()
        CustomFieldsCache.ClearCache()
    End Sub

    Public Sub New(provider As Provider, document As Fundamentals.Model.Document, mailList_CanEditFieldContent As Boolean)
        Me.New(provider)
        UpdatePropertiesByDocument(document, mailList_CanEditFieldContent)
    End Sub

    ''' <summary>
    ''' Copies the parts of the document that the checks read into this helper's properties.
    ''' CheckMandatoryFields takes custom data and parts from these properties, not from its
    ''' document argument, so this must run for the same document beforehand.
    ''' </summary>
    Public Sub UpdatePropertiesByDocument(document As Fundamentals.Model.Document, mailList_CanEditFieldContent As Boolean)
        CustomData = document.CustomData
        Parts = document.Parts
        DocumentMailList = document.DocumentMailList
        Me.MailList_CanEditFieldContent = mailList_CanEditFieldContent
        Me.Document = document
    End Sub

    '<--- 066: Validating Document when autosubmit is enabled in Outlook Document Submission
    Public Function ValidateDocument(document As Fundamentals.Model.Document, mailList_CanEditFieldContent As Boolean) As Boolean
        ' Refreshes the state from this document, rebuilds the required list for its type and only
        ' then checks the values. A type with no required controls, or a type id of zero or less,
        ' counts as valid.
        UpdatePropertiesByDocument(document, mailList_CanEditFieldContent)

        Dim response As Boolean = True
        If CheckIfThereAreMandatoryFieldsAndFillLists(document.DocumentTypeId, False, False, mailList_CanEditFieldContent) Then
            response = CheckMandatoryFields(document)
        End If
        Return response
    End Function

    ''' <summary>
    ''' Public entry point that stores the mail list permission before the fill, because the fill
    ''' reads it from the property rather than from a parameter.
    ''' </summary>
    Public Function CheckIfThereAreMandatoryFieldsAndFillLists(documentTypeId As Integer, useCustomFieldsCache As Boolean, isAgendaItemChecked As Boolean, mailList_CanEditFieldContent As Boolean) As Boolean
        Me.MailList_CanEditFieldContent = mailList_CanEditFieldContent
        Return CheckIfThereAreMandatoryFieldsAndFillLists(documentTypeId, useCustomFieldsCache, isAgendaItemChecked)
    End Function

    ''' <summary>
    ''' Rebuilds the required-control list for a document type and returns True when at least one
    ''' control ended up in it. Only forms flagged as new design are read; any other form leaves the
    ''' list empty and the result False. Read-only controls are never added.
    ''' </summary>
    Private Function CheckIfThereAreMandatoryFieldsAndFillLists(documentTypeId As Integer, useCustomFieldsCache As Boolean, isAgendaItemChecked As Boolean) As Boolean
        MandatoryFieldsListNewDesigner.Clear()
        ' Stored before the id is checked, so a rejected id of zero or less is still recorded.
        CurrentDocumentTypeId = documentTypeId

        If documentTypeId <= 0 Then Return False

        Dim currentDocType = Fundamentals.Model.DocumentType.LoadById(Provider, documentTypeId)
        Dim currentForm = MetaFormCache.MetaForm(Me.Provider, currentDocType.DesignId)

        If currentForm IsNot Nothing Then
            If useCustomFieldsCache Then
                ' With the cache option the custom fields come from CustomFieldsCache through a
                ' cloned provider; without it they come straight from the loaded form.
                Me._customFields = CustomFieldsCache.CustomFields(Me.Provider.Clone(), currentDocType.DesignId)
            Else
                Me._customFields = currentForm.CustomFieldsDictionary
            End If
        End If

        If currentForm IsNot Nothing Then
            If currentForm.IsNewDesign Then
                ' The form's XAML is parsed into tabs, and every control on every tab is checked
                ' against the rules below.
                Dim designTabControl = TabControl.FromXmlString(Me.Provider, currentForm.Xaml)
                For Each tab As TabItem In designTabControl.Items
                    For Each XamlControl As XamlControl In tab.Controls
                        If Not XamlControl.ReadOnly Then
                            If XamlControl.IsMandatory Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                            ' A user picker is required when its default entries fall short of its
                            ' minimum. If no default was set, the alias "Responsible" needs a
                            ' minimum above 1 and any other alias a minimum above 0. If a default
                            ' exists, the minimum must exceed the default count: a minimum of 3
                            ' with 2 default users is added, while a minimum of 2 with 2 is not.
                            If XamlControl.FieldType = BaseFieldType.InternalUserPicker AndAlso _customFields.ContainsKey(XamlControl.BaseFieldAlias) Then
                                Dim minimumNumberOfEntries = 0
                                Dim currentNumberOfEntries = 0
                                minimumNumberOfEntries = DirectCast(XamlControl, UserPicker).MinimumNumberOfEntries
                                currentNumberOfEntries = DirectCast(XamlControl, UserPicker).DefaultValue.Count
                                If DirectCast(XamlControl, UserPicker).DefaultValueNotSet Then
                                    If XamlControl.BaseFieldAlias = "Responsible" Then
                                        If minimumNumberOfEntries > 1 Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                    Else
                                        If minimumNumberOfEntries > 0 Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                    End If

                                Else
                                    If minimumNumberOfEntries > 0 AndAlso minimumNumberOfEntries > currentNumberOfEntries Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If

                            ' Part pickers follow the user picker rule without the alias
                            ' exception. With no default, any minimum above 0 makes the control
                            ' required; with a default, it is required only when the minimum is
                            ' larger than the default count.
                            If XamlControl.FieldType = BaseFieldType.PartPicker AndAlso _customFields.ContainsKey(XamlControl.BaseFieldAlias) Then
                                Dim minimumNumberOfEntries = 0
                                Dim currentNumberOfEntries = 0
                                minimumNumberOfEntries = DirectCast(XamlControl, PartPicker).MinimumNumberOfEntries
                                currentNumberOfEntries = DirectCast(XamlControl, PartPicker).DefaultValue.Count
                                If DirectCast(XamlControl, PartPicker).DefaultValueNotSet Then
                                    If minimumNumberOfEntries > 0 Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                Else
                                    If minimumNumberOfEntries > 0 AndAlso minimumNumberOfEntries > currentNumberOfEntries Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If

                            ' Group pickers use the same minimum-versus-default rule as part
                            ' pickers.
                            If XamlControl.FieldType = BaseFieldType.GroupPicker AndAlso _customFields.ContainsKey(XamlControl.BaseFieldAlias) Then
                                Dim minimumNumberOfEntries = 0
                                Dim currentNumberOfEntries = 0
                                minimumNumberOfEntries = DirectCast(XamlControl, GroupPicker).MinimumNumberOfEntries
                                currentNumberOfEntries = DirectCast(XamlControl, GroupPicker).DefaultValue.Count
                                If DirectCast(XamlControl, GroupPicker).DefaultValueNotSet Then
                                    If minimumNumberOfEntries > 0 Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                Else
                                    If minimumNumberOfEntries > 0 AndAlso minimumNumberOfEntries > currentNumberOfEntries Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If

                            ' The mail list field is required only when its content may be edited
                            ' and at least one mail list type grants distribute permission to this
                            ' provider.
                            If XamlControl.BuiltInField = BuiltInField.MailListField AndAlso MailList_CanEditFieldContent Then
                                If MailListType.AnyExists(Me.Provider, MailListType.CheckPermission.Distribute) Then
                                    MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If
                            ' When a document has been assigned, the direction field is required
                            ' only if the document type marks direction as mandatory. Without a
                            ' document, it is required unless the caller reports the agenda item
                            ' option as checked.
                            If DirectCast(XamlControl.BuiltInField, BuiltInField) = BuiltInField.DocumentDirectionField Then
                                If Me.Document IsNot Nothing Then
                                    If currentDocType.IsDocumentDirectionMandatory Then
                                        MandatoryFieldsListNewDesigner.Add(XamlControl)
                                    End If
                                ElseIf Not isAgendaItemChecked Then
                                    MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If
                            ' Checkbox lists use MandatoryNumberOfItems as their minimum and
                            ' compare it with the count of default items, in the same way as the
                            ' pickers.
                            If XamlControl.FieldType = BaseFieldType.CheckBoxList AndAlso _customFields.ContainsKey(XamlControl.BaseFieldAlias) Then
                                Dim minimumNumberOfEntries = 0
                                Dim currentNumberOfEntries = 0
                                minimumNumberOfEntries = DirectCast(XamlControl, ItemSelector).MandatoryNumberOfItems
                                currentNumberOfEntries = DirectCast(XamlControl, ItemSelector).DefaultValue.Count
                                If DirectCast(XamlControl, ItemSelector).DefaultValueNotSet Then
                                    If minimumNumberOfEntries > 0 Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                Else
                                    If minimumNumberOfEntries > 0 AndAlso minimumNumberOfEntries > currentNumberOfEntries Then MandatoryFieldsListNewDesigner.Add(XamlControl)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End If

        If MandatoryFieldsListNewDesigner.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True only if every control in the required list is satisfied. A failing text, link,
    ''' mail list or default-less control returns False at once. A failing picker or built-in check
    ''' sets the result to False, and the next pass of the loop exits. Custom data comes from the
    ''' CustomData property and parts from the Parts property; the document argument is used only
    ''' for the identity, description and direction fields.
    ''' </summary>
    Public Function CheckMandatoryFields(document As Fundamentals.Model.Document) As Boolean
        If CustomData Is Nothing OrElse CustomData.Length = 0 Then
            ' Empty custom data is replaced by a minimal root with one empty row, so the lookups
            ' below run against an element instead of failing on empty input.
            CustomData = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & "<customdata><row></row></customdata>"
        End If


        Dim dDoc As System.Xml.XmlDocument
        dDoc = New System.Xml.XmlDocument()
        ' With no resolver, loading the XML does not fetch any external resources it refers to.
        dDoc.XmlResolver = Nothing
        dDoc.LoadXml(CustomData)
        ' The root element is accepted in either casing, customdata or customData.
        Dim XMLParent = TryCast(dDoc.SelectSingleNode("customdata"), XmlElement)
        If XMLParent Is Nothing Then
            XMLParent = TryCast(dDoc.SelectSingleNode("customData"), XmlElement)
        End If
        Dim response = True
        For Each XamlControl In MandatoryFieldsListNewDesigner
            If response Then
                If Not XamlControl.ReadOnly Then
                    ' Controls that are not built-in fields or pickers are checked against the
                    ' custom data XML. Only direct children of the root are searched, and the
                    ' child name is compared to the field alias without regard to case.
                    If Not TypeOf XamlControl Is BuiltInControl AndAlso Not TypeOf XamlControl Is UserPicker AndAlso Not TypeOf XamlControl Is GroupPicker AndAlso Not TypeOf XamlControl Is PartPicker Then
                        Dim fieldInCustomData = False
                        For i = 0 To XMLParent.ChildNodes.Count - 1
                            If XMLParent.ChildNodes(i).Name.ToLower = XamlControl.BaseFieldAlias.ToLower Then
                                fieldInCustomData = True
                                Dim value = XMLParent.ChildNodes(i).InnerText.Trim()
                                ' Text boxes, combo boxes and date pickers fail when their stored
                                ' text is empty after trimming. Other control types pass once
                                ' their element exists, whatever its value.
                                If TypeOf XamlControl Is Textbox Or TypeOf XamlControl Is ComboBox Or TypeOf XamlControl Is DateTimePicker Then
                                    If String.IsNullOrEmpty(value) Then
                                        Return False
                                    End If
                                End If

                                If TypeOf XamlControl Is Link Then
                                    ' A link fails when its text is empty or, compared in lower
                                    ' case, equals the empty link element string shown here.
                                    If String.IsNullOrEmpty(value) OrElse value.ToLower() = "<link type=""0""></link>" Then
                                        Return False
                                    End If
                                End If

                            End If
                        Next
                        ' A field with no element in the custom data passes only if the form gives
                        ' it a default value; otherwise the whole check fails at once.
                        If Not fieldInCustomData Then
                            If Not ExistDefaultValue(XamlControl) Then
                                Return False
                            Else
                                Continue For
                            End If
                        End If
                        Continue For
                    End If
                    ' Pickers count the document's parts whose field name matches the alias. For
                    ' example, a user picker with a minimum of 2 and one matching part gives
                    ' False.
                    If TypeOf XamlControl Is UserPicker Then
                        Dim mandatoryUserPickerCount = DirectCast(XamlControl, UserPicker).MinimumNumberOfEntries
                        response = CountPartsByName(XamlControl.BaseFieldAlias) >= mandatoryUserPickerCount
                    ElseIf TypeOf XamlControl Is GroupPicker Then
                        Dim mandatoryGroupPickerCount = DirectCast(XamlControl, GroupPicker).MinimumNumberOfEntries
                        response = CountPartsByName(XamlControl.BaseFieldAlias) >= mandatoryGroupPickerCount
                    ElseIf TypeOf XamlControl Is PartPicker Then
                        ' If a virtual company part already exists for a part picker's alias, its
                        ' minimum is not checked at all.
                        If Not VirtualPartExists(XamlControl.BaseFieldAlias) Then
                            Dim mandatoryPartPickerCount = DirectCast(XamlControl, PartPicker).MinimumNumberOfEntries
                            response = CountPartsByName(XamlControl.BaseFieldAlias) >= mandatoryPartPickerCount
                        End If
                    Else
                        If (XamlControl.BuiltInField = BuiltInField.MailListField) Then
                            If CheckMailListField() Then
                                Continue For
                            Else
                                Return False
                            End If
                        ElseIf DirectCast(XamlControl.BuiltInField, BuiltInField) = BuiltInField.IdentityField Then
                            If document IsNot Nothing Then
                                ' Identity types 2 and 3 need a contact id above zero; any other
                                ' type needs a non-empty identity value. Without a document the
                                ' field is not checked.
                                If document.IdentityType = 2 Or document.IdentityType = 3 Then
                                    If document.IdentityContactId <= 0 Then
                                        response = False
                                    End If
                                ElseIf String.IsNullOrEmpty(document.IdentityValue) Then
                                    response = False
                                End If
                            End If
                        ElseIf DirectCast(XamlControl.BuiltInField, BuiltInField) = BuiltInField.DescriptionField Then
                            If document IsNot Nothing AndAlso String.IsNullOrEmpty(document.Description) Then response = False
                        ElseIf DirectCast(XamlControl.BuiltInField, BuiltInField) = BuiltInField.DocumentDirectionField Then
                            If document IsNot Nothing Then
                                ' Direction fails only when the document's own type marks it as
                                ' mandatory and the direction is still None.
                                If document.DocumentType.IsDocumentDirectionMandatory AndAlso document.DocumentDirection = Fundamentals.Enums.DocumentDirection.None Then
                                    response = False
                                End If
                            End If

                        End If
                    End If

                End If
            Else
                Exit For
            End If
        Next
        Return response
    End Function

    ''' <summary>
    ''' Returns the integer value of a selected property of a custom field. It returns 0 when the
    ''' fields, the field, the property or a parseable value is missing, because TryParse leaves the
    ''' initial 0 in place on failure.
    ''' </summary>
    Private Function GetNumericPropertyValue(fieldName As String, propertySelection As PropertyType) As Integer
        Dim propertyValue As Integer = 0
        If _customFields IsNot Nothing AndAlso _customFields.ContainsKey(fieldName) AndAlso _customFields(fieldName) IsNot Nothing AndAlso _customFields(fieldName).PropertySelection(propertySelection) IsNot Nothing Then
            Integer.TryParse(_customFields(fieldName).PropertySelection(propertySelection).Value, propertyValue)
        End If
        Return propertyValue
    End Function

    ''' <summary>
    ''' Counts parts whose field name equals the alias without regard to case, and returns 0 when
    ''' there are none.
    ''' </summary>
    Private Function CountPartsByName(fieldName As String) As Integer
        If Not Parts.Any(Function(part) part.FieldName.ToLower = fieldName.ToLower) Then Return 0
        Return Parts.Where(Function(part) part.FieldName.ToLower = fieldName.ToLower).Count
    End Function

    ''' <summary>
    ''' True when a company part flagged as virtual is stored under this alias; the field name
    ''' comparison ignores case.
    ''' </summary>
    Private Function VirtualPartExists(fieldName As String) As Boolean
        Return Parts.Where(Function(part) part.FieldName.ToLower = fieldName.ToLower AndAlso TypeOf part Is CompanyPart AndAlso CType(part, CompanyPart).IsVirtualPart).Count > 0
    End Function

    ''' <summary>
    ''' Only a date picker whose default type is not NotSet counts as having a default here; every
    ''' other control gives False.
    ''' </summary>
    Private Function ExistDefaultValue(mandatoryField As GartaNia.Fundamentals.Objects.Designer.Xaml.XamlControl) As Boolean
        If TypeOf mandatoryField Is GartaNia.Fundamentals.Objects.Designer.Xaml.DateTimePicker AndAlso DirectCast(mandatoryField, GartaNia.Fundamentals.Objects.Designer.Xaml.DateTimePicker).DefaultValueType <> DefaultDate.NotSet Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Decides whether the form supplies a value for a control that is missing from the custom
    ''' data. A default counts when a date picker's default type is not NotSet, a double is not 0.0,
    ''' a combo box or radio list default is above 0, a text box, multi-line text or link path is
    ''' not empty, or an integer default evaluates as True. Any other control type gives False.
    ''' </summary>
    Private Function ExistDefaultValue(mandatoryField As XamlControl) As Boolean
        If TypeOf mandatoryField Is DateTimePicker Then
            If DirectCast(mandatoryField, DateTimePicker).DefaultValueType <> DefaultDate.NotSet Then Return True
        ElseIf TypeOf mandatoryField Is [Integer] Then
            If DirectCast(mandatoryField, [Integer]).DefaultValue Then Return True
        ElseIf TypeOf mandatoryField Is [Double] Then
            If DirectCast(mandatoryField, [Double]).DefaultValue <> 0.0 Then Return True
        ElseIf TypeOf mandatoryField Is Textbox Then
            If Not String.IsNullOrEmpty(DirectCast(mandatoryField, Textbox).DefaultValue) Then Return True
        ElseIf TypeOf mandatoryField Is MultiLineText Then
            If Not String.IsNullOrEmpty(DirectCast(mandatoryField, MultiLineText).DefaultValue) Then Return True
        ElseIf TypeOf mandatoryField Is ComboBox Then
            If DirectCast(mandatoryField, ComboBox).DefaultValue > 0 Then Return True
        ElseIf TypeOf mandatoryField Is RadioButtonList Then
            If DirectCast(mandatoryField, RadioButtonList).DefaultValue > 0 Then Return True
        ElseIf TypeOf mandatoryField Is Link Then
            If Not String.IsNullOrEmpty(DirectCast(mandatoryField, Link).DefaultValueLinkPath) Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' For each required date picker that has a default type but no element in the document's
    ''' custom data, this adds an element holding the computed default date. It uses the list from
    ''' the last fill, so that fill must run first for this document's type.
    ''' </summary>
    Public Sub CheckDateTimeFields(document As Fundamentals.Model.Document)

        Dim customDataXml = document.CustomData
        If customDataXml Is Nothing OrElse customDataXml.Length = 0 Then
            customDataXml = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & vbCrLf & "<customdata><row></row></customdata>"
        End If


        Dim customDataDocument As System.Xml.XmlDocument
        customDataDocument = New System.Xml.XmlDocument()
        customDataDocument.XmlResolver = Nothing
        customDataDocument.LoadXml(customDataXml)
        Dim xmlParent = TryCast(customDataDocument.SelectSingleNode("customdata"), XmlElement)
        If xmlParent Is Nothing Then
            xmlParent = TryCast(customDataDocument.SelectSingleNode("customData"), XmlElement)
        End If

        For Each xamlControl In MandatoryFieldsListNewDesigner
            If TypeOf xamlControl Is DateTimePicker Then

                Dim dateField = DirectCast(xamlControl, DateTimePicker)
                ' Hvis datoen har en defaultValue, og ikke er tom i metaformen, så både vises og lagres den dagsdato brukeren valgte da dokumentet ble arkivert

                If dateField.DefaultValueType <> DefaultDate.NotSet Then
                    Dim fieldInCustomData = False
                    For i = 0 To xmlParent.ChildNodes.Count - 1

                        If xmlParent.ChildNodes(i).Name.ToLower = xamlControl.BaseFieldAlias.ToLower Then
                            fieldInCustomData = True
                            Exit For
                        End If

                    Next

                    If Not fieldInCustomData Then
                        ' The default date is converted to UTC and then to an OLE Automation
                        ' number. Its text form depends on the current culture, so a comma decimal
                        ' separator is replaced with a point to keep the stored value the same
                        ' across cultures.
                        Dim dateTimeValue = DateTimePicker.GetDateTime(dateField.DefaultValueType, dateField.DefaultValue, Nothing)

                        Dim oadate = dateTimeValue.ToUniversalTime.ToOADate.ToString
                        oadate = oadate.Replace(",", ".")

                        ' The new element, named after the field alias, carries the same number
                        ' both in its idxvalue attribute and as its text, along with the fixed
                        ' idxmode value.
                        Dim cd = customDataDocument.CreateElement(xamlControl.BaseFieldAlias)
                        With cd.Attributes
                            .Append(cd.OwnerDocument.CreateAttribute("idxvalue")).Value = oadate
                            .Append(cd.OwnerDocument.CreateAttribute("idxmode")).Value = "CS"
                        End With

                        cd.InnerText = oadate

                        xmlParent.AppendChild(cd)
                    End If
                End If
            End If
        Next
        If xmlParent IsNot Nothing Then
            ' The root element's outer XML is written back to the document, so the result has no
            ' XML declaration, even when one was present in the input.
            document.CustomData = xmlParent.OuterXml
        End If
    End Sub

    ''' <summary>
    ''' Used by CheckMandatoryFields for the mail list field. It fails when there is no mail list or
    ''' its type id is zero or less, and then checks each part that the list marks as mandatory.
    ''' </summary>
    Private Function CheckMailListField() As Boolean
        If DocumentMailList Is Nothing Then Return False

        With DocumentMailList
            If .MailListTypeId <= 0 Then Return False
            'Check that sender is correct
            If DocumentMailList.IsSenderMandatory Then
                If String.IsNullOrEmpty(.Sender) Then Return False
                ' The second test rejects a sender that contains only whitespace, which the first
                ' test lets through.
                If String.IsNullOrEmpty(.Sender.Trim) Then Return False
            End If
            'Check that attention is correct
            If DocumentMailList.IsAttentionMandatory Then
                If .GetAttentionPart Is Nothing Then Return False
            End If
            'Check CopyTo is correct
            If DocumentMailList.IsCopyToMandatory Then
                ' Copy-to passes only when at least one copy-to part exists; Nothing and an empty
                ' list both fail.
                If .GetCopyToParts Is Nothing OrElse .GetCopyToParts.Count = 0 Then Return False
            End If
            'Check Department is correct
            If DocumentMailList.IsDepartmentMandatory Then
                If .GetDepartmentPart Is Nothing Then Return False
            End If
        End With
        Return True
    End Function

    ''' <summary>
    ''' Logs a message with a fixed prefix and the current stack trace appended. Any failure while
    ''' logging is swallowed, so logging can never break the caller's flow. Empty messages are
    ''' ignored.
    ''' </summary>
    Private Sub ExceptionHandle(exceptionMessage As String, isTryCatched As Boolean)

        If Not String.IsNullOrEmpty(exceptionMessage) Then
            Try
                exceptionMessage = "51769 : Debug exception: " & exceptionMessage
                Dim stackMessage = Environment.StackTrace
                exceptionMessage = exceptionMessage & vbCrLf & stackMessage

                LogException.LogFromOutlook(Provider, exceptionMessage, isTryCatched)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Logs the exception itself; Nothing is ignored.
    ''' </summary>
    Private Sub ExceptionHandle(ex As Exception, isTryCatched As Boolean)

        If ex IsNot Nothing Then
            LogException.LogFromOutlook(Provider, ex, isTryCatched)
        End If
    End Sub

    ''' <summary>
    ''' Decides whether the user should be asked to copy parts to the document's parent file. Each
    ''' guard that fails on the document, its file, its type's design id, the form or the form's
    ''' controls logs a message with the ids involved and returns False. An empty or missing parts
    ''' list returns False without logging.
    ''' </summary>
    Public Function GetNecessityAskAboutCopyPartsToParentFile(document As Fundamentals.Model.Document, partsForSave As GartaNiaObjectList(Of Part)) As Boolean
        If document Is Nothing OrElse document.FileId <= 0 Then
            Dim errorMessage = "Null reference of document in method GetNecessityAskAboutCopyPartsToParentFile"
            If document IsNot Nothing Then errorMessage += vbNewLine & $"document.FileId: {document.FileId}"
            ExceptionHandle(errorMessage, False)
            Return False
        End If

        ' FileGetWithotLoad is checked here while the file is not yet used; document.File is read
        ' only after all guards pass.
        If document.FileId > 0 AndAlso document.FileGetWithotLoad Is Nothing Then
            Dim errorMessage = "Null reference of document.File in method GetNecessityAskAboutCopyPartsToParentFile" & vbNewLine & $"document.FileId: {document.FileId}"
            ExceptionHandle(errorMessage, False)
            Return False
        End If

        If document.DocumentType Is Nothing OrElse document.DocumentType.DesignId <= 0 Then
            Dim errorMessage = "Null reference of document.DocumentType in method GetNecessityAskAboutCopyPartsToParentFile" & vbNewLine & $"DocumentType.DesignId: {document.DocumentType?.DesignId}"
            ExceptionHandle(errorMessage, False)
            Return False
        End If

        If partsForSave Is Nothing OrElse partsForSave.Count = 0 Then Return False

        Dim currentForm = MetaFormCache.MetaForm(Provider, document.DocumentType.DesignId)
        If currentForm Is Nothing Then
            Dim errorMessage = "Null reference of CurrentForm in method GetNecessityAskAboutCopyPartsToParentFile" & vbNewLine & $"DocumentType.DesignId: {document.DocumentType.DesignId}"
            ExceptionHandle(errorMessage, False)
            Return False
        End If

        ' All controls of the form are loaded as a dictionary and passed with the file's parts to
        ' Part.GetNecessityAskAboutCopyPartsToParentFile, which makes the actual decision.
        Dim metaformXamlControlsDict = Form.LoadAllXamlControlsByFormId(Provider, currentForm)
        If metaformXamlControlsDict Is Nothing OrElse metaformXamlControlsDict.Count = 0 Then
            Dim errorMessage = "Null reference of MetaformXamlControlsDict in method GetNecessityAskAboutCopyPartsToParentFile"
            ExceptionHandle(errorMessage, False)
            Return False
        End If

        Dim fileXamlControls As New List(Of XamlControl)

        Dim file = document.File
        Dim fileParts = file.Parts

        Return Part.GetNecessityAskAboutCopyPartsToParentFile(Provider, document, partsForSave, metaformXamlControlsDict, fileParts)

    End Function
End Class
