' Works out which log action types can occur for a given set of table kinds. Each table kind has a
' fixed action array held in a shared read-only field. The lazily built TableIdToActions map links
' each TableId to its array, and GetTableIdLogActions merges the arrays for the requested ids into
' one array without duplicates. FilterActions is a pass-through applied to the document list when
' the map is built. RemoveItemFromArray is a separate helper that replaces a caller's array with a
' copy lacking one entry.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Public Class LogActionListHelper
    Private Shared CurrentLicense As Model.License.License

    ''' <summary>
    ''' Backing store for TableIdToActions; it stays Nothing until the property is first read.
    ''' </summary>
    Private Shared _TableIdToActions As Dictionary(Of TableId, Model.Log.LogEntry.ActionType())
    ''' <summary>
    ''' Maps each of the twenty supported table kinds to its action array. The arrays are shared
    ''' fields declared further down, but shared field initializers run before any shared member is
    ''' used, so by the time this getter runs every array is already filled.
    ''' </summary>
    Private Shared ReadOnly Property TableIdToActions As Dictionary(Of TableId, Model.Log.LogEntry.ActionType())
        Get
            ' The map is built on the first read and then reused. Every later call returns the
            ' same dictionary instance, so the arrays it holds are the field arrays themselves,
            ' not copies.
            If _TableIdToActions Is Nothing Then
                _TableIdToActions = New Dictionary(Of TableId, Model.Log.LogEntry.ActionType())
                ' Indexer assignment adds a key or overwrites it, so if a TableId were listed
                ' twice the later line's array would win.
                _TableIdToActions(TableId.OU) = OULogActions
                _TableIdToActions(TableId.File) = FileLogActions
                _TableIdToActions(TableId.OUFolder) = OUFolderLogActions
                _TableIdToActions(TableId.FileFolder) = FileFolderLogActions
                ' Only the document list is routed through FilterActions. Because that method
                ' returns its argument unchanged, this entry ends up holding the
                ' DocumentLogActions array itself.
                _TableIdToActions(TableId.Document) = FilterActions(DocumentLogActions)
                ' TemplateFolder is keyed to the plain template list; no other TableId maps to it.
                _TableIdToActions(TableId.TemplateFolder) = TemplateLogActions
                _TableIdToActions(TableId.Notification) = NotificationLogActions
                ' TableId.None still gets its own list of actions, so asking for None yields those
                ' entries rather than an empty result.
                _TableIdToActions(TableId.None) = NoneLogActions
                _TableIdToActions(TableId.AddressBook) = AddressBookLogActions
                _TableIdToActions(TableId.Person) = PersonLogAction
                _TableIdToActions(TableId.Company) = CompanyLogActions
                _TableIdToActions(TableId.User) = UserLogActions
                _TableIdToActions(TableId.ExplorerView) = ExplorerViewLogActions
                _TableIdToActions(TableId.Permission) = PermissionLogActions
                _TableIdToActions(TableId.FileType) = FileTypeLogActions
                _TableIdToActions(TableId.AgendaCommittee) = AgendaCommitteeLogActions
                _TableIdToActions(TableId.AgendaMeeting) = AgendaMeetingLogActions
                _TableIdToActions(TableId.AgendaItem) = AgendaItemLogActions
                _TableIdToActions(TableId.AutomaticDiscardingCode) = AutomaticDiscardingCodeLogActions
                _TableIdToActions(TableId.Setting) = SettingLogActions
            End If
            Return _TableIdToActions
        End Get
    End Property

    ''' <summary>
    ''' Thirteen actions shared by organisational units. OUFolder's list is this one without the two
    ''' attachment actions, and File's list is this one plus eight more.
    ''' </summary>
    Private Shared ReadOnly OULogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddAttachment, Model.Log.LogEntry.ActionType.RemoveAttachment, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted}

    ''' <summary>
    ''' Starts with the same thirteen actions as OU, then adds reference, commentary,
    ''' fundamental-marking and the three agenda-item actions, giving twenty-one.
    ''' </summary>
    Private Shared ReadOnly FileLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddAttachment, Model.Log.LogEntry.ActionType.RemoveAttachment, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.AddReference, Model.Log.LogEntry.ActionType.RemoveReference, Model.Log.LogEntry.ActionType.InsertCommentaries, Model.Log.LogEntry.ActionType.DetermineAsFundamental, Model.Log.LogEntry.ActionType.CancelAsFundamental, Model.Log.LogEntry.ActionType.CreateAgendaItem, Model.Log.LogEntry.ActionType.ChangeAgendaItem, Model.Log.LogEntry.ActionType.RemoveAgendaItem}


    ''' <summary>
    ''' The same as OU's list minus AddAttachment and RemoveAttachment, giving eleven entries.
    ''' </summary>
    Private Shared ReadOnly OUFolderLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted}

    ''' <summary>
    ''' Like OUFolder's list, but it adds ChangeFileNumber and DetermineAsAutomaticId, and it ends
    ''' with the reference and commentary actions that File also has.
    ''' </summary>
    Private Shared ReadOnly FileFolderLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.ChangeFileNumber, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.DetermineAsAutomaticId, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.AddReference, Model.Log.LogEntry.ActionType.RemoveReference, Model.Log.LogEntry.ActionType.InsertCommentaries}
    ''' <summary>
    ''' The largest list, holding content, workflow, signature, page-info and agenda-item actions.
    ''' Entries are matched by value, so their position here does not matter to
    ''' GetTableIdLogActions.
    ''' </summary>
    Private Shared ReadOnly DocumentLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.ChangeNote, Model.Log.LogEntry.ActionType.ReplaceMetadataTeamplate, Model.Log.LogEntry.ActionType.ReplaceContent, Model.Log.LogEntry.ActionType.ReplaceContentWithTemplate, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ChangeDiscardComment, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.ChangeFile, Model.Log.LogEntry.ActionType.ChangeStatus, Model.Log.LogEntry.ActionType.ChangeReferenceDocument, Model.Log.LogEntry.ActionType.AddWorkflow, Model.Log.LogEntry.ActionType.ChangeWorkflow, Model.Log.LogEntry.ActionType.RemoveWorkflow, Model.Log.LogEntry.ActionType.InsertFormData, Model.Log.LogEntry.ActionType.ChangeUserEnrichableField, Model.Log.LogEntry.ActionType.ChangeAuthorization, Model.Log.LogEntry.ActionType.ChangeDraftAllocation, Model.Log.LogEntry.ActionType.ChangeDocumentNotice, Model.Log.LogEntry.ActionType.ChangeNotification, Model.Log.LogEntry.ActionType.ChangeDocumentAddressee, Model.Log.LogEntry.ActionType.ChangeSubject, Model.Log.LogEntry.ActionType.DetermineAsAutomaticId, Model.Log.LogEntry.ActionType.AddLink, Model.Log.LogEntry.ActionType.RemoveLink, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.ChangeDocDeliveryDate, Model.Log.LogEntry.ActionType.ReceivableUserEnrichableFieldValueChanged, Model.Log.LogEntry.ActionType.ChangeDate, Model.Log.LogEntry.ActionType.ChangeDocCreationDate, Model.Log.LogEntry.ActionType.ChangelinkOU, Model.Log.LogEntry.ActionType.ChangelinkFile, Model.Log.LogEntry.ActionType.AddReference, Model.Log.LogEntry.ActionType.RemoveReference, Model.Log.LogEntry.ActionType.InsertCommentaries, Model.Log.LogEntry.ActionType.ChangeNoteVisibility, Model.Log.LogEntry.ActionType.ChangeCOntentInitialText, Model.Log.LogEntry.ActionType.ChangeSignatureWorkflow, Model.Log.LogEntry.ActionType.DetermineAsFundamental, Model.Log.LogEntry.ActionType.CancelAsFundamental, Model.Log.LogEntry.ActionType.ChangeSignaturePersonDataWorkflow, Model.Log.LogEntry.ActionType.ChangeSignatureWorkflowTemplate, Model.Log.LogEntry.ActionType.ChangeSignatureWorkflowRemind, Model.Log.LogEntry.ActionType.ChangeSignatureWorkflowEncryption, Model.Log.LogEntry.ActionType.ChangeMaskBorder, Model.Log.LogEntry.ActionType.ChangeSignatureVisibility, Model.Log.LogEntry.ActionType.ChangeSignatureProfile, Model.Log.LogEntry.ActionType.ReceivableSignerEnrichableFieldValueChanged, Model.Log.LogEntry.ActionType.ChangeWorkflowPrintShift, Model.Log.LogEntry.ActionType.ChangeWorkflowSignatureFieldDatas, Model.Log.LogEntry.ActionType.ChangeWorkflowRecipientOrder, Model.Log.LogEntry.ActionType.AddPageInfos, Model.Log.LogEntry.ActionType.ChangePagInfos, Model.Log.LogEntry.ActionType.PageInfosRemoved, Model.Log.LogEntry.ActionType.CreateAgendaItem, Model.Log.LogEntry.ActionType.ChangeAgendaItem, Model.Log.LogEntry.ActionType.RemoveAgendaItem}

    ''' <summary>
    ''' Template actions overlap heavily with the document ones. ChangeTemplateType and
    ''' MakeDocuments appear only here.
    ''' </summary>
    Private Shared ReadOnly TemplateLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.ChangeNote, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.ReplaceMetadataTeamplate, Model.Log.LogEntry.ActionType.ReplaceContent, Model.Log.LogEntry.ActionType.ReplaceContentWithTemplate, Model.Log.LogEntry.ActionType.ChangeFile, Model.Log.LogEntry.ActionType.ChangeStatus, Model.Log.LogEntry.ActionType.ChangeReferenceDocument, Model.Log.LogEntry.ActionType.AddWorkflow, Model.Log.LogEntry.ActionType.ChangeWorkflow, Model.Log.LogEntry.ActionType.RemoveWorkflow, Model.Log.LogEntry.ActionType.InsertFormData, Model.Log.LogEntry.ActionType.ChangeAuthorization, Model.Log.LogEntry.ActionType.ChangeNotification, Model.Log.LogEntry.ActionType.ChangeTemplateType, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.DetermineAsAutomaticId, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.MakeDocuments}
    Private Shared ReadOnly NotificationLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted}

    ''' <summary>
    ''' Holds the actions logged under TableId.None, such as scan, OCR, listing and descriptor
    ''' changes.
    ''' </summary>
    Private Shared ReadOnly NoneLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeAutomaticFiling, Model.Log.LogEntry.ActionType.ChangeMinimumScanSize, Model.Log.LogEntry.ActionType.ChangeOCRSetting, Model.Log.LogEntry.ActionType.ChangePdfCompression, Model.Log.LogEntry.ActionType.SetDefaultCovername, Model.Log.LogEntry.ActionType.ChangeColorMode, Model.Log.LogEntry.ActionType.ChangeDocumentDisplay, Model.Log.LogEntry.ActionType.ChangeTooltip, Model.Log.LogEntry.ActionType.ChangeDescriptorList, Model.Log.LogEntry.ActionType.UnlockOU, Model.Log.LogEntry.ActionType.RemoveListing, Model.Log.LogEntry.ActionType.SwitchListing, Model.Log.LogEntry.ActionType.AddDescriptorItem, Model.Log.LogEntry.ActionType.DeleteDescriptorItem, Model.Log.LogEntry.ActionType.ChangeDescriptorItem, Model.Log.LogEntry.ActionType.ChangeDescriptorComments}

    Private Shared ReadOnly AddressBookLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddCompany, Model.Log.LogEntry.ActionType.AddPerson, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.ChangeAddress, Model.Log.LogEntry.ActionType.ChangePhonenumber, Model.Log.LogEntry.ActionType.ChangeEmailaddress, Model.Log.LogEntry.ActionType.ChangeDescription, Model.Log.LogEntry.ActionType.AddSalutation, Model.Log.LogEntry.ActionType.RemoveSalutation, Model.Log.LogEntry.ActionType.ChangeWebsite, Model.Log.LogEntry.ActionType.ChangeSalutation, Model.Log.LogEntry.ActionType.ChangeOrganizerCount}
    ''' <summary>
    ''' Person and Company lists hold the same twelve actions, except that this one has AddPerson
    ''' where the company list has AddCompany.
    ''' </summary>
    Private Shared ReadOnly PersonLogAction As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddPerson, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.AddLink, Model.Log.LogEntry.ActionType.RemoveLink, Model.Log.LogEntry.ActionType.ChangeSpecieField}
    Private Shared ReadOnly CompanyLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.AddCompany, Model.Log.LogEntry.ActionType.AddTag, Model.Log.LogEntry.ActionType.RemoveTag, Model.Log.LogEntry.ActionType.ShortcutCreated, Model.Log.LogEntry.ActionType.ShortcutDeleted, Model.Log.LogEntry.ActionType.AddLink, Model.Log.LogEntry.ActionType.RemoveLink, Model.Log.LogEntry.ActionType.ChangeSpecieField}

    ''' <summary>
    ''' The user list has no ChangeName or Discard, so a union containing only User will not offer
    ''' them.
    ''' </summary>
    Private Shared ReadOnly UserLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.ChangeAddress, Model.Log.LogEntry.ActionType.ChangePhonenumber, Model.Log.LogEntry.ActionType.ChangeEmailaddress, Model.Log.LogEntry.ActionType.ChangeDescription, Model.Log.LogEntry.ActionType.ChangeWebsite, Model.Log.LogEntry.ActionType.ChangeSalutation, Model.Log.LogEntry.ActionType.ChangeSpecieField, Model.Log.LogEntry.ActionType.ChangeOrganizerCount}
    Private Shared ReadOnly ExplorerViewLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ExplorerViewCreate, Model.Log.LogEntry.ActionType.ExplorerViewModify, Model.Log.LogEntry.ActionType.ExplorerViewDelete, Model.Log.LogEntry.ActionType.ExplorerViewAllocate}
    Private Shared ReadOnly PermissionLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.PermissionRole_Created, Model.Log.LogEntry.ActionType.PermissionRole_Edited, Model.Log.LogEntry.ActionType.PermissionRole_Deleted}
    ''' <summary>
    ''' Identical in content to AutomaticDiscardingCodeLogActions: ChangeName, Discard and CreateOU.
    ''' </summary>
    Private Shared ReadOnly FileTypeLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.CreateOU}
    Private Shared ReadOnly AgendaCommitteeLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.InsertExternalData, Model.Log.LogEntry.ActionType.UpdateExternalData, Model.Log.LogEntry.ActionType.DeleteExternalData}

    ''' <summary>
    ''' The committee list plus CreateAgendaPDF.
    ''' </summary>
    Private Shared ReadOnly AgendaMeetingLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.InsertExternalData, Model.Log.LogEntry.ActionType.UpdateExternalData, Model.Log.LogEntry.ActionType.DeleteExternalData, Model.Log.LogEntry.ActionType.CreateAgendaPDF}
    Private Shared ReadOnly AgendaItemLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.CreateOU}

    Private Shared ReadOnly AutomaticDiscardingCodeLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.CreateOU}

    Private Shared ReadOnly SettingLogActions As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.ChangeNote, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeSpecieField}
    ''' <summary>
    ''' A public, fixed sequence of twelve action types that many of the lists above share.
    ''' GetTableIdLogActions does not reorder its result by it.
    ''' </summary>
    Public Shared ReadOnly CommonItemsOrder As Model.Log.LogEntry.ActionType() = {Model.Log.LogEntry.ActionType.Import, Model.Log.LogEntry.ActionType.ChangeName, Model.Log.LogEntry.ActionType.ChangeNote, Model.Log.LogEntry.ActionType.ChangeRestrictedAccess, Model.Log.LogEntry.ActionType.Discard, Model.Log.LogEntry.ActionType.ChangeRoles, Model.Log.LogEntry.ActionType.CreateOU, Model.Log.LogEntry.ActionType.ChangeFileNumber, Model.Log.LogEntry.ActionType.ChangeDate, Model.Log.LogEntry.ActionType.ChangeDocCreationDate, Model.Log.LogEntry.ActionType.ChangeDiscardComment, Model.Log.LogEntry.ActionType.ChangelinkOU}

    ''' <summary>
    ''' Returns the array it is given, the same instance and unchanged. Its only caller here is the
    ''' map builder, for the document list.
    ''' </summary>
    Public Shared Function FilterActions(actions As Model.Log.LogEntry.ActionType()) As Model.Log.LogEntry.ActionType()
        Return actions
    End Function

    ''' <summary>
    ''' Replaces the caller's array variable with a new array rather than editing the old one in
    ''' place, so other references to the original array still see the entry. Passing Nothing fails
    ''' when the ArrayList is constructed.
    ''' </summary>
    Public Shared Sub RemoveItemFromArray(ByRef array As Model.Log.LogEntry.ActionType(), item As Model.Log.LogEntry.ActionType)
        Dim tmpList = New ArrayList(array)
        ' ArrayList.Remove drops only the first matching entry and does nothing if the value is
        ' absent. For example, {Import, ChangeName, Import} minus Import becomes {ChangeName,
        ' Import}.
        tmpList.Remove(item)
        ' Asking for an array typed as ActionType keeps the elements as enum values instead of
        ' boxed objects in an object array.
        array = tmpList.ToArray(GetType(Model.Log.LogEntry.ActionType))
    End Sub

    ''' <summary>
    ''' Returns the union of the action types for every requested table kind. Each action appears
    ''' once, no matter how many tables list it.
    ''' </summary>
    Public Shared Function GetTableIdLogActions(license As Model.License.License, tableIds As TableId()) As Model.Log.LogEntry.ActionType()
        CurrentLicense = license
        ' A Nothing or empty id array gives an empty array rather than an error, so callers can
        ' pass it straight to loops.
        If tableIds Is Nothing OrElse tableIds.Length < 1 Then
            Return {}
        End If

        ' Used as a set: only the keys matter, and the True value is never read.
        Dim actionsDic As Dictionary(Of Model.Log.LogEntry.ActionType, Boolean) = New Dictionary(Of Model.Log.LogEntry.ActionType, Boolean)
        For Each id As TableId In tableIds
            ' Ids without an entry in the map are skipped silently, and an id repeated in the
            ' input just rewrites the same keys.
            If TableIdToActions.ContainsKey(id) Then
                For Each actions As Model.Log.LogEntry.ActionType In TableIdToActions(id)
                    ' Assigning through the indexer never throws on a repeat. For example,
                    ' AgendaItem {ChangeName, CreateOU} plus FileType {ChangeName, Discard,
                    ' CreateOU} leaves three keys: ChangeName, CreateOU and Discard.
                    actionsDic(actions) = True
                Next
            End If
        Next

        ' The result follows the dictionary's key enumeration, not any sorted order and not
        ' CommonItemsOrder. It is a fresh array, so callers cannot alter the shared lists through
        ' it.
        Dim Result As New List(Of Model.Log.LogEntry.ActionType)(actionsDic.Keys)

        Return Result.ToArray()
    End Function

End Class
