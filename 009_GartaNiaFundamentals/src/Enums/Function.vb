' Names permission values as Integer enum members and attaches to most of them three string keys,
' through the Label, DescriptionItem and FunctionGroup attributes: one for the label, one for the
' description and one for the group the member is listed under. The number is what a conversion to
' or from Integer works on. The name is what code and text parsing use, and the keys are what
' anything reading the attributes gets. Retired members remain, marked Obsolete, so their numbers
' stay taken. Many members share label, description or group keys, and every member from 78000
' upward carries the same three strings, so the keys alone do not single out a member.
Namespace Enums
    ''' <summary>
    ''' Every member's number is written out, so reordering, regrouping or inserting members leaves
    ''' all other values as they are. Only editing a number changes which member an Integer converts
    ''' to. No two members share a number here, and retired members keep theirs, so a new permission
    ''' must take a number that appears nowhere in this list. Numbers mostly run in blocks of a
    ''' thousand per area: units 1000s, archive cabinets 1300s, files 1500s, documents 2000s,
    ''' templates 4000s, administration 5000s, and so on upward. The listed group, however, comes
    ''' from the FunctionGroup key and not from the block. VB converts any Integer to an enum
    ''' without checking it, so a variable of this type can hold a number not listed here, and
    ''' Enum.IsDefined is the way to test for that. Function is a reserved word in Visual Basic, so
    ''' an unqualified reference to the type needs the brackets. Renaming a member changes what
    ''' ToString returns and what Enum.Parse accepts, but the number stays the same.
    ''' </summary>
    Public Enum [Function]
        ''' <summary>
        ''' This is the only negative value, and it sits below every permission number. It has no
        ''' Label, DescriptionItem or FunctionGroup attributes, so anything that reads those
        ''' attributes from every member must allow for them being absent here.
        ''' </summary>
        ForbiddenWithoutCheck = -1

        ''' <summary>
        ''' Zero is the value of any Function field or variable that is never assigned, so an unset
        ''' value reads as NotDefined and never as a permission. For that reason no real permission
        ''' may take 0.
        ''' </summary>
        NotDefined = 0
        ' The name callers use for no function.
        None = NotDefined

        ' Units
        <Label("@Function.OU_View"), DescriptionItem("@Description_ViewDepartment"), FunctionGroup("@Label_For_OU")> OU_View = 1000
        <Label("@Function.OU_Create"), DescriptionItem("@Description_CreateDepartment"), FunctionGroup("@Label_For_OU")> OU_Create = 1001
        <Label("@General_EditDepartmentProperties"), DescriptionItem("@Description_EditdepartmentProperties"), FunctionGroup("@Label_For_OU")> OU_Edit = 1002
        ''' <summary>
        ''' The enum has no Flags attribute and its numbers are not powers of two, so they cannot be
        ''' combined bitwise. For example, OU_Edit Or OU_Delete is 1002 Or 1003, which is 1003, the
        ''' same as OU_Delete alone. A set of granted permissions has to be held as a collection of
        ''' separate values.
        ''' </summary>
        <Label("@Function.OU_Delete"), DescriptionItem("@Description_DeleteDepartment"), FunctionGroup("@Label_For_OU")> OU_Delete = 1003
        <Label("@Function.OU_MoveCurrentToOther"), DescriptionItem("@Description_MoveDepartment"), FunctionGroup("@Label_For_OU")> OU_MoveCurrentToOther = 1004
        ''' <summary>
        ''' Viewing unit properties (1008) and viewing the unit itself (OU_View, 1000) are different
        ''' values. A test against one is never met by the other, and ReadOU (78334) near the end of
        ''' the enum is a third, unrelated number.
        ''' </summary>
        <Label("@General_ViewDepartmentProperties"), DescriptionItem("@Description_ViewDepartmentProperties"), FunctionGroup("@Label_For_OU")> OU_ViewProperties = 1008
        ''' <summary>
        ''' A retired member stays only to hold its number. Obsolete without the error flag turns a
        ''' reference into a compiler warning, not an error. Enum.GetValues, Enum.GetNames and
        ''' reflection still return retired members, so any code that lists every member has to
        ''' filter them out itself. If the member were deleted, its number would be free, and an
        ''' Integer 1009 converted to this type would then mean whatever new member took it.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_1009 = 1009
        ' Working Categories
        <Label("@Function.OUFolder_Create"), DescriptionItem("@Description_CreateAC"), FunctionGroup("@OUFolder")> OUFolder_Create = 1301
        <Label("@General_EditArchiveCabinetProperties"), DescriptionItem("@Description_EditACProperties"), FunctionGroup("@OUFolder")> OUFolder_Edit = 1302
        <Label("@Function.OUFolder_Delete"), DescriptionItem("@Description_DeleteAC"), FunctionGroup("@OUFolder")> OUFolder_Delete = 1303
        <Label("@Function.OUFolder_MoveGlobal"), DescriptionItem("@Description_MoveAC"), FunctionGroup("@OUFolder")> OUFolder_MoveGlobal = 1305
        <Label("@General_ViewArchiveCabinetProperties"), DescriptionItem("@Description_ViewACProperties"), FunctionGroup("@OUFolder")> OUFolder_ViewProperties = 1306
        ''' <summary>
        ''' Here view comes last in its block (1307), while in the unit block OU_View takes the
        ''' first number. The position of a number within a block says nothing about the kind of
        ''' permission. ArchiveCabinetViewProperty (78335) is a separate value from
        ''' OUFolder_ViewProperties (1306).
        ''' </summary>
        <Label("@General_ViewArchiveCabinet"), DescriptionItem("@Description_ViewAC"), FunctionGroup("@OUFolder")> OUFolder_View = 1307

        'File
        <Label("@Function.File_View"), DescriptionItem("@Description_ViewFile"), FunctionGroup("@General_File")> File_View = 1500
        ''' <summary>
        ''' Creating a file in a unit (1501) and creating a subfile inside a file (1502) are two
        ''' numbers, so a check that should allow both has to test each value. No member holds 1503.
        ''' </summary>
        <Label("@Function.File_CreateInOU"), DescriptionItem("@Description_CreateFile"), FunctionGroup("@General_File")> File_CreateInOU = 1501
        <Label("@Function.File_CreateInFile"), DescriptionItem("@Description_CreateSubfile"), FunctionGroup("@General_File")> File_CreateInFile = 1502
        ''' <summary>
        ''' This member is numbered in the file block but grouped under folders, like the other
        ''' folder members in 1504–1526. The FunctionGroup key, not the number, decides which group
        ''' it is listed under.
        ''' </summary>
        <Label("@Function.File_CreateFileFolder"), DescriptionItem("@Description_CreateFolder"), FunctionGroup("@General_folder")> File_CreateFileFolder = 1504
        ''' <summary>
        ''' No member holds 1505 to 1507 or 1509 to 1512. Unlike 1518, which a retired member holds,
        ''' these numbers are not taken by anything in this enum.
        ''' </summary>
        <Label("@Function.File_Delete"), DescriptionItem("@Description_DeleteFile"), FunctionGroup("@General_File")> File_Delete = 1508
        <Label("@Function.File_Move"), DescriptionItem("@Description_MoveFile"), FunctionGroup("@General_File")> File_Move = 1513
        <Label("@File_FileFolderMoveGlobal"), DescriptionItem("@Description_MoveFolder"), FunctionGroup("@General_folder")> File_FileFolderMoveGlobal = 1515
        ''' <summary>
        ''' Changing a file's type (1516) and changing a document's type
        ''' (Document_ChangeDocumentType, 2035) are separate values under separate group keys. No
        ''' member holds 1514 or 1517.
        ''' </summary>
        <Label("@Function_ChangeFileType"), DescriptionItem("@Description_ChangeFileType"), FunctionGroup("@General_File")> File_ChangeFileType = 1516
        ''' <summary>
        ''' This retired member has no attributes at all. Reading its Label attribute by reflection
        ''' gives Nothing, as it does for ForbiddenWithoutCheck, so code that reads the attribute of
        ''' each member has to allow for that.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_1518 = 1518
        ''' <summary>
        ''' Unlocking (1519) and locking (File_LockFileAndDocuments, 1531) are two separate numbers
        ''' with their own description keys. Granting one member is not the same value as granting
        ''' the other.
        ''' </summary>
        <Label("@File_ChangeFileStatus"), DescriptionItem("@Description_AllowUnlockCases"), FunctionGroup("@General_File")> File_UnlockFileAndDocuments = 1519

        <Label("@Function.File_DeleteDocumentOrPictureFolder"), DescriptionItem("@Description_DeleteFolder"), FunctionGroup("@General_folder")> File_DeleteDocumentOrPictureFolder = 1520
        ''' <summary>
        ''' Editing (1521) and viewing (1523) file properties are separate values. The matching
        ''' folder values take 1522 and 1524 in between, so the odd and even numbers in this run
        ''' belong to different kinds of item.
        ''' </summary>
        <Label("@General_EditProperties"), DescriptionItem("@Description_EditProperties"), FunctionGroup("@General_File")> File_EditProperties = 1521
        <Label("@General_EditFolderProperties"), DescriptionItem("@Description_EditFolderProperties"), FunctionGroup("@General_folder")> File_EditFolderProperties = 1522
        <Label("@General_ViewProperties"), DescriptionItem("@Description_ViewProperties"), FunctionGroup("@General_File")> File_ViewProperties = 1523
        <Label("@General_ViewFolderProperties"), DescriptionItem("@Description_ViewFolderProperties"), FunctionGroup("@General_folder")> File_ViewFolderProperties = 1524
        <Label("@General_ChangeDiscardingCode"), DescriptionItem("@Description_ChangeDiscardingCodeForCases"), FunctionGroup("@General_File")> File_ChangeDiscardingCode = 1525
        <Label("@General_ViewDocumentPictureFolder"), DescriptionItem("@Description_ViewFolder"), FunctionGroup("@General_folder")> File_ViewFolder = 1526
        <Label("@General_SetDateAatFileCreation"), DescriptionItem("@Description_SetDateAtFileCreation"), FunctionGroup("@General_File")> File_SetDateAtFileCreation = 1527
        ''' <summary>
        ''' This member is retired but still carries its Label, DescriptionItem and FunctionGroup
        ''' attributes, unlike most retired members. Code that lists members by these attributes
        ''' sees it the same as a live member unless it also checks for ObsoleteAttribute. The same
        ''' holds for Conversion_Convert_2003_2007 and
        ''' AutomaticDiscarding_DeleteFromDiscardingRecycleBin.
        ''' </summary>
        <Label("@SKI_ChangeOrgUnitWhenEditing"), DescriptionItem("@SKI_ChangeOrgUnitDescription"), FunctionGroup("@General_File"), Obsolete("This item is no longer used")> File_ChangeOrganizationUnitWhenEditing = 1528
        <Label("@Function_ChangeFileResponsible"), DescriptionItem("@Description_ChangeFileResponsible"), FunctionGroup("@General_File")> File_ChangeResponsible = 1529
        ''' <summary>
        ''' Copying a file (1530) is a different value from copying documents (Document_Copy, 2032)
        ''' and from DocumentCopyAndPaste (78478). Holding one does not make a test against the
        ''' others pass.
        ''' </summary>
        <Label("@General_CopyFile"), DescriptionItem("@Description_CopyFile"), FunctionGroup("@General_File")> File_Copy = 1530
        <Label("@filestatus_lockcasesanddocuments"), DescriptionItem("@Description_AllowLockCases"), FunctionGroup("@General_File")> File_LockFileAndDocuments = 1531

        ' Documents
        <Label("@Function.Document_View"), DescriptionItem("@Description_ViewDocument"), FunctionGroup("@Document")> Document_View = 2001
        ''' <summary>
        ''' The document block starts at 2001. No member holds 2000 or 2004, and after 2008 the next
        ''' number is 2020, so nothing in this enum holds 2009 to 2019.
        ''' </summary>
        <Label("@Function.Document_Create"), DescriptionItem("@Description_CreateDocument"), FunctionGroup("@Document")> Document_Create = 2002
        <Label("@Function.Document_Move"), DescriptionItem("@Description_MoveDocument"), FunctionGroup("@Document")> Document_Move = 2003
        ''' <summary>
        ''' Deleting any document (2005) and deleting only one's own (2006) are two values. An
        ''' equality test against 2005 does not match 2006, so code that means to accept either has
        ''' to name both. DELETE_MY_DOCUMENT (78367) is a third number.
        ''' </summary>
        <Label("@Function.Document_Delete"), DescriptionItem("@Description_DeleteAnyDocuments"), FunctionGroup("@Document")> Document_Delete = 2005
        <Label("@Function.Document_Delete_Own"), DescriptionItem("@Description_DeleteOwnDocument"), FunctionGroup("@Document")> Document_DeleteCreated = 2006
        ''' <summary>
        ''' Undoing another user's checkout (2007) sits next to checking out (2008), and both are
        ''' distinct from CheckOut (78399) and CheckIn (78400) near the end of the enum.
        ''' </summary>
        <Label("@Function.Document_UndoCheckOutAnotherUser"), DescriptionItem("@Description_UndoEditingOtherUsersDocuments"), FunctionGroup("@Document")> Document_UndoCheckOutOfAnotherUser = 2007
        <Label("@Function_CheckOutDocs"), DescriptionItem("@Description_EditDocument"), FunctionGroup("@Document")> Document_CheckOut = 2008
        ''' <summary>
        ''' The four overwrite permissions 2020–2023 form a grid of own or others' versions by minor
        ''' or major. Own comes before others and minor before major, and each cell has its own
        ''' number.
        ''' </summary>
        <Label("@Function.Document_OverwriteOwnMinor"), DescriptionItem("@Description_OverwriteOwnDraft"), FunctionGroup("@Document")> Document_VersionOverwriteOwnMinor = 2020
        <Label("@Function.Document_OverwriteOthersMinor"), DescriptionItem("@Description_OverwriteOtherUsersDrafts"), FunctionGroup("@Document")> Document_VersionOverwriteOtherMinor = 2021
        <Label("@Function.Document_OverwriteOwnMajor"), DescriptionItem("@Description_OverwriteOwnPublishedDocuments"), FunctionGroup("@Document")> Document_VersionOverwriteOwnMajor = 2022
        <Label("@Function.Document_OverwriteOthersMajor"), DescriptionItem("@Description_OverwriteOtherUsersPublishedDocuments"), FunctionGroup("@Document")> Document_VersionOverwriteOtherMajor = 2023
        <Label("@Function.Document_RollBackVersion"), DescriptionItem("@Description_AllowRollBack"), FunctionGroup("@Document")> Document_VersionRollBack = 2024
        ''' <summary>
        ''' ExternalPublish_PublishDocuments (28003) and OneDrive_PublishDocuments (72000) use this
        ''' same label key and description key. Only the group key tells the three apart in a list,
        ''' and changing the text behind either key changes all three.
        ''' </summary>
        <Label("@Function.Document_Publish"), DescriptionItem("@Description_PublishDocuments"), FunctionGroup("@Document")> Document_VersionPublish = 2025
        ''' <summary>
        ''' Publishing (2025) and undoing publishing (2026) are separate values. PublishDocument
        ''' (78445) and ExternalPublication (78410) are further numbers, and this enum ties them to
        ''' these two by nothing but their names.
        ''' </summary>
        <Label("@Function.Document_UnDoPublish"), DescriptionItem("@Description_UndoPublishingDocuments"), FunctionGroup("@Document")> Document_VersionUnpublish = 2026
        <Label("@Function_DocShowOthersUnpublishedDocuments"), DescriptionItem("@Description_ViewOtherUsersDrafrs"), FunctionGroup("@Document")> Document_ShowOthersUnpublishedDocuments = 2027
        <Label("@Function_SaveDocument"), DescriptionItem("@Description_SendDocument"), FunctionGroup("@Document")> Document_SaveDocument = 2028
        ''' <summary>
        ''' 2029 is retired, and no member holds 2030 or 2031, so the document numbers resume at
        ''' 2032.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_2029 = 2029
        <Label("@Function_CopyDocuments"), DescriptionItem("@Description_CopyDocument"), FunctionGroup("@Document")> Document_Copy = 2032
        <Label("@Function_CreateDraftDocuments"), DescriptionItem("@Description_CreateDraftDocuments"), FunctionGroup("@Document")> Document_VersionDraft = 2033
        <Label("@Permission_AllowDeleteVersionHistory"), DescriptionItem("@Description_AllowDeleteVersionHistory"), FunctionGroup("@Document")> Document_DeleteVersions = 2034
        <Label("@General_ChangeDocumentType"), DescriptionItem("@Description_ChangeDocumentType"), FunctionGroup("@Document")> Document_ChangeDocumentType = 2035
        <Label("@General_EditDocumentPropeties"), DescriptionItem("@Description_EditDocumentProperties"), FunctionGroup("@Document")> Document_EditProperties = 2036
        <Label("@General_ViewDocumentProperties"), DescriptionItem("@Description_ViewDocumentProperties"), FunctionGroup("@Document")> Document_ViewProperties = 2037
        <Label("@General_AssignCustomVersion"), DescriptionItem("@Description_AssignCustomVersion"), FunctionGroup("@Document")> Document_AssignCustomVersion = 2038
        <Label("@General_ChangeDiscardingCode"), DescriptionItem("@Description_ChangeDiscardingCode"), FunctionGroup("@Document")> Document_ChangeDiscardingCode = 2039
        <Label("@general_publishtopicasa"), DescriptionItem("@Description_PublishToPicasa"), FunctionGroup("@Document")> Document_AllowPublishToPicasa = 2040
        <Label("@Function_ChangeDocumentResponsible"), DescriptionItem("@Description_ChangeDocumentResponsible"), FunctionGroup("@Document")> Document_ChangeResponsible = 2041
        <Label("@General_ViewDraftDocuments"), DescriptionItem("@General_ViewDraftDocuments"), FunctionGroup("@Document")> Document_ViewDraftDocuments = 2042
        ''' <summary>
        ''' Sending for signing (2043) is one of several signing values. PublishAndRequestSigning
        ''' (78300), DocumentSendBySignRequest (78374), DocumentDocumentSigningRequest (78387) and
        ''' SigningRequestSigning (78411) are each separate numbers.
        ''' </summary>
        <Label("@SendForSigning"), DescriptionItem("@AllowUsersSendDocumentsForSigning"), FunctionGroup("@Document")> Document_SendForSigning = 2043

        ' Document and picture folders
        <Label("@Function_ChangeDocFolderResponsible"), DescriptionItem("@Description_ChangeFileResponsible"), FunctionGroup("@General_folder")> FileFolder_ChangeResponsible = 3001
        <Label("@General_ConvertToEmailFolder"), DescriptionItem("@Description_ConvertToEmailFolders"), FunctionGroup("@General_folder")> FileFolder_ConvertToEmailFolder = 3002
        <Label("@General_ConvertToDocFolder"), DescriptionItem("@Description_ConvertToDocumentFolders"), FunctionGroup("@General_folder")> FileFolder_ConvertToDocumentFolder = 3003

        ' Templates
        <Obsolete("This item is no longer used")> Template_GlobalEdit = 4000
        ''' <summary>
        ''' The retired Global template members hold 4000 to 4003 and 4005, with no attributes, and
        ''' no member holds 4004. The live ones took new numbers, so a stored 4000 converts to
        ''' Template_GlobalEdit and not to Template_Edit (4009).
        ''' </summary>
        <Obsolete("This item is no longer used")> Template_GlobalDelete = 4001
        <Obsolete("This item is no longer used")> Template_GlobalCreate = 4002
        <Obsolete("This item is no longer used")> Template_GlobalView = 4003
        <Obsolete("This item is no longer used")> Template_GlobalDeleteCreated = 4005
        <Label("@Functions_PermissionManagement"), DescriptionItem("@Description_ManageTemplatePermissions"), FunctionGroup("@General_Template")> Template_PermissionManagement = 4006
        <Label("@Functions_MangageFolders"), DescriptionItem("@Description_ManageTemplateFolders"), FunctionGroup("@General_Template")> Template_FolderManagement = 4007
        <Label("@Functions_ManagerAccess"), DescriptionItem("@Description_ManageTemplates"), FunctionGroup("@General_Template")> Template_ManagerAccess = 4008
        ''' <summary>
        ''' The label keys of Template_Edit, Template_Delete and Template_View (4009, 4010, 4012)
        ''' still carry the names of the retired Global members at 4000, 4001 and 4003. Keys are
        ''' plain strings with no tie to member names, so renaming a member leaves its key
        ''' unchanged, and the reverse is also true.
        ''' </summary>
        <Label("@Function.Template_GlobalEdit"), DescriptionItem("@Description_EditTemplate"), FunctionGroup("@General_Template")> Template_Edit = 4009
        <Label("@Function.Template_GlobalDelete"), DescriptionItem("@Description_DeleteTemplate"), FunctionGroup("@General_Template")> Template_Delete = 4010
        <Label("@General_CreateTemplate"), DescriptionItem("@Description_CreateTemplate"), FunctionGroup("@General_Template")> Template_Create = 4011
        <Label("@Function.Template_GlobalView"), DescriptionItem("@Description_ViewTemplate"), FunctionGroup("@General_Template")> Template_View = 4012
        <Label("@function.template_globalmove"), DescriptionItem("@Description_MoveTemplate"), FunctionGroup("@General_Template")> Template_Move = 4013

        ' Administrative Functions
        ' Documents and files
        <Label("@Function.General_DocumentStoreEdit"), DescriptionItem("@Description_ManageDocumentStore"), FunctionGroup("@General_documentsandfiles")> General_DocumentStoreEdit = 5000
        <Label("@Function.General_DocumentTypeEdit"), DescriptionItem("@Description_ManageDocumentTypes"), FunctionGroup("@General_documentsandfiles")> General_DocumentTypeEdit = 5001
        <Label("@Function.General_FileTypeEdit"), DescriptionItem("@Description_ManageFileTypes"), FunctionGroup("@General_documentsandfiles")> General_FileTypeEdit = 5002

        ' Roles and administrative permissions
        <Label("@Function.General_Permission"), DescriptionItem("@Description_ManageModulePermissions"), FunctionGroup("@Setup_RolesAndAdministrativePermissions")> General_Permission = 5003
        ' Metaforms designer
        <Label("@Description_DesignFileForm"), DescriptionItem("@Description_DesignFileForm"), FunctionGroup("@Functions_Metafomrsdesigner")> General_MetaFormsFiles = 5006
        ''' <summary>
        ''' This member comes after the metaforms entry in the source, but its group key puts it
        ''' under roles and administrative permissions together with General_Permission (5003).
        ''' Position in the source sets neither the number nor the group.
        ''' </summary>
        <Label("@Function.General_RolesEdit"), DescriptionItem("@Description_ManageRolesAndOrgPermissions"), FunctionGroup("@Setup_RolesAndAdministrativePermissions")> General_RolesEdit = 5008
        <Label("@Function.General_SequenceEdit"), DescriptionItem("@Description_ManageNumberSeries"), FunctionGroup("@General_documentsandfiles")> General_NumberSeriesEdit = 5009
        <Label("@Functions_Extensions"), DescriptionItem("@Description_ManageDocumentFormatsAndExtensions"), FunctionGroup("@General_documentsandfiles")> General_Extensions = 5011
        ''' <summary>
        ''' 5014 is retired. No member holds 5004, 5005, 5007, 5010, 5012 or 5013, so the
        ''' administrative block has gaps that no retired member fills.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_5014 = 5014
        <Label("@Permissions_ChangeFileNumber"), DescriptionItem("@Description_ChangeFileNumber"), FunctionGroup("@General_documentsandfiles")> General_ChangeFileNumber = 5015
        <Label("@General_CreateOfficeProfile"), DescriptionItem("@Description_ManageMSOfficeProfiles"), FunctionGroup("@document_microsoftofficeprofiles")> General_OfficeProfileSetup = 5016
        <Label("@General_EditTasktype"), DescriptionItem("@Description_ManageTaskTypes"), FunctionGroup("@General_documentsandfiles")> General_TaskTypeEdit = 5017
        ''' <summary>
        ''' This member is numbered among the administrative functions but grouped with the address
        ''' book by its group key.
        ''' </summary>
        <Label("@permissions_EditContactTYpe"), DescriptionItem("@Description_ManageContactLists"), FunctionGroup("@Permissions_AddressBookGeneral")> General_ContactTypeEdit = 5018 'Reserved for use in by the the new Contact Program
        ''' <summary>
        ''' 5020 is retired, and no member holds 5019 or 5021, so 5022 is the next live number.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_5020 = 5020
        <Label("@Function.Sql_credentials"), DescriptionItem("@Description_ManageSQLViewAccounts"), FunctionGroup("@sql_viewlist")> General_SQLViewCredentials = 5022
        <Label("@AdministrativeFunctions_MangageDocStatus"), DescriptionItem("@Description_ManageDocumentStatus"), FunctionGroup("@General_documentsandfiles")> General_ManageDocumentStatuses = 5023
        <Label("@AdministrativeFunctions_ManageProjectStatus"), DescriptionItem("@Description_ManageFileStatus"), FunctionGroup("@General_documentsandfiles")> General_ManageProjectStatuses = 5024
        <Label("@General_ManageNoiseLists"), DescriptionItem("@General_ManageNoiseLists"), FunctionGroup("@general_functions")> General_ManageNoiseLists = 5025
        <Label("@General_ManageCustomSendTo"), DescriptionItem("@Description_ManageCustomSendTo"), FunctionGroup("@General_documentsandfiles")> General_ManageCustomSendTo = 5026
        <Label("@Function_ManageCustomIcons"), DescriptionItem("@Description_ManageCustomIcons"), FunctionGroup("@general_customicons")> General_ManageCustomIcons = 5028
        <Label("@General_SystemAdministration"), DescriptionItem("@General_SystemAdministration"), FunctionGroup("@general_functions")> General_ManageSystemSetupForm = 5029
        <Label("@Permission_ManageWorkflow"), DescriptionItem("@Description_ManageWFs"), FunctionGroup("@general_functions")> General_ManageWorkFlow = 5030
        <Label("@Function_ViewActiveUsersList"), DescriptionItem("@Description_ViewActiveUsersList"), FunctionGroup("@General_GroupsAndUsers")> General_ViewActiveUsers = 5031
        <Label("@Settings_AllowEditOtherUsersPhotos"), DescriptionItem("@Description_AllowEditOtherUsersPhotos"), FunctionGroup("@General_GroupsAndUsers")> General_Allow_Edit_Other_Users_Photos = 5032
        <Label("@Settings_AllowAccessToActionCenter"), DescriptionItem("@Description_ActionCenterAccess"), FunctionGroup("@general_functions")> General_AccessActionCenter = 5033
        <Label("@Permission_ManageExtendedNotesPermissionProfiles"), DescriptionItem("@Description_ManageExtendedNotesProfiles"), FunctionGroup("@general_functions")> General_ManageExtendedNotesPermissionProfiles = 5035
        ''' <summary>
        ''' No member holds 5034, 5036 or 5037. This value sits in the users and groups list by its
        ''' group key, not in the administrative group that its number block suggests.
        ''' </summary>
        <Label("@General_AccessToHDManager"), DescriptionItem("@Description_AccessToHDManager"), FunctionGroup("@General_GroupsAndUsers")> General_AccessToHDManager = 5038
        <Label("@General_ManagePropertyChangeRules"), DescriptionItem("@Description_ManagePropertyChangeRules"), FunctionGroup("@general_functions")> General_ManagePropertyChangesRules = 5039
        ''' <summary>
        ''' Managing directory synchronisation rules (5040) and ActiveDirectorySync (78316) are two
        ''' unrelated numbers. A test against one does not match the other.
        ''' </summary>
        <Label("@General_ManageADSyncRules"), DescriptionItem("@Description_ManageADSyncRules"), FunctionGroup("@General_GroupsAndUsers")> General_ManageADSyncronizationRules = 5040
        ''' <summary>
        ''' ContextMenuEditorAccess (78329) is a separate number from this one, and MenuBuilder
        ''' (78326) is separate from CompanyDefinedMenus_Management (19000). Each pair has to be
        ''' checked as two values.
        ''' </summary>
        <Label("@General_ManageCustomContextMenu"), DescriptionItem("@Description_ManageCustomMenu"), FunctionGroup("@general_functions")> General_ManageCustomContextMenu = 5041
        <Label("@General_ViewRolesAssignedToUser"), DescriptionItem("@Description_ViewRolesAssignedToUser"), FunctionGroup("@General_GroupsAndUsers")> General_ViewRolesAssignedToUser = 5042
        <Label("@General_ManageTreeFonts"), DescriptionItem("@Description_ManageTreeFonts"), FunctionGroup("@general_functions")> General_ManageTreeFonts = 5043
        <Label("@Function_ManageNoteTypes"), DescriptionItem("@Description_ManageNoteTypes"), FunctionGroup("@General_documentsandfiles")> General_NoteTypeEdit = 5044

        ''' <summary>
        ''' These two retired members keep descriptive names instead of the DeletedObsoleteItem_
        ''' form, so finding retired members by name misses them. The ObsoleteAttribute is the one
        ''' mark that every retired member here carries.
        ''' </summary>
        <Obsolete("This item is no longer used")> General_Modify_CPR = 5045
        <Obsolete("This item is no longer used")> General_Merge_CPR_for_documents = 5046
        <Label("@DocumentFlow_ManageDocFlowTypes"), DescriptionItem("@DocumentFlow_ManageDocFlowTypes"), FunctionGroup("@General_documentsandfiles")> General_ManageDocumentFlowTypes = 5047
        <Label("@Enums.Function_EditConversations"), DescriptionItem("@Enums.Function_EditConversations"), FunctionGroup("@general_functions")> General_EditConversations = 5048
        ''' <summary>
        ''' 5049 is the highest administrative number. Signing permissions are spread over this
        ''' member, Document_SendForSigning (2043) and General_ManageSigningEnvelopes (77000), each
        ''' under its own group key.
        ''' </summary>
        <Label("@Signing_ManageSigningEmailTemplate"), DescriptionItem("@Signing_AllowManage"), FunctionGroup("@general_functions")> General_ManageSigningEmailTemplates = 5049
        ' Users and groups
        <Label("@Function.Group_View"), DescriptionItem("@Description_ViewUsersAndGroups"), FunctionGroup("@General_GroupsAndUsers")> Group_View = 6000
        ''' <summary>
        ''' Editing every user's profile (6001) and editing only one's own (6002) are two values.
        ''' Granting 6001 does not make a test against 6002 pass. General_Options_Editprofileimage
        ''' (78432) is a further value.
        ''' </summary>
        <Label("@Function_EditAllUserProfiles"), DescriptionItem("@Description_EditOtherUsersProfile"), FunctionGroup("@General_GroupsAndUsers")> Group_EditAllUsers = 6001
        <Label("@Function_EditOwnUserProfile"), DescriptionItem("@Description_EditOwnUsersProfile"), FunctionGroup("@General_GroupsAndUsers")> Group_EditOwnUser = 6002
        <Label("@Function_ManageLocalGroups"), DescriptionItem("@Description_ManageLocalGroups"), FunctionGroup("@General_GroupsAndUsers")> Group_ManageLocal = 6003
        <Label("@Permissions_DeleteADGroups"), DescriptionItem("@Description_DeleteADGroups"), FunctionGroup("@General_GroupsAndUsers")> Group_DeleteADGroups = 6004

        ' Taxonomi
        <Label("@Function.Taxonomy_Edit"), DescriptionItem("@Description_EditTopicInTaxonomyTree"), FunctionGroup("@Journal_Items")> JournalItem_Edit = 7000
        ''' <summary>
        ''' These member names say JournalItem while their label keys say Taxonomy. The two are
        ''' independent strings, so renaming one side does not update the other.
        ''' </summary>
        <Label("@Function.Taxonomy_Create"), DescriptionItem("@Description_CreateTopicInTaxonomyTree"), FunctionGroup("@Journal_Items")> JournalItem_Create = 7001
        <Label("@Function.Taxonomy_Delete"), DescriptionItem("@Description_DeleteTopicInTaxonomyTree"), FunctionGroup("@Journal_Items")> JournalItem_Delete = 7002
        ''' <summary>
        ''' The taxonomy block runs from 7000 to 7003. JournalFunction_IsJournalUsed (78481) is a
        ''' separate value far from this block.
        ''' </summary>
        <Label("@Function.Taxonomy_View"), DescriptionItem("@Description_ViewTaxonomy"), FunctionGroup("@Journal_Items")> JournalItem_View = 7003

        ' Address book
        <Label("@Function.AddressBook_View"), DescriptionItem("@Description_ViewAB"), FunctionGroup("@Permissions_AddressBookGeneral")> AddressBook_View = 8000
        <Label("@Function.AddressBook_Edit"), DescriptionItem("@Function.AddressBook_Edit"), FunctionGroup("@Permissions_ModuleRolePermissions")> AddressBook_Edit = 8001
        <Label("@Function.AddressBook_Delete"), DescriptionItem("@Function.AddressBook_Delete"), FunctionGroup("@Permissions_ModuleRolePermissions")> AddressBook_Delete = 8002
        <Label("@Function.AddressBook_Create"), DescriptionItem("@Function.AddressBook_Create"), FunctionGroup("@Permissions_ModuleRolePermissions")> AddressBook_Create = 8003
        ''' <summary>
        ''' AddressBook_Merge (8004) and ABMergeContact (78491) are two unrelated numbers, so a test
        ''' for one is never met by the other.
        ''' </summary>
        <Label("@AdminFunction_MergewithCompany"), DescriptionItem("@AdminFunction_MergewithCompany"), FunctionGroup("@Permissions_ModuleRolePermissions")> AddressBook_Merge = 8004
        <Label("@Function_ZipCodeEditor"), DescriptionItem("@Description_ManageZipCodeLibrary"), FunctionGroup("@Permissions_AddressBookGeneral")> AddressBook_ZipCodeMaintain = 8005
        <Label("@Function_CreateZipCodesFromPropertyForm"), DescriptionItem("@Description_AddZipCodesToLibrary"), FunctionGroup("@Permissions_AddressBookGeneral")> AddressBook_ZipCodeCreateOnTheFly = 8006
        <Label("@Function_ContactPositionMaintenance"), DescriptionItem("@Description_ManageContactPositions"), FunctionGroup("@Permissions_AddressBookGeneral")> AddressBook_ContactPositionMaintenance = 8007
        <Label("@Settings_ManageAddressBookSetup"), DescriptionItem("@Description_ManageABSetup"), FunctionGroup("@Permissions_AddressBookGeneral")> AddressBook_ManageABSetup = 8008
        <Label("@General_EditContactPoperties"), DescriptionItem("@Description_ModifyContacts"), FunctionGroup("@Addressbook")> AB_ModifyContacts = 8009
        <Label("@General_DeleteContacts"), DescriptionItem("@Description_DeleteContacts"), FunctionGroup("@Addressbook")> AB_DeleteContacts = 8010
        <Label("@General_ViewContacts"), DescriptionItem("@Description_ViewContacts"), FunctionGroup("@Addressbook")> AB_ViewContacts = 8011
        <Label("@General_DisableContacts"), DescriptionItem("@General_DisableContacts"), FunctionGroup("@Permissions_ModuleRolePermissions")> AB_DisableContacts = 8012
        <Label("@General_EnableContacts"), DescriptionItem("@General_EnableContacts"), FunctionGroup("@Permissions_ModuleRolePermissions")> AB_EnableContacts = 8013
        <Label("@General_ViewDisabledContacts"), DescriptionItem("@General_ViewDisabledContacts"), FunctionGroup("@Permissions_ModuleRolePermissions")> AB_ViewDisabledContacts = 8014
        <Label("@General_ViewContactProperties"), DescriptionItem("@Description_ViewContactsProperties"), FunctionGroup("@Addressbook")> AB_ViewContactsProperties = 8015

        ' Administrative settings
        <Label("@Function.Administrative_Settings_Edit"), DescriptionItem("@Description_ManageSettings"), FunctionGroup("@General_Settings")> Setting_Edit = 10000
        ''' <summary>
        ''' Settings (10000) and labels (11000) each form a block with a single member, and no
        ''' member holds 9000. CreateLabels (78324) is a different number from Label_Edit.
        ''' </summary>
        <Label("@Function.Administrative_Label_Edit"), DescriptionItem("@Description_EditLabels"), FunctionGroup("@LabelEditor")> Label_Edit = 11000

        ' Diagnostics
        <Label("@function_ShowServices"), DescriptionItem("@Description_ShowDiagnostics"), FunctionGroup("@General_Diagnostics")> Diagnostics_Services_Show = 12000
        <Label("@Function_DiagnosticsServicesAlert"), DescriptionItem("@Function_DiagnosticsServicesAlert"), FunctionGroup("@General_Diagnostics")> Diagnostics_Services_Alert = 12001

        <Label("@Function_ViewExtendedInformation"), DescriptionItem("@Description_ViewExtendedInformation"), FunctionGroup("@General_Diagnostics")> Diagnostics_ViewExtendedInformation = 12002
        ''' <summary>
        ''' Running performance tests (12003) and Have_Show_Performance_Permission (78338) are
        ''' separate values. Diagnostics (78325) is a further one, unrelated to the 12000 block
        ''' despite its name.
        ''' </summary>
        <Label("@General_RunPerformaceTests"), DescriptionItem("@Description_RunPerformanceTests"), FunctionGroup("@General_Diagnostics")> Diagnostics_RunPerformanceTests = 12003

        ' Recycle bin manager
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_13000 = 13000
        ''' <summary>
        ''' The recycle bin block starts at 14001. 13000 is held by a retired member, and no member
        ''' here uses 14000.
        ''' </summary>
        <Label("@RecycleBin_ViewAllDocuments"), DescriptionItem("@Description_ViewRecycleBin"), FunctionGroup("@RecycleBin_RecycleBin")> RecycleBinManager_View = 14001
        <Label("@RecycleBin_RestoreAllDocuments"), DescriptionItem("@Description_RestoreDocumentFromRB"), FunctionGroup("@RecycleBin_RecycleBin")> RecycleBinManager_Restore = 14002
        <Label("@RecycleBin_EmptyAllDocuments"), DescriptionItem("@Description_EmptyRB"), FunctionGroup("@RecycleBin_RecycleBin")> RecycleBinManager_DeletePermanently = 14003
        <Label("@Function_RestoreOwnDeletedDocuments"), DescriptionItem("@Description_RestoreOwnDeletedDocuments"), FunctionGroup("@RecycleBin_RecycleBin")> RecycleBinManager_ViewAndRestoreOwn = 14004
        ''' <summary>
        ''' RecycleBinManageOwn (78413), RecycleBinManageDeletePermanentlyOwn (78415),
        ''' EmptyPersoanalRecyclebin (78426) and ExplorerRestoreOwn (78391) are further own-item
        ''' values that are each distinct from this one.
        ''' </summary>
        <Label("@Function_EmptyOwnDeletedDocuments"), DescriptionItem("@Description_EmptyOwnDeletedDocuments"), FunctionGroup("@RecycleBin_RecycleBin")> RecycleBinManager_EmptyOwn = 14005

        '  Template recycle bin manager 
        <Label("@Permissions_SeeTemplateRecyclebin"), DescriptionItem("@Description_ViewTemplateRecycleBin"), FunctionGroup("@Permissions_TemplateRecycleBin")> TemplateRecycleBinManager_View = 15000
        <Label("@Template_restoreTemplate"), DescriptionItem("@Description_RestoreTemplate"), FunctionGroup("@Permissions_TemplateRecycleBin")> TemplateRecycleBinManager_Restore = 15001
        <Label("@Permission_DeletePermanently"), DescriptionItem("@Description_EmptyRecycleBin"), FunctionGroup("@Permissions_TemplateRecycleBin")> TemplateRecycleBinManager_DeletePermanently = 15002

        '  Form folder
        <Label("@Form_CreateFormFolder"), DescriptionItem("@Description_CreateFormFolder"), FunctionGroup("@General_FormFolder")> FormFolder_Create = 16000
        <Label("@General_DeleteFormFolder"), DescriptionItem("@Description_DeleteFormFolder"), FunctionGroup("@General_FormFolder")> FormFolder_Delete = 16001
        <Label("@General_EditWorkflowFolderProperties"), DescriptionItem("@Description_EditFormFolderProperties"), FunctionGroup("@General_FormFolder")> FormFolder_Edit = 16002
        <Label("@Form_MoveFormFolder"), DescriptionItem("@Description_MoveFormFolder"), FunctionGroup("@General_FormFolder")> FormFolder_Move = 16003
        <Label("@General_ViewWorkflowFolderProperties"), DescriptionItem("@Description_ViewFormFolderProperties"), FunctionGroup("@General_FormFolder")> FormFolder_ViewProperties = 16004
        <Label("@General_ViewFormFolder"), DescriptionItem("@Description_ViewFormFolder"), FunctionGroup("@General_FormFolder")> FormFolder_View = 16005

        ' WorkflowFlow
        <Label("@WorkflowFlow_CreateWorkFlowForm"), DescriptionItem("@Description_CreateWorkflowForm"), FunctionGroup("@WorkflowFlow_WorkFlowForm")> FormData_Create = 17000
        <Label("@WorkflowForm_DeleteWorflowForm"), DescriptionItem("@Description_DeleteWFForm"), FunctionGroup("@WorkflowFlow_WorkFlowForm")> FormData_Delete = 17001
        <Label("@General_EditWorkflowFormProperties"), DescriptionItem("@Description_EditWFProperties"), FunctionGroup("@WorkflowFlow_WorkFlowForm")> FormData_Edit = 17002
        <Label("@WorkflowForm_MoveWorkflowForm"), DescriptionItem("@Description_MoveWFForm"), FunctionGroup("@WorkflowFlow_WorkFlowForm")> FormData_Move = 17003
        <Label("@General_ViewWorkflowFormProperties"), DescriptionItem("@Description_ViewWFProperties"), FunctionGroup("@WorkflowFlow_WorkFlowForm")> FormData_ViewProperties = 17004

        ''' <summary>
        ''' 18000 is retired while 18001 is live, so the 18000 block holds a single usable
        ''' permission.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_18000 = 18000
        ''' <summary>
        ''' This member is numbered well outside the file block (1500s) but is grouped with the file
        ''' permissions by its group key. Moving it in the source keeps 18001, and renaming it
        ''' changes only its name-based text, such as ToString and Parse.
        ''' </summary>
        <Label("@General_AllowSimilarFileNamesInTree"), DescriptionItem("@Description_AllowSimilarFileNames"), FunctionGroup("@General_File")> Tree_AllowDuplicateFilesInSameLavel = 18001
        '' User defined menues 
        <Label("@Functions_MenuesPermission"), DescriptionItem("@Description_ManageUserDefinedMenus"), FunctionGroup("@gartaniaexplorer_menuadmin")> CompanyDefinedMenus_Management = 19000

        ' Mailing list
        <Label("@MailList_ViewInNavigation"), DescriptionItem("@Description_ViewMailList"), FunctionGroup("@General_MailList")> MailList_ViewInNavigation = 20000
        ''' <summary>
        ''' The True argument makes any reference to this member by name a compile error, not just a
        ''' warning, so these three mail list members cannot be used in code at all. They stay only
        ''' to hold 20001, 20002 and 20004. Enum.GetValues, Enum.GetNames and reflection still
        ''' return them, attributes included.
        ''' </summary>
        <Label("@MailList_ImportDocuments"), DescriptionItem("Description_ImportDocuments"), FunctionGroup("@General_MailList"), Obsolete("Please use MailList.Distribute permission instead", True)> MailList_ImportDocuments = 20001
        <Label("@MailList_PrintReport"), DescriptionItem("@Description_PrintListAsPDF"), FunctionGroup("@General_MailList"), Obsolete("Please use MailList.Distribute permission instead", True)> MailList_PrintReport = 20002
        ''' <summary>
        ''' This member has no Obsolete attribute, so it can still be used by name, while its
        ''' neighbours 20002 and 20004 cannot. MailList (78479) and MailListFailedMessages (78361)
        ''' are separate values.
        ''' </summary>
        <Label("@MailList_Administrator"), DescriptionItem("@Description_ManageMailList"), FunctionGroup("@General_MailList")> MailList_Administrator = 20003
        <Label("@MailList_EditFieldContent"), DescriptionItem("@Description_EditContentInMailList"), FunctionGroup("@General_MailList"), Obsolete("Please use MailList.Distribute permission instead", True)> MailList_EditFieldContent = 20004

        ' Resources
        <Label("Function.CustomSendTo_View"), DescriptionItem("Function.CustomSendTo_View"), FunctionGroup("CustomSendTo_View")> CustomSendTo_View = 21000
        ''' <summary>
        ''' Like CustomSendTo_View above, its keys have no leading @, and its group key is the
        ''' member name itself. Each such member therefore forms a group of its own in a list
        ''' grouped by key.
        ''' </summary>
        <Label("Function.ProjectType_View"), DescriptionItem("Function.ProjectType_View"), FunctionGroup("ProjectType_View")> ProjectType_View = 22000

        ' Filter template 
        <Label("@Function_ShareSearchWithOthers"), DescriptionItem("@Description_ShareSearchWithOthers"), FunctionGroup("@General_Search")> Search_ShareWithOtherUsers = 23000
        <Label("@Function_EditOtherUsersSavedSearches"), DescriptionItem("@Description_EditOtherUsersSavedSearches"), FunctionGroup("@General_Search")> Search_EditCreatedByOther = 23001
        ''' <summary>
        ''' A key is a plain string, so any edit to it, even one letter or a change of case, makes
        ''' the member point at a different key. Keep each key exactly as written unless the text it
        ''' names is changed along with it.
        ''' </summary>
        <Label("@Fuction_DeleteOtherUsersSavedSearches"), DescriptionItem("@Description_DeleteSavedSearchesOfOtherUsers"), FunctionGroup("@General_Search")> Search_DeleteCreatedByOther = 23002
        ''' <summary>
        ''' No member holds 23003. ViewSynonyms (78313) is a separate value from managing synonyms
        ''' here.
        ''' </summary>
        <Label("@General_ManageSynonyms"), DescriptionItem("@Description_ManageSynonyms"), FunctionGroup("@General_Search")> Search_Manage_Synonyms = 23004
        <Label("@General_ManageCustomPeriods"), DescriptionItem("@Description_ManageCustomPeriods"), FunctionGroup("@General_Search")> Search_Manage_Custom_Periods = 23005
        ''' <summary>
        ''' FreeTextSearchTemplatesConfigManager (78317) is a different number from managing search
        ''' templates (23006). A test against one does not match the other.
        ''' </summary>
        <Label("@General_ManageSearchTemplates"), DescriptionItem("@Description_ManageSearchTemplates"), FunctionGroup("@General_Search")> Search_Manage_Search_Templates = 23006

        ' Saved search. This module should not be accessible to web users
        <Label("Function.SavedSearch_View"), DescriptionItem("Function.SavedSearch_View"), FunctionGroup("SavedSearch_View")> SavedSearch_View = 24000
        ''' <summary>
        ''' The whole 25000 block, from 25000 to 25003, is retired, and it lies between
        ''' SavedSearch_View and SearchResultView_View.
        ''' </summary>
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_25000 = 25000
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_25001 = 25001
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_25002 = 25002
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_25003 = 25003
        ''' <summary>
        ''' This member shares the group key SavedSearch_View with SavedSearch_View (24000) even
        ''' though its number opens its own 26000 block, so both are listed in one group.
        ''' </summary>
        <Label("Function.SearchResultView_View"), DescriptionItem("Function.SearchResultView_View"), FunctionGroup("SavedSearch_View")> SearchResultView_View = 26000

        '  Log permissions
        <Label("@Function_LogModuleAdministrator"), DescriptionItem("@Description_ManageLog"), FunctionGroup("@Function_LogModule")> LogModule_LogModuleAdministrator = 27000
        ' Access to log
        <Label("@Function_AccessToFullLog"), DescriptionItem("@Description_AccessToFullLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessToFullLog = 27001
        ''' <summary>
        ''' No member holds 27002, so the log numbers jump from 27001 to 27003.
        ''' </summary>
        <Label("@Function_AccessLogOnGartaniaUsers"), DescriptionItem("@Description_AccessToUserLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessLogOnAllGartaNiaUsers = 27003
        ''' <summary>
        ''' GeneralLogViewer (78310), ModuleLogViewer (78311), HAVE_VIEW_LOG_PERMISSION (78337) and
        ''' GENERAL_SYSTEM_LOG (78376) are each separate values from viewing logs here.
        ''' </summary>
        <Label("@Log_ViewLog"), DescriptionItem("@Description_ViewLog"), FunctionGroup("@Function_LogModule")> LogModule_ViewLogs = 27004
        ''' <summary>
        ''' PermissionLogViewer (78312) is a separate number from this permission change log value.
        ''' </summary>
        <Label("@Permission_AccessToPermissionChangeLog"), DescriptionItem("@Description_AccessToPermissionLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessToPermissionChangeLog = 27005
        ''' <summary>
        ''' This member and LogModule_ViewRolesForItem (27007) are numbered in the log block but
        ''' listed by their group key with roles and administrative permissions, not with the log
        ''' module.
        ''' </summary>
        <Label("@General_ViewReadPermissions"), DescriptionItem("@Description_ViewReadPermissionsAssignedToItem"), FunctionGroup("@setup_rolesandadministrativepermissions")> LogModule_ViewReadPermissionsForItem = 27006
        <Label("@General_ViewOrganizationalRoles"), DescriptionItem("@Description_ViewOrgRolesAssignedToItem"), FunctionGroup("@setup_rolesandadministrativepermissions")> LogModule_ViewRolesForItem = 27007
        <Label("@General_AccessToTemplateLog"), DescriptionItem("@Description_AccessToTemplateLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessToTemplateLog = 27008
        <Label("@Function_AccessToTasksLog"), DescriptionItem("@Description_AccessToTasksLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessToTaskLog = 27009
        <Label("@Function_AccessToABLog"), DescriptionItem("@Description_AccessToABLog"), FunctionGroup("@Function_LogModule")> LogModule_AccessToAddressBookLog = 27010

        ' External publishing
        <Label("@ExternalPublish_EPModuleAdministrator"), DescriptionItem("@Description_ExternalPublishModuleAdministrator"), FunctionGroup("@ExternalPublish_ExternalPublish")> ExternalPublish_ModuleAdministrator = 28000
        <Label("@ExternalPublish_FullPublishAccessView"), DescriptionItem("@ExternalPublish_FullPublishAccessView"), FunctionGroup("@ExternalPublish_ExternalPublish")> ExternalPublish_FullExternalPublishView = 28001
        <Label("@ExternalPublish_AccessToFullPublishExecution"), DescriptionItem("@Description_AccessToFullExternalPublishView"), FunctionGroup("@ExternalPublish_ExternalPublish")> ExternalPublish_FullExternalPublishExtecution = 28002
        <Label("@Function.Document_Publish"), DescriptionItem("@Description_PublishDocuments"), FunctionGroup("@ExternalPublish_ExternalPublish")> ExternalPublish_PublishDocuments = 28003
        ''' <summary>
        ''' Its keys have no leading @, and its group key is its own name, so it forms a group of
        ''' one. ExternalPublication (78410) is a separate value.
        ''' </summary>
        <Label("Function.ExternalPublishSite_View"), DescriptionItem("Function.ExternalPublishSite_View"), FunctionGroup("ExternalPublishSite_View")> ExternalPublishSite_View = 29000

        ''' <summary>
        ''' This member carries Without label, Without Description and Without group, the same three
        ''' strings as several members further on and every member from 78000 up. A list grouped by
        ''' key puts all of them in one group.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Workflow_View = 30000

        ' Tab permissions
        <Label("@General_ManagePersonalTabs"), DescriptionItem("@Description_ManagePersonalTabs"), FunctionGroup("@General_TabsAndFavFolders")> Tab_ManagePersonal = 31000
        ' Tab permissions
        <Label("@General_ManageSharedTabsAndFavFolders"), DescriptionItem("@Description_ManageSharedTabs"), FunctionGroup("@General_TabsAndFavFolders")> Tab_ManageShared = 31001
        ''' <summary>
        ''' 31002 and 31003 share the 31000 block with the two tab members above, but they carry the
        ''' Without group key, so they do not list with Tab_ManagePersonal and Tab_ManageShared.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Tab_AdminSharedTabs = 31002
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Tab_ViewSharedTabs = 31003

        ' Integration function
        <Label("@Permissions_ManageAutomaticFileCreation"), DescriptionItem("@Description_MangeATCModule"), FunctionGroup("@General_AutomaticFileCreation")> Integration_ManageAutomaticFileCreation = 32000

        '  Note profiles
        <Label("Function.NoteProfile_View"), DescriptionItem("Function.NoteProfile_View"), FunctionGroup("NoteProfile_View")> NoteProfile_View = 33000

        'Alerts
        <Label("@General_SubscribeToAlerts"), DescriptionItem("@Description_SubscribeToActions"), FunctionGroup("@General_Alerts")> Alert_Subscribe = 33001
        <Label("@General_SubscribeToAlertsOnBehalf"), DescriptionItem("@Description_SubscribeToActionsOnBehalfOfUsers"), FunctionGroup("@General_Alerts")> Alert_SubscribeonBehalf = 33002
        ' Conversion
        <Obsolete("This item is no longer used"), Label("@General_Conversion2003To2007"), DescriptionItem("@Description_Convert2003To2007"), FunctionGroup("@General_Conversion")> Conversion_Convert_2003_2007 = 34000

        ' Document type
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> DocumentType_View = 35000 'This functionid is currently not used

        ' Explorer views
        <Label("@General_ManageCustomColumnViews"), DescriptionItem("@Description_ManageCustomColumnViews"), FunctionGroup("@General_Explorer")> Explorer_ManageCustomColumnViews = 36000
        <Label("@General_ChangeColumnsManually"), DescriptionItem("@Description_ChooseColumnView"), FunctionGroup("@General_Explorer")> Explorer_ChangeColumnsManually = 36001
        <Label("@General_ModifyColumnViewsOfOthers"), DescriptionItem("@Description_ModifyColumnViewsOfOthers"), FunctionGroup("@General_Explorer")> Explorer_ModifyColumnViewsOfOthers = 36002
        <Label("@Genral_ChangeViewForItems"), DescriptionItem("@Description_ChangeViewForItems"), FunctionGroup("@General_Explorer")> Explorer_ChangeViewForObjects = 36003
        ''' <summary>
        ''' Its keys have no leading @, and its group key is its own name.
        ''' ClientApplicationFunctions_UseCustomExplorerView (78456) is a separate value from the
        ''' column view members above.
        ''' </summary>
        <Label("Function.ExplorerView_View"), DescriptionItem("Function.ExplorerView_View"), FunctionGroup("ExplorerView_View")> ExplorerView_View = 37000

        ' Letter mailing
        <Label("@General_ShareLetterMailingLists"), DescriptionItem("@Description_ShareLetterMailingLists"), FunctionGroup("@General_LetterMailing")> LML_Share = 38000
        <Label("@General_EditSharedLMLs"), DescriptionItem("@Description_EditLetterMailingListsOfOtherUsers"), FunctionGroup("@General_LetterMailing")> LML_EditSharedByOtherUser = 38001
        <Label("@General_DeleteSharedLMLs"), DescriptionItem("@Description_DeleteLMLOfOtherUsers"), FunctionGroup("@General_LetterMailing")> LML_DeleteSharedByOtherUser = 38002
        ''' <summary>
        ''' Unlike 38000 to 38002, this member has the Without group key. NewLetterMailingList
        ''' (78492) and DeleteLetterMailingList (78493) are further separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> LML_ViewSharedByOtherUser = 38003

        ' Web page (website)
        <Label("@General_AccessToAdministration"), DescriptionItem("@Description_AccessToAdministration"), FunctionGroup("@General_DNWE")> Web_AdministrationPage = 39000
        <Label("@DNWE_CreateWebSpace"), DescriptionItem("@Description_CreateWebSpace"), FunctionGroup("@General_DNWE")> Web_CreateWebSpace = 39001
        <Label("@Function_AllowCheckinInWebClient"), DescriptionItem("@Description_AllowCheckInDialogInWebClient"), FunctionGroup("@General_DNWE")> Web_AllowCheckInDialog = 39002
        <Label("@DNWE_AccessToPageEditing"), DescriptionItem("@DNWE_AccessToPageEditing"), FunctionGroup("@General_DNWE")> Web_PageEditing = 39003

        ' State archive
        <Label("@General_AccessToSAModule"), DescriptionItem("@Description_AccessToSAModule"), FunctionGroup("@General_StateArchiving")> StateArchive_AccessModule = 40000 ' Access to SA module
        <Label("@General_ManageSAPeriods"), DescriptionItem("@Description_ManageSAPeriods"), FunctionGroup("@General_StateArchiving")> StateArchive_ManagePeriods = 40001
        <Label("@General_General_ChangeArchivingState"), DescriptionItem("@Description_ChangeArchivingState"), FunctionGroup("@General_StateArchiving")> StateArchive_ChangeArchiveState = 40002

        ' Auto discarding
        <Label("@General_ManageDiscardingCodes"), DescriptionItem("@Description_ManageDiscardingCodes"), FunctionGroup("@General_AutomaticDiscarding")> AutomaticDiscarding_ManageDiscardingCodes = 41000
        <Label("@General_AccessToDiscardingRB"), DescriptionItem("@Description_AccessToDiscardingRecycleBin"), FunctionGroup("@General_AutomaticDiscarding")> AutomaticDiscarding_AccessDiscardingRecycleBin = 41001
        <Obsolete("This item is no longer used"), Label("@General_DeleteFromDiscardingRB"), DescriptionItem("@Description_DeleteFromDiscardingRecycleBin"), FunctionGroup("@General_AutomaticDiscarding")> AutomaticDiscarding_DeleteFromDiscardingRecycleBin = 41002
        ''' <summary>
        ''' Restoring stays live at 41003 after the retired 41002. No member holds 42000, so the
        ''' next block begins at 43000.
        ''' </summary>
        <Label("@General_RestoreFromDiscardingRB"), DescriptionItem("@Description_RestoreFromDiscardingRecycleBin"), FunctionGroup("@General_AutomaticDiscarding")> AutomaticDiscarding_RestoreFromDiscardingRecycleBin = 41003

        ' Favourites
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Favourite_Share = 43000

        ' Permissions
        <Label("@General_ViewPermissions"), DescriptionItem("@Description_ViewPermissions"), FunctionGroup("@Permission_List")> Permissions_ViewRights = 44000
        <Label("@General_SetPermissions"), DescriptionItem("@Description_SetPermissions"), FunctionGroup("@Permission_List")> Permissions_SetRights = 44001
        <Label("@General_SetPermissionOnOwnDocuments"), DescriptionItem("@Description_SetPermissionOnOwnDocuments"), FunctionGroup("@Permission_List")> Permissions_SetPermissionOnOwnDocuments = 44002
        <Label("@Function_SetPermissionsOnOwnDocFolder"), DescriptionItem("@Function_SetPermissionsOnOwnDocFolderDescription"), FunctionGroup("@Permission_List")> Permissions_SetPermissionOnOwnFileFolder = 44003
        <Label("@Function_SetPermissionsOnOwnFile"), DescriptionItem("@Function_SetPermissionsOnOwnFileDescription"), FunctionGroup("@Permission_List")> Permissions_SetPermissionOnOwnFile = 44004

        ' Subjects
        <Label("Function.Subject_View"), DescriptionItem("Function.Subject_View"), FunctionGroup("Subject_View")> Subject_View = 45000

        ' Accounts
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Account_View = 46000 'This is no longer in use 24/9 2014

        ' Organization roles
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> OrganizationRoleView = 47000 'This functionid is currently used for viewing organization roles

        ' Shortcuts
        <Label("@General_ManageShortcuts"), DescriptionItem("@Description_ManageShorcuts"), FunctionGroup("@General_Shortcuts")> Manage_Shortcuts = 47100

        ' Committees
        <Label("@Ag-da_Agenda"), DescriptionItem("@Ag-da_Agenda"), FunctionGroup("@Agenda_Group_Committees")> Agenda_Committees_SeeCommittee = 48001
        ''' <summary>
        ''' The live committee, case management, inbox and agenda members from 48001 to 48304 each
        ''' use one key for both label and description, so the two attributes show the same text for
        ''' each of them.
        ''' </summary>
        <Label("@Ag-da_CommitteeAdministrator"), DescriptionItem("@Ag-da_CommitteeAdministrator"), FunctionGroup("@Agenda_Group_Committees")> Agenda_Committees_CommitteeAdministrator = 48002
        <Label("@Ag-da_CommitteeCopyItemsToOtherCommittee"), DescriptionItem("@Ag-da_CommitteeCopyItemsToOtherCommittee"), FunctionGroup("@Agenda_Group_Committees")> Agenda_Committees_CopyItemsToOtherCommittee = 48003
        ''' <summary>
        ''' Inside the 48000 block the hundreds separate the agenda areas. Committees take
        ''' 48001–48003, case management 48101–48107, inbox 48201–48206, and agenda 48301–48307,
        ''' with 48305 and 48306 retired. A new agenda permission takes a free number in the hundred
        ''' of its area.
        ''' </summary>
        <Label("@Ag-da_CaseManagement_SeeCaseManagementFolder"), DescriptionItem("@Ag-da_CaseManagement_SeeCaseManagementFolder"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_SeeCaseManagementFolder = 48101
        ''' <summary>
        ''' This key ends partway through the member's name. Keys are fixed strings and are not
        ''' built from names, so the full member name does not lead to this key.
        ''' </summary>
        <Label("@Ag-da_CaseManagement_CreateEditSeeDeleteOwnDocum"), DescriptionItem("@Ag-da_CaseManagement_CreateEditSeeDeleteOwnDocum"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_CreateEditSeeDeleteOwnDocuments = 48102
        <Label("@Ag-da_CaseManagement_SeeOthersDocuments"), DescriptionItem("@Ag-da_CaseManagement_SeeOthersDocuments"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_SeeOthersDocuments = 48103
        <Label("@Ag-da_CaseManagement_EditOthersDocuments"), DescriptionItem("@Ag-da_CaseManagement_EditOthersDocuments"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_EditOthersDocuments = 48104
        <Label("@Ag-da_CaseManagement_DeleteOthersDocuments"), DescriptionItem("@Ag-da_CaseManagement_DeleteOthersDocuments"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_DeleteOthersDocuments = 48105
        <Label("@Ag-da_CaseManagement_TransferOwnPublishedDocumen"), DescriptionItem("@Ag-da_CaseManagement_TransferOwnPublishedDocumen"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_TransferOwnPublishedDocumentsToInbox = 48106
        <Label("@Ag-da_CaseManagement_TransferOthersPublishedDocu"), DescriptionItem("@Ag-da_CaseManagement_TransferOthersPublishedDocu"), FunctionGroup("@Ag-da_Group_Drafts")> Agenda_CaseManagement_TransferOthersPublishedDocumentsToInbox = 48107
        <Label("@Ag-da_Inbox_SeeInboxFolderAndOwnDocuments"), DescriptionItem("@Ag-da_Inbox_SeeInboxFolderAndOwnDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_SeeInboxFolderAndOwnDocuments = 48201
        <Label("@Ag-da_Inbox_CreateEditDeleteOwnDocuments"), DescriptionItem("@Ag-da_Inbox_CreateEditDeleteOwnDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_CreateEditDeleteOwnDocuments = 48202
        <Label("@Ag-da_Inbox_SeeOthersDocuments"), DescriptionItem("@Ag-da_Inbox_SeeOthersDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_SeeOthersDocuments = 48203
        <Label("@Ag-da_Inbox_EditOthersDocuments"), DescriptionItem("@Ag-da_Inbox_EditOthersDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_EditOthersDocuments = 48204
        <Label("@Ag-da_Inbox_DeleteOthersDocuments"), DescriptionItem("@Ag-da_Inbox_DeleteOthersDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_DeleteOthersDocuments = 48205
        <Label("@Ag-da_Inbox_TransferPublishedDocuments"), DescriptionItem("@Ag-da_Inbox_TransferPublishedDocuments"), FunctionGroup("@Ag-da_Group_Queue")> Agenda_Inbox_TransferPublishedDocuments = 48206
        ''' <summary>
        ''' This member is numbered in the inbox hundred (48207) but grouped with committees by its
        ''' group key.
        ''' </summary>
        <Label("@Ag-da_Inbox_ContributorFromCaseSystem"), DescriptionItem("@Ag-da_Inbox_ContributorFromCaseSystem"), FunctionGroup("@Agenda_Group_Committees")> Agenda_Committees_ContributorFromCaseSystem = 48207
        <Label("@Ag-da_Agenda_SeeAgendaFolder"), DescriptionItem("@Ag-da_Agenda_SeeAgendaFolder"), FunctionGroup("@Agenda_Group_Agenda")> Agenda_Agenda_SeeAgendaFolder = 48301
        ''' <summary>
        ''' Creating and editing meetings (48302) is distinct from CREATE_MEETING (78365) and
        ''' SeeMeeting (78100). A test against one of them never matches the others.
        ''' </summary>
        <Label("@Ag-da_Agenda_CreateEditMeetings"), DescriptionItem("@Ag-da_Agenda_CreateEditMeetings"), FunctionGroup("@Agenda_Group_Agenda")> Agenda_Agenda_CreateEditMeetings = 48302
        <Label("@Ag-da_Agenda_AgendaManager"), DescriptionItem("@Ag-da_Agenda_AgendaManager"), FunctionGroup("@Agenda_Group_Agenda")> Agenda_Agenda_AgendaManager = 48303
        <Label("@Ag-da_Agenda_EnterDecisionsAndLockMinutes"), DescriptionItem("@Ag-da_Agenda_EnterDecisionsAndLockMinutes"), FunctionGroup("@Agenda_Group_Agenda")> Agenda_Agenda_EnterDecisionsAndLockMinutes = 48304
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_48305 = 48305
        <Obsolete("This item is no longer used")> DeletedObsoleteItem_48306 = 48306
        ''' <summary>
        ''' 48307 breaks the agenda pattern: its label and description keys differ, and it follows
        ''' the retired 48305 and 48306. EDIT_AGENDA_ADMIN_SETTINGS (78362) is a separate value.
        ''' </summary>
        <Label("@Function_ManageAgenda"), DescriptionItem("@Function_AgendaAdministratorDescription"), FunctionGroup("@Agenda_Group_Agenda")> Agenda_AgendaAdministrator = 48307
        ''' <summary>
        ''' This member is numbered inside the agenda block, yet its group key lists it under
        ''' reporting. It is separate from Report_ViewReport (49000).
        ''' </summary>
        <Label("@Report_AccessToReportCentre"), DescriptionItem("@Report_ActivatesModule"), FunctionGroup("@Report_Reporting")> Report_AccessReportCenter = 48401

        ' Report
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> Report_ViewReport = 49000

        ' Map integration
        <Label("@Function_ManageMaps"), DescriptionItem("@Function_ManageMapObjectsDescription"), FunctionGroup("@Function_MapsIntegration")> MapIntegration_ManageMapOverlay = 50001

        '  Public access
        <Label("@PublicAccess_PermissionModuleName"), DescriptionItem("@PublicAccess_ModuleRoleDescription"), FunctionGroup("@General_PublicAccess")> PublicAccess_Administrator = 51001

        ' Currency
        <Label("@Currency_CurrencyManagement"), DescriptionItem("@Currency_CurrencyRoleDescription"), FunctionGroup("@scan_currency")> Currency_Module = 60001

        <Label("@Currency_ChangeFramework"), DescriptionItem("@Description_ChangeFrameworkPermission"), FunctionGroup("@Currency_Framework")> GARRETRA_Change_Framework = 70001
        <Label("@Currency_PublishFramework"), DescriptionItem("@Description_PublishFrameworkPermission"), FunctionGroup("@Currency_Framework")> GARRETRA_Publish_Framework = 70002
        <Label("@Currency_AgreementApprover"), DescriptionItem("@Description_ApproveAgreementPermission"), FunctionGroup("@Currency_Framework")> GARRETRA_Agreement_Approver = 70003
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> DocumentFlowType_View = 70004

        ''' <summary>
        ''' 71000, 74000 and 75000 each hold a single member carrying the Without group key, so none
        ''' of them lists with a named group.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> DocumentBoxSenderSystem_View = 71000
        ''' <summary>
        ''' ApplicationOtherPublishOneDrive (78395) and CloudServicesDocumentSendToOneDrive (78409)
        ''' are separate numbers from this member.
        ''' </summary>
        <Label("@Function.Document_Publish"), DescriptionItem("@Description_PublishDocuments"), FunctionGroup("@general_onedrive")> OneDrive_PublishDocuments = 72000

        ' MetaForm fields
        <Label("View field on metaform"), DescriptionItem("View field on metaform"), FunctionGroup("Metaform field")> MeatformField_ViewField = 73000
        ''' <summary>
        ''' The metaform field keys are plain words with no leading @, and view and edit share the
        ''' group key Metaform field. REVOLVINGMETAFORM_FIELD_SEE and REVOLVINGMETAFORM_FIELD_EDIT
        ''' (78200, 78201) are separate values.
        ''' </summary>
        <Label("Edit field on metaform"), DescriptionItem("Edit field on metaform"), FunctionGroup("Metaform field")> MeatformField_EditField = 73001

        'Digital post senders
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> DigitalPostSenderSystem_View = 74000
        'Digital post receivers
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> DigitalPostReceiverSystem_View = 75000

        '  Mailing list
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> MailingList_View = 76000
        ''' <summary>
        ''' MailingList_View and MailingList_Distribute (76000, 76001) are separate from the
        ''' MailList_ members in the 20000 block and from MailList (78479).
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> MailingList_Distribute = 76001

        ' Signing inviatation
        <Label("@Function_ManageSigningEnvelopes"), DescriptionItem("@Function_ManageSigningEnvelopesDescription"), FunctionGroup("@general_functions")> General_ManageSigningEnvelopes = 77000
        ' Further members that callers use (035), numbered after the last block.
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> ShortcutRead = 78000
        ''' <summary>
        ''' The shortcut members 78000 to 78002 are separate from Manage_Shortcuts (47100) and from
        ''' PermDeleteShortcutAll (78473).
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> ShortcutChange = 78001
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> ShortcutDelete = 78002
        ''' <summary>
        ''' 78100 and 78200 each open a hundred of their own, while from 78300 the numbers run
        ''' almost one by one. Since all these members share one group key, the numbers give no sign
        ''' of grouping.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> SeeMeeting = 78100
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> REVOLVINGMETAFORM_FIELD_SEE = 78200
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> REVOLVINGMETAFORM_FIELD_EDIT = 78201
        ' Further members that the Office add-in (014) uses, numbered after the last block.
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> PublishAndRequestSigning = 78300
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> E_CreateEditRoleTypeSigning = 78301
        ''' <summary>
        ''' 78302 is one value like any other. Nothing in this enum gives it a meaning over the
        ''' other members, and it compares unequal to NotDefined and to every other member.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")> AllowEverybody = 78302
        ' Further members that callers use, numbered after the last value in order of first use.
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        MetaModules = 78303
        ''' <summary>
        ''' The attribute sits on the line above the member name, and Visual Basic joins the two
        ''' after the attribute's closing bracket. The attributes always belong to the next member
        ''' declared, so moving a member line without its attribute line would attach the attributes
        ''' to another member.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ImportMeta = 78304
        ''' <summary>
        ''' CreateMeta (78305) and MetaFormsCreate (78474) are two unrelated numbers.
        ''' General_MetaFormsFiles (5006) is a third.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CreateMeta = 78305
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        SetupAllFunctions = 78306
        ''' <summary>
        ''' Metadesigner (78307) is a separate value from General_MetaFormsFiles (5006), whose group
        ''' key names the metaforms designer.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Metadesigner = 78307
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        SetupTemplates = 78308
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ADiskManagement = 78309
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        GeneralLogViewer = 78310
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ModuleLogViewer = 78311
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PermissionLogViewer = 78312
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ViewSynonyms = 78313
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ActiveUsers = 78314
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageMetaFormChangeRules = 78315
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ActiveDirectorySync = 78316
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FreeTextSearchTemplatesConfigManager = 78317
        ''' <summary>
        ''' Archive (78318) and StateArchive_AccessModule (40000) are unrelated numbers.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Archive = 78318
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageDatabaseConnectionsAccess = 78319
        ''' <summary>
        ''' ManageReport (78320), ReportRun (78428), Report_AccessReportCenter (48401) and
        ''' Report_ViewReport (49000) are four separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageReport = 78320
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CurrencyManagement = 78321
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageModulesAccess = 78322
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageWebHooks = 78323
        ''' <summary>
        ''' CreateLabels (78324) and Label_Edit (11000) are unrelated numbers.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CreateLabels = 78324
        ''' <summary>
        ''' The name Diagnostics belongs to this member alone, so Enum.Parse of the text Diagnostics
        ''' gives 78325 and not any of the Diagnostics_ members in the 12000 block.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Diagnostics = 78325
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        MenuBuilder = 78326
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EditNoiseTable = 78327
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ActionCenter = 78328
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ContextMenuEditorAccess = 78329
        ''' <summary>
        ''' No member holds 78330 to 78333, so ReadOU takes 78334. It is a separate value from
        ''' OU_View (1000).
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ReadOU = 78334
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ArchiveCabinetViewProperty = 78335
        ''' <summary>
        ''' Names in this tail mix upper case with underscores and mixed case. Enum.Parse matches
        ''' case unless its ignoreCase argument is True, so text such as Portal_Change_Share_File
        ''' converts only with that argument set.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PORTAL_CHANGE_SHARE_FILE = 78336
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        HAVE_VIEW_LOG_PERMISSION = 78337
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Have_Show_Performance_Permission = 78338
        ''' <summary>
        ''' Display_DocRevisions (78339), DocumentVersions (78386) and DocumentListVersionsViewAll
        ''' (78407) are three separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Display_DocRevisions = 78339
        ''' <summary>
        ''' ViewDocumentHistory (78340) and DocumentHistoryLog (78388) are separate numbers.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ViewDocumentHistory = 78340
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CreateFolder = 78341
        ''' <summary>
        ''' No member holds 78342, so DocumentShow takes 78343.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentShow = 78343
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ViewOuAfc = 78344
        ''' <summary>
        ''' CreateAutomaticFile (78345) and Integration_ManageAutomaticFileCreation (32000) are
        ''' unrelated numbers.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CreateAutomaticFile = 78345
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ViewOuFolderAfc = 78346
        ''' <summary>
        ''' ContactTypeView (78347) is separate from General_ContactTypeEdit (5018), which sits in
        ''' the address book group by its key.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ContactTypeView = 78347
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ContactView = 78348
        ''' <summary>
        ''' No member holds 78349 or 78350. From here, 78351 to 78356 are access members, one for
        ''' each kind of item, and each is its own value.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileAccess = 78351
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileFolderAccess = 78352
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OUFolderAccess = 78353
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OUAccess = 78354
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FormFolderAccess = 78355
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AgendaAccess = 78356
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_Contact_Edit = 78357
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_Contact_ChangeRD = 78358
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_General_RefData_Edit = 78359
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ABvViewPrivateFields = 78360
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        MailListFailedMessages = 78361
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EDIT_AGENDA_ADMIN_SETTINGS = 78362
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ADD_ADHOC_AGENDA_ITEM = 78363
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CREATE_AGENDAITEM = 78364
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CREATE_MEETING = 78365
        ''' <summary>
        ''' No member holds 78366. DELETE_MY_DOCUMENT (78367) and Document_DeleteCreated (2006) are
        ''' two separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DELETE_MY_DOCUMENT = 78367
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentList = 78368
        ''' <summary>
        ''' LockStatus (78369) is separate from File_LockFileAndDocuments (1531) and
        ''' File_UnlockFileAndDocuments (1519).
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        LockStatus = 78369
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        File_ShowFile = 78370
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        LocateTreeViewFile = 78371
        ''' <summary>
        ''' ShowPropertiesDocument (78372) and Document_ViewProperties (2037) are separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesDocument = 78372
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        LocateTreeViewDocument = 78373
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentSendBySignRequest = 78374
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EDIT_ORGANIZATON_UNIT = 78375
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        GENERAL_SYSTEM_LOG = 78376
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        VIEW_OUS_LOG = 78377
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EDIT_ORGANIZATION_SUBFOLDERS = 78378
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ADD_SUBFOLDER_TO_FILEFOLDER = 78379
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        VIEW_FILE_FOLDERS_LOG = 78380
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        VIEW_FILES_LOG = 78381
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EDIT_FILES = 78382
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        VIEW_DOCUMENTS_LOG = 78383
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EDIT_OWNS = 78384
        ''' <summary>
        ''' No member holds 78385, so DocumentVersions takes 78386.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentVersions = 78386
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentDocumentSigningRequest = 78387
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentHistoryLog = 78388
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerViewLogAll = 78389
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentExport = 78390
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerRestoreOwn = 78391
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerRestoreAll = 78392
        ''' <summary>
        ''' UploadDocument (78393) and ModuleExternalPublishing_NewDocumentUploadPermitted (78484)
        ''' are separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        UploadDocument = 78393
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerTakeDelayedPublicDocument = 78394
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ApplicationOtherPublishOneDrive = 78395
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerDeletePermanentlyAll = 78396
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExplorerDeletePermanentlyOwn = 78397
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        LoadAgenda = 78398
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CheckOut = 78399
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CheckIn = 78400
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeleteEmptyForm = 78401
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeleteFileFolder = 78402
        ''' <summary>
        ''' No member holds 78403, so DeletePublicFolder takes 78404.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeletePublicFolder = 78404
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeleteFree = 78405
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PACCheckin = 78406
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentListVersionsViewAll = 78407
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentFeatureSharing = 78408
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CloudServicesDocumentSendToOneDrive = 78409
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ExternalPublication = 78410
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        SigningRequestSigning = 78411
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        RecycleBinRestorePermanently = 78412
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        RecycleBinManageOwn = 78413
        ''' <summary>
        ''' No member holds 78414, so this member takes 78415.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        RecycleBinManageDeletePermanentlyOwn = 78415
        ''' <summary>
        ''' 78416 to 78422 form a run of ShowProperties members ending in AdministrationMode, each
        ''' its own value. They are separate from ShowPropertiesDocument (78372), which has no such
        ''' suffix.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesOUAdministrationMode = 78416
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesOUFolderAdministrationMode = 78417
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesDocumentAdministrationMode = 78418
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesShowPreviewFileAdministrationMode = 78419
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesFileFolderAdministrationMode = 78420
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesWorkflowFormFolderAdministrationMode = 78421
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowPropertiesOfWorkflowFormAdministrationMode = 78422
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ShowLogChangesofAllItems = 78423
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        UserCanViewLogChangesofItem = 78424
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        UserCanMoveItem = 78425
        ''' <summary>
        ''' Emptying values are spread out: 78426, 78427, 78442 and 78443 here, plus
        ''' RecycleBinManager_EmptyOwn (14005) and RecycleBinManager_DeletePermanently (14003). Each
        ''' is tested on its own.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EmptyPersoanalRecyclebin = 78426
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EmptyRecycleBin = 78427
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ReportRun = 78428
        ''' <summary>
        ''' Inside this type, Function_ApplicationView is an ordinary member name. From outside, it
        ''' is reached through the type name, which needs brackets when written unqualified.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Function_ApplicationView = 78429
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Function_ShowActiveVersion = 78430
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        Function_DocumentEditUnpublished = 78431
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        General_Options_Editprofileimage = 78432
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ViewDocumentInfo = 78433
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentEditActiveVersion = 78434
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentReadActiveVersion = 78435
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentEditAnyVersion = 78436
        ''' <summary>
        ''' No member holds 78437 to 78440, so AddSectionAtAnyLevel takes 78441.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AddSectionAtAnyLevel = 78441
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EMPTY_RECYCLE_BIN_ADMINISTRATION_AND_USER_ONLY = 78442
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EMPTY_RECYCLE_BIN_ADMINISTRATION = 78443
        ''' <summary>
        ''' No member holds 78444, so PublishDocument takes 78445.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PublishDocument = 78445
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CT_PublishSite_A = 78446
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CT_PublishSite_AD_Element = 78447
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        CT_PublishSite_A_Element_S = 78448
        ''' <summary>
        ''' FileSystemEditOuItemProperties (78449) and OU_Edit (1002) are separate values, as are
        ''' the other FileSystemEdit members and their counterparts in the earlier blocks.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileSystemEditOuItemProperties = 78449
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileSystemEditOuFolderProperties = 78450
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileSystemEditDocumentProperties = 78451
        ''' <summary>
        ''' No member holds 78452 or 78453, so this member takes 78454.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileSystemEditFormFolderProperties = 78454
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        FileSystemEditFormSubFolderProperties = 78455
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ClientApplicationFunctions_UseCustomExplorerView = 78456
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        idshowserverfeaturesad = 78457
        ''' <summary>
        ''' The OU_File_ members share a prefix with the unit block, but they carry the Without
        ''' group key and numbers in the 78000s, so they list apart from OU_View and its neighbours.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_File_Create_From_Existing = 78458
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_File_File_Move_From_OtherFolder = 78459
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_File_Folder_Create = 78460
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_File_FormFolder_Create = 78461
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_File_Document_Create = 78462
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_AddressBook_ManageResponsible = 78463
        ''' <summary>
        ''' No member holds 78464 to 78466, so this member takes 78467.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OU_Allow_Formfolder_Sign = 78467
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        OpenProjectProperties = 78468
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeleteAll = 78469
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        RestoreAll = 78470
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PermDeleteAll = 78471
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        RestoreOwnerOwn = 78472
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        PermDeleteShortcutAll = 78473
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        MetaFormsCreate = 78474
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        User = 78475
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AdvancedAddressBook = 78476
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        LoadContact = 78477
        ' Further members that callers use, numbered after the last value in order of first use.
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DocumentCopyAndPaste = 78478
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        MailList = 78479
        ''' <summary>
        ''' No member holds 78480, so JournalFunction_IsJournalUsed takes 78481.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        JournalFunction_IsJournalUsed = 78481
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AddressBookFunction_IsAddressBookUsed = 78482
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ModuleExternalPublishing_IsModuleExternalPublishingAllowed = 78483
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ModuleExternalPublishing_NewDocumentUploadPermitted = 78484
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        SystemFunction_IsAdmin = 78485
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        EditEmailsAndPhoneNumbers = 78486
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DefaultDocumentFlowEmployee = 78487
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ManageableRightsChangePassword = 78488
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ABManageAllContacts = 78489
        ''' <summary>
        ''' No member holds 78490, so ABMergeContact takes 78491.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ABMergeContact = 78491
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        NewLetterMailingList = 78492
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        DeleteLetterMailingList = 78493
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        ABDeleteGroupFromDB = 78494
        ''' <summary>
        ''' AB_Edit (78495) and AddressBook_Edit (8001) differ only in prefix but are unequal
        ''' values. A stored 8001 converts to AddressBook_Edit and never to this member.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_Edit = 78495
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        SeePermissions = 78496
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_EditPermission = 78497
        ''' <summary>
        ''' No member holds 78498 or 78499. AB_RemoveContact (78500) and AddressBook_RemoveContact
        ''' (78501) are two consecutive, separate values.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_RemoveContact = 78500
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AddressBook_RemoveContact = 78501
        ''' <summary>
        ''' Enum.GetValues returns the members sorted by their value taken as unsigned.
        ''' ForbiddenWithoutCheck (-1) therefore comes after every member here, and 0 appears twice,
        ''' once for NotDefined and once for None.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_Group_Create = 78502
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_Group_Delete = 78503
        ''' <summary>
        ''' 78504 is the highest value. Because NotDefined and None share 0, ToString of 0 may give
        ''' either name, so code that needs a fixed text for an unset value cannot rely on ToString.
        ''' </summary>
        <Label("Without label"), DescriptionItem("Without Description"), FunctionGroup("Without group")>
        AB_User_Create = 78504
    End Enum

End Namespace
