' Gives each icon listed here a fixed Integer value, and on most members attaches a MobileIcon
' attribute holding an image file name, usually with the pixel size in its suffix. Below Custom =
' 9999 the values follow declaration order from None = 0, and a handful of explicit initialisers
' pin single members, leaving small unused gaps at 133, 162, 321 to 322, 385 to 386 and 467 to
' 470. From Confirm onward each member has its own written value, running from 10000 to 10517
' without gaps. Obsolete attributes retire members without freeing their numbers, and several of
' their messages quote a replacement's number, so those texts depend on the counting below. The
' Imports System line brings ObsoleteAttribute into scope under its short name.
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
        ''' <summary>
        ''' Delete is the third member and so takes 2: None is 0, New is 1, and each member without
        ''' an initialiser adds one. From here down to Help the value equals the member's position
        ''' counting from zero, which puts Help at 81.
        ''' </summary>
        <MobileIcon("Delete_16x16.png")> Delete
        <MobileIcon("Print_16x16.png")> Print
        <MobileIcon("Refresh_16x16.png")> Refresh
        <MobileIcon("Save_16x16.png")> Save
        ''' <summary>
        ''' The size appears only inside the file name string. Neither the member name nor its value
        ''' says whether an icon is 16x16 or 32x32; the commands above use 16x16 files and the
        ''' document icons from here, starting at Document = 6, use 32x32.
        ''' </summary>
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
        ''' <summary>
        ''' The extension is part of the string and is not shared between states: MailRead names a
        ''' .png and MailUnread a .gif. A file name for one state therefore cannot be made from the
        ''' other by changing only the state word.
        ''' </summary>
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
        ''' <summary>
        ''' The field icons form one contiguous block, CheckBoxField at 33 through TextField at 40.
        ''' Inserting a member anywhere inside the block would split the run and move TextField to
        ''' 41, along with every implicit member after it.
        ''' </summary>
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
        ''' <summary>
        ''' The member is Forms but the file is Form_16x16.png. Member names and file names are not
        ''' tied together, so renaming either one changes nothing in the other, and a file name
        ''' cannot be derived from a member name.
        ''' </summary>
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
        ''' <summary>
        ''' TaskAssignedTo and TaskAssignedToMe, at 60 and 61, use 24x24 files, a size between the
        ''' 16x16 and 32x32 files around them.
        ''' </summary>
        <MobileIcon("TaskAssignedTo_24x24.png")> TaskAssignedTo
        <MobileIcon("TaskAssignedToMe_24x24.png")> TaskAssignedToMe
        <MobileIcon("Pencil_16x16.png")> Pencil
        <MobileIcon("FileShortCut_32x32.png")> FileShortCut
        ''' <summary>
        ''' DocumentShortCut through DocumentInfoPathShortCut (64 to 71) list the same kinds in the
        ''' same order as Document through DocumentInfoPath (6 to 13). In this run each shortcut is
        ''' therefore its plain icon plus 58, but only because of the current order; nothing in the
        ''' enum enforces that distance.
        ''' </summary>
        <MobileIcon("DocumentShortCut_32x32.png")> DocumentShortCut
        <MobileIcon("DocumentWordShortCut_32x32.png")> DocumentWordShortCut
        <MobileIcon("DocumentExcelShortCut_32x32.png")> DocumentExcelShortCut
        <MobileIcon("DocumentPowerPointShortCut_32x32.png")> DocumentPowerPointShortCut
        <MobileIcon("DocumentPdfShortCut_32x32.png")> DocumentPdfShortCut
        <MobileIcon("DocumentZipShortCut_32x32.png")> DocumentZipShortCut
        <MobileIcon("DocumentVisioShortCut_32x32.png")> DocumentVisioShortCut
        ''' <summary>
        ''' This shortcut names a .bmp file, unlike the .png files of its neighbours. Across the
        ''' enum the names mix .png, .gif, .bmp and .jpg, so no extension can be assumed for a
        ''' member.
        ''' </summary>
        <MobileIcon("DocumentInfoPathShortCut_32x32.bmp")> DocumentInfoPathShortCut
        <MobileIcon("Mail_32x32.png")> Mail
        <MobileIcon("OK_16x16.png")> OK
        ''' <summary>
        ''' DeleteGif is a separate member with its own value, 74, distinct from Delete at 2, and
        ''' the two name different files, not only different formats of one name.
        ''' </summary>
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
        ''' <summary>
        ''' Counting continues through the bracketed Exit, which takes 82, so Remember is 83.
        ''' Contact, the last member before TemplateArchiveFolder, ends this stretch at 113.
        ''' </summary>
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
        ''' <summary>
        ''' TemplateDisabled is 115 because the unattributed member above still consumed its number.
        ''' From here to MailShortCut each member is exactly one more than the one before.
        ''' </summary>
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
        ''' <summary>
        ''' MailShortCut counts to 132, leaving one spare value below the pinned PartPicker = 134.
        ''' One extra member anywhere above would move it harmlessly to 133; two would move it to
        ''' 134, the same number as PartPicker, so one value would then carry two names.
        ''' </summary>
        <MobileIcon("MailShortCut_32x32.png")> MailShortCut
        ''' <summary>
        ''' Explicit 134 while MailShortCut above it counts to 132, so no member has the value 133.
        ''' Later members count on from 134, which is why Link lands on 141.
        ''' </summary>
        <MobileIcon("PartPicker_16x16.png")> PartPicker = 134 ' Since 5 somewhat deprecated (instead use Navigator->OrganizationSearchMethon.Default->ADResolver)
        ''' <summary>
        ''' Houses counts on from the pin, 134 + 1 = 135, and Link ends this run at 141. Because
        ''' PartPicker is pinned, members added above it do not shift Houses, as long as they do not
        ''' push the count up to 134.
        ''' </summary>
        <MobileIcon("Houses_32x32.png")> Houses
        <MobileIcon("NoteEdit_16x16.gif")> NoteEdit
        <MobileIcon("UserPreferences_32x32.png")> UserPreferences
        <MobileIcon("ExternalDocumentLink_32x32.png")> ExternalDocumentLink
        <MobileIcon("Browser_32x32.png")> Browser
        <MobileIcon("ExternalDocumentLinkFolder_32x32.png")> ExternalDocumentLinkFolder
        ''' <summary>
        ''' Link reaches 141 by counting alone, with no initialiser of its own. The obsolete
        ''' LinkButton message further down quotes that number, so adding or removing a member
        ''' between PartPicker and Link would leave that text naming a different icon.
        ''' </summary>
        <MobileIcon("Link_32x32.png")> Link
        ''' <summary>
        ''' The replacement named in this message is pinned with an explicit "= 654" further down,
        ''' so the number in the text stays correct however the entries above it change.
        ''' </summary>
        <MobileIcon("DocumentMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> DocumentMenu
        ''' <summary>
        ''' FileMenu (143) and ContactMenu (144) carry the same retirement message as DocumentMenu
        ''' and stay in the count. An Obsolete with a message and no error flag lets existing
        ''' references compile with a warning.
        ''' </summary>
        <MobileIcon("FileMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> FileMenu
        <MobileIcon("ContactMenu_32x32.png"), Obsolete("This item is obsolete (instead use the ListMultiLevel = 654)")> ContactMenu
        ''' <summary>
        ''' GroupLocal has no initialiser and gets 160 only by counting. Adding or removing a member
        ''' above GroupLocal would make this message name the wrong number.
        ''' </summary>
        <MobileIcon("ContactSelector_32x32.png"), Obsolete("This item is obsolete (instead use the GroupLocal = 160)")> ContactSelector
        ''' <summary>
        ''' Counting past the four retired menu and selector members, which hold 142 to 145, puts
        ''' ItemSelector at 146 and Table at 147.
        ''' </summary>
        <MobileIcon("ItemSelector_32x32.png")> ItemSelector
        <MobileIcon("Table_32x32.png")> Table
        ' MS Project
        <MobileIcon("MSProjectMPP_32x32.png")> MSProjectMPP
        ''' <summary>
        ''' The four project file icons take 148 to 151 in the order listed, and XPS follows at 152.
        ''' </summary>
        <MobileIcon("MSProjectMPT_32x32.png")> MSProjectMPT
        <MobileIcon("MSProjectMPX_32x32.png")> MSProjectMPX
        <MobileIcon("MSProjectMPD_32x32.png")> MSProjectMPD
        ' XPS
        <MobileIcon("XPS_32x32.png")> XPS
        ''' <summary>
        ''' Htm (153) and Html (154) are separate members, each naming its own file. VB compares
        ''' identifiers without regard to letter case, but these two differ by a letter, so they
        ''' coexist.
        ''' </summary>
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
        ''' <summary>
        ''' Counting resumes from the pinned ImageIndexing = 163, so this member is 164.
        ''' FavouriteTab, the last before LinkButton, comes to 188.
        ''' </summary>
        <MobileIcon("GartaNia_32x32.png")> GartaNia
        <MobileIcon("LogModule_32x32.png")> LogModule
        <MobileIcon("Gears_32x32.png")> Gears
        <MobileIcon("DocumentEdit_16x16.png")> DocumentEdit
        <MobileIcon("Warning_16x16.png")> Warning
        <MobileIcon("ProjectReport_32x32.png")> ProjectReport
        ''' <summary>
        ''' The three flag colours sit at 170, 171 and 172 in the order Green, Yellow, Red; only the
        ''' declaration order ties a colour to its number.
        ''' </summary>
        <MobileIcon("GreenFlag_16x16.png")> GreenFlag
        <MobileIcon("YellowFlag_16x16.png")> YellowFlag
        <MobileIcon("RedFlag_16x16.png")> RedFlag
        <MobileIcon("Hourglass_32x32.png")> Hourglass
        <MobileIcon("ExtendedInformation_16x16.png")> ExtendedInformation
        <MobileIcon("ExternalPublish_16x16.gif")> ExternalPublish
        <MobileIcon("ExternalRepublish_16x16.png")> ExternalRepublish
        <MobileIcon("ExternalUnpublish_16x16.gif")> ExternalUnpublish
        <MobileIcon("Report_16x16.png")> Report
        ''' <summary>
        ''' SortAscending (179) and SortDescending (180) are different members from SortUp (235) and
        ''' SortDown (236) further down, and each names its own file.
        ''' </summary>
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
        ''' <summary>
        ''' This file is a .jpg, one of the few in the list; code that reads the attribute gets
        ''' whatever extension is written here, with no single format across members.
        ''' </summary>
        <MobileIcon("SharePoint_32x32.jpg")> SharePoint
        ''' <summary>
        ''' BriefCaseDelete is 195 and the retired SelectItems after it keeps 196, so Zip below is
        ''' 197.
        ''' </summary>
        <MobileIcon("BriefCaseDelete_32x32.png")> BriefCaseDelete

        ''' <summary>
        ''' Marked obsolete but kept in place, because removing it would lower every implicit value
        ''' after it by one.
        ''' </summary>
        <MobileIcon("SelectItems_16x16.png"), Obsolete("This item is obsolete (never used)")> SelectItems
        <MobileIcon("Zip_16x16.gif")> Zip
        <MobileIcon("ContactEnable_16x16.png")> ContactEnable
        <MobileIcon("ContactDisable_16x16.bmp")> ContactDisable
        ''' <summary>
        ''' UserDisabled2 (200) is a separate member from UserDisabled (27); it names a different
        ''' file, a .png where the older one names a .gif.
        ''' </summary>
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
        ''' <summary>
        ''' Counting goes on across the retired PasteFromClipboard at 205, so this member is 206 and
        ''' the retired ConvertToOffice2007 just below is 207.
        ''' </summary>
        <MobileIcon("PasteFromClipboardAsShortcut_16x16.png")> PasteFromClipboardAsShortcut
        <MobileIcon("ConvertToOffice2007_32x32.png"), Obsolete("This item is obsolete (never used)")> ConvertToOffice2007
        <MobileIcon("ShortcutCreate_16x16.png")> ShortcutCreate
        <MobileIcon("PersonShortCut_16x16.png")> PersonShortCut
        ''' <summary>
        ''' KeyWord is 210. Because VB ignores case in identifiers, a new member spelled Keyword
        ''' could not be declared beside it; any new name has to differ by more than letter case.
        ''' </summary>
        <MobileIcon("KeyWord_32x32.png")> KeyWord
        ' End of classic DocumentList icons
        <MobileIcon("DocumentOut_32x32.png")> DocumentOut
        <MobileIcon("MindManager_32x32.gif")> MindManager
        <MobileIcon("ZipFolder_32x32.png")> ZipFolder
        <MobileIcon("MindManagerShortcut_32x32.bmp")> MindManagerShortcut
        ''' <summary>
        ''' FolderWithoutDocuments (215) pairs with Folder (16), and ImageFolderWithoutDocuments
        ''' (216) with ImageFolder (86). The distances, 199 and 130, differ, so an empty-folder
        ''' value cannot be computed from its full-folder value.
        ''' </summary>
        <MobileIcon("FolderWithoutDocuments_32x32.png")> FolderWithoutDocuments
        <MobileIcon("ImageFolderWithoutDocuments_32x32.png")> ImageFolderWithoutDocuments
        ' Agreement Log Task Activation
        <MobileIcon("Alert_16x16.png")> Alert
        ''' <summary>
        ''' The four alert icons take 217 to 220 in the order Alert, AlertEdit, AlertDelete,
        ''' AlertAdd.
        ''' </summary>
        <MobileIcon("AlertEdit_16x16.png")> AlertEdit
        <MobileIcon("AlertDelete_16x16.png")> AlertDelete
        <MobileIcon("AlertAdd_16x16.png")> AlertAdd
        ' Letter merge (showing this document doesn't contain changes)
        <MobileIcon("ExtendedOverwritePermission_16x16.png")> ExtendedOverwritePermission
        ''' <summary>
        ''' The letter-merge icons are spread over the list: main document at 222 with its shortcut
        ''' at 244, and child document at 223 with its uploaded and shortcut forms at 230 and 231.
        ''' Related icons are therefore not adjacent in value.
        ''' </summary>
        <MobileIcon("LetterMerge_MainDocument_32x32.png")> LetterMerge_MainDocument
        <MobileIcon("LetterMerge_ChildDocument_32x32.png")> LetterMerge_ChildDocument
        ' New Case: #17048 Archiving
        <MobileIcon("DocumentExcelM2007Shortcut_32x32.png")> DocumentExcelM2007Shortcut
        ' New Case: #17288 CloudConnection
        <MobileIcon("SyncCorrupted_32x32.png")> SyncCorrupted

        ' New Case: Show different roles in RoleTypeEdit after update.
        <MobileIcon("Role_Organizational_16x16.png")> Role_Organizational
        ''' <summary>
        ''' The four role variants take 226 to 229 and are separate from the plain Role at 49, which
        ''' names a .gif where these name .png files.
        ''' </summary>
        <MobileIcon("Role_Module_16x16.png")> Role_Module
        <MobileIcon("Role_Template_16x16.png")> Role_Template
        <MobileIcon("Role_AddressBook_16x16.png")> Role_AddressBook

        <MobileIcon("LetterMerge_ChildDocument_Uploaded_32x32.png")> LetterMerge_ChildDocument_Uploaded
        <MobileIcon("LetterMerge_ChildDocument_Shortcut_32x32.png")> LetterMerge_ChildDocument_Shortcut

        ' Excel with csv file
        <MobileIcon("DocumentExcelCvs_32x32.png")> DocumentExcelCvs
        ''' <summary>
        ''' This member and DocumentExcelCvs (232) spell the same letters with different case inside
        ''' longer names. A new member whose name differed from an existing one only in case would
        ''' not compile, since VB treats the two names as the same.
        ''' </summary>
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
        ''' <summary>
        ''' From AdobeInDesignDocument to WordPerfect_ShortCut each kind is declared as a plain icon
        ''' followed by its shortcut, so in this stretch a shortcut is its plain icon plus one: 248
        ''' and 249, 250 and 251, up to 261 and 262. VCard_ShortCut at 256 is the exception, since
        ''' its plain VCard sits at 116.
        ''' </summary>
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
        ''' <summary>
        ''' This shortcut is 268, while its plain icon was counted to 164 much earlier, so the
        ''' plain-plus-one pattern of the neighbouring pairs does not hold for it.
        ''' </summary>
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
        ''' <summary>
        ''' The eight mail-status icons starting at the line above take 274 to 281 in the order
        ''' declared.
        ''' </summary>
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
        ''' <summary>
        ''' HtmShortCut and HtmlShortCut are 290 and 291, far from their plain icons at 153 and 154.
        ''' The shortcuts in this group are not placed next to the icons they stand for.
        ''' </summary>
        <MobileIcon("HtmShortCut_32x32.png")> HtmShortCut
        <MobileIcon("HtmlShortCut_32x32.png")> HtmlShortCut
        ' New MSProjectIcons
        <MobileIcon("MSProjectMPPShortCut_32x32.png")> MSProjectMPPShortCut
        ''' <summary>
        ''' The project shortcut icons (292 to 295) repeat the order of the plain project icons (148
        ''' to 151), so here each shortcut is its plain icon plus 144.
        ''' </summary>
        <MobileIcon("MSProjectMPTShortCut_32x32.png")> MSProjectMPTShortCut
        <MobileIcon("MSProjectMPXShortCut_32x32.png")> MSProjectMPXShortCut
        <MobileIcon("MSProjectMPDShortCut_32x32.png")> MSProjectMPDShortCut
        <MobileIcon("DocumentPowerPointM2007ShortCut_32x32.png")> DocumentPowerPointM2007ShortCut
        ''' <summary>
        ''' XPSShortCut is 297, which is 145 past XPS at 152, so the offset differs by one from the
        ''' project shortcuts just above. It also names a .bmp file.
        ''' </summary>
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
        ''' <summary>
        ''' Media_Play (302) and Media_Stop (303) declare no MobileIcon attribute, like
        ''' TemplateArchiveFolder earlier, yet they still take their places in the count.
        ''' </summary>
        Media_Stop

        ' New for Case#9412
        <MobileIcon("NVSupportParticipantFile.jpg")> NVSupportParticipantFile
        ''' <summary>
        ''' Neither file name in this pair has a size suffix, so the pixel size cannot be read from
        ''' every string in the enum. The two members are 304 and 305.
        ''' </summary>
        <MobileIcon("NVSupportParticipantFileShortCut.jpg")> NVSupportParticipantFileShortCut

        ' New for wed 46 Case#5909
        Server
        ''' <summary>
        ''' Server (306) and Server_Document (307) also carry no attribute. From here on many
        ''' members are bare names, and an image file is attached only where the line shows a
        ''' MobileIcon attribute.
        ''' </summary>
        Server_Document

        ' New for Case# 13341
        Context_Menu_Separator_Wide

        ' New for Case#7879
        <MobileIcon("VirtualCompany_32x32.png")> VirtualCompany

        ' New for Case#13527
        <MobileIcon("OneNote.jpg")> OneNote
        ''' <summary>
        ''' OneNote (310) names OneNote.jpg, the same file that OneNoteToc names at 683, so two
        ''' separate values share one image. OneNoteShortCut is 311.
        ''' </summary>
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

        ''' <summary>
        ''' CollapseFolders counts to 320, and the next member is pinned at 323, so no member holds
        ''' 321 or 322. Up to two members could be inserted above this point before one of them
        ''' collided with that pin.
        ''' </summary>
        CollapseFolders

        ''' <summary>
        ''' Pinned explicitly, so this member keeps 323 even if the count of the members above it
        ''' changes.
        ''' </summary>
        AutomaticDiscarding = 323 'New for Case#17235

        ''' <summary>
        ''' Pinned one past AutomaticDiscarding, so the two members after it count on to 325 and
        ''' 326.
        ''' </summary>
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
        ''' <summary>
        ''' UserMonitorDisabled and UserWebDisabled are 330 and 331, while the enabled UserMonitor
        ''' and UserWeb sit at 111 and 313. Enabled and disabled forms are not a fixed distance
        ''' apart.
        ''' </summary>
        UserWebDisabled

        ''' <summary>
        ''' GroupLocalDisabled is 332, far from GroupLocal at 160.
        ''' </summary>
        GroupLocalDisabled

        ScanNoteInvoiceFlow
        ''' <summary>
        ''' ScanNoteInvoiceFlow and ScanNoteInvoiceRecognition take 333 and 334, so the pinned
        ''' ExternalFolder = 335 below follows the last implicit member without a gap.
        ''' </summary>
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

        ''' <summary>
        ''' Download and Expand count on from Export = 340 to 341 and 342. Expand is a different
        ''' member from Expanded at 415 and from ExpandedEmailConversation at 433.
        ''' </summary>
        Expand

        StartApproval

        ''' <summary>
        ''' Lock is 344 and is a separate value from DocumentLock (475) and FileLock (477) further
        ''' down.
        ''' </summary>
        Lock

        ' New for Case#45444
        InvoiceWithUser_Private
        ''' <summary>
        ''' The five _Private members take 345 to 349 and carry no attribute. They do not keep the
        ''' order of the plain task icons: TaskCompleted goes from 58 to 346, a step of 288, while
        ''' TaskList goes from 59 to 349, a step of 290, so no single offset maps plain to private.
        ''' </summary>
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
        ''' <summary>
        ''' VideoFolder (354) and VideoFolderWithoutDocuments (355) name two files that differ only
        ''' by a _grey suffix, unlike the StreamFileFolder pair, which shares one file.
        ''' </summary>
        <MobileIcon("folder_movie_32x32_grey.png")> VideoFolderWithoutDocuments

        ' New for case #29412 - Importing local files to the OneDrive
        DocumentCreate

        ' New for case #29258 - Group synchronization
        GroupSynchronized
        UserSynchronized

        ' New for case #61913
        <MobileIcon("GeneralArchive_32x32.png")> GeneralArchive
        ''' <summary>
        ''' GeneralArchive (359) has an attribute, but its shortcut at 360 has none.
        ''' </summary>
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

        ''' <summary>
        ''' The three open-document icons take 365 to 367 and their shortcuts 368 to 370, so each
        ''' shortcut is its icon plus three. Only the first three carry attributes.
        ''' </summary>
        Odt_Shortcut
        Ods_Shortcut
        Odp_Shortcut

        ' New document type icon for Case#84030 
        Ftp
        ''' <summary>
        ''' Of Ftp, Fbr and Fbr_Shortcut (371 to 373), only Fbr has an attribute.
        ''' </summary>
        <MobileIcon("Fbr_32x32.png")> Fbr
        Fbr_Shortcut

        GroupSynchronizedDisabled

        ' New for case #85243
        NativeDocument_Shortcut

        Xml

        ' Destination folders
        DestinationFolderWithDocuments
        ''' <summary>
        ''' The eight destination folders take 377 to 384: the four kinds with documents first, then
        ''' the same four kinds without documents in the same order, so each without form is its
        ''' with form plus four.
        ''' </summary>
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
        ''' <summary>
        ''' SaveShortcut through LinkShortcut are each pinned, 388 to 391, matching what counting
        ''' from Folder_Preferences = 387 would give. A bare member inserted between two of them
        ''' would take the previous value plus one and so repeat the next pin, for example 389
        ''' between SaveShortcut and EmailTypeShortcut.
        ''' </summary>
        EmailTypeShortcut = 389
        ClipBoardShortcut = 390
        LinkShortcut = 391

        ' New for case #86490
        MailNew
        ''' <summary>
        ''' MailNew and MailNewShortcut count on from LinkShortcut = 391 to 392 and 393, and the
        ''' four _PDFShortcut members below follow at 394 to 397.
        ''' </summary>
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
        ''' <summary>
        ''' Counting restarts from the pinned SendToDigitalMail = 402, so Text_rich_colored is 403
        ''' and Book_green 404. SendToDigitalMail has the error flag on its Obsolete, so code naming
        ''' it does not compile, yet its value stays taken.
        ''' </summary>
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

        ''' <summary>
        ''' Collapsed and Expanded (414, 415) are separate from CollapseFolders at 320 and from the
        ''' email-conversation pair at 432 and 433.
        ''' </summary>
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
        ''' <summary>
        ''' Document_Sound (419) has an attribute naming a document_music file, while its shortcut
        ''' at 420 has none; the file name again does not follow the member name.
        ''' </summary>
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
        ''' <summary>
        ''' Document_UseAsSource is 436, UseAsSource is 417, and the retired
        ''' Document_UseAsSourceShortcut further down, whose Obsolete carries the error flag, holds
        ''' 680.
        ''' </summary>
        Document_UseAsSource

        NoteType

        ''' <summary>
        ''' The twelve agenda and meeting members from Calendar_info to Rollback_agenda take 438 to
        ''' 449, with no gaps and no attributes.
        ''' </summary>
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

        ''' <summary>
        ''' Document_Docx_Locked is 459, well before the run of locked icons that starts at 487, and
        ''' it is not part of that run.
        ''' </summary>
        Document_Docx_Locked

        ''' <summary>
        ''' AgendaCommittee (460) names Calendar_32x32.png, which differs from Calendar's
        ''' Calendar_16x16.png only in size, though Calendar is an unrelated value at 25.
        ''' </summary>
        <MobileIcon("Calendar_32x32.png")> AgendaCommittee

        Disabled_currency

        ' Case Agreement icons
        <Obsolete> CaseAgreement_Original
        ''' <summary>
        ''' The four case-agreement members (462 to 465) are all obsolete with no message. They
        ''' still hold their values, and Enum.GetValues and Enum.GetNames return them like any other
        ''' member.
        ''' </summary>
        <Obsolete> CaseAgreement_Approved
        <Obsolete> CaseAgreement_Rejected
        <Obsolete> CaseAgreement_Edited

        ''' <summary>
        ''' Quote_currency counts to 466 and the next member is pinned at 471, so 467 to 470 are
        ''' unused. Four members could be added above this point; a fifth would collide with that
        ''' pin.
        ''' </summary>
        Quote_currency

        'Alarms
        Alarm = 471

        ' Tasks
        Task_Schedule

        ''' <summary>
        ''' With Alarm pinned at 471, Task_Schedule is 472 and Tick 473.
        ''' </summary>
        Tick

        DocumentFlow
        ''' <summary>
        ''' DocumentFlow through DocumentFlowStart take 474 to 479. DocumentLock (475) and FileLock
        ''' (477) are separate from the locked-file icons DocumentLocked (510) and FileLocked (547)
        ''' in the run below.
        ''' </summary>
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
        ''' <summary>
        ''' The four document-flow assignment members take 482 to 485, the plain forms first and the
        ''' private forms second, so each private form is its plain one plus two.
        ''' </summary>
        DocumentFlowAssignedToMe_Private
        DocumentFlowAssignedTo_Private

        AgendaItem

        ''' <summary>
        ''' Explicit 487, one past AgendaItem's 486. The run of locked icons that follows counts
        ''' upward from here and ends at 518, just below DocumentPowerPointLocked = 519.
        ''' </summary>
        <MobileIcon("AdobeInDesignDocument_ShortCutLocked_32x32.png")> AdobeInDesignDocument_ShortCutLocked = 487
        <MobileIcon("AdobeInDesignDocumentLocked_32x32.png")> AdobeInDesignDocumentLocked
        <MobileIcon("AttachmentLocked_16x16.png")> AttachmentLocked
        <MobileIcon("Autocad_ShortCutLocked_32x32.gif")> Autocad_ShortCutLocked
        <MobileIcon("AutocadLocked_32x32.gif")> AutocadLocked
        <MobileIcon("AxureLocked_32x32.png")> AxureLocked
        <MobileIcon("BrowserLocked_32x32.png")> BrowserLocked
        <MobileIcon("BrowserShortCutLocked_32x32.png")> BrowserShortCutLocked
        <MobileIcon("ClipBoardLocked_16x16.png")> ClipBoardLocked
        ''' <summary>
        ''' The member is DocmLocked, with a capital D, while its file is docmLocked_32x32.png. The
        ''' string is used as written, and the member's capitalisation has no effect on it.
        ''' </summary>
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
        ''' <summary>
        ''' The pin at 519 equals the count from 487, so it marks this member's place rather than
        ''' opening a gap. If one member were removed from the run above, the member before this one
        ''' would drop to 517 and 518 would be left unused.
        ''' </summary>
        <MobileIcon("DocumentPowerPointLocked_32x32.png")> DocumentPowerPointLocked = 519
        <MobileIcon("DocumentPowerPointM2007Locked_32x32.png")> DocumentPowerPointM2007Locked
        <MobileIcon("DocumentPowerPointM2007ShortCutLocked_32x32.png")> DocumentPowerPointM2007ShortCutLocked
        <MobileIcon("DocumentPowerPointShortCutLocked_32x32.png")> DocumentPowerPointShortCutLocked
        ''' <summary>
        ''' DocumentRegistrationLocked is 523, while Document_Registration is 319 and the
        ''' explicit-block DocumentRegistration is 10104. These are three separate registration
        ''' values with differently spelled names.
        ''' </summary>
        <MobileIcon("DocumentRegistrationLocked_32x32.png")> DocumentRegistrationLocked

        'NEW
        <MobileIcon("DocumentShortCutLocked_32x32.png")> DocumentShortCutLocked
        ''' <summary>
        ''' Counting continues past the marker line without a break: DocumentShortCutLocked is 524
        ''' and this member is 525.
        ''' </summary>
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
        ''' <summary>
        ''' DocxLocked (540) and the earlier Document_Docx_Locked (459) are two members naming
        ''' different files.
        ''' </summary>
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
        ''' <summary>
        ''' HtmlLocked (552) is declared before HtmLocked (553), the reverse of the plain Htm (153)
        ''' and Html (154), so no single offset maps one pair onto the other.
        ''' </summary>
        <MobileIcon("HtmlLocked_32x32.png")> HtmlLocked
        <MobileIcon("htmLocked_32x32.png")> HtmLocked
        <MobileIcon("HtmlShortCutLocked_32x32.png")> HtmlShortCutLocked
        <MobileIcon("HTMShortCutLocked_32x32.png")> HTMShortCutLocked
        <MobileIcon("InfoPathLocked_32x32.png")> InfoPathLocked
        <MobileIcon("JournalItemLocked_32x32.gif")> JournalItemLocked
        ''' <summary>
        ''' LetterMerge_Child_UploadedLocked (558) and LetterMerge_ChildDocument_UploadedLocked
        ''' (560) are two members with two files; the shorter name is not an alias of the longer
        ''' one.
        ''' </summary>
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
        ''' <summary>
        ''' The four project members with lower-case suffixes (578 to 581) and the upper-case
        ''' MSProjectMPD-style members below (from 582) have different names, because they differ by
        ''' an underscore and not only by case.
        ''' </summary>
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
        ''' <summary>
        ''' OneNote_locked (598), OneNoteLocked (599) and OneNoteShortCutLocked (600) are three
        ''' values; the first and third name files with no size suffix.
        ''' </summary>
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
        ''' <summary>
        ''' pptxLocked, at 614, is the last member counted in this stretch; ProjectReportLocked
        ''' after the next marker is 615.
        ''' </summary>
        <MobileIcon("pptxLocked_32x32.png")> pptxLocked

        ' NEW
        <MobileIcon("ProjectReportLocked_32x32.png")> ProjectReportLocked
        ''' <summary>
        ''' ReportLocked (616) uses a 16x16 file inside a run that is mostly 32x32, matching the
        ''' 16x16 file of Report at 178.
        ''' </summary>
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
        ''' <summary>
        ''' ZipLocked, at 643, ends the locked run. Its file name, zipLocked32x32.png, has no
        ''' underscore before the size, unlike the rest of the run.
        ''' </summary>
        <MobileIcon("zipLocked32x32.png")> ZipLocked

        ' Case #111486 Attachment
        DocumentFlowCancel
        ''' <summary>
        ''' DocumentFlowCancel and DocumentVersionApproved count on after ZipLocked to 644 and 645.
        ''' </summary>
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
        ''' <summary>
        ''' The destination email folder pair counts on from the pinned Locate = 655 through
        ''' DocumentFinishEditing, DocumentVersion and WhiteCard (656 to 658), giving 659 and 660.
        ''' </summary>
        DestinationEmailFolderWithoutDocuments

        ' Signing
        SignerRoleType
        SignerRole
        ''' <summary>
        ''' The five signing members take 661 to 665. SignerRoleType and SignerRole, at 661 and 662,
        ''' have locked forms at 667 and 668, six further on.
        ''' </summary>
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
        ''' <summary>
        ''' The four status colours are declared Blue, Green, Red, Yellow and take 670 to 673.
        ''' SigningSignerStatusAssignedToAnother, a further status, is 697, further down.
        ''' </summary>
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
        ''' <summary>
        ''' DocumentFolder_Locate and OUFolder_Locate are 681 and 682. The retired member just above
        ''' them still holds 680, so dropping it would shift both.
        ''' </summary>
        OUFolder_Locate

        ' Case_#211330
        <MobileIcon("OneNote.jpg")> OneNoteToc

        ' Case_#208522
        PdfDocumentCertifiedBySigning
        PdfDocumentCertifiedBySigningShortCut

        ' Case 270499
        ShortcutToPC
        ''' <summary>
        ''' The six send-to members take 686 to 691 in the order listed.
        ''' </summary>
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
        ''' <summary>
        ''' PortalLink16 (698) and PortalLink32 (699) name the same image in two sizes as two
        ''' values, so here the size is part of the member, not only of the file name.
        ''' </summary>
        <MobileIcon("portallink_32x32.png")> PortalLink32

        ' Case 232916
        ErrorProvider

        'Case 311933
        Timer_Pause
        ''' <summary>
        ''' Timer_Start (702) and Timer_Start_Disabled (705) are three apart, because Timer_Resend
        ''' (703) and User_Green_Edit (704) sit between them.
        ''' </summary>
        Timer_Start
        Timer_Resend

        'Case 309620
        User_Green_Edit

        Timer_Start_Disabled
        ''' <summary>
        ''' User_Green_Edit (704), its disabled framed form (706) and its framed form (708) are
        ''' spread across the list rather than adjacent.
        ''' </summary>
        User_Green_Edit_Disabled_WithFrame
        Versions_Delete

        ' Case 321451
        User_Green_Edit_WithFrame

        Triangle

        ' Case #328749
        UserMonitor_CustomSize
        ''' <summary>
        ''' UserMonitor_CustomSize and UserWeb_CustomSize are 710 and 711, and
        ''' User_External_CustomeSize, spelled as it stands, is 713.
        ''' </summary>
        UserWeb_CustomSize

        ' Case 344567
        Person_WithFrame

        'Case 350754
        User_External_CustomeSize

        ' Case 353279
        History

        ' Case #319975
        Document_CopyAsPdf
        ''' <summary>
        ''' The three PDF document operations are 715 to 717; the earlier CombineDocumentsToPdf at
        ''' 652 is a separate member.
        ''' </summary>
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
        ''' <summary>
        ''' The six status members beginning on the line above take 726 to 731, the three folder
        ''' actions that follow take 732 to 734, and the seven document actions take 735 to 741.
        ''' </summary>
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
        ''' <summary>
        ''' This locate action is 744, not 743, because NewHTMLTemplate takes 743 between it and the
        ''' refresh action at 742.
        ''' </summary>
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

        ''' <summary>
        ''' StatusCompleted through StatusStarted take 750 to 753 in alphabetical order of their
        ''' suffixes. The explicit-block DigitalPost_NotStarted to DigitalPost_CompletedWithErrors
        ''' (10084 to 10087) are unrelated values.
        ''' </summary>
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
        ''' <summary>
        ''' Locate_Document, Locate_General and Locate_Document_Disabled are 757 to 759, separate
        ''' from Locate = 655 and LocateDisabled at 675.
        ''' </summary>
        Locate_General
        Locate_Document_Disabled

        ' Case #432777
        AttachPersonToCompany
        DetachPersonFromCompany

        ' Case #446187 DP Improvements Phase 1
        DigitalPost_RetryErrored
        ''' <summary>
        ''' The eight shipment operations take 762 to 769. The shipment-type members in the explicit
        ''' block, at 10090 and 10091, are unrelated values.
        ''' </summary>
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

        ''' <summary>
        ''' MediaFolder and its empty form name 48x48 files, the largest size in the list, and take
        ''' 773 and 774. The two destination forms at 775 and 776 carry no attribute.
        ''' </summary>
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
        ''' <summary>
        ''' The eleven DNE_ members take 782 to 792. The Segment members at 10029 to 10039 have
        ''' parallel names in the same order, so at present each Segment value is its DNE_ value
        ''' plus 9247, though nothing enforces that distance.
        ''' </summary>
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
        ''' <summary>
        ''' CopyToken ends the counted run at 805. New bare members appended here would take 806,
        ''' 807 and so on, and only after more than nine thousand of them would one reach Custom's
        ''' 9999 and repeat it without any warning.
        ''' </summary>
        CopyToken

        ' Only begin adding custom items above this direction
        Custom = 9999
