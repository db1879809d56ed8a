' Defines the log record that the application writes for user and system actions, the numbered
' catalog of those actions, and shared helpers to create, load, serialize and classify entries. An
' entry is filled in memory and persisted by Save through the provider's LogEntry service. Log,
' LogSendDocuments, LogSendTemplates and LogCloudLoginFail each build an entry and then call Save.
' The attributes on the action enum drive display and availability: IconAttribute supplies the
' icon name, ObsoleteAttribute hides members, and the license dependence attributes feed
' GetAllowedAction. Change details are encoded as text, with ChrW(1) between changes and ChrW(2)
' between a field name, its old value and its new value.
Option Explicit On

Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Log

    ''' <summary>
    ''' A log entry.
    ''' </summary>
    Public Class LogEntry
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

        ''' <summary>
        ''' An <see cref="ActionType"/> with values indicating the different supported actions
        ''' </summary>
        Public Enum ActionType
            ''' <summary>
            ''' Members are stored and serialized as their integer values (ToXml writes
            ''' CInt(ActionId)), so each number must stay fixed. A member without an explicit value
            ''' takes the previous value plus one, so inserting a member in the middle of a run
            ''' renumbers everything after it up to the next explicit value. None is 0; Log saves
            ''' nothing for it, and GetActionType returns it for unknown create types. The member
            ''' name also forms the label key in ActionId_DisplayName, so renaming a member changes
            ''' the label that is shown.
            ''' </summary>
            None
            ''' <summary>The user has viewed the record</summary>
            <IconAttribute("Document_16x16")>
            ViewContent
            ''' <summary>The record has been created</summary>
            <IconAttribute("Document_16x16")>
            Create
            ''' <summary>The record has been updated</summary>
            <IconAttribute("DocumentCheckOut_16x16")>
            Edit
            ''' <summary>The user has deleted the record</summary>
            <IconAttribute("Delete_16x16")>
            Delete
            ''' <summary>The user has moved the record to Recycle Bin</summary>
            <IconAttribute("Recycle_Bin_16x16")>
            MoveToRecycleBin
            ''' <summary>The user has removed the record from Recycle Bin</summary>
            <IconAttribute("Recycle_Bin_16x16")>
            RemoveFromRecycleBin
            ''' <summary>The user has moved the item - not into recyclebin - to a new folder or list </summary>
            <IconAttribute("Move_16x16")>
            Move
            ''' <summary>A document version is published</summary>
            <IconAttribute("Publish_16x16")>
            PublishVersion
            ''' <summary>current document version is rolled back</summary>
            <IconAttribute("DocumentImport_16x16")>
            RollBackVersion
            ''' <summary>new document version is uploaded</summary>
            <IconAttribute("document_up_16x16")>
            UploadNewVersion
            ''' <summary>current published document version is converted to draft</summary>
            <IconAttribute("ConvertToDraft_16x16")>
            ConvertToDraft
            ''' <summary>The user has compared the document with internal or external document</summary>
            <IconAttribute("DocumentFromTemplate_16x16")>
            [Compare]
            ''' <summary>The user has published the document to an external user</summary>
            <IconAttribute("ExternalPublish_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            PublishExternal
            ''' <summary>The user has viewed the document properties</summary>
            <IconAttribute("Properties_16x16")>
            ViewProperties
            ''' <summary>The user has changed the document properties</summary>
            <IconAttribute("Properties_16x16")>
            EditProperties
            ''' <summary>The user has viewed the document permissions</summary>
            <IconAttribute("key_16x16")>
            ViewPermissions = 18
            ''' <summary>The user has changed the document permissions</summary>
            <IconAttribute("key_16x16")>
            ChangePermissions
            ''' <summary>The user has send an internal shortcut to a contact</summary>
            <IconAttribute("ShortCut_16x16")>
            SendShortcutTo
            ''' <summary>The user has send an internal document to a contact</summary>
            <IconAttribute("Document_16x16")>
            SendDocumentTo
            ''' <summary>The user has send an internal document as PDF to a contact</summary>
            <IconAttribute("DocumentPdf_16x16")>
            SendAsPDFTo
            ''' <summary>The user has accessed the overall log</summary>
            <IconAttribute("Report_16x16")>
            AccessedTheOverallLog
            ''' <summary>The user has accessed the log</summary>
            <IconAttribute("Report_16x16")>
            AccessedTheLog
            ''' <summary>The user has logged in</summary>
            <IconAttribute("common_16x16")>
            LoggedIn
            ''' <summary>The user has logged off</summary>
            <IconAttribute("common_16x16")>
            LoggedOut
            ''' <summary>The user has checked-in and published the document by major version</summary>
            <IconAttribute("Document_16x16")>
            CheckInMajorVersion
            ''' <summary>The user has checked-in and published the document by minor version</summary>
            <IconAttribute("Document_16x16")>
            CheckInMinorVersion
            ''' <summary>The user has checked-in and overwritten the current document</summary>
            <IconAttribute("Document_16x16")>
            CheckInOverwriteCurrentVersion
            ''' <summary>The user has viewed notes on record</summary>
            <IconAttribute("NotePublic_16x16")>
            ViewNotes
            ''' <summary>The user has created a note on record</summary>
            <IconAttribute("NoteAdd_16x16")>
            CreateNote
            ''' <summary>The user has edited a note on record</summary>
            <IconAttribute("NoteEdit_16x16")>
            EditNote
            ''' <summary>The user has deleted a note on record</summary>
            <IconAttribute("NoteDelete_16x16")>
            DeleteNote
            ''' <summary>The user has unpublished the document from an external user</summary>
            <IconAttribute("ExternalUnpublish_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            UnpublishExternal

            ''' <summary>
            ''' The explicit 35 matches the implicit count before it, since UnpublishExternal ends
            ''' that run at 34. Earlier, ViewPermissions jumps to 18, so 16 and 17 are never used.
            ''' </summary>
            <IconAttribute("zip16x16")>
            ArchiveZipTo = 35

            ''' <summary>
            ''' Explicit values from here to 56 pin each member. 44 is left unused between
            ''' CheckInCustomVersion (43) and AddedToClipboard (45).
            ''' </summary>
            <IconAttribute("Delete_16x16")>
            DeleteAllDocumentVersions = 36
            ''' <summary>Document moved inside a document library</summary>
            <IconAttribute("Move_16x16")>
            MoveInside = 37
            ''' <summary>Convert to office 2007+ format. Creating a new version with all records</summary>
            <IconAttribute("document_gear_16x16")>
            <Obsolete("Not used", True)>
            ConvertToOffice2007 = 38

            ''' <summary>
            ''' ADSync (39) is grouped under the general "others" label by GetActionGroup, together
            ''' with the log-access, preview and report actions.
            ''' </summary>
            <IconAttribute("user1_refresh_16x16")>
            ADSync = 39
            ''' <summary>Check in minor edition of the document</summary>
            <IconAttribute("DocumentCheckOut_16x16")>
            UndidEditing = 40
            ''' <summary>A document added to a folder with document type based on a template for a different type, project</summary>
            <IconAttribute("FolderClosed_16x16")>
            CreatedByProjectType = 41
            ''' <summary>Opening document with native program</summary>
            <IconAttribute("common_16x16")>
            <Obsolete("Not used", True)>
            UsingOSHandler = 42
            ''' <summary>The user is checked in shortcut with new version</summary>
            <IconAttribute("Document_16x16")>
            CheckInCustomVersion = 43
            ''' <summary>Added to clipboard</summary>
            <IconAttribute("clipboard_addNew_16x16")>
            AddedToClipboard = 45
            ''' <summary>The user has add document from type "File"</summary>
            <IconAttribute("Document_16x16")>
            CreatedFromFileTypeDocument = 46
            ''' <summary>The user has create document from template reference</summary>
            <IconAttribute("Document_16x16")>
            CreatedFromTemplateReference = 47
            ''' <summary>The user has accessed the log</summary>
            <IconAttribute("Report_16x16")>
            AccessedTheTemplateOverallLog = 48
            ''' <summary>The user has cancelled the creation of document but not deleted it</summary>
            <IconAttribute("Document_16x16")>
            CancelledCreationOfDocument = 49
            ''' <summary>The template master is used for document</summary>
            <IconAttribute("Document_16x16")>
            DocumentWasCreatedFromThisTemplate = 50
            ''' <summary>Preview document content</summary>
            <IconAttribute("Document_16x16")>
            PreviewedDocument = 51

            ''' <summary>
            ''' Both discarding recycle-bin actions, and RestoredFromDiscardingRB further down,
            ''' depend on the DiscardingDocuments module. GetAllowedAction therefore evaluates them
            ''' against that module instead of returning Unknow.
            ''' </summary>
            <IconAttribute("AutomaticDiscarding_16x16")>
            <LicenseDependencesAttribute(LicenseType.DiscardingDocuments, LicenseTypeDependence.All)>
            MovedToDiscardingRB = 52

            <IconAttribute("AutomaticDiscarding_16x16")>
            <LicenseDependencesAttribute(LicenseType.DiscardingDocuments, LicenseTypeDependence.All)>
            DeletedFromDiscardingRB = 53
            ''' <summary>Invoice status changes, LicenseType.Invoice</summary>
            <IconAttribute("Invoice_16x16")>
            <LicenseDependencesAttribute(LicenseType.Invoice, LicenseTypeDependence.All)>
            InvoiceStatusChanges = 54
            ''' <summary>Failed to log in</summary>
            <IconAttribute("common_16x16")>
            FailToLogIn = 55

            ''' <summary>
            ''' DocumentEditingContinued is 56. JoinCompanies through HideUser then count 57 to 62
            ''' implicitly, and VisitWebPage restarts at 65, leaving 63 and 64 unused.
            ''' </summary>
            <IconAttribute("Document_16x16")>
            DocumentEditingContinued = 56
            ''' <summary>Join companies</summary>
            <IconAttribute("houses_16x16")>
            JoinCompanies
            ''' <summary>Set a Person as the primary Contact for a Company</summary>
            <IconAttribute("User1_Preferences_16x16")>
            SetAsPrimaryPerson
            ''' <summary>Create user</summary>
            <IconAttribute("user1_earth_16x16")>
            CreatePortalUser
            ''' <summary>Delete user</summary>
            <IconAttribute("Delete_16x16")>
            DeletePortalUser
            ''' <summary>Add a user to a group/role in GartaNia</summary>
            <IconAttribute("userGroupLocal_16x16")>
            AddUserToLocalGroup
            ''' <summary>User set as inactive and he/she can't login to GartaNia</summary>
            <IconAttribute("brickwall_warning_16x16")>
            HideUser
            ''' <summary>The user has accessed the web page</summary>
            <IconAttribute("WebEditionBasic_16x16")>
            VisitWebPage = 65
            ''' <summary>User set as active</summary>
            <IconAttribute("brickwall_warning_16x16")>
            UnhideUser
            ''' <summary>Remove user from a role in GartaNia</summary>
            <IconAttribute("Delete_16x16")>
            RemoveUserFromLocalGroup
            ''' <summary>Edited document (but not the file) via the context menu</summary>
            <IconAttribute("context_menu_16x16")>
            EditedDocumentContextMenu
            ''' <summary>Edited document file via the context menu</summary>
            <IconAttribute("context_menu_16x16")>
            EditedFileContextMenu
            ''' <summary>The user has removed the record from GartaNia Clipboard</summary>
            <IconAttribute("ClipboardDelete_16x16")>
            RemovedfromClipboard
            ''' <summary>The user has created column view</summary>
            <IconAttribute("Table_16x16")>
            CreatedColumnView
            ''' <summary>The user has edited column view</summary>
            <IconAttribute("Table_16x16")>
            EditedColumnView
            ''' <summary>The user has deleted column view</summary>
            <IconAttribute("Table_16x16")>
            DeletedColumnView
            ''' <summary>The user has copied column view</summary>
            <IconAttribute("Table_16x16")>
            CopiedColumnView
            ''' <summary>The user has sent a document to a Digital mail</summary>
            <IconAttribute("DigitalPost_16x16")>
            SentToDigitalMail

            ''' <summary>
            ''' Invoice_Reject is pinned at 76, which equals the implicit count after
            ''' SentToDigitalMail (75). The invoice members that follow run implicitly from 77
            ''' (Invoice_Approve) to 84 (Invoice_ReturnToInbox). All nine invoice members here
            ''' depend on CloudLicense, not on the Invoice module that InvoiceStatusChanges uses.
            ''' </summary>
            <IconAttribute("Delete_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_Reject = 76
            <IconAttribute("StartApprove_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_Approve
            <IconAttribute("import_invoice_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_Import
            <IconAttribute("PrepareInvoice_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_PrepareForApproval
            <IconAttribute("StartApprove_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_ApprovalWorkflowStarted
            <IconAttribute("document_ok_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_PrepareForBookkeeping
            <IconAttribute("Export_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_ExportJournal
            <IconAttribute("text_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_JournalizeInERP
            <IconAttribute("DocumentImport_16x16")>
            <LicenseDependencesAttribute(LicenseType.CloudLicense, LicenseTypeDependence.All)>
            Invoice_ReturnToInbox

            ''' <summary>
            ''' CreateDocumentShortCut (85) and MoveDocumentShortCut (86) have no case in
            ''' GetActionGroup, so that method returns its fallback text for them. The
            ''' ShortcutCreated, ShortcutDeleted and ShortcutMoved members further down are the ones
            ''' grouped as general.
            ''' </summary>
            <IconAttribute("Document_16x16")>
            CreateDocumentShortCut
            <IconAttribute("Document_16x16")>
            MoveDocumentShortCut

            ''' <summary>
            ''' AD_AddUserToGroup (87) and AD_RemoveUserFromGroup (88) are the only actions for
            ''' which TableIdDependOnActionId rewrites the table: an entry stored against
            ''' ApplicationLogin is reported as a User entry.
            ''' </summary>
            <IconAttribute("userGroupLocal_16x16")>
            AD_AddUserToGroup
            <IconAttribute("Delete_16x16")>
            AD_RemoveUserFromGroup

            ''' <summary>
            ''' The permission role actions (89 to 91) have their own group label in GetActionGroup
            ''' and no license dependence.
            ''' </summary>
            <IconAttribute("Role_16x16")>
            PermissionRole_Created
            <IconAttribute("Pencil_16x16")>
            PermissionRole_Edited
            <IconAttribute("Delete_16x16")>
            PermissionRole_Deleted

            ''' <summary>
            ''' Report_Run (92) is grouped under others. Invoice_EditProperties (93) joins the
            ''' invoice group but has no license dependence, unlike the invoice workflow members
            ''' above, so GetAllowedAction returns Unknow for it.
            ''' </summary>
            <IconAttribute("Reportbook_16x16")>
            Report_Run
            <IconAttribute("Properties_16x16")>
            Invoice_EditProperties
            ''' <summary>
            ''' CheckInVersionForJournalizeDecision (94) is counted with the version actions in
            ''' GetActionGroup, next to the other check-in members.
            ''' </summary>
            <IconAttribute("Document_16x16")>
            CheckInVersionForJournalizeDecision

            ''' <summary>
            ''' UseAsASource (95) falls in the others group.
            ''' </summary>
            <IconAttribute("ExcelExport_16x16")>
            UseAsASource

            ''' <summary>
            ''' Lock (96) and Unlock (97) are grouped as general actions, alongside viewing and
            ''' editing.
            ''' </summary>
            <IconAttribute("LockImage_16x16")>
            Lock
            <IconAttribute("FileUnlock_16x16")>
            Unlock

            ''' <summary>The user has started document flow on document</summary>
            <IconAttribute("DocumentFlow_16x16")>
            DocumentFlowStarted
            ''' <summary>The user has completed document flow on document</summary>
            <IconAttribute("DocumentFlow_16x16")>
            DocumentFlowCompleted
            ''' <summary>The user or system has cancelled document flow on document</summary>
            <IconAttribute("DocumentFlow_16x16")>
            DocumentFlowCancelled

            ''' <summary>The user has dictrributed document</summary>
            <IconAttribute("DigitalPost_16x16")>
            DistributeDocument

            ''' <summary>
            ''' PrintDocument is 102, directly after DistributeDocument (101). Both belong to the
            ''' general group.
            ''' </summary>
            <IconAttribute("Printer_16x16")>
            PrintDocument

            ''' <summary>The system has checked in the document because it was signed in DocuSign.com</summary>
            <IconAttribute("Document_Certificate_16x16")>
            SigningDocumentCheckedIn

            ''' <summary>
            ''' DocumentSigningRequested (104) is grouped with the send actions. The signing
            ''' check-in above (103) counts as a version action, and the voided envelope below (105)
            ''' counts as others.
            ''' </summary>
            <IconAttribute("Document_Certificate_16x16")>
            DocumentSigningRequested

            <IconAttribute("Cancel_16x16")>
            Signing_EnvelopeVoided

            ''' <summary>
            ''' RestoredFromRecycleBin (106) shares the recycle bin group with MoveToRecycleBin (5),
            ''' RemoveFromRecycleBin (6) and EmptiedRecycleBin (110), even though it sits apart from
            ''' them in numbering.
            ''' </summary>
            <IconAttribute("Recycle_Bin_16x16")>
            RestoredFromRecycleBin

            <IconAttribute("AutomaticDiscarding_16x16")>
            <LicenseDependencesAttribute(LicenseType.DiscardingDocuments, LicenseTypeDependence.All)>
            RestoredFromDiscardingRB

            ''' <summary>
            ''' SigningRoleTypeIdChanged is 108. Value 109 is skipped because EmptiedRecycleBin is
            ''' pinned at 110.
            ''' </summary>
            <IconAttribute("Check_Edit_16x16")>
            SigningRoleTypeIdChanged

            ''' <summary>
            ''' After this explicit 110, VersionHistoryCleanup takes 111, and LoggedInWeb's explicit
            ''' 113 leaves 112 unused. The web and mobile login members then run 113 to 116 and
            ''' share the login group with LoggedIn, LoggedOut and FailToLogIn.
            ''' </summary>
            <IconAttribute("Recycle_Bin_16x16")>
            EmptiedRecycleBin = 110

            <IconAttribute("Versions_Delete_16x16")>
            VersionHistoryCleanup

            ''' <summary>The user has logged in web page</summary>
            <IconAttribute("common_16x16")>
            LoggedInWeb = 113
            ''' <summary>The user has logged off web page</summary>
            <IconAttribute("common_16x16")>
            LoggedOutWeb
            ''' <summary>The user has logged in mobile application</summary>
            <IconAttribute("common_16x16")>
            LoggedInMobile
            ''' <summary>The user has logged off mobile application</summary>
            <IconAttribute("common_16x16")>
            LoggedOutMobile

            ''' <summary>
            ''' The OneDrive members run from 117 to 122, and each depends on the OneDriveOnPremise
            ''' module. GetActionGroup files all of them, together with ReceivedFromDigitalMail,
            ''' under others.
            ''' </summary>
            <IconAttribute("cloud_dark_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            PublishToOneDrive = 117

            <IconAttribute("OneDrive_Document_Unpublish_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            UnpublishFromOneDrive

            <IconAttribute("OneDrive_Document_Unpublish_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            UnpublishAndDeletedFromOneDrive

            <IconAttribute("OneDrive_Document_SaveToGartaNia_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            ImportFromOneDrive

            <IconAttribute("OneDrive_Document_UpdateOneDrive_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            UpdateOneDrive

            <IconAttribute("OneDrive_Document_UpdateGartaNia_16x16")>
            <LicenseDependencesAttribute(LicenseType.OneDriveOnPremise, LicenseTypeDependence.All)>
            UpdateGartaNiaFromOneDrive

            ''' <summary>
            ''' ReceivedFromDigitalMail is 123 and ExportFolderStructure is 124.
            ''' ExportFolderStructure has no GetActionGroup case and receives the fallback text,
            ''' while the user deletion member at 125 is grouped with users.
            ''' </summary>
            <IconAttribute("DigitalPost_16x16")>
            ReceivedFromDigitalMail

            <IconAttribute("Export_16x16")>
            ExportFolderStructure

            <IconAttribute("Delete_16x16")>
            DeleteGartaNiaUser

            ''' <summary>
            ''' The agenda members 126 to 129 share the agenda label in GetActionGroup.
            ''' </summary>
            <IconAttribute("Document_16x16")>
            AgendaStatusChanged

            <IconAttribute("common_16x16")>
            AgendaCommitteeMemberAdded
            <IconAttribute("common_16x16")>
            AgendaCommitteeMemberEdited
            <IconAttribute("common_16x16")>
            AgendaCommitteeMemberDeleted

            ''' <summary>
            ''' ShortcutCreated (130) to ShortcutMoved (132) end the run of members that carry
            ''' icons. Import below is pinned at 133, the next number in sequence.
            ''' </summary>
            <IconAttribute("Shortcut_Create_16x16")>
            ShortcutCreated
            <IconAttribute("Shortcut_Delete_16x16")>
            ShortcutDeleted
            <IconAttribute("Shortcut_Move_16x16")>
            ShortcutMoved
            ' Further members that LogActionListHelper (035) lists per record kind, numbered after
            ' the last value in order of first use.
            Import = 133
            ''' <summary>
            ''' ChangeName is 134, and each following member adds one. None of these members carries
            ''' an IconAttribute, a license dependence or a GetActionGroup case. For them
            ''' GetImageName returns an empty string, GetAllowedAction returns Unknow, and
            ''' GetActionGroup returns its fallback text.
            ''' </summary>
            ChangeName
            Discard
            ChangeRestrictedAccess
            ChangeRoles
            CreateOU
            AddAttachment
            RemoveAttachment
            ChangeSpecieField
            AddTag
            RemoveTag
            AddReference
            RemoveReference
            InsertCommentaries
            DetermineAsFundamental
            CancelAsFundamental
            CreateAgendaItem
            ChangeAgendaItem
            RemoveAgendaItem
            ChangeFileNumber
            DetermineAsAutomaticId
            ChangeNote
            ReplaceMetadataTeamplate
            ReplaceContent
            ReplaceContentWithTemplate
            ChangeDiscardComment
            ChangeFile
            ChangeStatus
            ChangeReferenceDocument
            AddWorkflow
            ChangeWorkflow
            RemoveWorkflow
            InsertFormData
            ChangeUserEnrichableField
            ChangeAuthorization
            ChangeDraftAllocation
            ChangeDocumentNotice
            ChangeNotification
            ChangeDocumentAddressee
            ChangeSubject
            AddLink
            RemoveLink
            ChangeDocDeliveryDate
            ''' <summary>
            ''' ReceivableUserEnrichableFieldValueChanged is 176: Import's 133 plus its 43-place
            ''' offset from Import.
            ''' </summary>
            ReceivableUserEnrichableFieldValueChanged
            ChangeDate
            ChangeDocCreationDate
            ChangelinkOU
            ChangelinkFile
            ChangeNoteVisibility
            ChangeCOntentInitialText
            ChangeSignatureWorkflow
            ChangeSignaturePersonDataWorkflow
            ChangeSignatureWorkflowTemplate
            ChangeSignatureWorkflowRemind
            ChangeSignatureWorkflowEncryption
            ChangeMaskBorder
            ChangeSignatureVisibility
            ChangeSignatureProfile
            ReceivableSignerEnrichableFieldValueChanged
            ChangeWorkflowPrintShift
            ChangeWorkflowSignatureFieldDatas
            ChangeWorkflowRecipientOrder
            AddPageInfos
            ChangePagInfos
            PageInfosRemoved
            ChangeTemplateType
            MakeDocuments
            ChangeAutomaticFiling
            ChangeMinimumScanSize
            ChangeOCRSetting
            ChangePdfCompression
            SetDefaultCovername
            ChangeColorMode
            ChangeDocumentDisplay
            ChangeTooltip
            ChangeDescriptorList
            ''' <summary>
            ''' UnlockOU is 209, 76 places after Import.
            ''' </summary>
            UnlockOU
            RemoveListing
            SwitchListing
            AddDescriptorItem
            DeleteDescriptorItem
            ChangeDescriptorItem
            ChangeDescriptorComments
            AddCompany
            AddPerson
            ChangeAddress
            ChangePhonenumber
            ChangeEmailaddress
            ChangeDescription
            AddSalutation
            RemoveSalutation
            ChangeWebsite
            ChangeSalutation
            ChangeOrganizerCount
            ExplorerViewCreate
            ExplorerViewModify
            ExplorerViewDelete
            ExplorerViewAllocate
            InsertExternalData
            UpdateExternalData
            DeleteExternalData
            ''' <summary>
            ''' CreateAgendaPDF closes the implicit run at 234, so the explicit 235 on Update
            ''' continues without a gap.
            ''' </summary>
            CreateAgendaPDF
            ' Further members that callers use, numbered after the last value in order of first use.
            Update = 235
            ''' <summary>
            ''' DigitalPostShipmentCompleted is pinned at 236, right after Update. A member appended
            ''' after it without a value would take 237.
            ''' </summary>
            DigitalPostShipmentCompleted = 236
        End Enum

        Public Const EntryDataMaxLength As Integer = -1

        '#########################################################################################################
        Private _LogEntryId As Integer
        ''' <summary>
        ''' The logged item is identified by RecordId together with TableId. Multi-record sends
        ''' instead carry RecordIdList and leave RecordId at 0, as LogSendTemplates always does.
        ''' </summary>
        Private _RecordId As Integer
        Private _TableId As TableId
        ''' <summary>
        ''' Holds the raw enum value. FromXml casts any integer into it, including numbers that no
        ''' member names.
        ''' </summary>
        Private _ActionId As ActionType
        ''' <summary>
        ''' Kept in UTC; ActionDate_LocalTime converts on every read and write instead of storing a
        ''' second value.
        ''' </summary>
        Private _ActionDate As DateTime
        ''' <summary>
        ''' Zero marks an entry with no acting user, which is what LogCloudLoginFail writes.
        ''' </summary>
        Private _PerformedBy As Integer
        Private _PerformedBy_Name As String
        Private _PerformedBy_DisplayName As String
        Private _PerformedByIsUnavailable As Boolean
        Private _ItemName As String
        Private _EntryData As String
        Private _RecordsCount As Integer
        Private _ItemNumber As String
        ''' <summary>
        ''' Passed through as text exactly as callers supply it; nothing in this class parses it.
        ''' </summary>
        Private _SendToContactIdList As String
        Private _ContactId As Integer
        Private _ContactName As String
        Private _ContactRecordId As Integer
        Private _ContactTableId As Integer
        ''' <summary>
        ''' Starts as an empty string rather than Nothing. An entry built without a list, or read
        ''' from XML that lacks the recordIdList attribute, therefore still carries an empty list.
        ''' </summary>
        Private _RecordIdList As String = String.Empty
        ''' <summary>
        ''' Zero is the no-file value, matching the default of Log's fileId parameter.
        ''' </summary>
        Private _FileId As Integer = 0
        Private _IsNewSubscribedItem As Boolean

        Public Const CONST_LOGACTION As String = "LogAction"

        Public Const APPLICATION_NAME_MAX_LENGHT As Integer = 50

        '#########################################################################################################
        Friend Sub New(provider As Provider)
            ' Being Friend, this constructor is reachable only inside the assembly. Outside
            ' callers go through Create, which rejects a Nothing provider before reaching here.
            MyBase.New(provider)
        End Sub

        '#########################################################################################################
        Public Shared Function Create(provider As Provider) As LogEntry
            ' Fails with ArgumentNullException naming the parameter instead of passing Nothing to
            ' the base constructor.
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return New LogEntry(provider)
        End Function

        '#########################################################################################################
        Public Property LogEntryId() As Integer
            Get
                Return Me._LogEntryId
            End Get
            Set(value As Integer)
                Me._LogEntryId = value
            End Set
        End Property

        Public Property RecordId() As Integer
            Get
                Return Me._RecordId
            End Get
            Set(value As Integer)
                Me._RecordId = value
            End Set
        End Property

        Public Property TableId() As TableId
            Get
                Return Me._TableId
            End Get
            Set(value As TableId)
                Me._TableId = value
            End Set
        End Property

        Public ReadOnly Property TableId_DisplayName() As String
            Get
                ' The label is taken from the adjusted table in TableIdDependOnActionId, not from
                ' the stored TableId. An AD group action logged against ApplicationLogin therefore
                ' displays as User.
                Return EnumValueToLabel.EnumValueToString(Provider, Me.TableIdDependOnActionId)
            End Get
        End Property

        Public ReadOnly Property TableIdDependOnActionId() As TableId
            Get
                ' Starts from the stored table; only the two AD group actions can change it.
                Dim result = Me._TableId
                Select Case Me.ActionId
                    Case GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.AD_AddUserToGroup, GartaNia.Fundamentals.Model.Log.LogEntry.ActionType.AD_RemoveUserFromGroup
                        ' Example: ActionId = AD_AddUserToGroup with TableId = ApplicationLogin
                        ' gives User. The same action with any other table keeps the stored table,
                        ' and so does any other action with ApplicationLogin.
                        If Me._TableId = Enums.TableId.ApplicationLogin Then
                            result = Enums.TableId.User
                        End If
                End Select
                Return result
            End Get
        End Property

        Public Property ActionId() As ActionType
            Get
                Return Me._ActionId
            End Get
            Set(value As ActionType)
                Me._ActionId = value
            End Set
        End Property

        Public ReadOnly Property ActionId_DisplayName() As String
            Get
                ' Interpolating the enum inserts its member name, so ActionId = Edit looks up the
                ' key "@LogActionPast_Edit". A value with no member, such as 16, yields
                ' "@LogActionPast_16". The label is resolved against this entry's provider.
                Return Fundamentals.Label.GetLabel($"@LogActionPast_{Me._ActionId}", Provider)
            End Get
        End Property

        ''' <summary>
        ''' UTC format
        ''' </summary>
        Public Property ActionDate() As DateTime
            Get
                Return Me._ActionDate
            End Get
            Set(value As DateTime)
                Me._ActionDate = value
            End Set
        End Property

        ''' <summary>
        ''' Local time format
        ''' </summary>
        Public Property ActionDate_LocalTime() As DateTime
            Get
                ' ToLocalTime treats a value of Unspecified kind as UTC, so dates loaded without a
                ' Kind still convert. A value already of Local kind is returned unchanged.
                Return Me.ActionDate.ToLocalTime()
            End Get
            Set(value As DateTime)
                ' ToUniversalTime treats Unspecified as local time, so assigning a local
                ' wall-clock value here stores its UTC equivalent. A value already of Utc kind
                ' passes through unchanged.
                Me.ActionDate = value.ToUniversalTime()
            End Set
        End Property

        Public Property PerformedBy() As Integer
            Get
                Return Me._PerformedBy
            End Get
            Set(value As Integer)
                Me._PerformedBy = value
            End Set
        End Property

        Public Property PerformedBy_Name() As String
            Get
                Return Me._PerformedBy_Name
            End Get
            Set(value As String)
                Me._PerformedBy_Name = value
            End Set
        End Property

        Public Property PerformedBy_DisplayName() As String
            Get
                Return Me._PerformedBy_DisplayName
            End Get
            Set(value As String)
                Me._PerformedBy_DisplayName = value
            End Set
        End Property

        Public Property PerformedByIsUnavailable() As Boolean
            Get
                Return Me._PerformedByIsUnavailable
            End Get
            Set(value As Boolean)
                Me._PerformedByIsUnavailable = value
            End Set
        End Property

        Public Property ItemName() As String
            Get
                Return Me._ItemName
            End Get
            Set(value As String)
                Me._ItemName = value
            End Set
        End Property

        Public Property EntryData() As String
            Get
                Return Me._EntryData
            End Get
            Set(value As String)
                Me._EntryData = value
            End Set
        End Property

        Public Property RecordsCount() As Integer
            Get
                Return Me._RecordsCount
            End Get
            Set(value As Integer)
                Me._RecordsCount = value
            End Set
        End Property

        Public Property ItemNumber() As String
            Get
                Return Me._ItemNumber
            End Get
            Set(value As String)
                Me._ItemNumber = value
            End Set
        End Property

        Public Property SendToContactIdList() As String
            Get
                Return Me._SendToContactIdList
            End Get
            Set(value As String)
                Me._SendToContactIdList = value
            End Set
        End Property

        Public Property ContactId() As Integer
            Get
                Return Me._ContactId
            End Get
            Set(value As Integer)
                Me._ContactId = value
            End Set
        End Property

        Public Property ContactName() As String
            Get
                Return Me._ContactName
            End Get
            Set(value As String)
                Me._ContactName = value
            End Set
        End Property

        Public Property ContactRecordId() As Integer
            Get
                Return Me._ContactRecordId
            End Get
            Set(value As Integer)
                Me._ContactRecordId = value
            End Set
        End Property

        Public Property ContactTableId() As Integer
            Get
                Return Me._ContactTableId
            End Get
            Set(value As Integer)
                Me._ContactTableId = value
            End Set
        End Property

        Public Property RecordIdList() As String
            Get
                Return Me._RecordIdList
            End Get
            Set(value As String)
                Me._RecordIdList = value
            End Set
        End Property

        Public Property FileId() As Integer
            Get
                Return Me._FileId
            End Get
            Set(value As Integer)
                Me._FileId = value
            End Set
        End Property

        Public Property IsNewSubscribedItem() As Boolean
            Get
                Return Me._IsNewSubscribedItem
            End Get
            Set(value As Boolean)
                Me._IsNewSubscribedItem = value
            End Set
        End Property


        '#########################################################################################################
        Public Function Save() As Integer
            ' Only the web-service provider type is cloned, so the save runs on its own instance.
            ' Any other provider is used as is, and the Finally block below disposes only a clone.
            Dim prov As Provider = Nothing
            If (TypeOf Provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider) Then
                prov = DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone()
            Else
                prov = Me.Provider
            End If

            Dim result As Integer = 0

            Try
                If (prov IsNot Nothing) Then
                    ' When the entry has no provider, nothing is sent and result stays 0.
                    result = prov.LogEntry.Save(Me)
                End If
            Finally
                ' The identity check keeps the entry's own provider alive: only a clone made above
                ' is disposed, and it is disposed even when the provider's Save throws.
                If (prov IsNot Nothing) AndAlso (prov IsNot Me.Provider) Then
                    prov.Dispose()
                End If

                prov = Nothing
            End Try

            ' -1 is treated as failure and leaves LogEntryId as it was. Any other value is written
            ' back, including 0 when no provider was available. Example: a provider returning 512
            ' sets LogEntryId to 512, and Save returns 512.
            If (result <> -1) Then
                LogEntryId = result
            End If

            Return result
        End Function

        Public Shared Function Cleanup(provider As Provider) As Integer
            ' The provider is dereferenced directly, so Nothing raises NullReferenceException
            ' rather than the ArgumentNullException the other shared helpers throw.
            Return provider.LogEntry.Cleanup()
        End Function

        Public Shared Sub Update(provider As Provider, entryDataId As Integer, entryData As String)
            ' Same precondition as Cleanup; entryDataId and entryData are handed to the provider
            ' without any check.
            provider.LogEntry.Update(entryDataId, entryData)
        End Sub

        Public Shared Function AddEntryDataToExistingLog(provider As Provider, logEntryId As Integer, entryData As String) As Integer
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
            ' A non-positive id, or empty or Nothing data, returns 0 without calling the provider.
            ' Example: logEntryId 0 with any data gives 0.
            If (logEntryId <= 0) Then Return 0
            If (String.IsNullOrEmpty(entryData)) Then Return 0
            Return provider.LogEntry.AddEntryDataToExistingLog(logEntryId, entryData)
        End Function

        ''' <summary>
        ''' Calling Reload leaves every field as it is. Fresh data comes only from the shared Load
        ''' functions, which build new entries.
        ''' </summary>
        Public Overrides Sub Reload()
            'Do nothing
        End Sub

        ''' <summary>
        ''' This and the Load functions below check only the provider and then delegate to
        ''' provider.LogEntry. Filtering, ordering and what an empty result looks like are decided
        ''' there.
        ''' </summary>
        Public Shared Function LoadLog(provider As Provider, searchQuery As SearchQuery) As GartaNiaObjectList(Of LogEntry)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadLog(searchQuery)
        End Function

        Public Shared Function LoadBySubscriptionId(provider As Provider, subscriptionId As Integer, loadOwnRecords As Boolean) As GartaNiaObjectList(Of LogEntry)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadBySubscriptionId(subscriptionId, loadOwnRecords)
        End Function

        Public Shared Function LoadUnsent(provider As Provider, subscriptionUserId As Integer) As GartaNiaObjectList(Of LogEntry)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadUnsent(subscriptionUserId)
        End Function

        ''' <summary>
        ''' Returns the value Save assigns to LogEntryId, which is -1 when the provider reports
        ''' failure, or 0 when actionId is None and nothing is saved.
        ''' </summary>
        Public Shared Function Log(provider As Provider, recordId As Integer, tableId As TableId, userId As Integer, actionId As ActionType, Optional sendToContactIdList As String = "", Optional entryData As String = "", Optional fileId As Integer = 0) As Integer
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Dim result As Integer

            ' Only positive actions are written. None (0) returns the default 0 without saving or
            ' touching SharedProvider.
            If actionId > 0 Then

                'Provider om GartaNia instans, vi skal hente instansnavn og instansnummer. 
                'Kopierer ind her for ikke at efteroprette given oplysning ift. behov for flere oplysninger senere hen
                If Settings.SharedProvider Is Nothing Then
                    ' The first provider that logs becomes the shared provider; later calls with
                    ' other providers leave it unchanged.
                    Settings.SharedProvider = provider
                End If

                ' With the optional arguments omitted, SendToContactIdList and EntryData are empty
                ' strings and FileId is 0, while RecordIdList keeps its empty initial value.
                Dim newEntry = New LogEntry(provider) With
                    {
                        .RecordId = recordId,
                        .TableId = tableId,
                        .ActionId = actionId,
                        .PerformedBy = userId,
                        .SendToContactIdList = sendToContactIdList,
                        .EntryData = entryData,
                        .FileId = fileId
                    }

                result = newEntry.Save()

            End If

            Return result
        End Function


        ''' <summary>
        ''' Builds one name/previous/current triple separated by ChrW(2). Example: ("Title", "Old",
        ''' "New") gives "Title", ChrW(2), "Old", ChrW(2), "New". With the optional values omitted,
        ''' the result is "Title" followed by two separators.
        ''' </summary>
        Public Shared Function GetLogEntryDataString(valueName As String, Optional prevValue As String = "", Optional currValue As String = "") As String
            Return $"{valueName}{ChrW(2)}{prevValue}{ChrW(2)}{currValue}"
        End Function

        ''' <summary>
        ''' Appends a triple to existing data, using ChrW(1) between triples. Example: existing
        ''' "A"+ChrW(2)+"1"+ChrW(2)+"2" plus ("B", "3", "4") gives that text, then ChrW(1), then
        ''' "B"+ChrW(2)+"3"+ChrW(2)+"4". The separators are not escaped, so values must not contain
        ''' ChrW(1) or ChrW(2) if they are to split back the same way.
        ''' </summary>
        Public Shared Function GetLogEntryDataString(currentLogEntryData As String, valueName As String, prevValue As String, currValue As String) As String
            ' Nothing or empty current data starts a fresh string, so the result never begins with
            ' ChrW(1).
            If (String.IsNullOrEmpty(currentLogEntryData)) Then
                Return $"{valueName}{ChrW(2)}{prevValue}{ChrW(2)}{currValue}"
            Else
                Return $"{currentLogEntryData}{ChrW(1)}{valueName}{ChrW(2)}{prevValue}{ChrW(2)}{currValue}"
            End If
        End Function

        ''' <summary>
        ''' Logs one entry on the Document table, either for a single record through recordId or for
        ''' several through recordIdList. Unlike Log, it saves whatever actionId it is given, None
        ''' included, and returns Save's result.
        ''' </summary>
        Public Shared Function LogSendDocuments(provider As Provider, userId As Integer, recordId As Integer, recordIdList As String, sendToContactIdList As String, actionId As ActionType, entryData As String) As Integer
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            ' A positive recordId together with a non-empty list throws. Example: recordId 0 with
            ' a non-empty list is accepted, and so is recordId 7 with an empty list.
            If (recordId > 0 AndAlso Not String.IsNullOrEmpty(recordIdList)) Then
                Throw New ArgumentException("It is not allowed to use both parameters: recordId and recordIdList")
            End If

            Dim newEntry = New LogEntry(provider) With
                {
                    .RecordId = recordId,
                    .TableId = TableId.Document,
                    .ActionId = actionId,
                    .PerformedBy = userId,
                    .SendToContactIdList = sendToContactIdList,
                    .RecordIdList = recordIdList,
                    .EntryData = entryData
                }

            Return newEntry.Save()
        End Function

        ''' <summary>
        ''' Template counterpart of LogSendDocuments. It always uses record 0 on TemplateMaster,
        ''' names the items only through recordIdList, applies no check on actionId, and discards
        ''' Save's result.
        ''' </summary>
        Public Shared Sub LogSendTemplates(provider As Provider, userId As Integer, recordIdList As String, sendToContactIdList As String, actionId As ActionType, entryData As String)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Dim newEntry = New LogEntry(provider) With
                {
                    .RecordId = 0,
                    .TableId = TableId.TemplateMaster,
                    .ActionId = actionId,
                    .PerformedBy = userId,
                    .SendToContactIdList = sendToContactIdList,
                    .RecordIdList = recordIdList,
                    .EntryData = entryData
                }

            newEntry.Save()
        End Sub

        Public Shared Function LoadNextLogEntries(provider As Provider, currentLogEntryId As Integer) As GartaNiaObjectList(Of LogEntry)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadNextLogEntries(currentLogEntryId)
        End Function

        Public Shared Function LoadEntryByRecordId(provider As Provider, recordId As Integer, tableId As Enums.TableId, actionId As ActionType) As LogEntry
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadEntryByRecordId(recordId, tableId, actionId)
        End Function

        Public Shared Function LoadEntryByRecordIdAndUserId(provider As Provider, recordId As Integer, tableId As Enums.TableId) As LogEntry
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Return provider.LogEntry.LoadEntryByRecordIdAndUserId(recordId, tableId)
        End Function

        ''' <summary>
        ''' Records a failed login that is tied to no user: PerformedBy is 0 and the table is
        ''' ApplicationLogin, with the caller's details carried only in entryData. The Save result
        ''' is discarded.
        ''' </summary>
        Public Shared Sub LogCloudLoginFail(provider As Provider, actionId As ActionType, entryData As String)
            If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

            Dim newEntry = New LogEntry(provider) With
            {
            .RecordId = 0,
            .TableId = TableId.ApplicationLogin,
            .ActionId = actionId,
            .PerformedBy = 0,
            .EntryData = entryData
            }

            newEntry.Save()
        End Sub

        ''' <summary>
        ''' Example: CreateDocumentType.Publish maps to CheckInMajorVersion (27), Draft to
        ''' CheckInMinorVersion (28) and Custom to CheckInCustomVersion (43). Any other value
        ''' returns None, which Log then does not save.
        ''' </summary>
        Public Shared Function GetActionType(createType As CreateDocumentType) As ActionType
            Select Case createType
                Case CreateDocumentType.Draft
                    Return ActionType.CheckInMinorVersion
                Case CreateDocumentType.Publish
                    Return ActionType.CheckInMajorVersion
                Case CreateDocumentType.Custom
                    Return ActionType.CheckInCustomVersion
                Case Else
                    Return ActionType.None
            End Select
        End Function

        ''' <summary>
        ''' Groups actions for display by returning a localized group label. The lookup calls
        ''' Label.GetLabel without a provider, unlike ActionId_DisplayName. Members with no case,
        ''' such as ChangeName or ExportFolderStructure, get the literal English text at the end
        ''' instead of a label.
        ''' </summary>
        Public Shared Function GetActionGroup(type As ActionType) As String
            Select Case type
                Case ActionType.Create,
                    ActionType.Delete,
                    ActionType.ShortcutCreated,
                    ActionType.ShortcutDeleted,
                    ActionType.ShortcutMoved,
                    ActionType.Edit, ActionType.Move, ActionType.CreatedByProjectType, ActionType.CreatedFromFileTypeDocument, ActionType.CreatedFromTemplateReference, ActionType.CancelledCreationOfDocument,
                         ActionType.ViewContent, ActionType.Lock, ActionType.Unlock, ActionType.DistributeDocument, ActionType.PrintDocument,
                         ActionType.ViewProperties, ActionType.EditProperties, ActionType.MoveInside
                    Return Label.GetLabel("@general_common")

                Case ActionType.MoveToRecycleBin, ActionType.RemoveFromRecycleBin, ActionType.RestoredFromRecycleBin, ActionType.EmptiedRecycleBin
                    Return Label.GetLabel("@recyclebin_recyclebin")

                Case ActionType.PublishVersion, ActionType.RollBackVersion, ActionType.UploadNewVersion, ActionType.ConvertToDraft, ActionType.[Compare],
                         ActionType.CheckInMajorVersion, ActionType.CheckInMinorVersion, ActionType.CheckInOverwriteCurrentVersion, ActionType.DeleteAllDocumentVersions,
                         ActionType.UndidEditing, ActionType.CheckInCustomVersion, ActionType.DocumentEditingContinued,
                         ActionType.CheckInVersionForJournalizeDecision, ActionType.SigningDocumentCheckedIn, ActionType.VersionHistoryCleanup
                    Return Label.GetLabel("@document_versions")

                Case ActionType.PublishExternal, ActionType.UnpublishExternal
                    Return Label.GetLabel("@externalpublish_externalpublish")

                Case ActionType.ViewPermissions, ActionType.ChangePermissions
                    Return Label.GetLabel("@general_rights")

                Case ActionType.SendShortcutTo, ActionType.SendDocumentTo, ActionType.SendAsPDFTo, ActionType.SentToDigitalMail, ActionType.DocumentSigningRequested
                    Return Label.GetLabel("@general_sent")

                Case ActionType.AccessedTheOverallLog, ActionType.AccessedTheLog, ActionType.ArchiveZipTo, ActionType.ADSync, ActionType.AccessedTheTemplateOverallLog,
                         ActionType.DocumentWasCreatedFromThisTemplate, ActionType.PreviewedDocument, ActionType.VisitWebPage, ActionType.EditedDocumentContextMenu, ActionType.EditedFileContextMenu, ActionType.Report_Run, ActionType.UseAsASource
                    Return Label.GetLabel("@general_others")

                Case ActionType.JoinCompanies, ActionType.SetAsPrimaryPerson
                    Return Label.GetLabel("@addressbook_contacts")

                Case ActionType.CreatePortalUser, ActionType.DeletePortalUser, ActionType.AddUserToLocalGroup,
                     ActionType.HideUser, ActionType.UnhideUser, ActionType.RemoveUserFromLocalGroup, ActionType.AD_AddUserToGroup, ActionType.AD_RemoveUserFromGroup, ActionType.DeleteGartaNiaUser
                    Return Label.GetLabel("@users_users")

                Case ActionType.LoggedIn, ActionType.LoggedOut, ActionType.FailToLogIn, ActionType.LoggedInWeb, ActionType.LoggedOutWeb, ActionType.LoggedInMobile, ActionType.LoggedOutMobile
                    Return Label.GetLabel("@general_login")

                Case ActionType.ViewNotes, ActionType.CreateNote, ActionType.EditNote, ActionType.DeleteNote
                    Return Label.GetLabel("@general_notes")
                Case ActionType.AddedToClipboard, ActionType.RemovedfromClipboard
                    Return Label.GetLabel("@General_GartaniaClipboard")
                Case ActionType.MovedToDiscardingRB, ActionType.DeletedFromDiscardingRB, ActionType.RestoredFromDiscardingRB
                    Return Label.GetLabel("@general_discaardingrecyclebin")

                Case ActionType.CreatedColumnView, ActionType.EditedColumnView, ActionType.DeletedColumnView, ActionType.CopiedColumnView
                    Return Label.GetLabel("@general_columnview")

                Case ActionType.InvoiceStatusChanges, ActionType.Invoice_Reject, ActionType.Invoice_Approve, ActionType.Invoice_Import,
                         ActionType.Invoice_PrepareForApproval, ActionType.Invoice_ApprovalWorkflowStarted, ActionType.Invoice_PrepareForBookkeeping,
                         ActionType.Invoice_ExportJournal, ActionType.Invoice_JournalizeInERP, ActionType.Invoice_ReturnToInbox, ActionType.Invoice_EditProperties
                    Return Label.GetLabel("@general_invoice")
                Case ActionType.PermissionRole_Created, ActionType.PermissionRole_Edited, ActionType.PermissionRole_Deleted
                    Return Label.GetLabel("@Log_PermissionRole")
                ' Signing_EnvelopeVoided, SigningRoleTypeIdChanged and the OneDrive group each
                ' reach the same "others" label as the earlier others case, through separate
                ' cases.
                Case ActionType.Signing_EnvelopeVoided
                    Return Label.GetLabel("@general_others")
                Case ActionType.SigningRoleTypeIdChanged
                    Return Label.GetLabel("@general_others")
                Case ActionType.DocumentFlowStarted, ActionType.DocumentFlowCompleted, ActionType.DocumentFlowCancelled
                    Return Label.GetLabel("@general_documentflow")
                Case ActionType.AgendaStatusChanged, ActionType.AgendaCommitteeMemberAdded, ActionType.AgendaCommitteeMemberEdited, ActionType.AgendaCommitteeMemberDeleted
                    Return Label.GetLabel("@agenda_label")
                Case ActionType.PublishToOneDrive, ActionType.UnpublishFromOneDrive, ActionType.UnpublishAndDeletedFromOneDrive, ActionType.ImportFromOneDrive, ActionType.UpdateOneDrive, ActionType.UpdateGartaNiaFromOneDrive, ActionType.ReceivedFromDigitalMail
                    Return Label.GetLabel("@general_others")
                Case Else
                    ' This is returned as display text, not as a label key.
                    ' CreateDocumentShortCut, MoveDocumentShortCut and every member from Import
                    ' onward receive it.
                    Return "Not implemented in GetActionType"
            End Select
        End Function

        ''' <summary>
        ''' Any exception from the attribute lookup is swallowed and read as not obsolete.
        ''' </summary>
        Public Shared Function IsSettingObsolete(setting As ActionType) As Boolean
            Try
                Dim attrib As ObsoleteAttribute = Nothing
                ' ConvertToOffice2007 and UsingOSHandler carry Obsolete with the error flag set,
                ' so source code cannot name them. An integer such as 38 cast to ActionType still
                ' reaches this check and returns True.
                If AttributeMethods.TryGetAttribute(Of ObsoleteAttribute, ActionType)(attrib, setting) Then
                    If (attrib IsNot Nothing) Then
                        Return True
                    End If
                End If
            Catch ex As Exception
            End Try
            Return False
        End Function
        Private Shared Function IsPresentLicense(license As License.License, licenseType As LicenseType) As Boolean
            ' A missing license, or a dependence of LicenseType.None, counts as absent.
            If license Is Nothing OrElse licenseType = LicenseType.None Then Return False

            Select Case licenseType
                ' CloudLight and CloudFull satisfy each other: a license with only CloudFull
                ' passes a CloudLight dependence, and the reverse holds too.
                Case LicenseType.CloudLight, LicenseType.CloudFull
                    Return license.HasModule(LicenseType.CloudLight) OrElse license.HasModule(LicenseType.CloudFull)
                Case Else
                    Return license.HasModule(licenseType)
            End Select
        End Function

        ''' <summary>
        ''' Works out how an action is offered under a license by combining the verdicts of every
        ''' license dependence attribute on the member. Any exception leads to Unknow.
        ''' </summary>
        Public Shared Function GetAllowedAction(license As License.License, settingEn As ActionType) As SettingLicenseDependence.ActionOfSetting
            Try
                ' Obsolete members are hidden before any license is consulted, whatever
                ' dependences they carry.
                If IsSettingObsolete(settingEn) Then Return SettingLicenseDependence.ActionOfSetting.Hide

                Dim listLicenseDependeces As New List(Of GartaNia.Fundamentals.Model.License.ILicenseDependencesAttribute)
                ' Members without a license dependence, which are most of them, return Unknow at
                ' this point.
                If Not AttributeMethods.TryGetAttributes(Of GartaNia.Fundamentals.Model.License.ILicenseDependencesAttribute, ActionType)(listLicenseDependeces, settingEn) OrElse listLicenseDependeces Is Nothing OrElse listLicenseDependeces.Count = 0 Then
                    Return SettingLicenseDependence.ActionOfSetting.Unknow
                End If

                Dim retval As SettingLicenseDependence.ActionOfSetting? = Nothing
                For Each licenseDependece In listLicenseDependeces
                    Dim licenseType As LicenseType = licenseDependece.LicenseType

                    ' Presence has three states: Nothing when no license object is given, False
                    ' for a None dependence, and otherwise the answer from IsPresentLicense.
                    ' isLoggedUser stays False when there is no license.
                    Dim isPresentLicenseBoolean? As Boolean = Nothing
                    Dim isLoggedUser As Boolean = False
                    If license IsNot Nothing Then
                        isLoggedUser = license.LoggedUserUsed
                        If licenseType <> LicenseType.None Then
                            isPresentLicenseBoolean = IsPresentLicense(license, licenseType)
                        Else
                            isPresentLicenseBoolean = False
                        End If
                    End If

                    Dim retval_singleLicenseDependence? As SettingLicenseDependence.ActionOfSetting = Nothing
                    If licenseDependece IsNot Nothing Then

                        Dim typeDependence As LicenseTypeDependence = licenseDependece.TypeDependence

                        retval_singleLicenseDependence = SettingLicenseDependence.GetAllowedAction(
                            typeDependence,
                            isPresentLicenseBoolean,
                            isLoggedUser,
                            licenseType
                            )
                    End If

                    ' Each dependence's verdict is folded into the running result with
                    ' SettingLicenseDependence.Addition, starting from Nothing. How two verdicts
                    ' merge is decided entirely by Addition.
                    retval = SettingLicenseDependence.Addition(retval, retval_singleLicenseDependence)

                Next

                ' If the fold leaves Nothing, the answer is Unknow. An exception anywhere in the
                ' loop also ends in Unknow through the Catch below.
                If retval Is Nothing Then Return SettingLicenseDependence.ActionOfSetting.Unknow

                Return retval

            Catch ex As Exception
            End Try
            Return SettingLicenseDependence.ActionOfSetting.Unknow

        End Function

        ''' <summary>
        ''' Returns the name from the member's IconAttribute, for example "Recycle_Bin_16x16" for
        ''' MoveToRecycleBin. Members without one, such as ChangeName, return an empty string.
        ''' </summary>
        Public Shared Function GetImageName(item As ActionType) As String
            Dim attrib As IconAttribute = Nothing
            If AttributeMethods.TryGetAttribute(Of IconAttribute, ActionType)(attrib, item) Then
                Return attrib.IconName
            Else
                Return ""
            End If
        End Function

        ''' <summary>
        ''' Writes every property as an attribute on the element built by the base class. TableId
        ''' and ActionId are written as integers, so the enum numbering fixes their meaning in the
        ''' XML. The stored TableId is written, not the adjusted TableIdDependOnActionId.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim result As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(result, "logEntryId", Me.LogEntryId)
            SetAttribute(result, "recordId", Me.RecordId)
            SetAttribute(result, "tableId", CInt(Me.TableId))
            SetAttribute(result, "actionId", CInt(Me.ActionId))
            SetAttribute(result, "actionDate", Me.ActionDate)
            SetAttribute(result, "performedBy", Me.PerformedBy)
            SetAttribute(result, "performedBy_Name", Me.PerformedBy_Name)
            SetAttribute(result, "performedBy_DisplayName", Me.PerformedBy_DisplayName)
            SetAttribute(result, "itemName", Me.ItemName)
            SetAttribute(result, "entryData", Me.EntryData)
            SetAttribute(result, "performedByIsUnavailable", Me.PerformedByIsUnavailable)
            SetAttribute(result, "recordsCount", Me.RecordsCount)
            SetAttribute(result, "itemNumber", Me.ItemNumber)
            SetAttribute(result, "sendToContactIdList", Me.SendToContactIdList)
            SetAttribute(result, "contactId", Me.ContactId)
            SetAttribute(result, "contactName", Me.ContactName)
            SetAttribute(result, "recordIdList", Me.RecordIdList)
            SetAttribute(result, "fileId", Me.FileId)
            SetAttribute(result, "isNewSubscribedItem", Me.IsNewSubscribedItem)
            SetAttribute(result, "contactRecordId", Me.ContactRecordId)
            SetAttribute(result, "contactTableId", Me.ContactTableId)

            Return result
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As LogEntry
            ' The element name must equal the class name "LogEntry"; any other tag throws
            ' ArgumentException before anything is read.
            If (currentElement.Name <> GetType(LogEntry).Name) Then
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(LogEntry).Name}. Was {currentElement.Name}.")
            End If

            Dim result As LogEntry = New LogEntry(provider)
            With result
                .LogEntryId = SerializableObject.GetInteger(currentElement, "logEntryId")
                .RecordId = SerializableObject.GetInteger(currentElement, "recordId")
                ' The integers are cast back to the enums without range checks, so an unknown
                ' number survives as an unnamed value.
                .TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)
                .ActionId = CType(SerializableObject.GetInteger(currentElement, "actionId"), ActionType)
                .ActionDate = SerializableObject.GetDate(currentElement, "actionDate")
                .PerformedBy = SerializableObject.GetInteger(currentElement, "performedBy")
                .PerformedBy_Name = SerializableObject.GetString(currentElement, "performedBy_Name")
                .PerformedBy_DisplayName = SerializableObject.GetString(currentElement, "performedBy_DisplayName")
                .ItemName = SerializableObject.GetString(currentElement, "itemName")
                .EntryData = SerializableObject.GetString(currentElement, "entryData")
                .PerformedByIsUnavailable = SerializableObject.GetBoolean(currentElement, "performedByIsUnavailable")
                .RecordsCount = SerializableObject.GetInteger(currentElement, "recordsCount")
                .ItemNumber = SerializableObject.GetString(currentElement, "itemNumber")
                .SendToContactIdList = SerializableObject.GetString(currentElement, "sendToContactIdList")
                .ContactId = SerializableObject.GetInteger(currentElement, "contactId")
                .ContactName = SerializableObject.GetString(currentElement, "contactName")
                ' These five attributes are optional. When one is absent, its field keeps its
                ' initial value: an empty RecordIdList, zero FileId and contact ids, or False for
                ' IsNewSubscribedItem. The attributes before this point are read unconditionally.
                If (currentElement.Attributes("recordIdList") IsNot Nothing) Then
                    .RecordIdList = SerializableObject.GetString(currentElement, "recordIdList")
                End If
                If (currentElement.Attributes("fileId") IsNot Nothing) Then
                    .FileId = SerializableObject.GetInteger(currentElement, "fileId")
                End If
                If (currentElement.Attributes("isNewSubscribedItem") IsNot Nothing) Then
                    .IsNewSubscribedItem = SerializableObject.GetBoolean(currentElement, "isNewSubscribedItem")
                End If
                If (currentElement.Attributes("contactRecordId") IsNot Nothing) Then
                    .ContactRecordId = SerializableObject.GetInteger(currentElement, "contactRecordId")
                End If
                If (currentElement.Attributes("contactTableId") IsNot Nothing) Then
                    .ContactTableId = SerializableObject.GetInteger(currentElement, "contactTableId")
                End If
            End With


            Return result
        End Function

        Public Shared Function GetActiveVersionAsEntryData(document As Document) As String
            ' Example: an active version with MajorVersion 2 and MinorVersion 1 yields the version
            ' text "2.1". Both document and its ActiveVersion must be non-Nothing.
            Return GetDocumentVersionAsEntryData($"{document.ActiveVersion.MajorVersion}.{document.ActiveVersion.MinorVersion}")
        End Function

        Public Shared Function GetDocumentVersionAsEntryData(version As String) As String
            ' Produces the same name/previous/current triple as GetLogEntryDataString with an
            ' empty previous value: "Document Version", ChrW(2), ChrW(2), then the version.
            Return $"Document Version{ChrW(2)}{ChrW(2)}{version}"
        End Function


    End Class

End Namespace
