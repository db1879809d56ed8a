' Fills merge fields that refer to the parent file, and fills identity and party fields for a
' document or file source. FillBuiltMergeFieldWithParentFileData reads the class-level
' ModelParentFile and NewParentFileDesign and writes into the given MergeFieldData through
' SetValue. It hands dates, integers, addresses, phones and e-mails to helper methods of the
' class. MergeIdentityString picks Document or ModelFile by source type, then either formats the
' identity value through GetCorrectIdentityString or passes the field to GetPartValue with that
' source's part list. ModelParentFile must be loaded with a positive Id before the fill method
' runs, or the field is left as it was.
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums.Designer.ContactTable
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.User.GartaNiaUserDataEx
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Enums.MetadataDefaults
Imports GartaNia.Fundamentals.Database
Imports CommonEnums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace Model.Merge

    Partial Public Class OfficeInteraction
        Inherits OfficeInteractionBase

        ''' <summary>
        ''' Each case sets at most one value. If any object along the chain is Nothing (CreatedBy,
        ''' LastEditedBy, Manager, PrimaryAddress, PrimaryEmailAddress, PrimaryPhoneNumber,
        ''' FileType), SetValue is not called and the field keeps whatever value it already had. A
        ''' built-in field that no case lists falls through the Select without effect.
        ''' </summary>
        Private Sub FillBuiltMergeFieldWithParentFileData(mergeFieldData As MergeFieldData)

            ' An Id of zero or below means there is no usable parent file record. In that case the
            ' method returns before the Select, so no parent-file field is touched.
            If ModelParentFile Is Nothing OrElse ModelParentFile.Id <= 0 Then
                Exit Sub
            End If

            Select Case mergeFieldData.BuiltInField

                ' Plain properties of the parent file, such as Title and Number, are passed to
                ' SetValue with no null check on the value itself.
                Case GartaniaBuiltInField.ParentFileTitle
                    mergeFieldData.SetValue(ModelParentFile.Title)

                Case GartaniaBuiltInField.ParentFileNumber
                    mergeFieldData.SetValue(ModelParentFile.Number)

                Case GartaniaBuiltInField.ParentFileCreated
                    ' Dates go through FillBuiltInMergeField_Date together with the parent file
                    ' design, so the date and the design are handled in one place. The time cases
                    ' further down format their values inline instead.
                    FillBuiltInMergeField_Date(mergeFieldData, NewParentFileDesign, ModelParentFile.Created)

                Case GartaniaBuiltInField.ParentFileCreatedByName
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.DisplayName)

                Case GartaniaBuiltInField.ParentFileCreatedByEmail
                    ' Contact details need two checks: the user must exist, and so must the
                    ' primary sub-object, because either can be Nothing on its own.
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryEmailAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryEmailAddress.Address)

                Case GartaniaBuiltInField.ParentFileCreatedByPhone
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryPhoneNumber IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryPhoneNumber.PhoneNumber)

                Case GartaniaBuiltInField.ParentFileCreatedByAddress
                    ' The address cases share one guard and differ only in the part of
                    ' PrimaryAddress they read: Street, ZipCode, City, Region or Country.
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryAddress.Street)

                Case GartaniaBuiltInField.ParentFileCreatedByZipCode
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryAddress.ZipCode)

                Case GartaniaBuiltInField.ParentFileCreatedByCity
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryAddress.City)

                Case GartaniaBuiltInField.ParentFileCreatedByRegion
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryAddress.Region)

                Case GartaniaBuiltInField.ParentFileCreatedByCountry
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.PrimaryAddress.Country)

                Case GartaniaBuiltInField.ParentFileCreatedByInitials
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Initials)

                ' This case and a few others in the list read LastEditedBy rather than CreatedBy,
                ' so their guard checks that user instead.
                Case GartaniaBuiltInField.ParentLastEditedByInitials
                    If ModelParentFile.LastEditedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.LastEditedBy.Initials)

                Case GartaniaBuiltInField.ParentFileCreatedByAccount
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Account)

                Case GartaniaBuiltInField.ParentFileCreatedByDomain
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Domain)

                Case GartaniaBuiltInField.ParentFileCreatedByFirstName
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.FirstName)

                Case GartaniaBuiltInField.ParentFileCreatedByLastName
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.LastName)

                Case GartaniaBuiltInField.ParentFileCreatedByDescription
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Description)

                Case GartaniaBuiltInField.ParentFileCreatedByOffice
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Office)

                Case GartaniaBuiltInField.ParentFileCreatedByTitle
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Title)

                Case GartaniaBuiltInField.ParentFileCreatedByDepartment
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Department)

                Case GartaniaBuiltInField.ParentFileCreatedByCompany
                    If ModelParentFile.CreatedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Company)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerName
                    ' Manager fields add a third level of checks, on CreatedBy.Manager, before
                    ' reading the manager's own properties or sub-objects.
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.DisplayName)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerEmail
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryEmailAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryEmailAddress.Address)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerPhone
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryPhoneNumber IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryPhoneNumber.PhoneNumber)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerAddress
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryAddress.Street)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerZipCode
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryAddress.ZipCode)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerCity
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryAddress.City)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerRegion
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryAddress.Region)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerCountry
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.PrimaryAddress.Country)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerInitials
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Initials)

                Case GartaniaBuiltInField.ParentLastEditedByManagerInitials
                    ' Only the initials of LastEditedBy's manager are read here. The other manager
                    ' fields in this block all come from CreatedBy's manager.
                    If ModelParentFile.LastEditedBy IsNot Nothing AndAlso ModelParentFile.LastEditedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.LastEditedBy.Manager.Initials)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerAccount
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Account)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerDomain
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Domain)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerFirstName
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.FirstName)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerLastName
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.LastName)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerDescription
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Description)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerOffice
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Office)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerTitle
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Title)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerDepartment
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Department)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerCompany
                    If ModelParentFile.CreatedBy IsNot Nothing AndAlso ModelParentFile.CreatedBy.Manager IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.CreatedBy.Manager.Company)

                Case GartaniaBuiltInField.ParentFileLastEdited
                    ' Uses the same date helper and the same parent design as the created date,
                    ' with LastEdited as the value.
                    FillBuiltInMergeField_Date(mergeFieldData, NewParentFileDesign, ModelParentFile.LastEdited)

                Case GartaniaBuiltInField.ParentFileLastEditedByName
                    If ModelParentFile.LastEditedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.LastEditedBy.DisplayName)

                Case GartaniaBuiltInField.ParentLastEditedByAccount
                    If ModelParentFile.LastEditedBy IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.LastEditedBy.Account)

                Case GartaniaBuiltInField.ParentFileCreatedTime
                    ' The stored time is shifted by the summer or winter offset through
                    ' GartaNiaDate.AddLocalOffsetHours. ToShortTimeString then keeps only the time
                    ' part, in the current culture's short format. The design is not consulted
                    ' here, unlike the date fields.
                    mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(ModelParentFile.Created, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString)

                Case GartaniaBuiltInField.ParentFileLastEditedTime
                    mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(ModelParentFile.LastEdited, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString)

                Case GartaniaBuiltInField.ParentFilePath

                    ' FilePath starts as Nothing. VB string concatenation treats Nothing as an
                    ' empty string, so the first &= works without setting it first.
                    Dim FilePath As String

                    For Each PathElement As PathElement In ModelParentFile.Path
                        ' Each element is followed by " \ ". For example, elements named A and B
                        ' give "A \ B \ ", ending with the separator. An empty Path leaves
                        ' FilePath as Nothing, and SetValue then receives Nothing.
                        FilePath &= $"{PathElement.Name} \ "
                    Next

                    mergeFieldData.SetValue(FilePath)

                Case GartaniaBuiltInField.ParentFileSummary
                    mergeFieldData.SetValue(ModelParentFile.Summary)

                Case GartaniaBuiltInField.ParentFileType
                    If ModelParentFile.FileType IsNot Nothing Then mergeFieldData.SetValue(ModelParentFile.FileType.Name)

                Case GartaniaBuiltInField.ParentFileNumberOfDocuments
                    ' The document count is formatted through the integer helper instead of being
                    ' set directly.
                    FillBuiltInMergeField_Integer(mergeFieldData, ModelParentFile.DocumentCount)

                Case GartaniaBuiltInField.ParentFileCreatedByHomeAddress
                    ' The field's AliasType and PartTableId are passed on to
                    ' FillWithAddressOtherType. CreatedBy is passed without a null check here,
                    ' while the manager variants below exit when the user or the manager is
                    ' Nothing.
                    FillWithAddressOtherType(mergeFieldData, ModelParentFile.CreatedBy, mergeFieldData.AliasType, mergeFieldData.PartTableId())

                Case GartaniaBuiltInField.ParentFileCreatedByManagerHomeAddress
                    ' Exit Sub ends the whole method. Since nothing follows the Select, the effect
                    ' is the same as leaving the case.
                    If ModelParentFile.CreatedBy Is Nothing OrElse ModelParentFile.CreatedBy.Manager Is Nothing Then Exit Sub
                    FillWithAddressOtherType(mergeFieldData, ModelParentFile.CreatedBy.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())

                Case GartaniaBuiltInField.ParentFileLastEditedByHomeAddress
                    FillWithAddressOtherType(mergeFieldData, ModelParentFile.LastEditedBy, mergeFieldData.AliasType, mergeFieldData.PartTableId())

                Case GartaniaBuiltInField.ParentFileLastEditedByManagerHomeAddress
                    If ModelParentFile.LastEditedBy Is Nothing OrElse ModelParentFile.LastEditedBy.Manager Is Nothing Then Exit Sub
                    FillWithAddressOtherType(mergeFieldData, ModelParentFile.LastEditedBy.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())

                Case GartaniaBuiltInField.ParentFileCreatedByOtherPhone
                    ' The field's AliasType is passed to FillBuiltInMergeFieldWithPhone along with
                    ' the user, and the helper does the lookup and SetValue.
                    FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelParentFile.CreatedBy, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerOtherPhone
                    If ModelParentFile.CreatedBy Is Nothing OrElse ModelParentFile.CreatedBy.Manager Is Nothing Then Exit Sub
                    ' Same guard pattern as the manager home-address cases: the manager is reached
                    ' only after both the user and the manager are confirmed present.
                    FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelParentFile.CreatedBy.Manager, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileLastEditedByOtherPhone
                    FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelParentFile.LastEditedBy, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileLastEditedByManagerOtherPhone
                    If ModelParentFile.LastEditedBy Is Nothing OrElse ModelParentFile.LastEditedBy.Manager Is Nothing Then Exit Sub
                    FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelParentFile.LastEditedBy.Manager, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileCreatedByOtherEMail
                    ' E-mail works like phone: the user and AliasType are handed to
                    ' FillBuiltInMergeFieldWithEMail.
                    FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelParentFile.CreatedBy, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileCreatedByManagerOtherEMail
                    If ModelParentFile.CreatedBy Is Nothing OrElse ModelParentFile.CreatedBy.Manager Is Nothing Then Exit Sub
                    FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelParentFile.CreatedBy.Manager, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileLastEditedByOtherEMail
                    FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelParentFile.LastEditedBy, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileLastEditedByManagerOtherEMail
                    If ModelParentFile.LastEditedBy Is Nothing OrElse ModelParentFile.LastEditedBy.Manager Is Nothing Then Exit Sub
                    FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelParentFile.LastEditedBy.Manager, mergeFieldData.AliasType)

                Case GartaniaBuiltInField.ParentFileStatus
                    ' The raw Status value is turned into display text by FileStatusName before it
                    ' is set.
                    mergeFieldData.SetValue(FileStatusName(ModelParentFile.Status))

                Case GartaniaBuiltInField.ParentFileDescription
                    mergeFieldData.SetValue(ModelParentFile.Description)

                Case GartaniaBuiltInField.ParentFilePartString
                    ' The parties text is built by GetBuilInPartiesString from the parent file's
                    ' PartList. The field data is passed too, so the helper can see which field is
                    ' being merged.
                    mergeFieldData.SetValue(GetBuilInPartiesString(mergeFieldData, ModelParentFile.PartList))

                Case GartaniaBuiltInField.ParentFileCurrency
                    ' A CurrencyId of zero or below means no currency is set. Exit Select leaves
                    ' the field unchanged.
                    If ModelParentFile Is Nothing OrElse ModelParentFile.CurrencyId <= 0 Then Exit Select
                    ' The code-and-name form is the default. It is used when the parent file
                    ' design has no GartaniaCurrency control.
                    Dim displayNameType As BuiltInControl.CurrencyDisplayNameType = BuiltInControl.CurrencyDisplayNameType.CurrencyCodeAndName
                    ' The currency record is loaded through the class's Provider each time this
                    ' field is merged. It is not cached here.
                    Dim parentCurrency = Currency.Currency.LoadById(Me.Provider, ModelParentFile.CurrencyId)
                    ' A value is set only when the currency exists and has a non-empty code.
                    ' Otherwise the field keeps its previous value.
                    If parentCurrency IsNot Nothing AndAlso Not String.IsNullOrEmpty(parentCurrency.CurrencyCode) Then

                        ' The GartaniaCurrency control is looked up in the parent file design. It
                        ' decides which part of the currency name appears in the field.
                        Dim builtInControl = GetBuiltInControl(BuiltInField.GartaniaCurrency, NewParentFileDesign)

                        If builtInControl IsNot Nothing Then
                            ' When the design has that control, its CurrencyPartNameToShow
                            ' replaces the code-and-name default set above.
                            displayNameType = builtInControl.CurrencyPartNameToShow
                        End If

                        ' DisplayName builds the text from the loaded currency in the chosen form.
                        Dim parentFileCurrencyString = parentCurrency.DisplayName(displayNameType)

                        mergeFieldData.SetValue(parentFileCurrencyString)

                    End If


            End Select

        End Sub
        ''' <summary>
        ''' The name list needs at least four elements: a list of length 3 or less makes the method
        ''' return without setting anything. The element at ContactMergeProperty decides the path.
        ''' IdentityValue goes through identity formatting, and any other property is passed to
        ''' GetPartValue.
        ''' </summary>
        Private Sub MergeIdentityString(mergeFieldData As MergeFieldData, sourceType As OfficeInteractionBase.SourceType)
            If mergeFieldData Is Nothing OrElse mergeFieldData.NameDotSeparatedList Is Nothing OrElse mergeFieldData.NameDotSeparatedList.Length <= 3 Then Exit Sub
            ' Both sides are lower-cased, so the comparison with the enum member's name ignores
            ' case. For example, "identityvalue" and "IdentityValue" match.
            If mergeFieldData.NameDotSeparatedList(ContactNameDotSeparatedListIndex.ContactMergeProperty).ToLower = ContactMergeProperty.IdentityValue.ToString.ToLower Then
                ' Document sources read the identity from Document. File sources read it from
                ' ModelFile. Any other source type sets nothing, because neither If matches.
                If sourceType = OfficeInteractionBase.SourceType.Document Then
                    mergeFieldData.SetValue(GetCorrectIdentityString(Document.IdentityType, Document.IdentityValue))
                End If
                If sourceType = OfficeInteractionBase.SourceType.File Then
                    mergeFieldData.SetValue(GetCorrectIdentityString(ModelFile.IdentityType, ModelFile.IdentityValue))
                End If
            Else
                ' For other properties, the part list of the same source is passed on together
                ' with the source type. GetPartValue handles the field from there.
                If sourceType = OfficeInteractionBase.SourceType.Document Then
                    GetPartValue(mergeFieldData, Document.PartList, sourceType)
                End If
                If sourceType = OfficeInteractionBase.SourceType.File Then
                    GetPartValue(mergeFieldData, ModelFile.PartList, sourceType)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Formats an identity value for display. A hyphen is added only for IdentityType.SIN when
        ''' the string has more than 7 characters. A 12-character value gets the hyphen after its
        ''' 8th character, so "123456789012" becomes "12345678-9012". Other lengths from 8 up get it
        ''' after the 6th, so "1234567890" becomes "123456-7890".
        ''' </summary>
        Private Function GetCorrectIdentityString(identityType As IdentityType, identityString As String) As String
            ' Every branch below assigns this variable, so the Return never sees it unset.
            Dim resultIdentityString As String
            If identityType = IdentityType.SIN AndAlso Not String.IsNullOrEmpty(identityString) AndAlso identityString.Length > 7 Then
                If identityString.Length = 12 Then
                    resultIdentityString = identityString.Insert(8, "-")
                Else
                    resultIdentityString = identityString.Insert(6, "-")
                End If
            Else
                ' Non-SIN types, empty values and values of 7 characters or fewer are returned
                ' unchanged. This includes Nothing.
                resultIdentityString = identityString
            End If
            Return resultIdentityString
        End Function

    End Class

End Namespace
