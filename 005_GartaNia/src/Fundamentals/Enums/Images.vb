Imports System

Namespace Fundamentals.Enums


    ''' <summary>
    ''' Members without an initialiser take the previous member's value plus one, starting from None
    ''' = 0. Inserting, removing or reordering a member therefore renumbers every implicit member
    ''' after it, up to the next explicit "= n". Callers that keep or compare the number rather than
    ''' the name would then see a different icon. VB accepts two members with the same value without
    ''' any warning, so a shift can silently collide with a pinned value further down.
    ''' </summary>
    Public Enum Images

#Region "Image enums"
        ' Klar
        <MobileIcon("None_32x32.gif")> None
        ''' <summary>
        ''' New is a VB keyword, so the brackets are needed to use it as a member name. Callers
        ''' still refer to it as Images.New.
        ''' </summary>
        <MobileIcon("New_32x32.png")> [New]
        <MobileIcon("Delete_16x16.png")> Delete
        <MobileIcon("Print_16x16.png")> Print
        <MobileIcon("Refresh_16x16.png")> Refresh
        <MobileIcon("Save_16x16.png")> Save
        <MobileIcon("Document_32x32.png")> Document
        <MobileIcon("DocumentWord_32x32.png")> DocumentWord
        <MobileIcon("DocumentExcel_32x32.png")> DocumentExcel
        <MobileIcon("DocumentPowerPoint_32x32.png")> DocumentPowerPoint
        <MobileIcon("DocumentPdf_32x32.png")> DocumentPdf
        <MobileIcon("DocumentZip_32x32.png")> DocumentZip
        <MobileIcon("DocumentVisio_32x32.png")> DocumentVisio
        <MobileIcon("DocumentInfoPath_32x32.png")> DocumentInfoPath
        <MobileIcon("File_32x32.png")> File
        <MobileIcon("ClipBoard_16x16.png")> ClipBoard
        <MobileIcon("Folder_32x32.png")> Folder
        <MobileIcon("FolderCreate_16x16.png")> FolderCreate
        <MobileIcon("MailRead_16x16.png")> MailRead
        <MobileIcon("MailUnread_16x16.gif")> MailUnread
        <MobileIcon("OU_32x32.png")> OU
        <MobileIcon("OUDisabled_16x16.gif")> OUDisabled
        <MobileIcon("RecycleBin_32x32.png")> RecycleBin
        <MobileIcon("Rights_16x16.png")> Rights
        <MobileIcon("Search_32x32.png")> Search
        <MobileIcon("Calendar_16x16.png")> Calendar
        <MobileIcon("User_16x16.png")> User
        <MobileIcon("UserDisabled_16x16.gif")> UserDisabled
        <MobileIcon("UserRed_32x32.png")> UserRed
        <MobileIcon("Group_32x32.png")> Group
        <MobileIcon("GroupDisabled_32x32.gif")> GroupDisabled
        <MobileIcon("Key_32x32.png")> Key
        <MobileIcon("KeyPad_16x16.png")> KeyPad
        <MobileIcon("CheckBoxField_16x16.png")> CheckBoxField ' Field stuff
        <MobileIcon("ComboBoxField_16x16.gif")> ComboBoxField
        <MobileIcon("DateField_16x16.png")> DateField
        <MobileIcon("DoubleField_16x16.gif")> DoubleField
        <MobileIcon("IntegerField_16x16.gif")> IntegerField
        <MobileIcon("MultiLineTextField_16x16.gif")> MultiLineTextField
        <MobileIcon("RadioButtonField_16x16.gif")> RadioButtonField
        <MobileIcon("TextField_16x16.gif")> TextField ' Stop here
        <MobileIcon("Properties_16x16.png")> Properties
        <MobileIcon("JournalItem_32x32.gif")> JournalItem
        <MobileIcon("Cancel_16x16.png")> Cancel
        <MobileIcon("AddressBook_16x16.png")> AddressBook
        <MobileIcon("Company_32x32.png")> Company
        <MobileIcon("Form_16x16.png")> Forms
        <MobileIcon("GlobalTemplate_32x32.png")> GlobalTemplate
        <MobileIcon("Person_32x32.png")> Person
        <MobileIcon("Role_16x16.gif")> Role
        <MobileIcon("Sequence_16x16.gif")> Sequence
        <MobileIcon("DocumentStore_32x32.png")> DocumentStore
        <MobileIcon("AddressType_16x16.gif")> AddressType
        <MobileIcon("EmailType_32x32.png")> EmailType
        <MobileIcon("PhoneType_16x16.gif")> PhoneType
        <MobileIcon("Attachment_16x16.png")> Attachment
        <MobileIcon("Template_32x32.png")> Template
        <MobileIcon("TaskOpened_32x32.png")> TaskOpened
        <MobileIcon("TaskCompleted_16x16.png")> TaskCompleted
        <MobileIcon("TaskList_32x32.png")> TaskList
        <MobileIcon("TaskAssignedTo_24x24.png")> TaskAssignedTo
        <MobileIcon("TaskAssignedToMe_24x24.png")> TaskAssignedToMe
        <MobileIcon("Pencil_16x16.png")> Pencil
        <MobileIcon("FileShortCut_32x32.png")> FileShortCut
        <MobileIcon("DocumentShortCut_32x32.png")> DocumentShortCut
        <MobileIcon("DocumentWordShortCut_32x32.png")> DocumentWordShortCut
        <MobileIcon("DocumentExcelShortCut_32x32.png")> DocumentExcelShortCut
        <MobileIcon("DocumentPowerPointShortCut_32x32.png")> DocumentPowerPointShortCut
        <MobileIcon("DocumentPdfShortCut_32x32.png")> DocumentPdfShortCut
        <MobileIcon("DocumentZipShortCut_32x32.png")> DocumentZipShortCut
        <MobileIcon("DocumentVisioShortCut_32x32.png")> DocumentVisioShortCut
        <MobileIcon("DocumentInfoPathShortCut_32x32.bmp")> DocumentInfoPathShortCut
        <MobileIcon("Mail_32x32.png")> Mail
        <MobileIcon("OK_16x16.png")> OK
        <MobileIcon("DeleteGif_16x16.gif")> DeleteGif
        <MobileIcon("DocumentWord2007_32x32.png")> DocumentWord2007
        <MobileIcon("DocumentExcel2007_32x32.png")> DocumentExcel2007
        <MobileIcon("DocumentPowerPoint2007_32x32.png")> DocumentPowerPoint2007
        <MobileIcon("DocumentVisio2007_32x32.png")> DocumentVisio2007
        <MobileIcon("DocumentOutlook2007_32x32.png")> DocumentOutlook2007
        <MobileIcon("Info_32x32.png")> Info
        <MobileIcon("Help_32x32.png")> Help
        ''' <summary>
        ''' Exit is a VB keyword, hence the brackets. The member name itself is Exit.
        ''' </summary>
        <MobileIcon("Exit_32x32.png")> [Exit]
        <MobileIcon("Remember_32x32.png")> Remember
        <MobileIcon("Sync_32x32.png")> Sync
        <MobileIcon("FolderSecurity_16x16.png")> FolderSecurity
        <MobileIcon("ImageFolder_32x32.png")> ImageFolder
        <MobileIcon("Photo_32x32.png")> Photo
        <MobileIcon("PhotoShortCut_32x32.png")> PhotoShortCut
        <MobileIcon("FolderWithDocuments_32x32.png")> FolderWithDocuments
        <MobileIcon("UnknownExtension_32x32.png")> UnknownExtension
        <MobileIcon("UnknownExtensionShortCut_32x32.png")> UnknownExtensionShortCut
        <MobileIcon("OUFolder_32x32.png")> OUFolder
        <MobileIcon("Plus_16x16.png")> Plus
        <MobileIcon("Minus_16x16.png")> Minus
        <MobileIcon("ConvertToDraft_16x16.png")> ConvertToDraft
        <MobileIcon("Publish_16x16.png")> Publish
        <MobileIcon("DocumentCheckOut_16x16.png")> DocumentCheckOut
        <MobileIcon("Move_16x16.png")> Move
        <MobileIcon("Undo_16x16.png")> Undo
        <MobileIcon("TaskBoard_32x32.png")> TaskBoard
        <MobileIcon("TaskChecked_16x16.png")> TaskChecked
        <MobileIcon("ShortCut_16x16.png")> ShortCut
        <MobileIcon("GarbageDelete_16x16.png")> GarbageDelete
        <MobileIcon("DocumentOK_16x16.png")> DocumentOK
        <MobileIcon("DocumentInto_16x16.png")> DocumentInto
        <MobileIcon("ArchiveFolder_32x32.png")> ArchiveFolder
        <MobileIcon("FolderLock_32x32.png")> FolderLock
        <MobileIcon("DocumentWordM2007_32x32.png")> DocumentWordM2007
        <MobileIcon("DocumentExcelM2007_32x32.png")> DocumentExcelM2007
        <MobileIcon("DocumentPowerPointM2007_32x32.png")> DocumentPowerPointM2007
        <MobileIcon("UserMonitor_32x32.png")> UserMonitor
        <MobileIcon("Copy_16x16.png")> Copy
        <MobileIcon("Contact_16x16.png")> Contact
        ''' <summary>
        ''' This member has no MobileIcon attribute, but it still takes a number in the count, 114.
        ''' Leaving out the attribute does not remove the member from the sequence.
        ''' </summary>
        TemplateArchiveFolder
        <MobileIcon("TemplateDisabled_16x16.png")> TemplateDisabled
        <MobileIcon("VCard_32x32.png")> VCard
        <MobileIcon("DataConnection_32x32.png")> DataConnection
        <MobileIcon("FormFolder_32x32.png")> FormFolder
        <MobileIcon("FormData_32x32.png")> FormData
        <MobileIcon("MailError_32x32.png")> MailError
        <MobileIcon("DataView_32x32.png")> DataView
        <MobileIcon("FormDataDefault_16x16.png")> FormDataDefault
        <MobileIcon("KeyDeleted_16x16.png")> KeyDeleted
        <MobileIcon("KeyWithTich_16x16.png")> KeyWithTich
        <MobileIcon("AddressFormat_16x16.gif")> AddressFormat
        <MobileIcon("FolderLockShortCut_32x32.bmp")> FolderLockShortCut
        <MobileIcon("DocumentWord2007ShortCut_32x32.png")> DocumentWord2007ShortCut
        <MobileIcon("DocumentExcel2007ShortCut_32x32.png")> DocumentExcel2007ShortCut
        <MobileIcon("DocumentPowerPoint2007ShortCut_32x32.png")> DocumentPowerPoint2007ShortCut
        <MobileIcon("DocumentVisio2007ShortCut_32x32.png")> DocumentVisio2007ShortCut
        <MobileIcon("DocumentOutlook2007ShortCut_32x32.png")> DocumentOutlook2007ShortCut
        <MobileIcon("MailShortCut_32x32.png")> MailShortCut
        ''' <summary>
        ''' Explicit 134 while MailShortCut above it counts to 132, so no member has the value 133.
        ''' Later members count on from 134, which is why Link lands on 141.
        ''' </summary>
        <MobileIcon("PartPicker_16x16.png")> PartPicker = 134 ' Since 5 somewhat deprecated (instead use Navigator->OrganizationSearchMethon.Default->ADResolver)
        <MobileIcon("Houses_32x32.png")> Houses
        <MobileIcon("NoteEdit_16x16.gif")> NoteEdit
        <MobileIcon("UserPreferences_32x32.png")> UserPreferences
        <MobileIcon("ExternalDocumentLink_32x32.png")> ExternalDocumentLink
        <MobileIcon("Browser_32x32.png")> Browser
        <MobileIcon("ExternalDocumentLinkFolder_32x32.png")> ExternalDocumentLinkFolder
        <MobileIcon("Link_32x32.png")> Link
        ''' <summary>
        ''' The replacement named in this message is pinned with an explicit "= 654" further down,
        ''' so the number in the text stays correct however the entries above it change.
        ''' </summary>
        <MobileIcon("DocumentMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> DocumentMenu
        <MobileIcon("FileMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> FileMenu
        <MobileIcon("ContactMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> ContactMenu
        ''' <summary>
        ''' GroupLocal has no initialiser and gets 160 only by counting. Adding or removing a member
        ''' above GroupLocal would make this message name the wrong number.
        ''' </summary>
        <MobileIcon("ContactSelector_32x32.png"), Obsolete("This item is obsolete (instead use the GroupLocal = 160)")> ContactSelector
        <MobileIcon("ItemSelector_32x32.png")> ItemSelector
        <MobileIcon("Table_32x32.png")> Table
        ' MS Project
        <MobileIcon("MSProjectMPP_32x32.png")> MSProjectMPP
        <MobileIcon("MSProjectMPT_32x32.png")> MSProjectMPT
        <MobileIcon("MSProjectMPX_32x32.png")> MSProjectMPX
        <MobileIcon("MSProjectMPD_32x32.png")> MSProjectMPD
        ' XPS
        <MobileIcon("XPS_32x32.png")> XPS
        <MobileIcon("Htm_32x32.png")> Htm
        <MobileIcon("Html_32x32.png")> Html
        <MobileIcon("Paste_16x16.png")> Paste
        <MobileIcon("SyncGrey_32x32.png")> SyncGrey
        <MobileIcon("MailList_32x32.png")> MailList
        <MobileIcon("Printer_32x32.png")> Printer
        <MobileIcon("FolderSync_32x32.png")> FolderSync
        <MobileIcon("GroupLocal_32x32.png")> GroupLocal
        <MobileIcon("CompanyShortcut_16x16.png")> CompanyShortcut
        ''' <summary>
        ''' Explicit 163 while CompanyShortcut above it counts to 161, so no member has the value
        ''' 162.
        ''' </summary>
        <MobileIcon("ImageIndexing_32x32.png")> ImageIndexing = 163
        <MobileIcon("GartaNia_32x32.png")> GartaNia
        <MobileIcon("LogModule_32x32.png")> LogModule
        <MobileIcon("Gears_32x32.png")> Gears
        <MobileIcon("DocumentEdit_16x16.png")> DocumentEdit
        <MobileIcon("Warning_16x16.png")> Warning
        <MobileIcon("ProjectReport_32x32.png")> ProjectReport
        <MobileIcon("GreenFlag_16x16.png")> GreenFlag
        <MobileIcon("YellowFlag_16x16.png")> YellowFlag
        <MobileIcon("RedFlag_16x16.png")> RedFlag
        <MobileIcon("Hourglass_32x32.png")> Hourglass
        <MobileIcon("ExtendedInformation_16x16.png")> ExtendedInformation
        <MobileIcon("ExternalPublish_16x16.gif")> ExternalPublish
        <MobileIcon("ExternalRepublish_16x16.png")> ExternalRepublish
        <MobileIcon("ExternalUnpublish_16x16.gif")> ExternalUnpublish
        <MobileIcon("Report_16x16.png")> Report
        <MobileIcon("SortAscending_16x16.png")> SortAscending
        <MobileIcon("SortDescending_16x16.png")> SortDescending
        <MobileIcon("Calculator_32x32.png")> Calculator
        <MobileIcon("Favourite_32x32.png")> Favourite
        <MobileIcon("FavouriteDocuments_32x32.png")> FavouriteDocuments
        <MobileIcon("FavouriteProjects_32x32.png")> FavouriteProjects
        <MobileIcon("FavouriteSearches_32x32.png")> FavouriteSearches
        <MobileIcon("FavouriteContacts_32x32.png")> FavouriteContacts
        <MobileIcon("FavouriteMixed_32x32.png")> FavouriteMixed
        <MobileIcon("FavouriteTab_32x32.png")> FavouriteTab
        ' Link field
        <MobileIcon("LinkButton_16x16.png"), Obsolete("This item is obsolete (instead use the Link = 141)")> LinkButton ' Obsolete item 20.05.2010
        <MobileIcon("MirrorField_16x16.png")> MirrorField
        <MobileIcon("ClipBoardNew_16x16.png")> ClipBoardNew ' Clip board with sheet.
        <MobileIcon("ClipBoardAddNew_16x16.png")> ClipBoardAddNew
        <MobileIcon("ClipBoardDeleteNew_16x16.png")> ClipBoardDeleteNew
        <MobileIcon("SharePoint_32x32.jpg")> SharePoint
        <MobileIcon("BriefCaseDelete_32x32.png")> BriefCaseDelete

        ''' <summary>
        ''' Marked obsolete but kept in place, because removing it would lower every implicit value
        ''' after it by one.
        ''' </summary>
        <MobileIcon("SelectItems_16x16.png"), Obsolete("This item is obsolete (never used)")> SelectItems
        <MobileIcon("Zip_16x16.gif")> Zip
        <MobileIcon("ContactEnable_16x16.png")> ContactEnable
        <MobileIcon("ContactDisable_16x16.bmp")> ContactDisable
        <MobileIcon("UserDisabled2_16x16.png")> UserDisabled2
        <MobileIcon("UserHidden_16x16.png")> UserHidden
        ' New case: #16445 Phone integration
        <MobileIcon("PhoneIntegration_32x32.png")> PhoneIntegration
        <MobileIcon("CopyToClipboard_16x16.png")> CopyToClipboard
        <MobileIcon("CutToClipboard_16x16.png")> CutToClipboard
        ''' <summary>
        ''' Uses the same file as Paste, so the two members can only be told apart by their value,
        ''' not by the image name.
        ''' </summary>
        <MobileIcon("Paste_16x16.png"), Obsolete("This item is obsolete (as double of Paste)")> PasteFromClipboard
        <MobileIcon("PasteFromClipboardAsShortcut_16x16.png")> PasteFromClipboardAsShortcut
        <MobileIcon("ConvertToOffice2007_32x32.png"), Obsolete("This item is obsolete (never used)")> ConvertToOffice2007
        <MobileIcon("ShortcutCreate_16x16.png")> ShortcutCreate
        <MobileIcon("PersonShortCut_16x16.png")> PersonShortCut
        <MobileIcon("KeyWord_32x32.png")> KeyWord
        ' End of classic DocumentList icons
        <MobileIcon("DocumentOut_32x32.png")> DocumentOut
        <MobileIcon("MindManager_32x32.gif")> MindManager
        <MobileIcon("ZipFolder_32x32.png")> ZipFolder
        <MobileIcon("MindManagerShortcut_32x32.bmp")> MindManagerShortcut
        <MobileIcon("FolderWithoutDocuments_32x32.png")> FolderWithoutDocuments
        <MobileIcon("ImageFolderWithoutDocuments_32x32.png")> ImageFolderWithoutDocuments
        ' Agreement Log Task Activation
        <MobileIcon("Alert_16x16.png")> Alert
        <MobileIcon("AlertEdit_16x16.png")> AlertEdit
        <MobileIcon("AlertDelete_16x16.png")> AlertDelete
        <MobileIcon("AlertAdd_16x16.png")> AlertAdd
        ' Letter merge (showing this document doesn't contain changes)
        <MobileIcon("ExtendedOverwritePermission_16x16.png")> ExtendedOverwritePermission
        <MobileIcon("LetterMerge_MainDocument_32x32.png")> LetterMerge_MainDocument
        <MobileIcon("LetterMerge_ChildDocument_32x32.png")> LetterMerge_ChildDocument
        ' New Case: #17048 Archiving
        <MobileIcon("DocumentExcelM2007Shortcut_32x32.png")> DocumentExcelM2007Shortcut
        ' New Case: #17288 CloudConnection
        <MobileIcon("SyncCorrupted_32x32.png")> SyncCorrupted

        ' New Case: Show different roles in RoleTypeEdit after update.
        <MobileIcon("Role_Organizational_16x16.png")> Role_Organizational
        <MobileIcon("Role_Module_16x16.png")> Role_Module
        <MobileIcon("Role_Template_16x16.png")> Role_Template
        <MobileIcon("Role_AddressBook_16x16.png")> Role_AddressBook

        <MobileIcon("LetterMerge_ChildDocument_Uploaded_32x32.png")> LetterMerge_ChildDocument_Uploaded
        <MobileIcon("LetterMerge_ChildDocument_Shortcut_32x32.png")> LetterMerge_ChildDocument_Shortcut

        ' Excel with csv file
        <MobileIcon("DocumentExcelCvs_32x32.png")> DocumentExcelCvs
        <MobileIcon("DocumentExcelCVSShortcut_32x32.png")> DocumentExcelCVSShortcut
        <MobileIcon("ImplementMSOPproperties_16x16.png")> ImplementMSOPproperties
        ' Usersort up and down arrows
        <MobileIcon("SortUp_16x16.png")> SortUp
        <MobileIcon("SortDown_16x16.png")> SortDown
        <MobileIcon("UserBlue_16x16.png")> UserBlue

        'Disabled Gears icon
        <MobileIcon("GearStop_16x16.png")> GearStop

        ' No access icon
        <MobileIcon("NoAccess_16x16.png")> NoAccess

        ' Create Document image in Document List Ribbon. 
        <MobileIcon("DocumentFromTemplate_32x32.png")> DocumentFromTemplate
        <MobileIcon("DocumentImport_32x32.png")> DocumentImport
        <MobileIcon("ChangeStatus_32x32.png")> ChangeStatus
        <MobileIcon("OtherFunctions_32x32.png")> OtherFunctions

        <MobileIcon("LetterMerge_MainDocument_ShortCut_32x32.png")> LetterMerge_MainDocument_ShortCut
        ' Alert Creation from keyboard.
        <MobileIcon("KeyBoardKey_32x32.png")> KeyBoardKey

        ' Filter images
        <MobileIcon("Funnel_32x32.png")> Funnel
        <MobileIcon("FunnelDelete_32x32.png")> FunnelDelete

        ' Moved from DocumentList_Image.
        <MobileIcon("AdobeInDesignDocument_32x32.png")> AdobeInDesignDocument
        <MobileIcon("AdobeInDesignDocument_ShortCut_32x32.bmp")> AdobeInDesignDocument_ShortCut

        <MobileIcon("Photoshop_32x32.png")> Photoshop
        <MobileIcon("Photoshop_ShortCut_32x32.bmp")> Photoshop_ShortCut

        <MobileIcon("Autocad_32x32.png")> Autocad
        <MobileIcon("Autocad_ShortCut_32x32.bmp")> Autocad_ShortCut

        <MobileIcon("Video_32x32.png")> Video
        <MobileIcon("Video_ShortCut_32x32.png")> Video_ShortCut

        <MobileIcon("VCard_ShortCut_32x32.bmp")> VCard_ShortCut

        <MobileIcon("WordDotx_32x32.png")> WordDotx
        <MobileIcon("WordDotx_ShortCut_32x32.png")> WordDotx_ShortCut

        <MobileIcon("WordDotm_32x32.png")> WordDotm
        <MobileIcon("WordDotm_ShortCut_32x32.png")> WordDotm_ShortCut

        <MobileIcon("WordPerfect_32x32.png")> WordPerfect
        <MobileIcon("WordPerfect_ShortCut_32x32.bmp")> WordPerfect_ShortCut

        <MobileIcon("RollOutFileType_32x32.png")> RollOutFileType
        <MobileIcon("ExcelODBCQuery_32x32.png")> ExcelODBCQuery
        <MobileIcon("ExcelODBCQuery_ShortCut_32x32.bmp")> ExcelODBCQuery_ShortCut
        <MobileIcon("PowerPointView_32x32.png")> PowerPointView
        <MobileIcon("PowerPointView_ShortCut_32x32.png")> PowerPointView_ShortCut
        <MobileIcon("GartaNia_ShortCut_32x32.png")> GartaNia_ShortCut
        <MobileIcon("SyncAndSlash_32x32.bmp")> SyncAndSlash
        <MobileIcon("OfficeProperty_16x16.png")> OfficeProperty

        ' Permission log Icon started 13.12.2011.
        <MobileIcon("PermissionLog_32x32.png")> PermissionLog
        ' Image for Archiving project.
        <MobileIcon("Archiving_32x32.png")> Archiving
        ' Absence handling from mobile.
        <MobileIcon("iPhoneAPI_32x32.png")> iPhoneAPI

        ' Outlook satus watching and sending option.
        <MobileIcon("OutlookSentMail_32x32.png")> OutlookSentMail
        <MobileIcon("OutlookReport_32x32.png")> OutlookReport
        <MobileIcon("OutlookReadReport_32x32.png")> OutlookReadReport
        <MobileIcon("OutlookDeliveryReport_32x32.png")> OutlookDeliveryReport
        <MobileIcon("OutlookRecallReport_32x32.png")> OutlookRecallReport
        <MobileIcon("OutlookPost_32x32.png")> OutlookPost
        <MobileIcon("OutlookAppointment_32x32.png")> OutlookAppointment
        <MobileIcon("OutlookNotDeliveryReport_32x32.png")> OutlookNotDeliveryReport

        ' Sharing options for LML
        <MobileIcon("SharedLML_32x32.png")> SharedLML
        ' HardDisk configuration in administration
        <MobileIcon("HardDiskManager_32x32.png")> HardDiskManager

        ' Demonstration mode, icons started 28.06.2012
        <MobileIcon("DebugInfo_CommandKeys_32x32.png")> DebugInfo_CommandKeys
        <MobileIcon("DebugInfo_Screwdriver_32x32.png")> DebugInfo_Screwdriver

        ' Added when moving the OrganizationSearch from Step into leading error with the registry edit tool occured. 16.09.2014
        <MobileIcon("Businessman_32x32.png")> Businessman
        <MobileIcon("Businessman_find_32x32.png")> Businessman_find

        ' HelpShortCut
        <MobileIcon("HelpShortCut_32x32.bmp")> HelpShortCut

        ' Shellicon missing images
        <MobileIcon("DocumentWordM2007ShortCut_32x32.png")> DocumentWordM2007ShortCut
        <MobileIcon("HtmShortCut_32x32.png")> HtmShortCut
        <MobileIcon("HtmlShortCut_32x32.png")> HtmlShortCut
        ' New MSProjectIcons
        <MobileIcon("MSProjectMPPShortCut_32x32.png")> MSProjectMPPShortCut
        <MobileIcon("MSProjectMPTShortCut_32x32.png")> MSProjectMPTShortCut
        <MobileIcon("MSProjectMPXShortCut_32x32.png")> MSProjectMPXShortCut
        <MobileIcon("MSProjectMPDShortCut_32x32.png")> MSProjectMPDShortCut
        <MobileIcon("DocumentPowerPointM2007ShortCut_32x32.png")> DocumentPowerPointM2007ShortCut
        <MobileIcon("XPSShortCut_32x32.bmp")> XPSShortCut


        ' New for 46#5303
        <MobileIcon("window_sidebar_32x32.png")> UserDefinedMenuItem

        ' New for 46#5422
        <MobileIcon("notereadonly_16x16.gif")> NoteReadOnly

        ' New for Case#5632
        <MobileIcon("OutlookTask_32x32.png")> OutlookTask

        ' New for Case#6014
        <MobileIcon("gartania_document_32x32.png")> NativeDocument

        ' New for Case#6954
        Media_Play
        Media_Stop

        ' New for Case#9412
        <MobileIcon("NVSupportParticipantFile.jpg")> NVSupportParticipantFile
        <MobileIcon("NVSupportParticipantFileShortCut.jpg")> NVSupportParticipantFileShortCut

        ' New for wed 46 Case#5909
        Server
        Server_Document

        ' New for Case# 13341
        Context_Menu_Separator_Wide

        ' New for Case#7879
        <MobileIcon("VirtualCompany_32x32.png")> VirtualCompany

        ' New for Case#13527
        <MobileIcon("OneNote.jpg")> OneNote
        <MobileIcon("OneNoteShortCut.jpg")> OneNoteShortCut

        ' New for 6.4 Case#10741 - Sync watcher folder
        <MobileIcon("Sync_delete_32x32.png")> SyncDeleted

        ' New for 6.4 Case#10750 - Check which users are web users
        <MobileIcon("user1_earth_32x32.png")> UserWeb

        ' New for 6.4 Case#16721 - New icon for Stream File Folder
        <MobileIcon("StreamFileFolder_32x32.png")> StreamFileFolder
        ''' <summary>
        ''' Uses the same file as StreamFileFolder, so the with and without documents states look
        ''' the same wherever only this attribute is used.
        ''' </summary>
        <MobileIcon("StreamFileFolder_32x32.png")> StreamFileFolderWithoutDocuments

        ' NEW for 6.4 - Case #13454 New icon for web edtion Basic
        <MobileIcon("WebEditionBasic_32x32.png")> WebEditionBasic

        ' NEW for 6.4 - Case #13883 New icon for Form Folders
        <Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> Form_Blue

        ' NEW for 6.4 - Cloud
        Cloud

        ' NEW for 6.5 CaseNo 18740 - Document registration
        <MobileIcon("DocumentRegistration_32x32.png")> Document_Registration

        CollapseFolders

        ''' <summary>
        ''' Pinned explicitly, so this member keeps 323 even if the count of the members above it
        ''' changes.
        ''' </summary>
        AutomaticDiscarding = 323 'New for Case#17235

        FavouriteDelete = 324       'New for Case#17704

        ' NEW for 6.8 - Share file as web link
        <MobileIcon("web_shared_file_32x32.png")> WebSharedFile
        <MobileIcon("web_shared_file_shortcut_32x32.png")> WebSharedFileShortCut

        ' New for 6.8 - Access levels
        PrimaryDocumentProfile
        PrimaryProjectProfile

        ''' <summary>
        ''' Pinned at 329. It agrees with counting from FavouriteDelete = 324 through the four
        ''' members in between.
        ''' </summary>
        PublishToPicasa = 329

        ' NEW for 6.10 - to be able to see when a user is disabled as web user
        UserMonitorDisabled
        UserWebDisabled

        GroupLocalDisabled

        ScanNoteInvoiceFlow
        ScanNoteInvoiceRecognition

        ''' <summary>
        ''' Pinned at 335, after the six implicit members counted from PublishToPicasa.
        ''' </summary>
        ExternalFolder = 335

        ' New for Case#40000
        <MobileIcon("users_family_16x16.png")> GroupVirtual

        ' New for Case#40045
        PrimaryCompany = 337

        ' New for Case#39665
        MagicWand

        ' New for Case#40261
        SQLExpress

        ''' <summary>
        ''' Pinned at 340, after MagicWand at 338 and SQLExpress at 339.
        ''' </summary>
        Export = 340

        ' New for Case#36153
        Download

        Expand

        StartApproval

        Lock

        ' New for Case#45444
        InvoiceWithUser_Private
        TaskCompleted_Private
        TaskAssignedToMe_Private
        TaskAssignedTo_Private
        TaskList_Private

        ' New for Case#48636
        Environment

        ' New for Case#50113
        Iphone_black

        Tablet
        User_MobilePhone

        ' New for Case#46924
        <MobileIcon("folder_movie_32x32.png")> VideoFolder
        <MobileIcon("folder_movie_32x32_grey.png")> VideoFolderWithoutDocuments

        ' New for case #29412 - Importing local files to the OneDrive
        DocumentCreate

        ' New for case #29258 - Group synchronization
        GroupSynchronized
        UserSynchronized

        ' New for case #61913
        <MobileIcon("GeneralArchive_32x32.png")> GeneralArchive
        GeneralArchiveShortcut

        ' Editor TPs new icons
        DailyMail
        CompanyAdd
        EditThumbnail
        RemoveFromDailyMail

        ' New for case #76337
        <MobileIcon("Odt_32x32.png")> Odt
        <MobileIcon("Ods_32x32.png")> Ods
        <MobileIcon("Odp_32x32.png")> Odp

        Odt_Shortcut
        Ods_Shortcut
        Odp_Shortcut

        ' New document type icon for Case#84030 
        Ftp
        <MobileIcon("Fbr_32x32.png")> Fbr
        Fbr_Shortcut

        GroupSynchronizedDisabled

        ' New for case #85243
        NativeDocument_Shortcut

        Xml

        ' Destination folders
        DestinationFolderWithDocuments
        DestinationImageFolder
        DestinationVideoFolder
        DestinationStreamFileFolder
        DestinationFolderWithoutDocuments
        DestinationImageFolderWithoutDocuments
        DestinationVideoFolderWithoutDocuments
        DestinationStreamFileFolderWithoutDocuments

        ''' <summary>
        ''' Explicit 387 while DestinationStreamFileFolderWithoutDocuments counts to 384, so 385 and
        ''' 386 are unused.
        ''' </summary>
        Folder_Preferences = 387 'New for case #4679

        ' New for case #88483
        SaveShortcut = 388
        EmailTypeShortcut = 389
        ClipBoardShortcut = 390
        LinkShortcut = 391

        ' New for case #86490
        MailNew
        MailNewShortcut

        ' New for case #96636
        Save_PDFShortcut
        MailNew_PDFShortcut
        ClipBoard_PDFShortcut
        Person_PDFShortcut

        ' New for case #104438
        ExchangeServer

        ' New for case #102685
        PersonAdd

        ' New for case #103822
        ExternalTable

        ' New for case #119107
        <MobileIcon("calendarNew_16x16.png")> CalendarNew

        ' New for case #127682
        <Obsolete("obsolete since 6.3", True)> SendToDigitalMail = 402

        ' New for case #131758
        Text_rich_colored
        Book_green

        ''' <summary>
        ''' Pinned at 405, the same value counting from Book_green gives. MailForward, Message and
        ''' Messages follow as 406 to 408.
        ''' </summary>
        Mail_2 = 405
        MailForward
        Message
        Messages

        ' New for case #155516
        Axure
        Axure_Shortcut

        ' New for case #156607
        <MobileIcon("email_folder_32x32.png")> EmailFolder

        ' New for case #159927
        ReportFoundation

        ' New for case #156796
        <MobileIcon("email_folder_grey_32x32.png")> EmailFolderWithoutDocuments

        Collapsed
        Expanded

        ' New for case #97166
        PublicAccess

        ' New for case #160737
        UseAsSource

        ' New for case #136892
        MapOverlay

        ' New for case #158897
        <MobileIcon("document_music_16x16.png")> Document_Sound
        Document_Sound_Shortcut

        TelericReporting
        TelericReporting_Shortcut

        ' 91316
        MindMaple
        MindMaple_Shortcut

        User_External
        User_External_Disabled

        ' Mindview
        MindView
        MindView_Shortcut

        ' Agenda
        <MobileIcon("AgendaFolder_32x32.png")> AgendaFolder
        <MobileIcon("AgendaFolderEmpty_32x32.png")> AgendaFolderWithoutDocuments
        ''' <summary>
        ''' Pinned at 431, the same value counting from AgendaFolderWithoutDocuments gives. The
        ''' Agenda and meeting entries below count on from it.
        ''' </summary>
        PhraseLibrary = 431

        ' Email conversation grouping
        CollapsedEmailConversation
        ExpandedEmailConversation

        ' Agenda
        Document_AgendaItem
        Document_AgendaItem_Delete
        Document_UseAsSource

        NoteType

        Calendar_info
        Calendar_ok
        Calendar_lock
        Generate_agenda
        Lock_appendix
        Generate_appendix
        Start_meeting
        End_meeting
        Lock_minutes
        Generate_minutes
        Rollback_minutes
        Rollback_agenda

        ' New in 9.0

        CreateCommittee
        UnsecureConnection

        ' Open with icon
        OpenWith

        ' Copy file icon
        CopyFile

        Money

        Document_Up

        ' Used by log viewer
        SuperGrid

        CurrencyManager
        ''' <summary>
        ''' Obsolete without arguments only gives a compile warning, so existing uses still build.
        ''' The value stays taken.
        ''' </summary>
        <Obsolete> GARRETRAFarefilling

        Document_Docx_Locked

        <MobileIcon("Calendar_32x32.png")> AgendaCommittee

        Disabled_currency

        ' Case Agreement icons
        <Obsolete> CaseAgreement_Original
        <Obsolete> CaseAgreement_Approved
        <Obsolete> CaseAgreement_Rejected
        <Obsolete> CaseAgreement_Edited

        Quote_currency

        'Alarms
        Alarm = 471

        ' Tasks
        Task_Schedule

        Tick

        DocumentFlow
        DocumentLock
        DocumentUnlock
        FileLock
        FileUnlock
        DocumentFlowStart

        'Hashtag color test
        Pin_Grey
        Pin_Blue

        ' Case #1772 Notestoneriteme assignement
        DocumentFlowAssignedToMe
        DocumentFlowAssignedTo
        DocumentFlowAssignedToMe_Private
        DocumentFlowAssignedTo_Private

        AgendaItem

        ''' <summary>
        ''' Explicit 488 while AgendaItem counts to 486, so 487 is unused. The run of locked icons
        ''' that follows counts upward from here.
        ''' </summary>
        <MobileIcon("AdobeInDesignDocument_ShortCutLocked_32x32.png")> AdobeInDesignDocument_ShortCutLocked = 488
        <MobileIcon("AdobeInDesignDocumentLocked_32x32.png")> AdobeInDesignDocumentLocked
        <MobileIcon("AttachmentLocked_16x16.png")> AttachmentLocked
        <MobileIcon("Autocad_ShortCutLocked_32x32.gif")> Autocad_ShortCutLocked
        <MobileIcon("AutocadLocked_32x32.gif")> AutocadLocked
        <MobileIcon("AxureLocked_32x32.png")> AxureLocked
        <MobileIcon("BrowserLocked_32x32.png")> BrowserLocked
        <MobileIcon("BrowserShortCutLocked_32x32.png")> BrowserShortCutLocked
        <MobileIcon("ClipBoardLocked_16x16.png")> ClipBoardLocked
        <MobileIcon("docmLocked_32x32.png")> DocmLocked
        <MobileIcon("document_musicLocked_16x16.png")> Document_musicLocked
        <MobileIcon("DocumentExcel2007Locked_32x32.png")> DocumentExcel2007Locked
        <MobileIcon("DocumentExcel2007ShortCutLocked_32x32.png")> DocumentExcel2007ShortCutLocked
        <MobileIcon("DocumentExcelCvsLocked_32x32.png")> DocumentExcelCvsLocked
        <MobileIcon("DocumentExcelCVSShortcutLocked_32x32.png")> DocumentExcelCVSShortcutLocked
        <MobileIcon("DocumentExcelLocked_32x32.png")> DocumentExcelLocked
        <MobileIcon("DocumentExcelM2007Locked_32x32.png")> DocumentExcelM2007Locked
        <MobileIcon("DocumentExcelM2007ShortcutLocked_32x32.png")> DocumentExcelM2007ShortcutLocked
        <MobileIcon("DocumentExcelShortCutLocked_32x32.png")> DocumentExcelShortCutLocked
        <MobileIcon("DocumentFromTemplateLocked_32x32.png")> DocumentFromTemplateLocked
        <MobileIcon("DocumentFromTemplateShortCutLocked_32x32.png")> DocumentFromTemplateShortCutLocked
        <MobileIcon("DocumentInfoPathLocked_32x32.gif")> DocumentInfoPathLocked
        <MobileIcon("DocumentInfoPathShortCutLocked_32x32.gif")> DocumentInfoPathShortCutLocked
        <MobileIcon("DocumentLocked_32x32.png")> DocumentLocked
        <MobileIcon("DocumentOutLocked_32x32.png")> DocumentOutLocked
        <MobileIcon("DocumentOutlook2007Locked_32x32.png")> DocumentOutlook2007Locked
        <MobileIcon("DocumentOutlook2007ShortCutLocked_32x32.png")> DocumentOutlook2007ShortCutLocked
        <MobileIcon("DocumentOutShortCutLocked_32x32.png")> DocumentOutShortCutLocked
        <MobileIcon("DocumentPdfLocked_32x32.png")> DocumentPdfLocked
        <MobileIcon("DocumentPdfShortCutLocked_32x32.png")> DocumentPdfShortCutLocked
        <MobileIcon("DocumentPowerPoint2007Locked_32x32.png")> DocumentPowerPoint2007Locked
        <MobileIcon("DocumentPowerPoint2007ShortCutLocked_32x32.png")> DocumentPowerPoint2007ShortCutLocked
        <MobileIcon("DocumentPowerPointLocked_32x32.png")> DocumentPowerPointLocked = 519
        <MobileIcon("DocumentPowerPointM2007Locked_32x32.png")> DocumentPowerPointM2007Locked
        <MobileIcon("DocumentPowerPointM2007ShortCutLocked_32x32.png")> DocumentPowerPointM2007ShortCutLocked
        <MobileIcon("DocumentPowerPointShortCutLocked_32x32.png")> DocumentPowerPointShortCutLocked
        <MobileIcon("DocumentRegistrationLocked_32x32.png")> DocumentRegistrationLocked

        'NEW
        <MobileIcon("DocumentShortCutLocked_32x32.png")> DocumentShortCutLocked
        <MobileIcon("DocumentVisio2007Locked_32x32.png")> DocumentVisio2007Locked
        <MobileIcon("DocumentVisio2007ShortCutLocked_32x32.png")> DocumentVisio2007ShortCutLocked
        <MobileIcon("DocumentVisioLocked_32x32.png")> DocumentVisioLocked
        <MobileIcon("DocumentVisioShortCutLocked_32x32.png")> DocumentVisioShortCutLocked
        <MobileIcon("DocumentWord2007Locked_32x32.png")> DocumentWord2007Locked
        <MobileIcon("DocumentWord2007ShortCutLocked_32x32.png")> DocumentWord2007ShortCutLocked
        <MobileIcon("DocumentWordLocked_32x32.png")> DocumentWordLocked
        <MobileIcon("DocumentWordM2007Locked_32x32.png")> DocumentWordM2007Locked
        <MobileIcon("DocumentWordM2007ShortCutLocked_32x32.png")> DocumentWordM2007ShortCutLocked
        <MobileIcon("DocumentWordShortCutLocked_32x32.png")> DocumentWordShortCutLocked
        <MobileIcon("DocumentZipLocked_32x32.png")> DocumentZipLocked
        <MobileIcon("DocumentZipShortCutLocked_32x32.png")> DocumentZipShortCutLocked

        'NEW
        <MobileIcon("gartania_document_shortcutLocked_32x32.png")> Gartania_document_shortcutLocked
        <MobileIcon("gartania_documentLocked_32x32.png")> Gartania_documentLocked
        <MobileIcon("GartaNia_ShortCutLocked_32x32.png")> GartaNia_ShortCutLocked
        <MobileIcon("docxLocked_32x32.png")> DocxLocked
        <MobileIcon("DQYLocked_32x32.png")> DQYLocked
        <MobileIcon("Excel_csvLocked_32x32.png")> Excel_csvLocked
        <MobileIcon("ExcelODBCQuery_ShortCutLocked_32x32.png")> ExcelODBCQuery_ShortCutLocked
        <MobileIcon("ExcelODBCQueryLocked_32x32.png")> ExcelODBCQueryLocked
        <MobileIcon("ExternalDocumentLinkLocked_32x32.png")> ExternalDocumentLinkLocked
        <MobileIcon("FbrLocked_32x32.png")> FbrLocked
        <MobileIcon("FileLocked_32x32.png")> FileLocked
        <MobileIcon("FileShortCutLocked_32x32.png")> FileShortCutLocked
        <MobileIcon("GeneralArchiveLocked_32x32.png")> GeneralArchiveLocked
        <MobileIcon("helpLocked_32x32.png")> HelpLocked
        <MobileIcon("HelpShortCutLocked_32x32.png")> HelpShortCutLocked
        <MobileIcon("HtmlLocked_32x32.png")> HtmlLocked
        <MobileIcon("htmLocked_32x32.png")> HtmLocked
        <MobileIcon("HtmlShortCutLocked_32x32.png")> HtmlShortCutLocked
        <MobileIcon("HTMShortCutLocked_32x32.png")> HTMShortCutLocked
        <MobileIcon("InfoPathLocked_32x32.png")> InfoPathLocked
        <MobileIcon("JournalItemLocked_32x32.gif")> JournalItemLocked
        <MobileIcon("LetterMerge_Child_UploadedLocked_32x32.png")> LetterMerge_Child_UploadedLocked
        <MobileIcon("LetterMerge_ChildDocument_ShortcutLocked_32x32.png")> LetterMerge_ChildDocument_ShortcutLocked
        <MobileIcon("LetterMerge_ChildDocument_UploadedLocked_32x32.png")> LetterMerge_ChildDocument_UploadedLocked
        <MobileIcon("LetterMerge_ChildDocumentLocked_32x32.png")> LetterMerge_ChildDocumentLocked
        <MobileIcon("LetterMerge_ChildLocked_32x32.png")> LetterMerge_ChildLocked
        <MobileIcon("LetterMerge_Main_ShortCutLocked_32x32.png")> LetterMerge_Main_ShortCutLocked
        <MobileIcon("LetterMerge_MainDocument_ShortCutLocked_32x32.png")> LetterMerge_MainDocument_ShortCutLocked
        <MobileIcon("LetterMerge_MainDocumentLocked_32x32.png")> LetterMerge_MainDocumentLocked
        <MobileIcon("LetterMerge_MainLocked_32x32.png")> LetterMerge_MainLocked
        <MobileIcon("LinkLocked_32x32.png")> LinkLocked
        <MobileIcon("Mail_whiteLocked_32x32.png")> Mail_whiteLocked
        <MobileIcon("MailErrorLocked_32x32.png")> MailErrorLocked
        <MobileIcon("MailLocked_32x32.png")> MailLocked
        <MobileIcon("MailShortCutLocked_32x32.png")> MailShortCutLocked
        <MobileIcon("MindManagerLocked_32x32.jpg")> MindManagerLocked
        <MobileIcon("MindManagerShortcutLocked_32x32.jpg")> MindManagerShortcutLocked
        <MobileIcon("MindMapleLocked_32x32.png")> MindMapleLocked
        <MobileIcon("MindMapleShortCutLocked_32x32.png")> MindMapleShortCutLocked
        <MobileIcon("MindViewLocked_32x32.png")> MindViewLocked
        <MobileIcon("MindViewShortCutLocked_32x32.png")> MindViewShortCutLocked
        <MobileIcon("MSProject_mpdLocked_32x32.png")> MSProject_mpdLocked
        <MobileIcon("MSProject_mppLocked_32x32.png")> MSProject_mppLocked
        <MobileIcon("MSProject_mptLocked_32x32.png")> MSProject_mptLocked
        <MobileIcon("MSProject_mpxLocked_32x32.png")> MSProject_mpxLocked

        'NEW
        <MobileIcon("MSProjectMPDLocked_32x32.png")> MSProjectMPDLocked
        <MobileIcon("MSProjectMPDShortCutLocked_32x32.png")> MSProjectMPDShortCutLocked
        <MobileIcon("MSProjectMPPLocked_32x32.png")> MSProjectMPPLocked
        <MobileIcon("MSProjectMPPShortCutLocked_32x32.png")> MSProjectMPPShortCutLocked
        <MobileIcon("MSProjectMPTLocked_32x32.png")> MSProjectMPTLocked
        <MobileIcon("MSProjectMPTShortCutLocked_32x32.png")> MSProjectMPTShortCutLocked
        <MobileIcon("MSProjectMPXLocked_32x32.png")> MSProjectMPXLocked
        <MobileIcon("MSProjectMPXShortCutLocked_32x32.png")> MSProjectMPXShortCutLocked
        <MobileIcon("NvlLocked_32x32.png")> NvlLocked
        <MobileIcon("NvlShortCutLocked_32x32.png")> NvlShortCutLocked
        <MobileIcon("OdpLocked_32x32.png")> OdpLocked
        <MobileIcon("OdpShortCutLocked_32x32.png")> OdpShortCutLocked
        <MobileIcon("OdsLocked_32x32.png")> OdsLocked
        <MobileIcon("OdsShortCutLocked_32x32.png")> OdsShortCutLocked
        <MobileIcon("OdtLocked_32x32.png")> OdtLocked
        <MobileIcon("OdtShortCutLocked_32x32.png")> OdtShortCutLocked
        <MobileIcon("OneNote_locked.png")> OneNote_locked
        <MobileIcon("OneNoteLocked_32x32.png")> OneNoteLocked
        <MobileIcon("OneNoteShortCutLocked.png")> OneNoteShortCutLocked
        <MobileIcon("OUFolderLocked_32x32.png")> OUFolderLocked
        <MobileIcon("OULocked_32x32.png")> OULocked
        <MobileIcon("outlook12Locked_32x32.png")> outlook12Locked
        <MobileIcon("OutlookReportLocked_32x32.png")> OutlookReportLocked
        <MobileIcon("PhotoLocked_32x32.png")> PhotoLocked
        <MobileIcon("PhotoNewLocked_32x32.png")> PhotoNewLocked
        <MobileIcon("Photoshop_ShortCutLocked_32x32.png")> Photoshop_ShortCutLocked
        <MobileIcon("PhotoshopLocked_32x32.png")> PhotoshopLocked
        <MobileIcon("PhotoShortCutLocked_32x32.png")> PhotoShortCutLocked
        <MobileIcon("PowerPointView_ShortCutLocked_32x32.png")> PowerPointView_ShortCutLocked
        <MobileIcon("PowerPointViewLocked_32x32.png")> PowerPointViewLocked
        <MobileIcon("PPSLocked_32x32.png")> PPSLocked
        <MobileIcon("pptmLocked_32x32.png")> pptmLocked
        <MobileIcon("pptxLocked_32x32.png")> pptxLocked

        ' NEW
        <MobileIcon("ProjectReportLocked_32x32.png")> ProjectReportLocked
        <MobileIcon("ReportLocked_16x16.png")> ReportLocked
        <MobileIcon("SharePointLocked_32x32.jpg")> SharePointLocked
        <MobileIcon("SyncLocked_32x32.png")> SyncLocked
        <MobileIcon("SyncShortCutLocked_32x32.png")> SyncShortCutLocked
        <MobileIcon("TelericReportingLocked_32x32.png")> TelericReportingLocked
        <MobileIcon("TelericReportingShortCutLocked_32x32.png")> TelericReportingShortCutLocked
        <MobileIcon("TemplateLocked_32x32.png")> TemplateLocked
        <MobileIcon("UnknownExtensionLocked_32x32.png")> UnknownExtensionLocked
        <MobileIcon("UnknownExtensionShortCutLocked_32x32.png")> UnknownExtensionShortCutLocked
        <MobileIcon("VCard_ShortCutLocked_32x32.png")> VCard_ShortCutLocked
        <MobileIcon("Video_ShortCutLocked_32x32.png")> Video_ShortCutLocked
        <MobileIcon("VideoLocked_32x32.png")> VideoLocked
        <MobileIcon("visio12Locked_32x32.png")> Visio12Locked
        <MobileIcon("web_shared_file_shortcutLocked_32x32.png")> Web_shared_file_shortcutLocked
        <MobileIcon("web_shared_fileLocked_32x32.png")> Web_shared_fileLocked
        <MobileIcon("WordDotm_ShortCutLocked_32x32.png")> WordDotm_ShortCutLocked
        <MobileIcon("WordDotmLocked_32x32.png")> WordDotmLocked
        <MobileIcon("WordDotx_ShortCutLocked_32x32.png")> WordDotx_ShortCutLocked
        <MobileIcon("WordDotxLocked_32x32.png")> WordDotxLocked
        <MobileIcon("WordPerfect_ShortCutLocked_32x32.png")> WordPerfect_ShortCutLocked
        <MobileIcon("WordPerfectLocked_32x32.png")> WordPerfectLocked
        <MobileIcon("wpdLocked_32x32.png")> WpdLocked
        <MobileIcon("xlsmLocked_32x32.png")> XlsmLocked
        <MobileIcon("xlsxLocked_32x32.png")> XlsxLocked
        <MobileIcon("xpsLocked_32x32.png")> XpsLocked
        <MobileIcon("XPSShortCutLocked_32x32.png")> XPSShortCutLocked
        <MobileIcon("ZipFolderLocked_32x32.png")> ZipFolderLocked
        <MobileIcon("zipLocked32x32.png")> ZipLocked

        ' Case #111486 Attachment
        DocumentFlowCancel
        DocumentVersionApproved

        ' Case #115309 Invoice icons
        Invoice

        ' Case #154258 Show attachments as an option in a flow
        MailAttach

        ''' <summary>
        ''' Pinned at 648, the same value counting from MailAttach gives. The operations below
        ''' follow as 649 to 653, up to ListMultiLevel.
        ''' </summary>
        Document_Distribute = 648

        ' Operation Copy to Web // Case 88912 
        <MobileIcon("Copy_To_Web_16x16.png")> CopyToWeb

        ' Operation Remove from Recycle bin // Case 183750 
        RecycleBinDelete

        ' Shortcut for the Attachment operation 
        MailAttachShortcut

        ' Operation Merge Documents (PDF) 
        CombineDocumentsToPdf

        ' Operation Refresh In Progress
        RefreshInProgress

        ''' <summary>
        ''' Several obsolete messages name this value. Keep the explicit 654 so those messages stay
        ''' true.
        ''' </summary>
        ListMultiLevel = 654

        ' Folder context menu say where is this one placed (Fldr structure)
        Locate = 655

        ' Case #162524
        DocumentFinishEditing

        ' case #173433 Creating new documents in Archiving
        DocumentVersion

        ' case #202712
        WhiteCard

        ' Case #206068 - Outlook - Create Receiver
        DestinationEmailFolder
        DestinationEmailFolderWithoutDocuments

        ' Signing
        SignerRoleType
        SignerRole
        Document_Certificate
        Signature
        Signature_Initials

        Document_AgendaItem_CopyAndEdit

        ' Case_#207590
        SignerRoleType_Locked
        SignerRole_Locked

        ' Case_#208429
        Signer

        ' Case_#210620
        SigningSignerStatusBlue
        SigningSignerStatusGreen
        SigningSignerStatusRed
        SigningSignerStatusYellow

        ' Case_#228911
        DocumentDisabled

        ' Case_#228911
        LocateDisabled

        ' Case_#81093
        PC

        ' Case_#208364
        ManagerEdit

        ' Case_#211484
        SigningVoidEnvelope

        ' Case_#211484
        AgendaDecision

        ' Case_#242032
        <Obsolete("This item is obsolete", True)> Document_UseAsSourceShortcut

        ' Case_#211484
        DocumentFolder_Locate
        OUFolder_Locate

        ' Case_#211330
        <MobileIcon("OneNote.jpg")> OneNoteToc

        ' Case_#208522
        PdfDocumentCertifiedBySigning
        PdfDocumentCertifiedBySigningShortCut

        ' Case 270499
        ShortcutToPC
        ShortcutToEmail
        ShortcutToEmailTemplate
        ShortcutToWindowsClipboard
        DocumentToEmail
        DocumentToEmailUsingTemplate

        ' Case_#17556
        SignWithNemID
        SignWithBankID
        SignElectronically
        SendForm
        OfflineSynchronization
        SigningSignerStatusAssignedToAnother

        ' Case_#230321
        <MobileIcon("portallink_16x16.png")> PortalLink16
        <MobileIcon("portallink_32x32.png")> PortalLink32

        ' Case 232916
        ErrorProvider

        'Case 311933
        Timer_Pause
        Timer_Start
        Timer_Resend

        'Case 309620
        User_Green_Edit

        Timer_Start_Disabled
        User_Green_Edit_Disabled_WithFrame
        Versions_Delete

        ' Case 321451
        User_Green_Edit_WithFrame

        Triangle

        ' Case #328749
        UserMonitor_CustomSize
        UserWeb_CustomSize

        ' Case 344567
        Person_WithFrame

        'Case 350754
        User_External_CustomeSize

        ' Case 353279
        History

        ' Case #319975
        Document_CopyAsPdf
        Document_ComposePdf
        Document_CombinePdf

        ' Case #360609
        CompanyDisabled

        ' Case #362581
        UserPreferencesDisabled

        ' case #377099
        EnvelopesDocument
        EnvelopeAbort
        SignerModify

        ' Case #360952
        SendAlertNotification

        ' Case #377902
        Block

        ' Case #378791
        User_Red_Next

        ' Case 378850
        OneDrive_Status_Synchronized
        OneDrive_Status_NotSynchronized
        OneDrive_Status_EditedInOneDrive
        OneDrive_Status_EditedInGartaNia
        OneDrive_Status_EditedInBothPlaces
        OneDrive_Status_DeletedInOneDrive

        OneDriveAction_Folder_ImportToGartaNia
        OneDriveAction_Folder_UpdateOneDrive
        OneDriveAction_Folder_UpdateGartaNia

        OneDriveAction_Document_SaveToGartaNia
        OneDriveAction_Document_UpdateOneDrive
        OneDriveAction_Document_UpdateGartaNia
        OneDriveAction_Document_Share
        OneDriveAction_Document_CopyLinkToClipboard
        OneDriveAction_Document_SendLinkByEmail
        OneDriveAction_Document_Unpublish

        OneDriveAction_Refresh

        NewHTMLTemplate
        OneDriveAction_Locate

        ' Case #398209
        OneDrive_Document_In_Queue

        ' Case #399666
        HTMLTemplateForEmail

        ' Case #399905
        DigitalPost

        ' Case #400749
        OneDriveAction_Document_OpenInOneDrive
        OneDriveAction_Document_SaveLinkToGartaNia

        StatusCompleted
        StatusCompletedWithErrors
        StatusNotStarted
        StatusStarted

        ' Case #403531
        DigitalPost_Distribution

        ' Case #408025
        DigitalPost_SingleShipment

        ' Case #411686
        CVR_ServiceDK

        ' Case #409044
        Locate_Document
        Locate_General
        Locate_Document_Disabled

        ' Case #432777
        AttachPersonToCompany
        DetachPersonFromCompany

        ' Case #446187 DP Improvements Phase 1
        DigitalPost_RetryErrored
        DigitalPost_NewShipment
        DigitalPost_Overview
        DigitalPost_Start
        DigitalPost_Cancel
        DigitalPost_ShowReport
        DigitalPost_PrintUndelivered
        DigitalPost_Properties

        PaperClip

        ' Case #392008
        Role_MetaformField

        FolderError

        <MobileIcon("MediaFolder_48x48.png")> MediaFolder
        <MobileIcon("MediaFolder_grey_48x48.png")> MediaFolderWithoutDocuments
        DestinationMediaFolder
        DestinationMediaFolderWithoutDocuments

        View
        ViewDisabled

        ' #447258
        MediaItem_Import

        ' #441324
        Media

        ' #470441
        DocumentTemplate

        ' #494801
        DNE_Organisation
        DNE_AddressBook
        DNE_Journal
        DNE_Search
        DNE_Task
        DNE_ExternalPublish
        DNE_Agenda
        DNE_Signing
        DNE_OneDrive
        DNE_MailList
        DNE_DigitalPost

        ' #467738
        PhoneTypeBlue

        ' #505366
        <MobileIcon("Export_16x16.png")> ExportFolder

        ' #525680
        ExtensionsWithImageFromPseudoFile

        ' #591799
        CrossBlue

        ' #615036
        UserWithPersonalPhoto
        User_Rounded
        UserSynchronized_Rounded
        UserMonitor_Rounded
        UserWeb_Rounded
        User_External_Rounded

        ' #600978
        TheNewOutlook

        'NEW CONSTANTS MUST BE ADDED FROM THE BOTTOM OF THE LIST

        ' #612949
        Document_OptimizePdf
        CopyToken

        ' Only begin adding custom items above this direction
        Custom = 9999
#End Region
    End Enum

End Namespace
