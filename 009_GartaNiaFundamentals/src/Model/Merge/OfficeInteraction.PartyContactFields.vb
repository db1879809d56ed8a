' Fills built-in merge fields of an office merge from parties, users, user information records and
' companies. Each fill routine picks a source value and writes it into the MergeFieldData through
' SetValue, tagged with a MergeValueType. When a field names a phone, e-mail or address alias, the
' routine first maps the alias name to an Outlook type, then loads the stored type for a table,
' and only then compares type ids. Parties are filtered by field name or by category and joined
' into one display string. Two lookups walk designer tab controls to find the control bound to a
' built-in field, and the routines rely on the class's Provider and AddressFormat members.
Imports GartaNia.Fundamentals.CommonEnums
Imports GartaNia.Fundamentals.Core.Data
Imports GartaNia.Fundamentals.Model.Part
Namespace Model.Merge
    Partial Public Class OfficeInteraction
        Inherits OfficeInteractionBase

        ''' <summary>
        ''' Builds a comma separated list of party display names for one merge field. For example,
        ''' parts "Anna" (no field name) and "Bo" (field name "Buyer") give "Anna, Bo(Buyer)".
        ''' </summary>
        Private Function GetBuilInPartiesString(mergeFieldData As MergeFieldData, parts As GartaNiaObjectList(Of Part.Part)) As String
            Dim partiesString As String

            ' A missing or empty list yields an empty string rather than Nothing, so callers can
            ' merge it directly.
            If IsNothing(parts) OrElse parts.Count = 0 Then
                Return String.Empty
            End If
            partiesString = String.Empty
            Dim selectedParts As GartaNiaObjectList(Of Part.Part) = New GartaNiaObjectList(Of Part.Part)

            For Each part As Model.Part.Part In parts
                ' A positive FieldToMergeFrom takes precedence over MergeFieldPartType. Parts are
                ' then chosen only by name, whatever their table.
                If mergeFieldData.FieldToMergeFrom > 0 Then 'FieldToMergeFrom contains the number for the fieldname
                    'If the fieldName is used. Collect every part with this fieldName.
                    If part.FieldName.ToLower = mergeFieldData.FieldToMergeFromName.ToLower Then
                        selectedParts.Add(part)
                    End If
                Else

                    ' With no part type set, every part is kept. Otherwise only parts whose table
                    ' belongs to the requested category are collected.
                    If mergeFieldData.MergeFieldPartType <> Model.MicrosoftOfficeProperty.PartType.None Then
                        Select Case mergeFieldData.MergeFieldPartType
                            Case Model.MicrosoftOfficeProperty.PartType.Accounts
                                ' The Accounts category covers three tables, so companies,
                                ' accounts and persons all count as account parties.
                                If part.PartTableId = Enums.TableId.Company OrElse part.PartTableId = Enums.TableId.Account OrElse part.PartTableId = Enums.TableId.Person Then
                                    selectedParts.Add(part)
                                Else
                                    Continue For
                                End If
                            Case Model.MicrosoftOfficeProperty.PartType.Appointments
                                If part.PartTableId = TableId.CalendarEntry Then
                                    selectedParts.Add(part)
                                Else
                                    Continue For
                                End If
                            Case Model.MicrosoftOfficeProperty.PartType.Cases
                                If part.PartTableId = TableId.Cases Then
                                    selectedParts.Add(part)
                                Else
                                    Continue For
                                End If
                            ' Part types other than Accounts, Appointments and Cases select
                            ' nothing, so the result stays empty for them.
                            Case Else
                                Continue For
                        End Select
                    Else
                        ' Reached only when neither a field name nor a part type restricts the
                        ' selection.
                        selectedParts.Add(part)
                    End If
                End If
            Next

            ' Order follows the input list, because selection keeps the original sequence and
            ' appends each match.
            For Each selectedPart In selectedParts
                If String.IsNullOrEmpty(selectedPart.FieldName) Then
                    partiesString = partiesString & selectedPart.DisplayName & ", "
                Else
                    ' The field name is appended in parentheses with no space before it.
                    partiesString = partiesString & selectedPart.DisplayName & "(" & selectedPart.FieldName & "), "
                End If
            Next
            ' Trim with the characters ',' and ' ' removes the trailing ", " left by the last
            ' item. It also strips any commas or spaces at the very start or end of the first and
            ' last display names.
            partiesString = partiesString.Trim(", ".ToCharArray)

            Return partiesString
        End Function
        ''' <summary>
        ''' Searches the Xaml designer model, which nests controls three levels deep: tab items,
        ''' then container columns, then controls. It returns the first control whose BuiltInField
        ''' matches, or Nothing when the design is missing or no control matches.
        ''' </summary>
        Private Function GetBuiltInControl(builtInFieldType As Enums.Designer.BuiltInField, design As Objects.Designer.Xaml.TabControl) As Objects.Designer.Xaml.BuiltInControl
            If design Is Nothing Then Return Nothing

            ' Tabs are scanned in order and the search stops at the first hit, so a duplicate
            ' built-in field on a later tab is never returned.
            For Each tabItem As Objects.Designer.Xaml.TabItem In design.Items
                For Each Column As Objects.Designer.Xaml.XamlContainerControl In tabItem.Controls
                    For Each Control As Objects.Designer.Xaml.XamlControl In Column.Controls
                        If Control.BuiltInField = builtInFieldType Then
                            Return Control
                        End If
                    Next
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same lookup for the Model.Designer tab control. Here tab items hold controls directly,
        ''' so there is no column level.
        ''' </summary>
        Private Function GetBuiltInControl(builtInFieldType As Enums.Designer.BuiltInField, newDesign As Model.Designer.TabControl) As Model.Designer.BuiltInControl
            If Not newDesign Is Nothing Then
                For Each tabItem As Model.Designer.TabItem In newDesign.Items
                    For Each Control As Model.Designer.XamlControl In tabItem.Controls
                        If Control.BuiltInField = builtInFieldType Then
                            Return Control
                        End If
                    Next
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Writes the user's primary address, formatted with the contact template, as a user
        ''' information value.
        ''' </summary>
        Private Sub FillWithAddressPrimary(mergeFieldData As MergeFieldData, user As Users.User)
            Dim addressString As String
            Dim template As String

            ' Without a user or an address format the field is left untouched rather than cleared.
            If user Is Nothing OrElse Me.AddressFormat Is Nothing Then Return

            template = AddressFormat.ContactTemplate

            ' The four leading Nothing arguments and the empty last argument select the
            ' GetAddressString form that formats a single address with the user name.
            addressString = GetAddressString(Nothing, Nothing, Nothing, Nothing, user.PrimaryAddress, user.UserName, template, "")

            mergeFieldData.SetValue(addressString, Enums.MergeValueType.UserInformation)
        End Sub

        ''' <summary>
        ''' Writes the user address whose type matches the alias, formatted like the primary
        ''' address.
        ''' </summary>
        Private Sub FillWithAddressOtherType(mergeFieldData As MergeFieldData, user As Users.User, addressAlias As String)
            Dim addressString As String
            Dim template As String

            If user Is Nothing OrElse Me.AddressFormat Is Nothing Then Return
            template = AddressFormat.ContactTemplate

            ' An empty alias leaves the field unchanged, because the type cannot be resolved
            ' without it.
            If Not String.IsNullOrEmpty(addressAlias) Then
                Dim addressType As AddressBook.AddressType
                ' The alias name is first mapped to an Outlook address type. The stored address
                ' type for that Outlook type is then loaded for the Users table.
                addressType = AddressBook.AddressType.LoadAddressTypeByOutlookAlias(Provider, AddressBook.AddressType.GetOutlookAddressTypeByName(addressAlias), TableId.Users)

                If Not addressType Is Nothing Then
                    ' SetValue runs once for each address of the matching type. A user with two
                    ' such addresses therefore gives the field two calls.
                    For Each userAddress In user.Addresses
                        If userAddress.AddressTypeId = addressType.AddressTypeId Then
                            addressString = GetAddressString(Nothing, Nothing, Nothing, Nothing, userAddress, user.UserName, template, "")
                            mergeFieldData.SetValue(addressString, Enums.MergeValueType.UserInformation)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Variant for a user information record. It formats through the GetAddressString overload
        ''' that takes the record, the address format and the field's table, and it tags the value
        ''' as a contact merge property.
        ''' </summary>
        Private Sub FillWithAddressOtherType(mergeFieldData As MergeFieldData, userInformation As Users.UserInformation, addressAlias As String, fieldTableId As Enums.TableId)
            If userInformation IsNot Nothing AndAlso Not String.IsNullOrEmpty(addressAlias) Then
                Dim addressType As AddressBook.AddressType
                addressType = AddressBook.AddressType.LoadAddressTypeByOutlookAlias(Provider, AddressBook.AddressType.GetOutlookAddressTypeByName(addressAlias), TableId.Users)

                If Not addressType Is Nothing Then
                    For Each userInformationAddress In userInformation.Addresses
                        If userInformationAddress.AddressTypeId = addressType.AddressTypeId Then
                            ' The field's table id and the Users table are both passed on, so the
                            ' formatter knows which table the field came from and which table the
                            ' address belongs to.
                            mergeFieldData.SetValue(Me.GetAddressString(userInformation, userInformationAddress, AddressFormat, fieldTableId, TableId.Users), Enums.MergeValueType.ContactMergeProperty)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shared phone routine. It resolves the alias to a stored phone type for the given table
        ''' and writes the number of each phone of that type.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithPhone(mergeFieldData As MergeFieldData, phoneAlias As String, phoneList As GartaNiaObjectList(Of Users.Phone), tableId As Enums.TableId)
            If Not String.IsNullOrEmpty(phoneAlias) Then
                Dim phoneType As AddressBook.PhoneType
                ' If the alias maps to no stored type, the lookup returns Nothing and the field is
                ' left as it was.
                phoneType = AddressBook.PhoneType.LoadPhoneTypeByOutlookAlias(Provider, AddressBook.PhoneType.GetOutlookPhoneTypeByName(phoneAlias), tableId)

                If Not phoneType Is Nothing Then

                    ' Each matching phone calls SetValue, so several phones of one type give
                    ' several calls in list order.
                    For Each currentPhone In phoneList
                        If currentPhone.PhoneTypeId = phoneType.PhoneTypeId Then
                            mergeFieldData.SetValue(currentPhone.PhoneNumber, Enums.MergeValueType.ContactMergeProperty)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Feeds the user information record's phones into the shared routine, always resolving the
        ''' type against the Users table.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithPhone(mergeFieldData As MergeFieldData, userInformation As Users.UserInformation, phoneAlias As String)
            If userInformation Is Nothing Then Return
            Dim phoneList As GartaNiaObjectList(Of Users.Phone) = userInformation.Phones
            FillBuiltInMergeFieldWithPhone(mergeFieldData, phoneAlias, phoneList, TableId.Users)
        End Sub

        ''' <summary>
        ''' Same as the user information form, but for a user. The alias is checked here as well
        ''' before delegating.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithPhone(mergeFieldData As MergeFieldData, user As Users.User, phoneAlias As String)
            If user IsNot Nothing AndAlso Not String.IsNullOrEmpty(phoneAlias) Then
                Dim phoneList As GartaNiaObjectList(Of Users.Phone) = user.Phones
                FillBuiltInMergeFieldWithPhone(mergeFieldData, phoneAlias, phoneList, TableId.Users)
            End If
        End Sub

        ''' <summary>
        ''' Shared e-mail routine. It maps the alias to an Outlook e-mail type, loads the stored
        ''' type for the table and writes each address of that type.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithEMail(mergeFieldData As MergeFieldData, emailAddressList As GartaNiaObjectList(Of Users.EmailAddress), emailAlias As String, tableId As Enums.TableId)
            If Not String.IsNullOrEmpty(emailAlias) Then
                Dim eMailType As AddressBook.EmailAddressType
                eMailType = AddressBook.EmailAddressType.LoadEmailAddressTypeByOutlookAlias(Provider, AddressBook.EmailAddressType.GetOutlookEmailAddressTypeByName(emailAlias), tableId)

                If Not eMailType Is Nothing Then
                    For Each currentEMail In emailAddressList
                        If currentEMail.EmailAddressTypeId = eMailType.EmailAddressTypeId Then
                            mergeFieldData.SetValue(currentEMail.Address, Enums.MergeValueType.ContactMergeProperty)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Delegates the record's e-mail addresses to the shared routine using the Users table. A
        ''' missing record leaves the field untouched.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithEMail(mergeFieldData As MergeFieldData, userInformation As Users.UserInformation, emailAlias As String)
            If userInformation IsNot Nothing Then
                Dim emailAddresses As GartaNiaObjectList(Of Users.EmailAddress) = userInformation.EmailAddresses
                FillBuiltInMergeFieldWithEMail(mergeFieldData, emailAddresses, mergeFieldData.AliasType, TableId.Users)
            End If
        End Sub

        ''' <summary>
        ''' Delegates the user's e-mail addresses to the shared routine, resolved against the Users
        ''' table.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldWithEMail(mergeFieldData As MergeFieldData, user As Users.User, emailAlias As String)
            If Not user Is Nothing Then
                Dim emailAddresses As GartaNiaObjectList(Of Users.EmailAddress) = user.EmailAddresses
                FillBuiltInMergeFieldWithEMail(mergeFieldData, emailAddresses, mergeFieldData.AliasType, TableId.Users)
            End If
        End Sub

        ''' <summary>
        ''' Fills a company-related merge field from the company, choosing the value by the field's
        ''' ContactMergeProperty. Properties not listed here leave the field unchanged.
        ''' </summary>
        Private Sub FillBuiltInMergeFieldDataFromPart(mergeFieldData As MergeFieldData, company As AddressBook.Company, tableId As Enums.TableId, Optional person As AddressBook.Person = Nothing)
            If company Is Nothing Then Return

            Select Case mergeFieldData.ContactMergeProperty
                ' Both the free format name and the combined company name take the company display
                ' name.
                Case Enums.ContactMergeProperty.NameFreeFormat, Enums.ContactMergeProperty.CompanyCombinded
                    mergeFieldData.SetValue(company.DisplayName, Enums.MergeValueType.ContactMergeProperty)
                Case Enums.ContactMergeProperty.CompanyUrl
                    mergeFieldData.SetValue(company.UrlAddress, Enums.MergeValueType.ContactMergeProperty)
                Case Enums.ContactMergeProperty.CompanyAddressLine1
                    If Not company.PrimaryAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryAddress.Street, Enums.MergeValueType.ContactMergeProperty)
                    End If
                ' The second address line is taken from the region of the primary address.
                Case Enums.ContactMergeProperty.CompanyAddressLine2
                    If Not company.PrimaryAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryAddress.Region, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanyZipCode
                    If Not company.PrimaryAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryAddress.ZipCode, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanyCity
                    If Not company.PrimaryAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryAddress.City, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanyCountry
                    If Not company.PrimaryAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryAddress.Country, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanyPhone
                    ' When no primary phone is set, the first phone flagged Primary is stored back
                    ' on the company. Later calls then reuse it. If no phone is flagged, the field
                    ' stays unset.
                    If company.PrimaryPhoneNumber Is Nothing AndAlso Not company.Phones Is Nothing AndAlso company.Phones.Count > 0 Then
                        company.PrimaryPhoneNumber = company.Phones.Where(Function(o) o.Primary = True).FirstOrDefault
                    End If
                    If Not company.PrimaryPhoneNumber Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryPhoneNumber.PhoneNumber, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanySpecificPhone
                    If Not String.IsNullOrEmpty(mergeFieldData.AliasType) Then
                        Dim phoneType As AddressBook.PhoneType
                        ' The phone type is resolved against the company's own TableId, whereas
                        ' the specific e-mail case below uses the tableId argument.
                        phoneType = AddressBook.PhoneType.LoadPhoneTypeByOutlookAlias(Provider, AddressBook.PhoneType.GetOutlookPhoneTypeByName(mergeFieldData.AliasType), company.TableId)
                        If Not phoneType Is Nothing Then
                            For Each companyPhone In company.Phones
                                If companyPhone.PhoneTypeId = phoneType.PhoneTypeId Then
                                    mergeFieldData.SetValue(companyPhone.PhoneNumber, Enums.MergeValueType.ContactMergeProperty)
                                End If
                            Next
                        End If
                    End If
                Case Enums.ContactMergeProperty.CompanyEMail
                    ' Mirrors the phone case: the first e-mail flagged Primary is cached on the
                    ' company when none is set yet.
                    If company.PrimaryEmailAddress Is Nothing AndAlso Not company.EmailAddresses Is Nothing AndAlso company.EmailAddresses.Count > 0 Then
                        company.PrimaryEmailAddress = company.EmailAddresses.Where(Function(o) o.Primary = True).FirstOrDefault
                    End If
                    If Not company.PrimaryEmailAddress Is Nothing Then
                        mergeFieldData.SetValue(company.PrimaryEmailAddress.Address, Enums.MergeValueType.ContactMergeProperty)
                    End If
                Case Enums.ContactMergeProperty.CompanySpecificEmail
                    If Not String.IsNullOrEmpty(mergeFieldData.AliasType) Then
                        Dim emailType As AddressBook.EmailAddressType
                        ' Each company address of the resolved type triggers SetValue, so multiple
                        ' matches give multiple calls.
                        emailType = AddressBook.EmailAddressType.LoadEmailAddressTypeByOutlookAlias(Provider, AddressBook.EmailAddressType.GetOutlookEmailAddressTypeByName(mergeFieldData.AliasType), tableId)
                        If Not emailType Is Nothing Then
                            For Each companyEmailAddresses In company.EmailAddresses
                                If companyEmailAddresses.EmailAddressTypeId = emailType.EmailAddressTypeId Then
                                    mergeFieldData.SetValue(companyEmailAddresses.Address, Enums.MergeValueType.ContactMergeProperty)
                                End If
                            Next
                        End If
                    End If
                ' The account, CPR and CVR cases write their values unconditionally. The CPR value
                ' comes from GetCprValue rather than from a company property.
                Case Enums.ContactMergeProperty.BeneficiaryAccount
                    mergeFieldData.SetValue(company.Account, Enums.MergeValueType.ContactMergeProperty)
                Case Enums.ContactMergeProperty.CPR
                    mergeFieldData.SetValue(GetCprValue(company), Enums.MergeValueType.ContactMergeProperty)
                Case Enums.ContactMergeProperty.CVR
                    mergeFieldData.SetValue(company.CVR, Enums.MergeValueType.ContactMergeProperty)

            End Select
        End Sub
    End Class
End Namespace