#End Region
        ' Further members that callers use, numbered after the last value in order of first use.
        Confirm = 10000
        ''' <summary>
        ''' From here each value is written out, so inserting a member does not renumber anything,
        ''' but every new member needs a number nobody uses. If two names shared a value,
        ''' Enum.ToString and Enum.GetName would return only one of them, and which one is not
        ''' defined.
        ''' </summary>
        ExclamationMarkRed = 10001
        Reload = 10002
        ''' <summary>
        ''' Empty is an ordinary member with the value 10003. It is not the enum's default: a newly
        ''' declared Images variable holds 0, which is None.
        ''' </summary>
        Empty = 10003
        ArchivingStateWarning = 10004
        MediaImage = 10005
        ApplyChanges = 10006
        CloseTab = 10007
        SmallWarning = 10008
        Spacer = 10009
        Shortcut_16x16 = 10010
        txt_attachment = 10011
        documents = 10012
        InsertAttachments16x16 = 10013
        Start = 10014
        ContactPerson = 10015
        ContactCompany = 10016
        ContactList = 10017
        ''' <summary>
        ''' Information (10018) and Info (80) are different members, and a stored value of one never
        ''' equals the other.
        ''' </summary>
        Information = 10018
        Search_Advanced_24 = 10019
        AddressBook_AttachCompany = 10020
        AddressBook_DisableUser = 10021
        AddressBook_UserManageResponsible = 10022
        ''' <summary>
        ''' Recyclebin_EmptyBin is 10023 and is distinct from RecycleBin (22) and RecycleBinDelete
        ''' (650); its suffix, not its casing, is what keeps its name apart, since VB ignores case.
        ''' </summary>
        Recyclebin_EmptyBin = 10023
        FileExtension = 10024
        AddressBook_AttachPerson = 10025
        Sign = 10026
        Sign_Abort = 10027
        Sign_ShowActivities = 10028
        SegmentOrganization = 10029
        SegmentAddressBook = 10030
        SegmentJournal = 10031
        SegmentSearch = 10032
        SegmentTask = 10033
        SegmentEP = 10034
        SegmentAgenda = 10035
        SegmentSigning = 10036
        SegmentOneDrive = 10037
        SegmentMailList = 10038
        SegmentDigitalPost = 10039
        DocumentVersionEnable = 10040
        ActionCheckOut = 10041
        CancelItem = 10042
        Additional_icon1 = 10043
        ''' <summary>
        ''' enable and disable begin with lower-case letters. VB matches names regardless of case,
        ''' so callers may write Images.Enable to reach this member, and a new member named Enable
        ''' would clash with it.
        ''' </summary>
        enable = 10044
        disable = 10045
        ContactSearch = 10046
        FieldDefinition = 10047
        ButtonMany = 10048
        create_new_records = 10049
        ContentLarge = 10050
        ws_call = 10051
        ws_heavy = 10052
        DocumentsOnline = 10053
        Days = 10054
        Close = 10055
        PlayIcon = 10056
        StopIcon = 10057
        HelpImage = 10058
        IconDB_48 = 10059
        SQL = 10060
        Outlook = 10061
        SmallXMl = 10062
        BigXML = 10063
        PingServer = 10064
        TypeBitmap = 10065
        ''' <summary>
        ''' None_16x16 is a separate member with the value 10066. It is not None, which is 0, and a
        ''' zero value never turns into it.
        ''' </summary>
        None_16x16 = 10066
        Exclamation_Small = 10067
        AgendaMinutesAdded = 10068
        AgendaMinutesJournalized = 10069
        Bell = 10070
        NotStarted = 10071
        ContactsLocal = 10072
        ContactsOnline = 10073
        DocumentConverting = 10074
        FormSigningLittle = 10075
        DocumentSigning = 10076
        SeparatorLine = 10077
        ''' <summary>
        ''' Group32x32, Person32x32 and Company32x32 (10078 to 10080) are distinct from Group (29),
        ''' Person (48) and Company (45).
        ''' </summary>
        Group32x32 = 10078
        Person32x32 = 10079
        Company32x32 = 10080
        Printer16 = 10081
        GlobePoint24 = 10082
        Warning16 = 10083
        DigitalPost_NotStarted = 10084
        DigitalPost_Running = 10085
        DigitalPost_Completed = 10086
        DigitalPost_CompletedWithErrors = 10087
        Sign_Voided = 10088
        DigitalPost_Attachments = 10089
        DigitalPost_ShipmentType_Distribution = 10090
        DigitalPost_ShipmentType_SingleShipment = 10091
        ''' <summary>
        ''' Nothing is a VB keyword, so this member needs brackets. It is an ordinary value, 10092;
        ''' assigning the keyword Nothing to an Images variable gives 0, which is None, not this
        ''' member.
        ''' </summary>
        [Nothing] = 10092
        ExcelTemplate = 10093
        WriteProtected = 10094
        LinkedDocument = 10095
        LinkedDocumentFolder = 10096
        LinkedEmail = 10097
        LinkedUrl = 10098
        LetterMergeDocumentShortcut = 10099
        LetterMergeDocument = 10100
        LetterMergeSourceWithContacts = 10101
        LetterMergeSource = 10102
        LetterMergeSourceShortcut = 10103
        DocumentRegistration = 10104
        DocumentSignCertifiedShortcut = 10105
        DocumentSignCertified = 10106
        Mail_Day = 10107
        Calendar_Day = 10108
        Calendar_Appointment = 10109
        Contacts = 10110
        Mail_Delete = 10111
        Mail_EmailResponseButton = 10112
        OutLookTasks = 10113
        ''' <summary>
        ''' The 16x16 shortcut icons come in pairs from here, the locked form first and the plain
        ''' form next, for example 10114 and 10115. The pairing slips where a plain form has no
        ''' locked partner: after the locked mail form at 10130 come two plain forms at 10131 and
        ''' 10132, so from 10133 the locked forms fall on odd values.
        ''' </summary>
        Locked_and_for_mobile_document_word_16x16_shortcut = 10114
        Document_word_16x16_shortcut = 10115
        Locked_and_for_mobile_document_16x16_shortcut = 10116
        Document_16x16_shortcut = 10117
        Locked_and_for_mobile_document_pdf_16x16_shortcut = 10118
        Document_pdf_16x16_shortcut = 10119
        Locked_and_for_mobile_document_excel_16x16_shortcut = 10120
        Document_excel_16x16_shortcut = 10121
        Locked_and_for_mobile_document_powerpoint_16x16_shortcut = 10122
        Document_powerpoint_16x16_shortcut = 10123
        Locked_and_for_mobile_document_zip_16x16_shortcut = 10124
        Document_zip_16x16_shortcut = 10125
        Locked_and_for_mobile_document_visio_16x16_shortcut = 10126
        Document_visio_16x16_shortcut = 10127
        Locked_and_for_mobile_document_microsoft_info_path_16x16_shortcut = 10128
        Document_microsoft_info_path_16x16_shortcut = 10129
        Locked_and_for_mobile_mail_envelope_16x16_shortcut = 10130
        Mail_envelope_attachment_16x16_shortcut = 10131
        Document_mail_16x16_shortcut = 10132
        Locked_and_for_mobile_document_info_16x16_shortcut = 10133
        Document_information_16x16_shortcut = 10134
        Locked_and_for_mobile_photo_picture_16x16_shortcut = 10135
        Photo_picture_16x16_Shortcut = 10136
        Locked_and_for_mobile_document_word_2007_16x16_shortcut = 10137
        Document_word_2007_16x16_shortcut = 10138
        Locked_and_for_mobile_document_excel_2007_16x16_shortcut = 10139
        Document_excel_2007_16x16_Shortcut = 10140
        Locked_and_for_mobile_document_excel_macro_2007_16x16_shortcut = 10141
        Document_excel_macro_2007_16x16_shortcut = 10142
        Locked_and_for_mobile_document_excel_csv_16x16_shortcut = 10143
        Document_excel_csv_16x16_Shortcut = 10144
        Locked_and_for_mobile_document_powerpoint_2007_16x16_shortcut = 10145
        Document_powerpoint_2007_16x16_shortcut = 10146
        Locked_and_for_mobile_document_outlook_2007_16x16_shortcut = 10147
        Document_outlook_2007_16x16_shortcut = 10148
        Locked_and_for_mobile_document_visio_2007_16x16_shortcut = 10149
        Document_visio_2007_16x16_shortcut = 10150
        Locked_and_for_mobile_documents3_16x16_shortcut = 10151
        Documents3_16x16_shortcut = 10152
        Locked_and_for_mobile_document_indesign_16x16_shortcut = 10153
        Document_indesign_16x16_shortcut = 10154
        Locked_and_for_mobile_query_excel_16x16_shortcut = 10155
        Query_excel_16x16_shortcut = 10156
        Locked_and_for_mobile_ppview_16x16_shortcut = 10157
        Ppview_16x16_shortcut = 10158
        Locked_and_for_mobile_document_earth_16x16_shortcut = 10159
        Document_earth_16x16_shortcut = 10160
        Locked_and_for_mobile_document_earth2_16x16_shortcut = 10161
        Document_earth2_16x16_shortcut = 10162
        Locked_and_for_mobile_photo_photoshop_16x16_shortcut = 10163
        Photo_photoshop_16x16_shortcut = 10164
        Locked_and_for_mobile_document_autocad_16x16_shortcut = 10165
        Document_autocad_16x16_shortcut = 10166
        Locked_and_for_mobile_mail_vcard_16x16_shortcut = 10167
        Mail_vcard_16x16_shortcut = 10168
        Locked_and_for_mobile_video_16x16_shortcut = 10169
        Video_16x16_shortcut = 10170
        Locked_and_for_mobile_document_template_16x16_shortcut = 10171
        Document_template_16x16_shortcut = 10172
        Locked_and_for_mobile_document_template_macro_16x16_shortcut = 10173
        Document_template_macro_16x16_shortcut = 10174
        Locked_and_for_mobile_document_word_macro_2007_16x16_shortcut = 10175
        Document_word_macro_2007_16x16_shortcut = 10176
        Locked_and_for_mobile_document_word_perfect_16x16_shortcut = 10177
        Document_word_perfect_16x16_shortcut = 10178
        Locked_and_for_mobile_document_project_2007_16x16_shortcut = 10179
        Document_project_mpd_16x16_shortcut = 10180
        Locked_and_for_mobile_document_project_16x16_shortcut = 10181
        Document_project_16x16_shortcut = 10182
        Locked_and_for_mobile_document_project_template_2007_16x16_shortcut = 10183
        Document_project_template_2007_16x16_shortcut = 10184
        Locked_and_for_mobile_document_project_xml_16x16_shortcut = 10185
        Document_project_xml_16x16_shortcut = 10186
        Locked_and_for_mobile_XPS_16x16_Shortcut = 10187
        XPS_16x16_Shortcut = 10188
        Locked_and_for_mobile_document_powerpoint_macro_2007_16x16_shortcut = 10189
        Document_powerpoint_macro_2007_16x16_shortcut = 10190
        ''' <summary>
        ''' An unpaired shortcut, like this one at 10191, shifts the pattern again: the locked form
        ''' after it is 10192, an even value once more.
        ''' </summary>
        NVL_document_16x16_shortcut = 10191
        Locked_and_for_mobile_OneNote_16x16_shortcut = 10192
        OneNote_16x16_shortcut = 10193
        Locked_and_for_mobile_document_connected_16x16_shortcut = 10194
        Document_connected_16x16_shortcut = 10195
        Locked_and_for_mobile_document_openoffice_16x16_shortcut = 10196
        Document_openoffice_16x16_shortcut = 10197
        Locked_and_for_mobile_document_spreadsheet_16x16_shortcut = 10198
        Document_spreadsheet_16x16_shortcut = 10199
        Locked_and_for_mobile_document_presentation_16x16_shortcut = 10200
        Document_presentation_16x16_shortcut = 10201
        Document_fast_report_16x16_shortcut = 10202
        Locked_and_for_mobile_document_gartania_16x16_shortcut = 10203
        Document_gartania_16x16_shortcut = 10204
        Document_Axure_16x16_shortcut = 10205
        Document_music_16x16_shortcut = 10206
        Locked_and_for_mobile_stimulsoft_16x16_shortcut = 10207
        Stimulsoft_16x16_shortcut = 10208
        Locked_and_for_mobile_mind_maple_16x16_shortcut = 10209
        mind_maple_16x16_shortcut = 10210
        Locked_and_for_mobile_mind_view_16x16_shortcut = 10211
        mind_view_16x16_shortcut = 10212
        Technology_16x16 = 10213
        Locked_and_for_mobile_document_unknown_16x16_shortcut = 10214
        Document_unknown_16x16_shortcut = 10215
        ''' <summary>
        ''' The non-shortcut 16x16 icons from here repeat the locked-then-plain pairing, but not
        ''' with the same gaps as the shortcut block. The plain word icon is 10115 above and 10217
        ''' here, a step of 102, and the pdf pair also steps by 102, but the plain powerpoint icon
        ''' goes from 10123 to 10224, a step of 101, because it has no locked partner here.
        ''' </summary>
        Locked_and_for_mobile_document_word_16x16 = 10216
        Document_word_16x16 = 10217
        Locked_and_for_mobile_document_16x16 = 10218
        Document_16x16 = 10219
        Locked_and_for_mobile_document_pdf_16x16 = 10220
        Document_pdf_16x16 = 10221
        Locked_and_for_mobile_document_excel_16x16 = 10222
        Document_excel_16x16 = 10223
        Document_powerpoint_16x16 = 10224
        Locked_and_for_mobile_document_zip_16x16 = 10225
        Document_zip_16x16 = 10226
        Locked_and_for_mobile_document_visio_16x16 = 10227
        Document_visio_16x16 = 10228
        Locked_and_for_mobile_document_info_path_16x16 = 10229
        Document_info_path_16x16 = 10230
        Locked_and_for_mobile_mail_16x16 = 10231
        Mail_16x16 = 10232
        Locked_and_for_mobile_help_16x16 = 10233
        Help_16x16 = 10234
        Locked_and_for_mobile_photo_16x16 = 10235
        Photo_16x16 = 10236
        Locked_and_for_mobile_document_word_2007_16x16 = 10237
        Document_word_2007_16x16 = 10238
        Locked_and_for_mobile_document_excel_2007_16x16 = 10239
        Document_excel_2007_16x16 = 10240
        Locked_and_for_mobile_document_excel_macro_2007_16x16 = 10241
        Document_excel_macro_2007_16x16 = 10242
        Locked_and_for_mobile_document_excel_csv_16x16 = 10243
        Document_excel_csv_16x16 = 10244
        Locked_and_for_mobile_document_powerpoint_2007_16x16 = 10245
        Document_powerpoint_2007_16x16 = 10246
        Locked_and_for_mobile_document_outlook_2007_16x16 = 10247
        Document_outlook_2007_16x16 = 10248
        Locked_and_for_mobile_document_visio_2007_16x16 = 10249
        Document_visio_2007_16x16 = 10250
        GartaNia_16x16 = 10251
        Locked_and_for_mobile_mind_manager_16x16 = 10252
        Mind_manager_16x16 = 10253
        Locked_and_for_mobile_document_indesign_16x16 = 10254
        Document_indesign_16x16 = 10255
        Locked_and_for_mobile_photo_photoshop_16x16 = 10256
        Photo_photoshop_16x16 = 10257
        Locked_and_for_mobile_document_autocad_16x16 = 10258
        Document_autocad_16x16 = 10259
        Mail_vcard_16x16 = 10260
        Locked_and_for_mobile_video_16x16 = 10261
        Video_16x16 = 10262
        Locked_and_for_mobile_document_template_16x16 = 10263
        Document_template_16x16 = 10264
        Locked_and_for_mobile_document_template_macro_16x16 = 10265
        Document_template_macro_16x16 = 10266
        Locked_and_for_mobile_document_project_2007_16x16 = 10267
        Document_project_mpd_16x16 = 10268
        Locked_and_for_mobile_document_project_16x16 = 10269
        Document_project_16x16 = 10270
        Locked_and_for_mobile_document_project_template_2007_16x16 = 10271
        Document_project_template_2007_16x16 = 10272
        Locked_and_for_mobile_document_project_xml_16x16 = 10273
        Document_project_xml_16x16 = 10274
        Locked_and_for_mobile_XPS_16x16 = 10275
        XPS_16x16 = 10276
        Locked_and_for_mobile_document_earth_16x16 = 10277
        Document_earth_16x16 = 10278
        Locked_and_for_mobile_document_earth2_16x16 = 10279
        Document_earth2_16x16 = 10280
        Locked_and_for_mobile_document_word_macro_2007_16x16 = 10281
        Document_word_macro_2007_16x16 = 10282
        Locked_and_for_mobile_document_powerpoint_macro_2007_16x16 = 10283
        Document_powerpoint_macro_2007_16x16 = 10284
        Locked_and_for_mobile_document_word_perfect_16x16 = 10285
        Document_word_perfect_16x16 = 10286
        Locked_and_for_mobile_query_excel_16x16 = 10287
        Query_excel_16x16 = 10288
        Locked_and_for_mobile_ppview_16x16 = 10289
        PPView_16x16 = 10290
        Locked_and_for_mobile_document_gartania_16x16 = 10291
        Document_gartania_16x16 = 10292
        NVL_document_16x16 = 10293
        Locked_and_for_mobile_OneNote_16x16 = 10294
        OneNote_16x16 = 10295
        Document_OneNote_16x16 = 10296
        Locked_and_for_mobile_document_openoffice_16x16 = 10297
        Document_openoffice_16x16 = 10298
        Locked_and_for_mobile_document_spreadsheet_16x16 = 10299
        Document_spreadsheet_16x16 = 10300
        Locked_and_for_mobile_document_presentation_16x16 = 10301
        Document_presentation_16x16 = 10302
        Locked_and_for_mobile_document_Fast_Report_16x16 = 10303
        Document_fast_report_16x16 = 10304
        Locked_and_for_mobile_document_axure_16x16 = 10305
        Document_Axure_16x16 = 10306
        Locked_and_for_mobile_document_music_16x16 = 10307
        Document_music_16x16 = 10308
        Locked_and_for_mobile_stimulsoft_16x16 = 10309
        Stimulsoft_16x16 = 10310
        Locked_and_for_mobile_mind_maple_16x16 = 10311
        mind_maple_16x16 = 10312
        Locked_and_for_mobile_mind_view_16x16 = 10313
        mind_view_16x16 = 10314
        Locked_and_for_mobile_document_unknown_16x16 = 10315
        Document_unknown_16x16 = 10316
        ''' <summary>
        ''' FavouritesFolder (10317) and FavouriteFolder (10419) differ by one letter and are
        ''' different members with different values.
        ''' </summary>
        FavouritesFolder = 10317
        WebSiteAndPage = 10318
        ou_folder = 10319
        file_icon = 10320
        action_folder_closed = 10321
        open_folder_forms = 10322
        templates_for_forms = 10323
        web_site = 10324
        ''' <summary>
        ''' undefined and Unknown (10449) are ordinary members with their own values. An Images
        ''' variable can still hold any Integer, including numbers no member declares, and neither
        ''' of these members stands in for such a number.
        ''' </summary>
        undefined = 10325
        No = 10326
        NotificationExpireLicense_Red = 10327
        NotificationExpireLicense_Orange = 10328
        NotificationExpireLicense_Grey = 10329
        userPlainSmall = 10330
        groupPlainSmall = 10331
        ''' <summary>
        ''' The Control_ members take 10332 to 10350 and the Field members later take 10379 to
        ''' 10390. Both sets are separate from the early field icons CheckBoxField to TextField at
        ''' 33 to 40.
        ''' </summary>
        Control_Boolean = 10332
        Control_Enumeration = 10333
        Control_DateTime = 10334
        Control_Double = 10335
        Control_Integer = 10336
        Control_MultiLineText = 10337
        Control_Partpicker = 10338
        Control_RadioButtons = 10339
        Control_Text = 10340
        Control_Group = 10341
        Control_UserPicker = 10342
        Control_Link = 10343
        Control_ContactPicker = 10344
        Control_ItemSelector = 10345
        Control_Grid = 10346
        Control_Formula = 10347
        Control_ExternalLookup = 10348
        Control_SuperGrid = 10349
        Control_Attachment = 10350
        Form = 10351
        ActionPlan = 10352
        Share = 10353
        Attachments = 10354
        Location = 10355
        WorkflowDefinition = 10356
        DocumentType = 10357
        FileType = 10358
        GartaNiaNodeFilterPinAlertsEnabledBlack = 10359
        GartaNiaNodeFilterPinAlertsBlack = 10360
        GartaNiaNodeAlerts = 10361
        AddressBook_Administration = 10362
        AddressBook_Folder = 10363
        AddressBook_AdministrationSettings = 10364
        AddressBook_Organization = 10365
        OrganizationContactAddressTypeDefinition = 10366
        MyCasesFolder = 10367
        KeywordCountFolder = 10368
        Agenda_Folder = 10369
        AgendaItemIsGroup = 10370
        AgendaItemNotExpanded = 10371
        Agenda = 10372
        GartaNiaNodeNoAlerts = 10373
        GroupAdd = 10374
        Active_Alerts = 10375
        Globe = 10376
        Currency = 10377
        CurrencyDisabled = 10378
        FieldString = 10379
        FieldEmail = 10380
        FieldDate = 10381
        FieldInteger = 10382
        FieldRTF = 10383
        FieldOrg = 10384
        FieldDropDown = 10385
        FieldBoolean = 10386
        FieldYesNo = 10387
        FieldPrice = 10388
        FieldOutlook = 10389
        FieldMultiTextbox = 10390
        DocText = 10391
        DocList = 10392
        DocText_Header = 10393
        CheckedListbox = 10394
        FieldOrgPerson = 10395
        Summator = 10396
        OveretidsControl = 10397
        Import = 10398
        Subscription = 10399
        List = 10400
        TaskDefault = 10401
        ''' <summary>
        ''' Task is 10402 here; the task icons near the top (58 to 61) and DNE_Task (786) are
        ''' different values.
        ''' </summary>
        Task = 10402
        MetaFormTemplate = 10403
        TemplateOutgoing = 10404
        RecipientActive = 10405
        Recipient = 10406
        OrgChart = 10407
        DefaultReceiptContact = 10408
        Project = 10409
        QuoteRequestTemplate = 10410
        IntegrationConnectionPoint = 10411
        ActiveDocumentFlow = 10412
        CompletedDocumentFlow = 10413
        documentflow_flows = 10414
        MeetingAgenda = 10415
        administration = 10416
        WholeGroupMinus = 10417
        WholeGroupPlus = 10418
        FavouriteFolder = 10419
        FileWebShortCutLocked = 10420
        FileWebShortCut = 10421
        FileWebLocked = 10422
        FileWeb = 10423
        MediaFolder_Destination = 10424
        DrawingFolder_Destination = 10425
        EmailFolder_Destination = 10426
        Agenda_AgendaItemFolder = 10427
        DocumentFolder_Destination = 10428
        ''' <summary>
        ''' The folder members from 10424 to 10433 list five destination kinds and then the same
        ''' five kinds empty, in the same order, so each empty destination member is its full one
        ''' plus five: 10424 and 10429 for the media pair.
        ''' </summary>
        EmptyMediaFolder_Destination = 10429
        EmptyDrawingFolder_Destination = 10430
        EmptyEmailFolder_Destination = 10431
        Agenda_EmptyAgendaItemFolder = 10432
        EmptyDocumentFolder_Destination = 10433
        DrawingFolder = 10434
        DocumentFolder = 10435
        EmptyMediaFolder = 10436
        EmptyDrawingFolder = 10437
        EmptyEmailFolder = 10438
        EmptyDocumentFolder = 10439
        FileTypeFolder = 10440
        FileProperties = 10441
        FormDataContainer = 10442
        GeneralNotification = 10443
        GlobalMenu = 10444
        DisabledFolder = 10445
        LetterMailingList = 10446
        ShareFolder = 10447
        MailListType = 10448
        Unknown = 10449
        NotificationFolderToMe = 10450
        NotificationFolderToOthers = 10451
        NumberSeries = 10452
        Profile = 10453
        MSOfficeProfileFileType = 10454
        Filter = 10455
        GartaNiaNodeSnoozedAlerts = 10456
        TaskType = 10457
        Agenda_Agenda = 10458
        Agenda_AgendaItem = 10459
        Agenda_DecisionFormat = 10460
        Agenda_DecisionInput = 10461
        Agenda_Outbox = 10462
        templates_agenda = 10463
        BlankTemplatesRoot = 10464
        FavouritesRoot = 10465
        zTemplate_FileTypeRoot = 10466
        TemplateRoot = 10467
        TemplateMailRoot = 10468
        MediaFolderReportRoot = 10469
        MeetingParticipant = 10470
        ReportTemplate = 10471
        OutlookTaskRequest = 10472
        New_UserDefinedMenues = 10473
        ''' <summary>
        ''' The task icons from 10474 to 10485 pair a LockAnd form with its plain form at the next
        ''' value, so in this range each locked form is even and its plain form odd.
        ''' </summary>
        LockAndCheckedTask16x16 = 10474
        CheckedTask16x16 = 10475
        LockAndAssignedToMeTask16x16 = 10476
        AssignedToMeTask16x16 = 10477
        LockAndOtherAssignedTask16x16 = 10478
        OtherAssignedTask16x16 = 10479
        LockAndNotAssignedTask16x16 = 10480
        NotAssignedTask16x16 = 10481
        LockAndAssignedToMeDocumentFlowTask16x16 = 10482
        AssignedToMeDocumentFlowTask16x16 = 10483
        LockAndOtherAssignedDocumentFlowTaskIcon16x16 = 10484
        OtherAssignedDocumentFlowTaskIcon16x16 = 10485
        Type_Group = 10486
        Type_User = 10487
        AddressBook_16x16 = 10488
        AdministrativeRole_16x16 = 10489
        OrganizationalRole_16x16 = 10490
        TemplateRole_16x16 = 10491
        Committee_Role = 10492
        MetaForm = 10493
        ShipmentCompleted = 10494
        ShipmentCompletedWithErrors = 10495
        AlertGeneral = 10496
        FileWebPageLocked = 10497
        Web = 10498
        EntraIdGroupDisabled = 10499
        EntraIdGroup = 10500
        ''' <summary>
        ''' Here the disabled form comes first and the enabled form follows, 10501 and 10502. The
        ''' local user group members after them do not repeat that pairing, since two enabled forms,
        ''' 10504 and 10505, follow a single disabled one.
        ''' </summary>
        DisabledGroupIcon = 10501
        GroupIcon = 10502
        DisabledLocalUserGroupIcon = 10503
        UserGroupIcon = 10504
        VirtualUserGroupIcon = 10505
        ''' <summary>
        ''' The lower-case names from document20 to document_16_version_orange (10506 to 10516) are
        ''' used as they stand. Since VB ignores case, a new member named Document16 would clash
        ''' with document16 at 10511.
        ''' </summary>
        document20 = 10506
        docbase_package16 = 10507
        folder16 = 10508
        shortcut_folder16 = 10509
        document_link16 = 10510
        document16 = 10511
        bullet_grey16 = 10512
        document_16_orange_arrow = 10513
        document_16_orange = 10514
        document_16_new = 10515
        ''' <summary>
        ''' With the final member at 10517, the next value not yet used in this block is 10518.
        ''' </summary>
        document_16_version_orange = 10516
        ' Further members that callers use, numbered after the last value in order of first use.
        Icon_420_File_Document16 = 10517
    End Enum

End Namespace
