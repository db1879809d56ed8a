' Builds a new document's starting custom-data XML and its list of parts from a form design, and
' adds thin shared helpers for thumbnails and video conversion plus a responsible-user check and
' mail-list flag copying. CreateCustomDataAndParts takes the design it is given, or loads one
' through the document type, and walks every control on every tab. Value-bearing controls write a
' default into one <customdata> string that becomes document.CustomData. Picker defaults and an
' identity copied from the parent file become Part objects added to document.PartList. Built-in
' controls change document properties instead of writing values.
Imports GartaNia.Fundamentals.Enums
Imports System.IO

Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Enums.Conversation
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Basic.Attribute

Namespace Model

    Partial Public Class Document
        Inherits GartaNiaObject
        Implements ICustomData
        Implements IEditableObject
        Implements IObjectWithParts
        Implements IObjectWithPermissions
        Implements IObjectWithOffline
        Implements IAddigionalLogArgumentsSupport
        Implements IObjectWithConversations

        ''' <summary>
        ''' Does nothing when the document has SuppressSettingDefaultValues set. The caller's
        ''' extraCustomData is folded into the result, and it is also passed to every value helper
        ''' so they can see values the caller already supplied. The document's CustomData is
        ''' replaced as the very last step, so an exception thrown mid-walk leaves it unchanged,
        ''' though parts added before the failure stay in PartList.
        ''' </summary>
        Public Shared Sub CreateCustomDataAndParts(ByVal provider As Fundamentals.Model.Provider, ByRef document As Fundamentals.Model.Document, ByVal extraCustomData As String, ByVal formDesign As MetaForms.Form)
            If document.SuppressSettingDefaultValues Then Exit Sub

            ' formDesign is ByVal, so loading a design here only changes the local copy; the
            ' caller's argument is untouched.
            If formDesign Is Nothing AndAlso document.DocumentType(True) IsNot Nothing Then formDesign = Model.MetaForms.Form.LoadById(provider, document.DocumentType(True).DesignId)

            Dim loadedFormDesign As Designer.TabControl
            If formDesign IsNot Nothing Then
                ' The design is parsed fresh from its Xaml on each call, so changes made below to
                ' controls (the Field assignments, the responsible default) stay on this local
                ' object and never reach the stored form.
                loadedFormDesign = TabControl.FromXmlString(provider, formDesign.Xaml)
            Else
                ' With no design at all, an empty TabControl is used, so the control loop below
                ' runs zero times and the result holds only the row entry and any extra data.
                loadedFormDesign = New TabControl(provider)
            End If

            Dim sw As New StringWriter()
            ' With an empty NewLine, any WriteLine call on this writer adds nothing, so the XML
            ' stays on one line.
            sw.NewLine = ""

            sw.Write("<customdata>")

            GartaNiaObject.AddEmptyValue(sw, "row", extraCustomData)

            If Not String.IsNullOrEmpty(extraCustomData) Then
                ' Strips the caller's wrapper tags and empty row element so its inner values can
                ' sit inside this method's own <customdata> wrapper. For example,
                ' "<customdata><row /><a>1</a></customdata>" becomes "<a>1</a>". Only these exact
                ' spellings are removed.
                sw.Write(extraCustomData.Replace("<customdata>", "").Replace("<row />", "").Replace("</customdata>", ""))
            End If


            ' Supplies the Field records (id, name, label) that picker parts are stamped with
            ' below. The lookup key is the control's BaseFieldAlias as it is stored, not
            ' lower-cased.
            Dim fieldsDictionary As GartaNiaDictionary(Of String, MetaForms.Field)
            If formDesign IsNot Nothing Then
                fieldsDictionary = formDesign.CustomFieldsDictionary
            Else
                If document.DocumentType(True) IsNot Nothing Then
                    fieldsDictionary = MetaForms.Field.LoadByFormIdToDictionary(provider, document.DocumentType(True).DesignId)
                Else
                    ' With neither a design nor a document type, the dictionary is empty; any
                    ' picker control would then fail on its lookup, but with no design the control
                    ' loop does not run anyway.
                    fieldsDictionary = New GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field)
                End If
            End If

            For Each tab As TabItem In loadedFormDesign.Items
                For Each x As XamlControl In tab.Controls

                    ' Built-in controls never write a custom-data value. They only adjust document
                    ' properties, and Continue For skips all of the value and picker handling
                    ' below.
                    If x.FieldType = BaseFieldType.BuiltInControl Then

                        Select Case CType(x.BuiltInField, Fundamentals.Enums.Designer.BuiltInField)

                            Case BuiltInField.Identity
                                ' The parent identity is copied only when the control asks for it,
                                ' the document has no identity yet, and the control does not pin a
                                ' fixed identity type.
                                If CType(x, IdentityControl).CopyFromParent AndAlso document.IdentityType = Fundamentals.Enums.IdentityType.Unknown AndAlso CType(x, IdentityControl).FixTo = Enums.Identity.IdentityType.Unknown Then

                                    Dim parentFile = document.File(True, False, False, False)
                                    If parentFile IsNot Nothing Then
                                        document.IdentityType = parentFile.IdentityType
                                        document.IdentityContactId = parentFile.IdentityContactId
                                        document.IdentityValue = parentFile.IdentityValue

                                        ' Only company and person identities get a part. Other
                                        ' identity types keep the copied values but add nothing to
                                        ' PartList.
                                        If document.IdentityType = Fundamentals.Enums.IdentityType.Company Or document.IdentityType = Fundamentals.Enums.IdentityType.Person Then

                                            Dim identityContact As Fundamentals.Model.AddressBook.Contact = Nothing

                                            ' A positive contact id is loaded directly. Otherwise
                                            ' the contact is looked up from IdentityValue, by CVR
                                            ' for companies and by CPR for persons, and a failed
                                            ' lookup adds no part.
                                            If document.IdentityContactId > 0 Then
                                                identityContact = Fundamentals.Model.AddressBook.Contact.LoadById(provider, document.IdentityContactId, False, False)
                                            Else
                                                If document.IdentityType = Enums.IdentityType.Company Then identityContact = Fundamentals.Model.AddressBook.Contact.LoadByCVR_WithoutEmpty(provider, -1, document.IdentityValue)
                                                If document.IdentityType = Fundamentals.Enums.IdentityType.Person Then identityContact = Fundamentals.Model.AddressBook.Contact.LoadByCpr(provider, document.IdentityValue)
                                            End If

                                            If identityContact IsNot Nothing Then
                                                Dim identityPart As Fundamentals.Model.Part.Part
                                                ' A person part is made first and replaced by a
                                                ' company part for company identities, so
                                                ' identityPart always matches IdentityType.
                                                identityPart = PersonPart.Create(provider)
                                                identityPart.PartTableId = TableId.PersonTable
                                                If document.IdentityType = Fundamentals.Enums.IdentityType.Company Then
                                                    identityPart = CompanyPart.Create(provider)
                                                    identityPart.PartTableId = TableId.CompanyTable
                                                End If
                                                identityPart.PartRecordId = identityContact.ContactId
                                                identityPart.DisplayName = identityContact.DisplayName
                                                identityPart.TableId = GartaNia.Fundamentals.Enums.TableId.DocumentTable
                                                ' -2 and the field name "Identity" mark this part as
                                                ' the copied identity rather than a designer field;
                                                ' no Field record is looked up for it.
                                                identityPart.FormFieldId = -2
                                                identityPart.FieldName = "Identity"
                                                AddPartToParts(identityPart, document.PartList)
                                            End If
                                        End If
                                    End If
                                End If

                            Case BuiltInField.DocumentAmount
                                Dim selectedCurrencyId As Integer = 0
                                ' A positive currency already on the document is kept and checked.
                                ' selectedCurrencyId stays 0 only when the document has no
                                ' positive currency id, and only then is the control's default
                                ' tried.
                                If document.CurrencyId > 0 Then
                                    selectedCurrencyId = document.CurrencyId
                                    Currency.Currency.CheckAndFixCurrencyId(provider, selectedCurrencyId, False, False)
                                End If

                                If selectedCurrencyId = 0 Then
                                    Dim control = TryCast(x, Fundamentals.Model.Designer.BuiltInControl)
                                    If control IsNot Nothing Then
                                        ' The control's default currency is assigned only if the
                                        ' check returns a positive id; otherwise CurrencyId is
                                        ' left as it was.
                                        Dim fixedCurrencyId = Currency.Currency.CheckAndFixCurrencyId(provider, control.DefaultCurrencyId, True, False)
                                        If fixedCurrencyId > 0 Then
                                            document.CurrencyId = fixedCurrencyId
                                        End If
                                    End If
                                End If

                        End Select
                        Continue For
                    End If

                    ' This chain and the two picker blocks below are separate If statements on
                    ' purpose. A picker control writes its empty custom-data entry in the next
                    ' chain and then also gets its parts built further down.
                    If x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.DoubleText Then
                        Dim tg As Fundamentals.Model.Designer.Double = TryCast(x, Fundamentals.Model.Designer.Double)
                        If tg IsNot Nothing Then
                            AddDoubleControlValue(provider, sw, tg, extraCustomData)
                        End If
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.Integer Then
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.Integer).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(x, Fundamentals.Model.Designer.Integer).DefaultValue), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.MultiLineText Then
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.MultiLineText).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(x, Fundamentals.Model.Designer.MultiLineText).DefaultValue), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.Textbox Then
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.Textbox).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(x, Fundamentals.Model.Designer.Textbox).DefaultValue), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.Checkbox Then
                        ' The designer's 1 is stored as "-1" and 0 as "0". Any other default, for
                        ' example 2, writes no entry at all for this checkbox.
                        If CType(x, Fundamentals.Model.Designer.CheckBox).DefaultValue = 1 Then
                            AddControlValue(sw, CType(x, Fundamentals.Model.Designer.CheckBox).BaseFieldAlias.ToLower(), "-1", extraCustomData)
                        ElseIf CType(x, Fundamentals.Model.Designer.CheckBox).DefaultValue = 0 Then
                            AddControlValue(sw, CType(x, Fundamentals.Model.Designer.CheckBox).BaseFieldAlias.ToLower(), "0", extraCustomData)
                        End If
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.RadiobuttonList Then
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.RadioButtonList).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(x, Fundamentals.Model.Designer.RadioButtonList).DefaultValue), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.ItemSelector Then
                        Dim tempS As String = String.Empty
                        ' Joins the default ids with single spaces, e.g. defaults 3 and 7 give "3
                        ' 7". No defaults give an empty string, which is still written.
                        For Each b As Integer In CType(x, Fundamentals.Model.Designer.ItemSelector).DefaultValue
                            tempS &= b.ToString() & " "
                        Next
                        tempS = tempS.TrimEnd(" ")
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.ItemSelector).BaseFieldAlias.ToLower(), tempS, extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.Link Then
                        AddLinkValue(sw, CType(x, Fundamentals.Model.Designer.Link).BaseFieldAlias.ToLower(), CType(x, Fundamentals.Model.Designer.Link).DefaultValueType, CType(x, Fundamentals.Model.Designer.Link).DefaultValueLinkPath, extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.DateTimePicker Then

                        Dim selectedDatePeriod As Fundamentals.Model.MetaForms.DefaultDate = Fundamentals.Model.MetaForms.DefaultDate.NotSet

                        Try
                            selectedDatePeriod = CType(x, Fundamentals.Model.Designer.DateTimePicker).DefaultValueType

                            ' Date.FromOADate(3) is passed as the fallback value and compared
                            ' against straight after. A result equal to it means no date was
                            ' resolved, and then no entry is written.
                            Dim actualDateToSave As Date = Fundamentals.Model.Designer.DateTimePicker.GetDateTime(selectedDatePeriod, CType(x, Fundamentals.Model.Designer.DateTimePicker).DefaultValue, Date.FromOADate(3))

                            If actualDateToSave <> Date.FromOADate(3) Then
                                ' The date is stored as an OLE Automation number. System.Convert.ToString
                                ' uses the current culture, so the decimal separator follows that
                                ' culture.
                                AddControlValue(sw, CType(x, Fundamentals.Model.Designer.DateTimePicker).BaseFieldAlias.ToLower(), System.Convert.ToString(actualDateToSave.ToOADate()), extraCustomData)
                            End If
                        Catch ex As Exception
                            ' Any failure while resolving or writing the default date is rethrown
                            ' with the field alias and the date type (name and number) in the
                            ' message, keeping the original exception as InnerException.
                            Dim exceptionMessage As String = String.Empty
                            If x IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(x.BaseFieldAlias) Then
                                ' selectedDatePeriod is set before the date is computed, so a
                                ' failure inside GetDateTime still reports the configured type,
                                ' while a failure in the cast itself reports NotSet.
                                exceptionMessage = String.Format(" BaseFieldAlias: {0}, DefaultDateType: {1} ({2})", x.BaseFieldAlias, selectedDatePeriod.ToString(), CType(selectedDatePeriod, Integer).ToString())
                            Else
                                exceptionMessage = "Unknown Field"
                            End If
                            Throw New Exception(exceptionMessage, ex)
                        End Try

                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.DropdownList Then
                        AddControlValue(sw, CType(x, Fundamentals.Model.Designer.ComboBox).BaseFieldAlias.ToLower(), System.Convert.ToString(CType(x, Fundamentals.Model.Designer.ComboBox).DefaultValue), extraCustomData)
                    End If

                    ' Picker controls write an empty custom-data entry; their chosen values are
                    ' recorded as parts in the blocks that follow.
                    If x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.UserPicker Then
                        AddEmptyValue(sw, CType(x, Fundamentals.Model.Designer.UserPicker).BaseFieldAlias.ToLower(), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.PartPicker Then
                        AddEmptyValue(sw, CType(x, Fundamentals.Model.Designer.PartPicker).BaseFieldAlias.ToLower(), extraCustomData)
                    ElseIf x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.GroupPicker Then
                        AddEmptyValue(sw, CType(x, Fundamentals.Model.Designer.GroupPicker).BaseFieldAlias.ToLower(), extraCustomData)
                    End If

                    If x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.UserPicker Then

                        Dim y As UserPicker
                        y = CType(x, Fundamentals.Model.Designer.UserPicker)

                        ' A user picker whose alias is "responsible", in any letter case, always
                        ' defaults its first entry to the current user, whatever the designer set.
                        ' Because the design was parsed for this call, the stored form keeps its
                        ' own value.
                        If y.BaseFieldAlias.ToLower() = "responsible" Then
                            y.DefaultValue(0) = New Fundamentals.Model.Designer.XamlControl.PickerDefaultValue(DesignerFieldValuePlaceholder.CurrentUserPlaceholder)
                        End If

                        For Each t As Fundamentals.Model.Designer.XamlControl.PickerDefaultValue In y.DefaultValue
                            ' The login-at-beginning-of-filling placeholder creates no part here.
                            If t.Id = DesignerFieldValuePlaceholder.LoginAtBrginningOfFillingPlaceholder Then Continue For

                            Dim part As Fundamentals.Model.Part.UserPart = UserPart.Create(provider)

                            Select Case t.Id
                                Case DesignerFieldValuePlaceholder.CurrentUserPlaceholder
                                    ' When there is no current user, the part keeps the record id
                                    ' that UserPart.Create gave it, and the zero-id check further
                                    ' down decides whether it is added.
                                    If Not provider.CurrentUser Is Nothing Then
                                        part.PartRecordId = provider.CurrentUser.UserId
                                        part.DisplayName = provider.CurrentUser.UserName
                                    End If

                                Case DesignerFieldValuePlaceholder.ManagerOfCurrentUserPlaceholder
                                    If Not provider.CurrentUser Is Nothing Then
                                        part.PartRecordId = provider.CurrentUser.ManagerId
                                        part.DisplayName = provider.CurrentUser.ManagerName
                                    End If

                                Case DesignerFieldValuePlaceholder.NoValuePlaceholder
                                    ' The no-value placeholder skips the entry before the part
                                    ' gets any field data.
                                    Continue For

                                Case Else
                                    part.PartRecordId = t.Id
                                    part.DisplayName = t.Name

                            End Select

                            part.PartTableId = TableId.UserTable
                            part.TableId = TableId.DocumentTable

                            ' The field is looked up for every entry that reaches this point,
                            ' before the zero-id check, so a missing alias in fieldsDictionary
                            ' fails even for a part that would later be dropped.
                            y.Field = fieldsDictionary.Item(y.BaseFieldAlias)

                            part.FormFieldId = y.Field.FieldId
                            part.FieldName = y.Field.Name
                            part.FieldLabel = y.Field.Label

                            ' A part whose record id is still 0 (for example a manager id of 0) is
                            ' dropped instead of being added to PartList.
                            If part.PartRecordId = 0 Then
                                Continue For
                            End If

                            AddPartToParts(part, document.PartList)

                        Next
                    End If

                    If x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.PartPicker Then
                        ' Unlike user pickers, person, company and group defaults have no zero-id
                        ' check; every entry except the login placeholder is handled by its
                        ' TableId.
                        For Each t In CType(x, PartPicker).DefaultValue

                            If t.Id = DesignerFieldValuePlaceholder.LoginAtBrginningOfFillingPlaceholder Then Continue For

                            If t.TableId = TableId.PersonTable Then
                                Dim newPersonPart As PersonPart = PersonPart.Create(provider)
                                newPersonPart.PartRecordId = t.Id
                                newPersonPart.PartTableId = TableId.PersonTable
                                newPersonPart.DisplayName = t.Name
                                newPersonPart.TableId = TableId.DocumentTable
                                CType(x, PartPicker).Field = fieldsDictionary.Item(CType(x, PartPicker).BaseFieldAlias)
                                newPersonPart.FormFieldId = CType(x, PartPicker).Field.FieldId
                                newPersonPart.FieldName = CType(x, PartPicker).Field.Name
                                newPersonPart.FieldLabel = CType(x, PartPicker).Field.Label
                                ' The entry's icon is copied onto the part through the IconId
                                ' property with True as its argument.
                                newPersonPart.IconId(True) = t.IconId
                                AddPartToParts(newPersonPart, document.PartList)
                            ElseIf t.TableId = TableId.CompanyTable Then
                                Dim newCompanyPart As CompanyPart = CompanyPart.Create(provider)
                                newCompanyPart.PartRecordId = t.Id
                                newCompanyPart.PartTableId = TableId.CompanyTable
                                newCompanyPart.DisplayName = t.Name
                                newCompanyPart.TableId = TableId.DocumentTable
                                CType(x, PartPicker).Field = fieldsDictionary.Item(CType(x, PartPicker).BaseFieldAlias)
                                newCompanyPart.FormFieldId = CType(x, PartPicker).Field.FieldId
                                newCompanyPart.FieldName = CType(x, PartPicker).Field.Name
                                newCompanyPart.FieldLabel = CType(x, PartPicker).Field.Label
                                newCompanyPart.IconId(True) = t.IconId
                                AddPartToParts(newCompanyPart, document.PartList)
                            ElseIf t.TableId = TableId.File_And_Document_Identities AndAlso document.File(True, False, False, False) IsNot Nothing AndAlso document.File(True, False, False, False).PartList IsNot Nothing Then
                                ' Filters the file's parts on TableId (not PartTableId) and works
                                ' on clones, so the file's own parts are never changed.
                                For Each fp As Fundamentals.Model.Part.Part In document.File(True, False, False, False).PartList.Where(Function(filePart) filePart.TableId = Enums.TableId.PersonTable OrElse filePart.TableId = Enums.TableId.CompanyTable).Select(Function(n) n.Clone())
                                    ' PartId and RecordId are reset to 0 and TableId is set to the
                                    ' document table, so each copy belongs to this document and
                                    ' carries this picker's field data.
                                    fp.PartId = 0
                                    fp.RecordId = 0
                                    fp.TableId = TableId.DocumentTable
                                    CType(x, PartPicker).Field = fieldsDictionary.Item(CType(x, PartPicker).BaseFieldAlias)
                                    fp.FormFieldId = CType(x, PartPicker).Field.FieldId
                                    fp.FieldName = CType(x, PartPicker).Field.Name
                                    fp.FieldLabel = CType(x, PartPicker).Field.Label
                                    AddPartToParts(fp, document.PartList)
                                Next
                            End If

                        Next
                    End If

                    If x.FieldType = Fundamentals.Enums.Designer.BaseFieldType.GroupPicker Then
                        For Each t In CType(x, GroupPicker).DefaultValue

                            If t.Id = DesignerFieldValuePlaceholder.LoginAtBrginningOfFillingPlaceholder Then Continue For

                            Dim newGroupPart As GroupPart = GroupPart.Create(provider)
                            newGroupPart.PartRecordId = t.Id
                            newGroupPart.PartTableId = TableId.GroupTable
                            newGroupPart.DisplayName = t.Name
                            newGroupPart.TableId = TableId.DocumentTable
                            CType(x, GroupPicker).Field = fieldsDictionary.Item(CType(x, GroupPicker).BaseFieldAlias)
                            newGroupPart.FormFieldId = CType(x, GroupPicker).Field.FieldId
                            newGroupPart.FieldName = CType(x, GroupPicker).Field.Name
                            newGroupPart.FieldLabel = CType(x, GroupPicker).Field.Label
                            ' Carries the picker entry's local-group flag onto the part.
                            newGroupPart.Local = t.IsLocalGroup
                            AddPartToParts(newGroupPart, document.PartList)
                        Next
                    End If
                Next
            Next

            sw.Write("</customdata>")
            ' The finished string is always wrapped in <customdata> ... </customdata>, even when
            ' no control wrote a value.
            document.CustomData = sw.ToString()
        End Sub

        ''' <summary>
        ''' Passes the document's current CustomData in as the extra data, so its existing values
        ''' are folded into the newly built string.
        ''' </summary>
        Public Shared Sub CreateCustomDataAndParts(ByVal provider As Fundamentals.Model.Provider, ByRef document As Fundamentals.Model.Document, formDesign As MetaForms.Form)
            CreateCustomDataAndParts(provider, document, document.CustomData, formDesign)
        End Sub

        ''' <summary>
        ''' Copies the four mandatory flags from each MailData built-in control onto
        ''' DocumentMailList. With several such controls, the last one wins, and a Nothing design
        ''' changes nothing. Each matching control is cast to BuiltInControl, so it must be of that
        ''' type.
        ''' </summary>
        Public Sub UpdateMailListProperty(formDesign As Fundamentals.Model.Designer.TabControl)
            If formDesign IsNot Nothing Then
                For Each t As TabItem In formDesign.Items
                    For Each x As XamlControl In t.Controls
                        If x.BuiltInField = Fundamentals.Enums.Designer.BuiltInField.MailData Then
                            DocumentMailList.IsSenderMandatory = CType(x, Fundamentals.Model.Designer.BuiltInControl).IsSenderMandatory
                            DocumentMailList.IsAttentionMandatory = CType(x, Fundamentals.Model.Designer.BuiltInControl).IsAttentionMandatory
                            DocumentMailList.IsCopyToMandatory = CType(x, Fundamentals.Model.Designer.BuiltInControl).IsCopyToMandatory
                            DocumentMailList.IsDepartmentMandatory = CType(x, Fundamentals.Model.Designer.BuiltInControl).IsDepartmentMandatory
                        End If
                    Next
                Next

            End If
        End Sub


        ''' <summary>
        ''' Each of the shared helpers from here on throws ArgumentNullException for a Nothing
        ''' provider and otherwise hands its arguments unchanged to provider.Document.
        ''' </summary>
        Public Shared Sub AddToNeededToConvertVideo(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Document.AddToNeededToConvertVideo(documentId)
        End Sub

        ''' <summary>
        ''' Returns whatever string provider.Document builds for the document; this method does no
        ''' formatting of its own.
        ''' </summary>
        Public Shared Function GetThumbnailPathList(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.GetThumbnailPathList(documentId)
        End Function


        ''' <summary>
        ''' The page number selects which page of the uploaded file the thumbnail is made from, as
        ''' passed through to provider.Document.
        ''' </summary>
        Public Shared Sub CreateThumbnailFromUploadedFile(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer, ByVal uploadFileName As String, ByVal pageNumber As Integer)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Document.CreateThumbnailFromUploadedFile(documentId, uploadFileName, pageNumber)
        End Sub

        ''' <summary>
        ''' Passes both the preview path and the thumbnail path, with the page number, through to
        ''' provider.Document in one call.
        ''' </summary>
        Public Shared Sub SaveUploadedByUserPreviewThumbnail(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer, ByVal pathToPreview As String, ByVal pathToThumbnail As String, ByVal pageNumber As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Document.SaveUploadedByUserPreviewThumbnail(documentId, pathToPreview, pathToThumbnail, pageNumber)
        End Sub

        Public Shared Function GetUploadedByUserThumbnailPath(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Document.GetUploadedByUserThumbnailPath(documentId)
        End Function

        ''' <summary>
        ''' Passes the page number through to provider.Document to mark that page's thumbnail as the
        ''' default.
        ''' </summary>
        Public Shared Sub MakeThumbnailDefault(ByVal provider As Fundamentals.Model.Provider, ByVal documentId As Integer, ByVal pageNumber As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Document.MakeThumbnailDefault(documentId, pageNumber)
        End Sub

        ''' <summary>
        ''' A user is responsible only through a part whose FieldName equals RESPONSIBLE_FIELDNAME,
        ''' that points to the user table and belongs to the document table. A Nothing or empty
        ''' PartList gives False.
        ''' </summary>
        Public Function IsResponsible(ByVal userId As Integer) As Boolean
            If PartList Is Nothing OrElse PartList.Count = 0 Then Return False

            For Each currentPart In PartList
                ' All four conditions must hold on the same part. For example, a document-table
                ' part for user 12 with a different field name does not make user 12 responsible.
                If currentPart.FieldName = RESPONSIBLE_FIELDNAME AndAlso
                    currentPart.PartTableId = Fundamentals.Enums.TableId.UserTable AndAlso
                    currentPart.TableId = Fundamentals.Enums.TableId.DocumentTable AndAlso
                    currentPart.PartRecordId = userId Then
                    Return True
                End If
            Next

            Return False
        End Function


    End Class

End Namespace
