' Resolves one built-in merge field to text and stores it on the MergeFieldData it is given.
' FillBuiltInMergeField reads the field's enum value once and walks a long ElseIf chain. Each
' branch pulls from one source: the current document (_Document or the Document property), the
' model file (ModelFile), the provider's current user, or the Contact. Most branches call SetValue
' with MergeValueType.Normal, while dates, integers, parties, identities, alias e-mail, phone and
' address fields go to helper methods of this class. When the source object is missing, most
' branches write nothing and leave the field as it was; any field matched by no branch is handed
' to FillBuiltMergeFieldWithParentFileData.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common
Imports GartaNia.Fundamentals.Currencies
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.HierachyItems.Taxonomy
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Merge
  Partial Public Class OfficeInteraction
    Inherits OfficeInteractionBase

#Region "Merge builtin fields, mostly simple text data"
    ''' <summary>
    ''' Fills mergeFieldData for its BuiltInField by running only the first ElseIf branch whose test
    ''' matches. actionType is read only by the Document_Version branch, to predict the version a
    ''' check-out will produce. sourceType is read only by the Shared_UserIdentity branch, which
    ''' forwards it to MergeIdentityString. Nothing is returned: the result is whatever SetValue, or
    ''' a helper, wrote onto mergeFieldData. If the needed document, file, user or contact is
    ''' Nothing, most branches skip SetValue, so a caller that needs a blank must clear the field
    ''' before calling.
    ''' </summary>
    Private Sub FillBuiltInMergeField(ByVal mergeFieldData As MergeFieldData, ByVal actionType As ActionType, ByVal sourceType As SourceType)
      ' The field id is read once into a local, and every branch below compares against this copy.
      Dim builtInField As MicrosoftOfficeProperty.GartaniaBuiltInField = mergeFieldData.BuiltInField

      '************************************************
      '*
      '* Begin of Document/Template Fields
      '*
      '************************************************
      If (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Title) Then
        ' A document field with no document writes nothing, and the merge field keeps whatever
        ' value it already had.
        If _Document IsNot Nothing Then
          mergeFieldData.SetValue(_Document.Title, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_HasAttachment) Then
        If (_Document IsNot Nothing) Then
          ' HasAttachment becomes the label text for yes or no, fetched through Label.GetLabel by
          ' key, rather than a Boolean string such as "True".
          If Me.Document.HasAttachment Then
            mergeFieldData.SetValue(GartaNia.Fundamentals.Label.GetLabel("@general_yes"), MergeValueType.Normal)
          Else
            mergeFieldData.SetValue(GartaNia.Fundamentals.Label.GetLabel("@general_no"), MergeValueType.Normal)
          End If
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Number) Then
        If _Document IsNot Nothing Then
          mergeFieldData.SetValue(_Document.Number, MergeValueType.Normal)
        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_OrganizationUnit Then
        'Document object is NULL, compare by File-object
        If _Document IsNot Nothing Then
          ' When a document exists, the organization unit comes from the file returned by
          ' File(True, False, False, False), and that call is made again to read NearestOUName. If
          ' the document has no such file, the field stays unset, and the code does not fall back
          ' to ModelFile in that case.
          If _Document.File(True, False, False, False) IsNot Nothing Then
            mergeFieldData.SetValue(_Document.File(True, False, False, False).NearestOUName, MergeValueType.Normal)
          End If

        ElseIf ModelFile IsNot Nothing Then
          ' The ModelFile fallback is reached only when _Document itself is Nothing, which lets a
          ' file-only merge still fill this document field.
          mergeFieldData.SetValue(ModelFile.NearestOUName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentStore) Then
        ' Both the document and its DocumentStore must exist, because the store's Name is the
        ' value written.
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.DocumentStore IsNot Nothing) Then
          mergeFieldData.SetValue(Me.Document.DocumentStore.Name, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentType) Then
        ' DocumentType is read with True both for the null test and for the Name read, so the two
        ' calls use the same argument.
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.DocumentType(True) IsNot Nothing) Then
          mergeFieldData.SetValue(Me.Document.DocumentType(True).Name, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentTemplate) _
         OrElse (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentTemplateDesign) Then
        ' Document_DocumentTemplate and Document_DocumentTemplateDesign share this branch, and
        ' both write the template's Title. A document without a Template leaves the field unset.
        If (_Document IsNot Nothing) AndAlso (Me.Document.Template IsNot Nothing) Then
          mergeFieldData.SetValue(Me.Document.Template.Title, MergeValueType.Normal)

        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentTemplateNumber Then
        ' The template number is written only when a Template is attached to the document.
        If (Document IsNot Nothing) AndAlso (Me.Document.Template IsNot Nothing) Then
          mergeFieldData.SetValue(Me.Document.Template.Number, MergeValueType.Normal)
        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentTemplateVersion Then
        ' TemplateVersion is read directly from the document and does not depend on whether a
        ' Template object is loaded.
        If _Document IsNot Nothing Then
          mergeFieldData.SetValue(_Document.TemplateVersion, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Created) Then
        If (_Document IsNot Nothing) Then
          ' Formatting of the creation date is left to FillBuiltInMergeField_Date, which also gets
          ' NewDocumentDesign so it can use the document design's date settings.
          FillBuiltInMergeField_Date(mergeFieldData, NewDocumentDesign, _Document.Created)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedBy) Then
        If (_Document IsNot Nothing) Then
          ' This writes the display name stored on the document as CreatedBy_DisplayName.
          ' Document_CreatedByAccountName further down reads the DisplayName of the CreatedByUser
          ' object instead.
          mergeFieldData.SetValue(_Document.CreatedBy_DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEdited) Then
        If (_Document IsNot Nothing) Then
          ' Same date handling as Document_Created, with the LastEdited timestamp of the document.
          FillBuiltInMergeField_Date(mergeFieldData, NewDocumentDesign, _Document.LastEdited)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedBy) Then
        If (_Document IsNot Nothing) Then
          ' Uses the stored LastEditedBy_DisplayName text, so no user object has to be loaded.
          mergeFieldData.SetValue(_Document.LastEditedBy_DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByAccount) Then
        ' The account comes from the LastEditedByUser object, so a document whose last editor
        ' cannot be resolved to a user leaves this field unset.
        If Me.Document IsNot Nothing AndAlso Me.Document.LastEditedByUser IsNot Nothing Then
          mergeFieldData.SetValue(Me.Document.LastEditedByUser.Account, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedTime) Then
        If (_Document IsNot Nothing) Then
          ' The creation timestamp is shifted by GartaNiaDate.AddLocalOffsetHours using the summer
          ' and winter offsets, and then only the short time part is kept, in the current
          ' culture's short time format.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(_Document.Created, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedTime) Then
        If (_Document IsNot Nothing) Then
          ' Same offset-then-format step as Document_CreatedTime, applied to LastEdited.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(_Document.LastEdited, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedAsDateObject) Then
        If (_Document IsNot Nothing) Then
          ' Despite the AsDateObject name, the value written is the short date string of the
          ' offset-adjusted creation time. It is text in the current culture's format, not a date
          ' value.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(_Document.Created, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortDateString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedAsDateObject) Then
        If (_Document IsNot Nothing) Then
          ' Mirror of Document_CreatedAsDateObject for LastEdited: the offset is applied, then the
          ' timestamp is rendered with ToShortDateString.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(_Document.LastEdited, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortDateString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Description) Then
        If (_Document IsNot Nothing) Then
          ' Description is copied as is. A Nothing description is passed straight to SetValue.
          mergeFieldData.SetValue(_Document.Description, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Journal) Then
        ' JournalItems(True) is tested for Nothing before the loop, so a document without a
        ' journal list writes nothing at all rather than an empty string.
        If (_Document IsNot Nothing) AndAlso (_Document.JournalItems(True) IsNot Nothing) Then
          Dim currentValue As String = String.Empty
          ' Each taxonomy item's DisplayName is appended followed by a comma and a space. For
          ' items "A" and "B" the value becomes "A, B, ", and an empty list produces an empty
          ' string.
          For Each aTaxonomyItem As GartaNia.Fundamentals.Model.HierachyItems.Taxonomy.Item In _Document.JournalItems(True)
            currentValue += aTaxonomyItem.DisplayName + ", "
          Next

          mergeFieldData.SetValue(currentValue, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Location) Then
        If (_Document IsNot Nothing) Then
          Dim newValue As String = String.Empty
          ' Builds the location by appending each PathElement name followed by " \ ". A path of
          ' Root then Contracts gives "Root \ Contracts \ ", and an empty path gives an empty
          ' string.
          For Each aPathElement As PathElement In _Document.Path()
            newValue += aPathElement.Name + " \ "
          Next

          mergeFieldData.SetValue(newValue, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Version) Then
        If (_Document IsNot Nothing) Then
          ' A minor check-out shows the version it will create by adding one to the minor number.
          ' With a latest version of 2.3 this writes "2.4". The repeated ToString calls leave the
          ' text unchanged.
          If (actionType = ActionType.MinorCheckOut) Then
            mergeFieldData.SetValue(_Document.LatestVersion.MajorVersion.ToString + "." + (_Document.LatestVersion.MinorVersion + 1).ToString.ToString, MergeValueType.Normal)
          ElseIf (actionType = ActionType.MajorCheckOut) Then
            ' A major check-out shows the next major version with a zero minor number, so a latest
            ' version of 2.3 writes "3.0".
            mergeFieldData.SetValue((_Document.LatestVersion.MajorVersion + 1).ToString + ".0".ToString, MergeValueType.Normal)
          Else
            ' Any other action writes the latest version unchanged, so 2.3 stays "2.3".
            mergeFieldData.SetValue(_Document.LatestVersion.MajorVersion.ToString + "." + _Document.LatestVersion.MinorVersion.ToString.ToString, MergeValueType.Normal)
          End If
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_MajorVersion) Then
        If (_Document IsNot Nothing) Then
          ' Only the major number is used and ".0" is appended, so a latest version of 2.3 writes
          ' "2.0" whatever the action type.
          mergeFieldData.SetValue(_Document.LatestVersion.MajorVersion.ToString + ".0", MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DocumentTypeDesign) Then
        ' Document_DocumentTypeDesign writes the same DocumentType(True).Name as
        ' Document_DocumentType. The null test checks the _Document field, while the reads go
        ' through the Document property.
        If (_Document IsNot Nothing) AndAlso (Me.Document.DocumentType(True) IsNot Nothing) Then
          mergeFieldData.SetValue(Me.Document.DocumentType(True).Name, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Summary) Then
        If (_Document IsNot Nothing) Then
          mergeFieldData.SetValue(_Document.Summary, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Status) Then
        If (_Document IsNot Nothing) Then
          ' The status is turned into text through this class's default indexed property, called
          ' with the document's Status.
          mergeFieldData.SetValue(Me(_Document.Status), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_AttachmentCount) Then
        If (_Document IsNot Nothing) Then
          ' Formatting of the attachment count is handed to FillBuiltInMergeField_Integer. The
          ' guard tests _Document, while the count is read through the Document property.
          Me.FillBuiltInMergeField_Integer(mergeFieldData, Document.AttachmentCount)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Published) Then
        If (_Document IsNot Nothing) Then
          ' Publishing date uses the same date helper and document design as the other document
          ' dates.
          FillBuiltInMergeField_Date(mergeFieldData, NewDocumentDesign, _Document.Published)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_PublishedBy) Then
        If (_Document IsNot Nothing) Then
          ' Publisher name comes from the stored PublishedBy_DisplayName text.
          mergeFieldData.SetValue(_Document.PublishedBy_DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_BuiltInPartiesField) Then
        If _Document IsNot Nothing Then
          ' GetBuilInPartiesString builds the parties text from the document's PartList and
          ' receives mergeFieldData as well. The string it returns is stored as a Normal value.
          mergeFieldData.SetValue(Me.GetBuilInPartiesString(mergeFieldData, Document.PartList), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Shared_UserIdentity) Then
        ' The user identity field does not depend on a document or file. It is filled by
        ' MergeIdentityString, which is the only consumer of sourceType in this method.
        MergeIdentityString(mergeFieldData, sourceType)
        '************************************************
        '*
        '* End of Document/Template Fields
        '*
        '* Begin of File/Template_File Fields
        '*
        '************************************************
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Title) Then
        ' File fields read ModelFile. A Nothing ModelFile leaves each of these fields unset, apart
        ' from the report fields further down, which write an empty string.
        If ModelFile IsNot Nothing Then
          mergeFieldData.SetValue(ModelFile.Title, MergeValueType.Normal)
        End If

      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_TitleWithNumber) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.FileType() IsNot Nothing Then
          ' OUItemNameFormatter.GetFileName merges title and number using the file type's
          ' DisplayNamePattern. That is why FileType() must be non-null here even though only
          ' title and number are the file's own data.
          mergeFieldData.SetValue(HierachyItems.Organization.OUItemNameFormatter.GetFileName(ModelFile.Title, ModelFile.Number, ModelFile.FileType().DisplayNamePattern), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Number) Then
        If ModelFile IsNot Nothing Then
          mergeFieldData.SetValue(ModelFile.Number, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Created) Then
        If ModelFile IsNot Nothing Then
          ' File dates pass NewFileDesign rather than the document design, so the file design's
          ' date settings apply.
          FillBuiltInMergeField_Date(mergeFieldData, NewFileDesign, ModelFile.Created)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_FinishedDate) Then
        If ModelFile IsNot Nothing Then
          ' FinishDate goes through the date helper unchanged. The DateTime.MinValue test of
          ' File_FinishedTime is not applied here.
          FillBuiltInMergeField_Date(mergeFieldData, NewFileDesign, ModelFile.FinishDate)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_FinishedTime) Then
        If ModelFile IsNot Nothing Then
          ' A FinishDate still at DateTime.MinValue is treated as not finished and yields an empty
          ' string. Any later value is offset-adjusted and written as a short time.
          If ModelFile.FinishDate > DateTime.MinValue Then
            mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(ModelFile.FinishDate, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString, MergeValueType.Normal)
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByIdentity) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' This is the only SetValue call in this method that passes MergeValueType.Identity. The
          ' value written is the creator's UserId, not a display text.
          mergeFieldData.SetValue(ModelFile.CreatedBy.UserId, MergeValueType.Identity)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedBy) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          mergeFieldData.SetValue(ModelFile.CreatedBy.DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByEMail) Then
        ' Each link of the chain is checked, from file to creator to PrimaryEmailAddress, before
        ' Address is read. A creator without a primary e-mail leaves the field unset.
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryEmailAddress IsNot Nothing Then
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryEmailAddress.Address, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByEMailAlias) Then
        If ModelFile IsNot Nothing Then
          ' Alias e-mail fields pick the address by mergeFieldData.AliasType inside
          ' FillBuiltInMergeFieldWithEMail. CreatedBy is passed without its own null check, so the
          ' helper decides what a missing creator yields.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelFile.CreatedBy, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByPhone) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryPhoneNumber IsNot Nothing Then
          ' The phone number comes from PrimaryPhoneNumber only when the creator has one.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByPhoneAlias) Then
        If ModelFile IsNot Nothing Then
          ' Phone alias fields let FillBuiltInMergeFieldWithPhone choose the number by AliasType,
          ' and the creator is passed unchecked.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelFile.CreatedBy, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByAddress) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryAddress IsNot Nothing Then
          ' The creator's address fields all require PrimaryAddress. This branch writes its Street
          ' part.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryAddress.Street, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByZipCode) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryAddress IsNot Nothing Then
          ' ZipCode of the creator's primary address, under the same three-level guard.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryAddress.ZipCode, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByCity) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryAddress IsNot Nothing Then
          ' City of the creator's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryAddress.City, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByRegion) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryAddress IsNot Nothing Then
          ' Region of the creator's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryAddress.Region, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByCountry) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.PrimaryAddress IsNot Nothing Then
          ' Country of the creator's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.PrimaryAddress.Country, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByAddressAlias) Then
        If ModelFile IsNot Nothing Then
          ' Address alias fields pass both AliasType and the field's PartTableId() to
          ' FillWithAddressOtherType, which selects and writes the address.
          FillWithAddressOtherType(mergeFieldData, ModelFile.CreatedBy, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByInitials) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' The creator profile fields from here on need only ModelFile and CreatedBy, and each
          ' copies one property of the user object.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByInitials) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing Then
          ' Initials come from LastEditedBy, so this branch checks that user instead of the
          ' creator.
          mergeFieldData.SetValue(ModelFile.LastEditedBy.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByAccount) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Account of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Account, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByDomain) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Domain of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Domain, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByFirstname) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' First name of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.FirstName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByLastname) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Last name of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.LastName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByDescription) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Description of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Description, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByOffice) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Office of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Office, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByTitle) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Title of the file's creator, which is unrelated to the file's own Title.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Title, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByDepartment) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Department of the file's creator.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Department, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByCompany) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' Company is called as a method here, and its result is written without a null test.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Company(), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManager) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Manager fields add a fourth guard on CreatedBy.Manager. With no manager, each of them
          ' leaves its field unset.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerEMail) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryEmailAddress IsNot Nothing Then
          ' The manager's e-mail additionally needs PrimaryEmailAddress before Address is read.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryEmailAddress.Address, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerEMailAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing Then
          ' CreatedBy is checked here, but Manager is not. The manager, possibly Nothing, goes
          ' straight to FillBuiltInMergeFieldWithEMail.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelFile.CreatedBy.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerPhone) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryPhoneNumber IsNot Nothing Then
          ' The manager's phone additionally needs PrimaryPhoneNumber.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerPhoneAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' In contrast to the e-mail alias above, this branch requires a Manager before calling
          ' the phone helper.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelFile.CreatedBy.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerAddress) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
          ' The manager's address parts all need PrimaryAddress. This branch writes the Street.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryAddress.Street, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerZipCode) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
          ' ZipCode of the manager's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryAddress.ZipCode, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerCity) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
          ' City of the manager's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryAddress.City, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerRegion) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
          ' Region of the manager's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryAddress.Region, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerCountry) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing AndAlso ModelFile.CreatedBy.Manager.PrimaryAddress IsNot Nothing Then
          ' Country of the manager's primary address.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.PrimaryAddress.Country, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerAddressAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' The manager's address alias follows the same AliasType and PartTableId path as the
          ' creator's.
          FillWithAddressOtherType(mergeFieldData, ModelFile.CreatedBy.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerInitials) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Initials of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByManagerInitials) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing AndAlso ModelFile.LastEditedBy.Manager IsNot Nothing Then
          ' This branch follows LastEditedBy to its Manager, not the creator.
          mergeFieldData.SetValue(ModelFile.LastEditedBy.Manager.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerAccount) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Account of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Account, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerDomain) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Domain of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Domain, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerFirstname) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' First name of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.FirstName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerLastname) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Last name of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.LastName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerDescription) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Description of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Description, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerOffice) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Office of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Office, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerTitle) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Title of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Title, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerDepartment) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Department of the creator's manager.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Department, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedByManagerCompany) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.CreatedBy IsNot Nothing AndAlso ModelFile.CreatedBy.Manager IsNot Nothing Then
          ' Company is read as a property of the manager and written without a null test.
          mergeFieldData.SetValue(ModelFile.CreatedBy.Manager.Company, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEdited) Then
        If ModelFile IsNot Nothing Then
          ' Last edited date of the file, formatted by the date helper with the file design.
          FillBuiltInMergeField_Date(mergeFieldData, NewFileDesign, ModelFile.LastEdited)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedBy) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing Then
          ' Display name of the last editor, taken from the user object rather than from stored
          ' text.
          mergeFieldData.SetValue(ModelFile.LastEditedBy.DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByAccount) Then
        If ModelFile IsNot Nothing Then
          If ModelFile.LastEditedBy IsNot Nothing Then
            ' The nested If has the same effect as a single AndAlso guard: no editor means no
            ' value is written.
            mergeFieldData.SetValue(ModelFile.LastEditedBy.Account, MergeValueType.Normal)
          End If
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByAddressAlias) Then
        If ModelFile IsNot Nothing Then
          ' Last-editor alias fields pass LastEditedBy without a null check, leaving a missing
          ' editor to the helper.
          FillWithAddressOtherType(mergeFieldData, ModelFile.LastEditedBy, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByEMailAlias) Then
        If ModelFile IsNot Nothing Then
          ' E-mail alias of the last editor, chosen by AliasType.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelFile.LastEditedBy, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByPhoneAlias) Then
        If ModelFile IsNot Nothing Then
          ' Phone alias of the last editor, chosen by AliasType.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelFile.LastEditedBy, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByManagerAddressAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing AndAlso ModelFile.LastEditedBy.Manager IsNot Nothing Then
          ' The manager variants of the last-editor aliases check both LastEditedBy and Manager
          ' before calling the helper.
          FillWithAddressOtherType(mergeFieldData, ModelFile.LastEditedBy.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByManagerEMailAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing AndAlso ModelFile.LastEditedBy.Manager IsNot Nothing Then
          ' E-mail alias of the last editor's manager.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, ModelFile.LastEditedBy.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedByManagerPhoneAlias) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.LastEditedBy IsNot Nothing AndAlso ModelFile.LastEditedBy.Manager IsNot Nothing Then
          ' Phone alias of the last editor's manager.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, ModelFile.LastEditedBy.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_CreatedTime) Then
        If ModelFile IsNot Nothing Then
          ' Creation time is offset-adjusted and shortened to a time string. Unlike
          ' File_FinishedTime, no DateTime.MinValue test is made.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(ModelFile.Created, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_LastEditedTime) Then
        If ModelFile IsNot Nothing Then
          ' Last edited time uses the same offset and short-time formatting.
          mergeFieldData.SetValue(GartaNiaDate.AddLocalOffsetHours(ModelFile.LastEdited, LocalOffsetHoursSummer, LocalOffsetHoursWinter).ToShortTimeString, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Location) Then
        If ModelFile IsNot Nothing Then
          Dim newValue As String = String.Empty
          ' Same " \ " joining as Document_Location, applied to the file's Path(). Root then Cases
          ' gives "Root \ Cases \ ".
          For Each aPathElement As PathElement In ModelFile.Path()
            newValue += aPathElement.Name + " \ "
          Next

          mergeFieldData.SetValue(newValue, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Summary) Then
        If ModelFile IsNot Nothing Then
          ' Summary is copied as is.
          mergeFieldData.SetValue(ModelFile.Summary, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_FileType) Then
        If ModelFile IsNot Nothing AndAlso ModelFile.FileType IsNot Nothing Then
          ' FileType is read without parentheses here. That is the same member as FileType() in
          ' File_TitleWithNumber.
          mergeFieldData.SetValue(ModelFile.FileType.Name, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_DocumentCount) Then
        If ModelFile IsNot Nothing Then
          ' Formatting of the document count is handed to the integer helper.
          Me.FillBuiltInMergeField_Integer(mergeFieldData, ModelFile.DocumentCount)
        End If
        '
        ' Report handling
        '
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Status) Then
        If ModelFile IsNot Nothing Then
          ' FileStatusName turns the file's Status into the text written.
          mergeFieldData.SetValue(FileStatusName(ModelFile.Status), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_FolderStructure) Then
        If ModelFile IsNot Nothing Then
          ' Report fields produce content only when CreateReportOnProjectMode is set, and write an
          ' empty string otherwise. A missing ModelFile also writes an empty string. If the loader
          ' returns Nothing, no value is written.
          If Me.CreateReportOnProjectMode Then
            ' The folder structure is loaded through Provider by the file's Id, then flattened
            ' into a single string by BuildStructureOutput.
            Dim aFileFolderStructure As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadStructure(Me.Provider, ModelFile.Id)
            If aFileFolderStructure IsNot Nothing Then
              Dim treeOutput As String = FileReportObject.BuildStructureOutput(aFileFolderStructure)

              mergeFieldData.SetValue(treeOutput, MergeValueType.Normal)
            End If
          Else
            ' Outside report mode the field is blanked explicitly, not left with its earlier
            ' value.
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Currency) Then
        ' A CurrencyId of zero or less is treated as no currency, and nothing is written.
        If (ModelFile IsNot Nothing) AndAlso (ModelFile.CurrencyId > 0) Then
          ' The display form defaults to code plus name. It changes only when the file design
          ' holds a currency control.
          Dim currencyPartNameToShow As Model.Designer.BuiltInControl.CurrencyDisplayNameType = BuiltInControl.CurrencyDisplayNameType.CurrencyCodeAndName
          ' The currency is loaded by id. If it is missing or has an empty CurrencyCode, the field
          ' stays unset.
          Dim currency = Model.Currency.Currency.LoadById(Me.Provider, ModelFile.CurrencyId)
          If (currency IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(currency.CurrencyCode)) Then
            ' The Currency built-in control of NewFileDesign supplies CurrencyPartNameToShow, so
            ' the design decides whether code, name or both appear.
            Dim builtInControlCurrency As Model.Designer.BuiltInControl = Me.GetBuiltInControl(GartaNia.Fundamentals.Enums.Designer.BuiltInField.Currency, NewFileDesign)
            If builtInControlCurrency IsNot Nothing Then
              currencyPartNameToShow = builtInControlCurrency.CurrencyPartNameToShow
            End If
            ' DisplayName renders the loaded currency in the chosen form, and that text is the
            ' merged value.
            Dim val As String = currency.DisplayName(currencyPartNameToShow)
            mergeFieldData.SetValue(val, MergeValueType.Normal)
          End If
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_AllDocuments) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            ' All documents of the file are loaded by file Id. The output builder gets the summer
            ' and winter offsets so it can adjust the times it prints.
            Dim allDocuments As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadDocuments(Me.Provider, ModelFile.Id)
            If allDocuments IsNot Nothing Then
              Dim displayValue As String = FileReportObject.BuildDocumentsOutput(allDocuments, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
              mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
            End If
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_AllNotes) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            ' All notes of the file are loaded and rendered with the same offsets. The guard and
            ' blanking rules match the other report fields.
            Dim notes As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadAllNotes(Me.Provider, ModelFile.Id)
            If notes IsNot Nothing Then
              Dim displayValue As String = FileReportObject.BuildAllNotesOutput(notes, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
              mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
            End If
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_DocumentsNotes) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            ' Only document notes are loaded here, using the separate LoadDocumentNotes and
            ' BuildDocumentNotesOutput pair.
            Dim notes As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadDocumentNotes(Me.Provider, ModelFile.Id)
            If notes IsNot Nothing Then
              Dim displayValue As String = FileReportObject.BuildDocumentNotesOutput(notes, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
              mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
            End If
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_FilesFolderNotes) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            ' Notes on files and folders use their own loader and builder, and follow the same
            ' offset and empty-string rules.
            Dim notes As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadFileFolderNotes(Me.Provider, ModelFile.Id)
            If notes IsNot Nothing Then
              Dim displayValue As String = FileReportObject.BuildFileFolderNotesOutput(notes, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
              mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
            End If
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_JournalItems) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            Dim displayValue As String = String.Empty
            ' Each journal entry becomes one line made of Alias, "; (", DisplayName, "); ", Path
            ' and CRLF. An entry with alias K1, name Contracts and path P adds "K1; (Contracts);
            ' P" plus a line break.
            For Each aJournalEntry As Item In ModelFile.JournalItems(True)
              displayValue += aJournalEntry.Alias + "; (" + aJournalEntry.DisplayName + "); " + aJournalEntry.Path + vbCrLf
            Next
            mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Tasks) Then
        If ModelFile IsNot Nothing Then
          If Me.CreateReportOnProjectMode Then
            ' Tasks are loaded by file Id and rendered by BuildTasksOutput with the same time
            ' offsets.
            Dim tasks As GartaNiaObjectList(Of FileReportObject) = FileReportObject.LoadTasks(Me.Provider, ModelFile.Id)
            If tasks IsNot Nothing Then
              Dim displayValue As String = FileReportObject.BuildTasksOutput(tasks, LocalOffsetHoursSummer, LocalOffsetHoursWinter)
              mergeFieldData.SetValue(displayValue, MergeValueType.Normal)
            End If
          Else
            mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
          End If
        Else
          mergeFieldData.SetValue(String.Empty, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_BuiltInPartiesField) Then
        If ModelFile IsNot Nothing Then
          ' Parties text for the file comes from the same GetBuilInPartiesString helper as for
          ' documents, fed with the file's PartList.
          mergeFieldData.SetValue(Me.GetBuilInPartiesString(mergeFieldData, ModelFile.PartList), MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.File_Description) Then
        If ModelFile IsNot Nothing Then
          ' File description is copied as is.
          mergeFieldData.SetValue(ModelFile.Description, MergeValueType.Normal)
        End If
        '************************************************
        '*
        '* Begin of Document fields
        '*
        '************************************************
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountName) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' This writes the DisplayName of the CreatedByUser object. It needs that user to be
          ' resolvable, unlike Document_CreatedBy, which uses stored text.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.DisplayName, MergeValueType.Normal)
        End If

      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountEmail) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryEmailAddress IsNot Nothing) Then
          ' The creator's e-mail needs the document, its CreatedByUser and a PrimaryEmailAddress.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryEmailAddress.Address, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountPhone) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryPhoneNumber IsNot Nothing) Then
          ' The creator's phone needs a PrimaryPhoneNumber.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountAddress) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryAddress IsNot Nothing) Then
          ' The creator's address parts need PrimaryAddress. This branch writes the Street.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryAddress.Street, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountZip) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryAddress IsNot Nothing) Then
          ' ZipCode of the document creator's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryAddress.ZipCode, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountCity) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryAddress IsNot Nothing) Then
          ' City of the document creator's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryAddress.City, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountRegion) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryAddress IsNot Nothing) Then
          ' Region of the document creator's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryAddress.Region, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountCountry) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.PrimaryAddress IsNot Nothing) Then
          ' Country of the document creator's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.PrimaryAddress.Country, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountInitials) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Initials of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByAccountInitials) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.LastEditedByUser IsNot Nothing Then
          ' Initials of the document's last editor, read from LastEditedByUser.
          mergeFieldData.SetValue(Me.Document.LastEditedByUser.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountAccount) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Account of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Account, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountDomain) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Domain of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Domain, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountFirstname) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' First name of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.FirstName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountLastname) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Last name of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.LastName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountDescription) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Description of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Description, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountOffice) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Office of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Office, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountTitle) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Title of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Title, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountDepartment) Then
        If Me.Document IsNot Nothing AndAlso Me.Document.CreatedByUser IsNot Nothing Then
          ' Department of the document's creator.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Department, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountCompany) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Company IsNot Nothing) Then
          ' Company is tested for Nothing before it is written, unlike the matching file branch.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Company, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerName) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Document manager fields add a guard on CreatedByUser.Manager. With no manager, each of
          ' them leaves its field unset.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.DisplayName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerEmail) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryEmailAddress IsNot Nothing) Then
          ' The manager's e-mail needs PrimaryEmailAddress.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryEmailAddress.Address, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerPhone) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryPhoneNumber IsNot Nothing) Then
          ' The manager's phone needs PrimaryPhoneNumber.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryPhoneNumber.PhoneNumber, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerAddress) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing) Then
          ' The manager's address parts need PrimaryAddress. This branch writes the Street.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryAddress.Street, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerZip) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing) Then
          ' ZipCode of the creator's manager's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryAddress.ZipCode, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerCity) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing) Then
          ' City of the creator's manager's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryAddress.City, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerRegion) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing) Then
          ' Region of the creator's manager's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryAddress.Region, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerCountry) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager.PrimaryAddress IsNot Nothing) Then
          ' Country of the creator's manager's primary address.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.PrimaryAddress.Country, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerInitials) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Initials of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByAccountManagerInitials) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.LastEditedByUser IsNot Nothing) AndAlso (Me.Document.LastEditedByUser.Manager IsNot Nothing) Then
          ' Initials of the last editor's manager.
          mergeFieldData.SetValue(Me.Document.LastEditedByUser.Manager.Initials, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerAccount) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Account of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Account, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerDomain) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Domain of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Domain, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerFirstname) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' First name of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.FirstName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerLastname) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Last name of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.LastName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerDescription) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Description of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Description, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerOffice) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Office of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Office, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerTitle) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Title of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Title, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerDepartment) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Department of the creator's manager.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Department, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAccountManagerCompany) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Company of the creator's manager, written without its own null test.
          mergeFieldData.SetValue(Me.Document.CreatedByUser.Manager.Company, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByAddress) Then
        If Me.Document IsNot Nothing Then
          ' Document_CreatedByAddress goes through the alias address helper with AliasType and
          ' PartTableId. Document_CreatedByAccountAddress, by contrast, writes the primary Street
          ' directly. CreatedByUser is passed unchecked.
          FillWithAddressOtherType(mergeFieldData, Me.Document.CreatedByUser, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByManagerAddress) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' The manager's alias address is written only when the creator and the manager are both
          ' present.
          FillWithAddressOtherType(mergeFieldData, Me.Document.CreatedByUser.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByAddress) Then
        If Me.Document IsNot Nothing Then
          ' Alias address of the last editor, passed without a null check on LastEditedByUser.
          FillWithAddressOtherType(mergeFieldData, Me.Document.LastEditedByUser, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByManagerAddress) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.LastEditedByUser IsNot Nothing) AndAlso (Me.Document.LastEditedByUser.Manager IsNot Nothing) Then
          ' Alias address of the last editor's manager, guarded down to Manager.
          FillWithAddressOtherType(mergeFieldData, Me.Document.LastEditedByUser.Manager, mergeFieldData.AliasType, mergeFieldData.PartTableId())
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByPhone) Then
        If Me.Document IsNot Nothing Then
          ' Document_CreatedByPhone picks a number by AliasType through the phone helper.
          ' Document_CreatedByAccountPhone reads PrimaryPhoneNumber instead.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, Me.Document.CreatedByUser, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByManagerPhone) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Alias phone of the creator's manager.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, Me.Document.CreatedByUser.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByPhone) Then
        If Me.Document IsNot Nothing Then
          ' Alias phone of the last editor, passed unchecked.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, Me.Document.LastEditedByUser, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByManagerPhone) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.LastEditedByUser IsNot Nothing) AndAlso (Me.Document.LastEditedByUser.Manager IsNot Nothing) Then
          ' Alias phone of the last editor's manager.
          FillBuiltInMergeFieldWithPhone(mergeFieldData, Me.Document.LastEditedByUser.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByEMail) Then
        If Me.Document IsNot Nothing Then
          ' Document_CreatedByEMail resolves the address by AliasType. The primary address is what
          ' Document_CreatedByAccountEmail uses.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, Me.Document.CreatedByUser, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedByManagerEMail) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CreatedByUser IsNot Nothing) AndAlso (Me.Document.CreatedByUser.Manager IsNot Nothing) Then
          ' Alias e-mail of the creator's manager.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, Me.Document.CreatedByUser.Manager, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByEMail) Then
        If Me.Document IsNot Nothing Then
          ' Alias e-mail of the last editor, passed unchecked.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, Me.Document.LastEditedByUser, mergeFieldData.AliasType)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LastEditedByManagerEMail) Then
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.LastEditedByUser IsNot Nothing) AndAlso (Me.Document.LastEditedByUser.Manager IsNot Nothing) Then
          ' Alias e-mail of the last editor's manager.
          FillBuiltInMergeFieldWithEMail(mergeFieldData, Me.Document.LastEditedByUser.Manager, mergeFieldData.AliasType)
        End If
        '************************************************
        '*
        '* End of Document fields
        '*
        '************************************************
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Account) Then
        If Me.Provider.CurrentUser IsNot Nothing Then
          ' The Account field writes the signed-in user's UserName from Provider.CurrentUser,
          ' independent of any document or file.
          mergeFieldData.SetValue(Me.Provider.CurrentUser.UserName, MergeValueType.Normal)
        End If
      ElseIf (builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Document_OrganizationUnit) Then
        Dim theDocument As GartaNia.Fundamentals.Model.Document = CType(Me._Document, GartaNia.Fundamentals.Model.Document)
        If (theDocument IsNot Nothing) AndAlso
           (theDocument.File(True, False, False, False) IsNot Nothing) Then
          mergeFieldData.SetValue(theDocument.File(True, False, False, False).NearestOUName, MergeValueType.Normal)
        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.AccountWithAccountNameDisplay Then
        If Me.Provider.CurrentUser IsNot Nothing Then
          ' AccountWithAccountNameDisplay writes CurrentUser.Account instead of UserName, so the
          ' two account fields can produce different text for the same user.
          mergeFieldData.SetValue(Me.Provider.CurrentUser.Account, MergeValueType.Normal)
        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentModelCurrency Then
        ' The document currency follows the same steps as File_Currency: a positive id, a loaded
        ' currency with a code, and the display form taken from the Currency control of
        ' NewDocumentDesign when present.
        If (Me.Document IsNot Nothing) AndAlso (Me.Document.CurrencyId > 0) Then
          Dim currencyPartNameToShow As Model.Designer.BuiltInControl.CurrencyDisplayNameType = BuiltInControl.CurrencyDisplayNameType.CurrencyCodeAndName
          Dim currency = Model.Currency.Currency.LoadById(Me.Provider, Me.Document.CurrencyId)
          If (currency IsNot Nothing) AndAlso (Not String.IsNullOrEmpty(currency.CurrencyCode)) Then
            Dim builtInControlCurrency As Model.Designer.BuiltInControl = Me.GetBuiltInControl(GartaNia.Fundamentals.Enums.Designer.BuiltInField.Currency, NewDocumentDesign)
            If builtInControlCurrency IsNot Nothing Then
              currencyPartNameToShow = builtInControlCurrency.CurrencyPartNameToShow
            End If
            ' Without a Currency control in the document design, the code-and-name default set
            ' above is used.
            Dim val As String = currency.DisplayName(currencyPartNameToShow)
            mergeFieldData.SetValue(val, MergeValueType.Normal)
          End If
        End If
      ElseIf builtInField = MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_FirstOrganizationAddress Then
        ' This field is filled only when Contact is a Contact. The contact is converted to a Part,
        ' and the field's part type is set to that part's PartTableId before
        ' FillPrimaryAddressFromContact writes the address.
        If TypeOf (Me.Contact) Is Contact Then
          Dim theContact As Contact = DirectCast(Me.Contact, Contact)
          Dim thePart As Part.Part = theContact.ConvertContactToPart(Me.Provider, theContact, Nothing)
          mergeFieldData.SetPartType(thePart.PartTableId)
          FillPrimaryAddressFromContact(mergeFieldData, thePart)
        End If
      ElseIf (builtInField >= MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Alias) AndAlso (builtInField <= MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_MaximumValue) Then
        If TypeOf (Me.Contact) Is Contact Then
          ' A FieldExtractor over the Contact returns the system field value. DirectCast to String
          ' accepts Nothing but throws if the extractor returns a non-string object.
          Dim builtMegrgeFieldValue As String = DirectCast(New FieldExtractor(Provider, CType(Me.Contact, Contact), True, Nothing).GetSystemFieldValue(mergeFieldData.BuiltInField), String)
          mergeFieldData.SetValue(builtMegrgeFieldValue, MergeValueType.Normal)
        End If
        If TypeOf (Contact) Is Users.User Then
          ' When Contact is a User, the field id is first mapped with
          ' ConvertContactBuildInFiledToUser, because the user extractor expects its own field
          ' ids. If Contact is neither type, no value is written.
          Dim builtMegrgeFieldValue As String = DirectCast(New GartaNia.Fundamentals.Model.FieldExtractor(Provider, CType(Contact, Users.User), "", True, True).GetSystemFieldValue(ConvertContactBuildInFiledToUser(mergeFieldData.BuiltInField)), String)
          mergeFieldData.SetValue(builtMegrgeFieldValue, MergeValueType.Normal)
        End If
      Else
        ' Any field not matched above, such as parent-file fields, is handed to
        ' FillBuiltMergeFieldWithParentFileData.
        FillBuiltMergeFieldWithParentFileData(mergeFieldData)
      End If
      '************************************************
      '*
      '* End of File/Template_File Fields
      '*
      '************************************************
    End Sub
#End Region


  End Class
End Namespace
