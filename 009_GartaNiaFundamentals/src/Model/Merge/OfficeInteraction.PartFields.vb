' Fills single merge fields from the parts attached to a file or document. It covers built-in
' properties of a person or a user, formatted address blocks built from a part's contacts, and
' custom designer fields read from stored custom data. Each fill routine reads the field's
' ContactMergeProperty, AliasType or PartFieldName, picks a source value and writes it through
' SetValue as Text or Address; when no source value exists the field is left as it was. The
' address routines need the shared AddressFormat to be loaded and use Provider to look up address,
' phone and email types. The last region groups parts by lowercased field name and follows
' part-picker substitution chains to find parts to use instead of a picker that has none.
Imports GartaNia.Fundamentals.Converter
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Merge
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Part

Namespace Model.Merge
    Partial Public Class OfficeInteraction
        Inherits OfficeInteractionBase

#Region "Fill MergeFieldData with Fields from built in fields"
        ''' <summary>
        ''' Writes one property of a person, chosen by ContactMergeProperty. A person of Nothing, or
        ''' a property with no Case here, leaves the field unset. The address parts are written only
        ''' when PrimaryAddress exists.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldDataFromPart(MergeFieldData As MergeFieldData, person As AddressBook.Person)
            If person IsNot Nothing Then
                Select Case MergeFieldData.ContactMergeProperty
                    Case ContactMergeProperty.FirstName
                        MergeFieldData.SetValue(person.FirstName, MergeValueType.Text)
                    Case ContactMergeProperty.LastName
                        MergeFieldData.SetValue(person.LastName, MergeValueType.Text)
                    Case ContactMergeProperty.DisplayName
                        If person IsNot Nothing Then MergeFieldData.SetValue(person.DisplayName, MergeValueType.Text)
                    Case ContactMergeProperty.Position
                        MergeFieldData.SetValue(person.Position, MergeValueType.Text)
                    Case ContactMergeProperty.WebPage
                        MergeFieldData.SetValue(person.UrlAddress, MergeValueType.Text)
                    Case ContactMergeProperty.Street
                        If person.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(person.PrimaryAddress.Street, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.Region
                        If person.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(person.PrimaryAddress.Region, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.ZipCode
                        If person.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(person.PrimaryAddress.ZipCode, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.City
                        If person.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(person.PrimaryAddress.City, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.Country
                        If person.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(person.PrimaryAddress.Country, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.PhoneNumber
                        ' Lazily resolves the primary phone by taking the first phone flagged
                        ' Primary and storing it on the person, so later fields for the same
                        ' person reuse it. If no phone is flagged, PrimaryPhoneNumber stays
                        ' Nothing and the field is not set.
                        If person.PrimaryPhoneNumber Is Nothing AndAlso person.Phones IsNot Nothing AndAlso person.Phones.Count > 0 Then person.PrimaryPhoneNumber = (From pNumber As Fundamentals.Model.Users.Phone In person.Phones Where pNumber.Primary = True).FirstOrDefault()
                        If person.PrimaryPhoneNumber IsNot Nothing Then MergeFieldData.SetValue(person.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Text)
                    Case ContactMergeProperty.OtherPhoneNumber
                        If Not String.IsNullOrEmpty(MergeFieldData.AliasType) Then
                            ' AliasType holds an Outlook phone type name. It is mapped to the
                            ' matching phone type for the person's own table, and an empty alias
                            ' or an unknown type leaves the field untouched.
                            Dim phoneType As Fundamentals.Model.AddressBook.PhoneType = AddressBook.PhoneType.LoadPhoneTypeByOutlookAlias(Provider, AddressBook.PhoneType.GetOutlookPhoneTypeByName(MergeFieldData.AliasType), person.TableId)
                            If phoneType IsNot Nothing Then
                                ' Every phone of the matching type is written in turn, so with two
                                ' mobile numbers the one later in the Phones list is the value
                                ' that remains.
                                For Each phoneNumber In person.Phones
                                    If phoneNumber.PhoneTypeId = phoneType.PhoneTypeId Then MergeFieldData.SetValue(phoneNumber.PhoneNumber, MergeValueType.Text)
                                Next
                            End If
                        End If
                    Case ContactMergeProperty.PrimaryEmail
                        ' Same lazy lookup as for phones: the first address flagged Primary is
                        ' cached on the person, and if none is flagged the field stays unset.
                        If person.PrimaryEmailAddress Is Nothing AndAlso person.EmailAddresses IsNot Nothing AndAlso person.EmailAddresses.Count > 0 Then
                            person.PrimaryEmailAddress = (From pEmailAddress As Fundamentals.Model.Users.EmailAddress In person.EmailAddresses Where pEmailAddress.Primary = True).FirstOrDefault()
                        End If
                        If person.PrimaryEmailAddress IsNot Nothing Then MergeFieldData.SetValue(person.PrimaryEmailAddress.Address, MergeValueType.Text)
                    Case ContactMergeProperty.Email
                        If Not String.IsNullOrEmpty(MergeFieldData.AliasType) Then
                            ' Email types are looked up against TableId.Contact, not against the
                            ' person's TableId as the phone lookup above does.
                            Dim eMailType As Fundamentals.Model.AddressBook.EmailAddressType = AddressBook.EmailAddressType.LoadEmailAddressTypeByOutlookAlias(Provider, AddressBook.EmailAddressType.GetOutlookEmailAddressTypeByName(MergeFieldData.AliasType), TableId.Contact)
                            If eMailType IsNot Nothing Then
                                ' As with phones, each matching address overwrites the previous
                                ' one, so the last match in EmailAddresses wins.
                                For Each personEmail In person.EmailAddresses
                                    If personEmail.EmailAddressTypeId = eMailType.EmailAddressTypeId Then MergeFieldData.SetValue(personEmail.Address, MergeValueType.Text)
                                Next
                            End If
                        End If
                    Case ContactMergeProperty.Account
                        MergeFieldData.SetValue(person.Account, MergeValueType.Text)
                    Case ContactMergeProperty.Company
                        MergeFieldData.SetValue(person.PrimaryCompanyRelationName, MergeValueType.Text)
                    Case ContactMergeProperty.Cpr
                        MergeFieldData.SetValue(GetCprValue(person), MergeValueType.Text)
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Renders the part's primary address block. FillContactsFromPart resolves the person and
        ''' company, and the primary address of each is fetched. A template type is then chosen from
        ''' the part and the addresses, turned into a format string that takes AllCountries into
        ''' account, and filled with the company-person relation. Without an AddressFormat nothing
        ''' is written.
        ''' </summary>
        Private Sub FillPrimaryAddressFromContact(mergeFieldData As MergeFieldData, part As Part.Part)
            If AddressFormat IsNot Nothing Then
                Dim person As AddressBook.Person, company As AddressBook.Company
                ' Person and company are returned through the ByRef arguments. Address type id 0
                ' asks for the primary address, matching the primary lookups on the next lines.
                FillContactsFromPart(mergeFieldData, part, 0, person, company)
                Dim companyAddress As Users.Address = GetContactPrimaryAddress(company)
                Dim personAddress As Users.Address = GetContactPrimaryAddress(person)
                Dim templateType As AddressBook.AddressFormatBase.TemplateType = GetAddressFormatTemplateType(mergeFieldData, part, person, company, personAddress)
                Dim addressFormatString As String = GetAddressFormatString(AddressFormat, templateType, personAddress, companyAddress, AllCountries)
                Dim addressString As String = GetAddressString(person, company, personAddress, companyAddress, Nothing, String.Empty, addressFormatString, GetCompanyPersonRelation(person, company))
                mergeFieldData.SetValue(addressString, MergeValueType.Address)
            End If
        End Sub

        ''' <summary>
        ''' Works like the primary-address routine, but the address type comes from the field's
        ''' AliasType mapped as an Outlook alias within the part's table. When no such type exists,
        ''' the field is left untouched.
        ''' </summary>
        Private Sub FillOtherAddressFromContact(mergeFieldData As MergeFieldData, part As Part.Part)
            If AddressFormat IsNot Nothing Then
                Dim addressType As AddressBook.AddressType = AddressBook.AddressType.LoadAddressTypeByOutlookAlias(Provider, AddressBook.AddressType.GetOutlookAddressTypeByName(mergeFieldData.AliasType), part.PartTableId)
                If addressType IsNot Nothing Then
                    Dim person As AddressBook.Person, company As AddressBook.Company
                    ' The resolved AddressTypeId is passed on here so the contacts and both
                    ' addresses are picked for the same address type.
                    FillContactsFromPart(mergeFieldData, part, addressType.AddressTypeId, person, company)
                    Dim companyAddress As Users.Address = GetContactAddress(company, addressType.AddressTypeId)
                    Dim personAddress As Users.Address = GetContactAddress(person, addressType.AddressTypeId)
                    Dim templateType As AddressBook.AddressFormatBase.TemplateType = GetAddressFormatTemplateType(mergeFieldData, part, person, company, personAddress)
                    Dim addressFormatString As String = GetAddressFormatString(AddressFormat, templateType, personAddress, companyAddress, AllCountries)
                    Dim addressString As String = GetAddressString(person, company, personAddress, companyAddress, Nothing, String.Empty, addressFormatString, GetCompanyPersonRelation(person, company))
                    mergeFieldData.SetValue(addressString, MergeValueType.Address)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds the address from settings stored on the part itself (AddressTypeId,
        ''' AddressFormatType, AddressSourceContactId), not from the merge field. An unknown address
        ''' type, or no AddressFormat, writes nothing.
        ''' </summary>
        Private Sub FillDefinedOnPartFromContact(mergeFieldData As MergeFieldData, part As Part.Part)
            If AddressFormat IsNot Nothing Then
                Dim addressType = AddressBook.AddressType.LoadById(Provider, part.AddressTypeId)
                If addressType IsNot Nothing Then
                    Dim addressFormatString As String = String.Empty
                    ' For example, AddressFormatType.Company selects CompanyTemplate. Any value
                    ' not listed keeps the empty format string.
                    Select Case part.AddressFormatType
                        Case AddressFormatType.Company
                            addressFormatString = AddressFormat.CompanyTemplate
                        Case AddressFormatType.CompanyContact
                            addressFormatString = AddressFormat.CompanyContactTemplate
                        Case AddressFormatType.Contact
                            addressFormatString = AddressFormat.ContactTemplate
                    End Select

                    Dim person As AddressBook.Person
                    Dim company As AddressBook.Company
                    Dim personAddress As Users.Address

                    ' A company part supplies only the company, so person and personAddress stay
                    ' Nothing and only the company side of the template can be filled.
                    If part.PartTableId = TableId.Company Then
                        company = DirectCast(part, CompanyPart)(True)
                    Else
                        person = DirectCast(part, PersonPart)(True)
                        If person IsNot Nothing Then
                            ' A positive AddressSourceContactId that differs from the person names
                            ' which of the person's companies supplies the address. For example,
                            ' with person 7 and source 42, the company keyed with ContactId 42 in
                            ' ContactCompanies is used. A source of 0, or one equal to the
                            ' person's own id, uses PrimaryCompany instead.
                            If part.AddressSourceContactId > 0 AndAlso part.AddressSourceContactId <> person.ContactId Then
                                If person.ContactCompanies IsNot Nothing Then
                                    For Each tempCompany In person.ContactCompanies.Keys
                                        If tempCompany IsNot Nothing AndAlso tempCompany.ContactId = part.AddressSourceContactId Then
                                            company = tempCompany
                                            Exit For
                                        End If
                                    Next
                                    ' If the named company is not among the person's companies,
                                    ' the first company flagged IsPrimary is used. If none is
                                    ' flagged, company stays Nothing.
                                    If company Is Nothing Then
                                        For Each tempCompany In person.ContactCompanies.Keys
                                            If tempCompany IsNot Nothing AndAlso tempCompany.IsPrimary Then
                                                company = tempCompany
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Else
                                company = person.PrimaryCompany
                            End If
                            ' The person's address uses the same address type as the company's
                            ' address, so both sides of the template come from one type.
                            personAddress = GetContactAddress(person, addressType.AddressTypeId)
                        End If
                    End If

                    ' Company may still be Nothing here when no company was resolved for a person
                    ' part.
                    Dim companyAddress As Users.Address = GetContactAddress(company, addressType.AddressTypeId)
                    Dim addressString As String = GetAddressString(person, company, personAddress, companyAddress, Nothing, Nothing, addressFormatString, GetCompanyPersonRelation(person, company))
                    mergeFieldData.SetValue(addressString, MergeValueType.Address)
                End If
            End If
        End Sub
#End Region

#Region "Fill MergeFieldData with Fields from built in fields of user"
        ''' <summary>
        ''' User overload of the built-in fill. It covers more properties than the person overload
        ''' (Office, Initials, Description, Title, Department, Entity and the address blocks) and
        ''' delegates typed phones, emails and addresses to helper routines. DisplayName maps to
        ''' UserName and Entity to the user's Company. Unlike the person overload, it does not
        ''' resolve a missing primary phone or email.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldDataFromPart(MergeFieldData As MergeFieldData, user As Users.User)
            If user IsNot Nothing Then
                Select Case MergeFieldData.ContactMergeProperty
                    Case ContactMergeProperty.FirstName
                        MergeFieldData.SetValue(user.FirstName, MergeValueType.Text)
                    Case ContactMergeProperty.LastName
                        MergeFieldData.SetValue(user.LastName, MergeValueType.Text)
                    Case ContactMergeProperty.DisplayName
                        MergeFieldData.SetValue(user.UserName, MergeValueType.Text)
                    Case ContactMergeProperty.WebPage
                        MergeFieldData.SetValue(user.WebPage, MergeValueType.Text)
                    Case ContactMergeProperty.Street
                        If user.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(user.PrimaryAddress.Street, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.Region
                        If user.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(user.PrimaryAddress.Region, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.ZipCode
                        If user.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(user.PrimaryAddress.ZipCode, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.City
                        If user.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(user.PrimaryAddress.City, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.Country
                        If user.PrimaryAddress IsNot Nothing Then
                            MergeFieldData.SetValue(user.PrimaryAddress.Country, MergeValueType.Text)
                        End If
                    Case ContactMergeProperty.Address
                        ' The formatted primary address is produced only when both the format and
                        ' the user's primary address exist; otherwise the field stays unset.
                        If AddressFormat IsNot Nothing AndAlso user.PrimaryAddress IsNot Nothing Then
                            FillWithAddressPrimary(MergeFieldData, user)
                        End If
                    Case ContactMergeProperty.OtherAddress
                        ' The alias-typed cases pass the field's AliasType on so the helper can
                        ' choose the matching address, phone or email type.
                        FillWithAddressOtherType(MergeFieldData, user, MergeFieldData.AliasType)
                    Case ContactMergeProperty.PhoneNumber
                        If user.PrimaryPhoneNumber IsNot Nothing Then MergeFieldData.SetValue(user.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Text)
                    Case ContactMergeProperty.OtherPhoneNumber
                        FillBuiltInMergeFieldWithPhone(MergeFieldData, user, MergeFieldData.AliasType)
                    Case ContactMergeProperty.PrimaryEmail
                        If user.PrimaryEmailAddress IsNot Nothing Then MergeFieldData.SetValue(user.PrimaryEmailAddress.Address, MergeValueType.Text)
                    Case ContactMergeProperty.Email
                        FillBuiltInMergeFieldWithEMail(MergeFieldData, user, MergeFieldData.AliasType)
                    Case ContactMergeProperty.Office
                        MergeFieldData.SetValue(user.Office, MergeValueType.Text)
                    Case ContactMergeProperty.Initials
                        MergeFieldData.SetValue(user.Initials, MergeValueType.Text)
                    Case ContactMergeProperty.Description
                        MergeFieldData.SetValue(user.Description, MergeValueType.Text)
                    Case ContactMergeProperty.Title
                        MergeFieldData.SetValue(user.Title, MergeValueType.Text)
                    Case ContactMergeProperty.Department
                        MergeFieldData.SetValue(user.Department, MergeValueType.Text)
                    Case ContactMergeProperty.Entity
                        MergeFieldData.SetValue(user.Company, MergeValueType.Text)
                    Case ContactMergeProperty.Account
                        MergeFieldData.SetValue(user.Account, MergeValueType.Text)
                    Case ContactMergeProperty.Cpr
                        MergeFieldData.SetValue(GetCprValue(user), MergeValueType.Text)
                End Select
            End If
        End Sub
#End Region

#Region "Fill MergeFieldData with Custom Fields"

        ''' <summary>
        ''' Fills a custom designer field. The field definition is found in AllFields by a trimmed,
        ''' case-insensitive name match, so " Budget " matches "budget". An unknown name leaves the
        ''' field untouched. The value is then read from the part's CustomData, with handling chosen
        ''' by field type.
        ''' </summary>
        Private Sub FillCustomMergeFieldDataFromPart(MergeFieldData As MergeFieldData, iCustomData As ICustomData, part As Part.Part)
            Dim field As MetaForms.Field
            For Each tempField In Me.AllFields(Provider)
                If tempField.Name.Trim.ToLower = MergeFieldData.PartFieldName.Trim.ToLower Then
                    field = tempField
                    Exit For
                End If
            Next
            If field IsNot Nothing AndAlso Me.AllFields(Provider).Count > 0 Then
                ' The field type comes from MergeFieldData.FieldByName on PartFieldName, not from
                ' the definition matched above.
                Select Case Model.Merge.MergeFieldData.FieldByName(MergeFieldData.PartFieldName).Type
                    Case BaseFieldType.CheckList,
                    BaseFieldType.SeriesList,
                    BaseFieldType.ObjectValues
                        ' Multi-value field types are not merged into a single value; the field is
                        ' flagged as incorrect instead.
                        MergeFieldData.IsFieldCorrect = False
                    Case BaseFieldType.PartPicker
                        ' Part pickers need the designer collection for the part's contact type so
                        ' the picked value can be resolved. Other types pass Nothing for it.
                        Dim designCollection = GetDesignCollection(MergeFieldData, part)
                        Dim customData As String = iCustomData.CustomData
                        GetCustomFieldValue(customData, MergeFieldData, field, ObjectType.File, False, designCollection, Document, ModelFile, ModelContact, True)
                    Case Else
                        Dim customData As String = iCustomData.CustomData
                        GetCustomFieldValue(customData, MergeFieldData, field, ObjectType.File, False, Nothing, Document, ModelFile, ModelContact, True)
                End Select
            End If
        End Sub
#Region "Helper functions"
        ''' <summary>
        ''' Chooses the designer control collection that matches the kind of part. PartType Part
        ''' means generic, so the part's own PartTableId decides. For example, PartType Part with
        ''' PartTableId Company uses the company's ContactTypeId with NodeType.Company.
        ''' CompanyRelation on a person part uses the person's primary company and returns Nothing
        ''' when there is none. User returns UserDesignCollection. A part of Nothing, or any other
        ''' type, returns Nothing.
        ''' </summary>
        Private Function GetDesignCollection(MergeFieldData As MergeFieldData, part As Part.Part) As Dictionary(Of String, XamlControl)
            If part IsNot Nothing Then
                If MergeFieldData.PartType = TableId.Company OrElse (MergeFieldData.PartType = TableId.Part AndAlso part.PartTableId = TableId.Company) Then
                    Dim company As AddressBook.Company = DirectCast(part, CompanyPart)(True)
                    Return ContactDesignCollection(company.ContactTypeId, NodeType.Company)
                ElseIf MergeFieldData.PartType = TableId.Contact OrElse (MergeFieldData.PartType = TableId.Part AndAlso part.PartTableId = TableId.Contact) Then
                    Dim person As AddressBook.Person = DirectCast(part, PersonPart)(True)
                    Return ContactDesignCollection(person.ContactTypeId, NodeType.Person)
                ElseIf MergeFieldData.PartType = TableId.CompanyRelation Then
                    If part.PartTableId = TableId.Contact Then
                        Dim company As AddressBook.Company = DirectCast(part, PersonPart).PrimaryCompany
                        If company IsNot Nothing Then Return ContactDesignCollection(company.ContactTypeId, NodeType.Company)
                    ElseIf part.PartTableId = TableId.Company Then
                        Dim company As AddressBook.Company = DirectCast(part, CompanyPart)(True)
                        Return ContactDesignCollection(company.ContactTypeId, NodeType.Company)
                    End If
                ElseIf MergeFieldData.PartType = TableId.User Then
                    Dim user As Users.User = DirectCast(part, UserPart)(True)
                    Return UserDesignCollection
                End If
            End If
            Return Nothing
        End Function
#End Region

#End Region

#Region "Get Substitutions Part for PartPicker Fields"
        ''' <summary>
        ''' Groups parts by lowercased FieldName so that lookups ignore case. Parts keep their input
        ''' order within each list, so "Client" and "client" end up together under "client".
        ''' </summary>
        Private Function GetPartDictionary(parts As GartaNiaObjectList(Of Part.Part)) As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Part.Part))
            Dim partDictionary As New GartaNiaDictionary(Of String, GartaNiaObjectList(Of Part.Part))
            For Each currentPart In parts
                If Not partDictionary.ContainsKey(currentPart.FieldName.ToLower) Then
                    partDictionary.Add(currentPart.FieldName.ToLower, New GartaNiaObjectList(Of Part.Part))
                End If
                partDictionary(currentPart.FieldName.ToLower).Add(currentPart)
            Next

            Return partDictionary
        End Function

        ''' <summary>
        ''' Finds the parts to merge for a picker field. If the field has parts, they are returned
        ''' directly, unless substituteEmptyEmails is set. In that case only the first part's
        ''' primary email is checked, and the list is returned only if that address is not empty.
        ''' Otherwise the picker's SubstituteContactPicker in the file or document designer is
        ''' followed recursively, and the result is Nothing when the chain runs out.
        ''' </summary>
        Private Function GetSubstitutionPartList(fieldName As String, partDictionary As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Part.Part)), sourcetype As SourceType, checkedFields As GartaNiaObjectList(Of String), substituteEmptyEmails As Boolean) As GartaNiaObjectList(Of Part.Part)
            Dim substitutePartList As GartaNiaObjectList(Of Part.Part) = New GartaNiaObjectList(Of Part.Part)
            Dim substitutionFieldName As String = String.Empty

            ' The part lists are keyed in lowercase by GetPartDictionary, so the name is
            ' lowercased for each lookup.
            If partDictionary.ContainsKey(fieldName.ToLower) AndAlso Not substituteEmptyEmails Then
                Return partDictionary(fieldName.ToLower)
            ElseIf partDictionary.ContainsKey(fieldName.ToLower) AndAlso substituteEmptyEmails AndAlso partDictionary(fieldName.ToLower)(0).PrimaryEmailAddress IsNot Nothing AndAlso Not String.IsNullOrEmpty(partDictionary(fieldName.ToLower)(0).PrimaryEmailAddress.Address) Then
                Return partDictionary(fieldName.ToLower)
            Else
                Dim tmpField As XamlControl
                tmpField = Nothing
                substitutionFieldName = ""
                If sourcetype = SourceType.File Then
                    ' The designer collections are looked up with fieldName exactly as given, not
                    ' lowercased as the part dictionary is.
                    If NewFileDesignCollection.ContainsKey(fieldName) Then
                        tmpField = NewFileDesignCollection(fieldName)
                        ' Only PartPicker controls name a substitute; any other control type ends
                        ' the chain with Nothing.
                        If TypeOf tmpField Is GartaNia.Fundamentals.Model.Designer.PartPicker Then
                            substitutionFieldName = DirectCast(tmpField, GartaNia.Fundamentals.Model.Designer.PartPicker).SubstituteContactPicker
                        End If
                    End If
                ElseIf sourcetype = SourceType.Document Then
                    If NewDocumentDesignCollection.ContainsKey(fieldName) Then
                        tmpField = NewDocumentDesignCollection(fieldName)
                        If TypeOf tmpField Is GartaNia.Fundamentals.Model.Designer.PartPicker Then
                            substitutionFieldName = DirectCast(tmpField, GartaNia.Fundamentals.Model.Designer.PartPicker).SubstituteContactPicker
                        End If
                    End If
                End If
                ' checkedFields stops cycles, but the starting name is not recorded. If A
                ' substitutes B, B substitutes A and neither has parts, the calls visit A, then B,
                ' then A again, and then stop because B is already checked, returning Nothing.
                If Not String.IsNullOrEmpty(substitutionFieldName) AndAlso Not checkedFields.Contains(substitutionFieldName) Then
                    checkedFields.Add(substitutionFieldName)
                    Return GetSubstitutionPartList(substitutionFieldName, partDictionary, sourcetype, checkedFields, substituteEmptyEmails)
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' Convenience overload that uses the parts as found, without checking for empty emails.
        ''' </summary>
        Private Function GetSubstitutionPartList(fieldName As String, partDictionary As GartaNiaDictionary(Of String, GartaNiaObjectList(Of Part.Part)), sourcetype As SourceType, checkedFields As GartaNiaObjectList(Of String)) As GartaNiaObjectList(Of Part.Part)
            Return GetSubstitutionPartList(fieldName, partDictionary, sourcetype, checkedFields, False)
        End Function

#End Region

    End Class
End Namespace
