Namespace Model.Feature
''' <summary>
''' Each feature keeps a fixed number; most are written out so that inserting or removing a member
''' never moves another. Obsolete members stay in place to hold their numbers. Where values are
''' implicit, a member's number is one more than the member above it, so order matters there.
''' </summary>
Public Enum FeatureEnum

	'  NotInUse added to exclude the "1 Implemented" issue. The issue is ignored if the firs
	'  enumeration item value is not zero.
	NotInUse = -1				' Used as the first element for skipping "First Element equals 0" check

	''' <summary>
	''' AdvancedSearch is 0, so an unset feature field reads as AdvancedSearch, not NotInUse.
	''' </summary>
	[AdvancedSearch] = 0
	[SlideShow] = 1
	[ShowRelatedDocument] = 2
	[SendToLMLandGroups] = 3
	[ImagePropertiesMapping] = 4	' (Replaced by ImportWizard)
	[FormattingRulesForSavedSearches] = 5
	[QuickSearchForFormat] = 6
	[ViewMyDrafts] = 7
	[UserModulePermissions] = 8	' define the user permissions on ShowSetup, ShowCalendar, ...
	[BasicSettings] = 9
	[ExportToPicasa] = 10			' Used in Menu ToolStrip Document
	[SendShortcutToDocumentVersion] = 11	' Send To User Defined Shortcut to Document Version
	[ContactDialogContactListPicker] = 12	' Is used for selecting the contact from dropdown for creating list based on the selected contact
	[FileStatusIcon] = 13			' Shows the icons for file status
	[EditCountries] = 14		 	' Edit the country list in the Address Book
	[ManageABPermissions] = 15		' Handles the antry for the manage ab permissions in the toolstrip dropdown
	[ManageUserSettings] = 16
	[MobileUsersInfo] = 17			' Handles different settings from the Mobile Users
	[PermissionFormSearch] = 18		' search on the setupform for the permissions
	[SearchABLog] = 19				' search on log in address book
	[TemplateMSOPProperties] = 20
	[NewDNBStyles] = 21				' New styles Usage if used
	[PositionSearchCriteria] = 22	' Positioning the search result
	[ImportWizardF2Support] = 23	'introduced in 6.2.19
	[CustomContextMenu] = 24		'introduced in 6.20, if used the customer specific context menu items are shown otherwise not
	[AddFieldFromMFDesigner] = 25	'introduced in 6.20, if used the fields can be added from the designer
	[Outlook_OpenInDefaultProgram] = 26	 'introduced in 7.1
	[SearchIcons] = 27 'introduced in 7.7, if used allows using icons for the down red stripe in the search
	[PreviewDocuments] = 28 'introduced in 7.7, if used appears a new subbranch in the menu

	[EmailFolder] = 29 'introduced in 7.7, if used appear in Search ReportTitle	 a new checkBox Email Address, makes searching on Email addregs
	[ABColumnViews] = 30
	[EmailFolderGrouping] = 31
	[PhraseMerge] = 32

	[SendDocumentEboks] = 33
	[CopyMergeList] = 34
	[ExcelConversion] = 35

	[EditDocumentDNWE] = 36
	[StartWorkflowDNWE] = 37

	[AgendaGeneratingMinutes] = 38
	[AgendaAnnotating] = 39
	[AgendaReadingMinutesOnMobile] = 40
	[LockCase] = 41
	[LockDocument] = 42

	[DocumentFlowStarted] = 43
	[AgendaReadingItemOnMobile] = 44


	[Outlook_ComposePdf] = 45


	[DesktopLogin] = 46

	[DNWELogin] = 47
	[IosLogin] = 48
	[AndroidLogin] = 49
	[WindowsPhoneLogin] = 50

	GartaniaClipboard = 51

	'Digital mail search by tasks
	TaskListDelete = 52

	'EBoks
	[EboksDistributionCreateDocsAndSendDigitalMail] = 53
	[EboksDistributionCreateDocsAndPrint] = 54
	[EboksDistributionCreateDocs] = 55
	[EboksDistributionArchiveDocs] = 56

	''' <summary>
	''' Numbers 57 and 58 are not defined; NonModalImportWizard jumps from 56 to 59.
	''' </summary>
	[NonModalImportWizard] = 59

	[SAFiltering] = 60 'Advanced Search Filtering
	[TNOAddInQuickSave] = 61 'NEVER DO BREAK CHANGING @@@3 digits @@@. Its CRITICAL !!!

	[FilterAndColumnViewOptions] = 62

	CollapseCasesListInSharedPropertyForm = 63
	DragDropInPrepareSigningForm = 64
	ConflictResolutionInProperties = 65
	DragDropInCombineDocumentsForm = 66
	DragDropFromOutlook = 67
	CreateNewTask = 68

	SignignInfoMessage = 69

	#Region "Menu ToolStrip Document"
	''' <summary>
	''' The region below covers document context menu features 70 to 159.
	''' </summary>
	ContextMenu_Document_CreateDocumentFromTemplateReference = 70
	ContextMenu_Document_ViewReferencedTemplate = 71
	ContextMenu_Document_Edit = 72
	ContextMenu_Document_OpenWith = 73
	ContextMenu_DocumentAction_CheckOut = 74
	ContextMenu_DocumentAction_CheckIn = 75
	ContextMenu_DocumentAction_ForceCheckIn = 76
	ContextMenu_DocumentAction_UndoCheckOut = 77
	ContextMenu_DocumentAction_UndoCheckOutOfAnotherUser = 78
	ContextMenu_Document_Delete = 79
	ContextMenu_DocumentShortCut_Delete = 80
	ContextMenu_FavouriteContent_Delete = 81
	ContextMenu_Document_RemovePDFPassword = 82
	ContextMenu_Document_SaveShortcutToFileLocate = 83
	ContextMenu_Document_SaveToEmailFileLocate = 84
	ContextMenu_Document_SaveToEmail_Template = 85
	ContextMenu_Document_SaveToClipBoardFileLocate = 86
	ContextMenu_Document_SendDocumentURLToContact = 87
	ContextMenu_MixedObject_CopyURL = 88
	ContextMenu_Document_CustomSendToShortcut = 89
	ContextMenu_Document_SaveDocumentToFile = 90
	ContextMenu_Document_SaveDocumentToEmail = 91
	ContextMenu_Document_SendToEmailUsingTemplate = 92
	ContextMenu_Document_SaveDocumentToClipBoard = 93
	ContextMenu_Document_SendToContact = 94
	ContextMenu_Document_Print = 95
	ContextMenu_Document_CreateLinkToDocument = 96
	ContextMenu_Document_CustomSendToDocument = 97
	''' <summary>
	''' Obsolete with error: any use fails to compile, yet the member holds 98.
	''' </summary>
	<Obsolete("obsolete", True)>
	ContextMenu_Document_SendToDocumentBox = 98
	ContextMenu_Document_PrepareForSigning = 99
	ContextMenu_Document_SavePdfToFile = 100
	ContextMenu_Document_SavePdfToEmail = 101
	ContextMenu_Document_SavePdfToClipBoard = 102
	ContextMenu_Document_SendPdfToContact = 103
	''' <summary>
	''' Kept as a compile error so that 104 is never reused.
	''' </summary>
	<Obsolete("obsolete", True)>
	ContextMenu_Document_Distribute = 104
	ContextMenu_Document_ExternalPublish = 105
	ContextMenu_Document_ExternalRepublish = 106
	ContextMenu_Document_ExternalUnpublish = 107
	ContextMenu_DocumentFlow_StartDocumentFlow = 108
	ContextMenu_DocumentFlow_ViewDocumentActions = 109
	ContextMenu_DocumentAction_ShowActiveVersion = 110
	ContextMenu_DocumentVersion_GetList = 111
	ContextMenu_FavouriteContent_Add = 112
	ContextMenu_Clipboard_Add = 113
	ContextMenu_Clipboard_ClearAndAdd = 114
	ContextMenu_CopyCutPaste_Copy = 115
	ContextMenu_CopyCutPaste_Cut = 116
	ContextMenu_CopyCutPaste_Paste = 117
	ContextMenu_CopyCutPaste_PasteShortcut = 118
	ContextMenu_Document_ChangeStatus = 119
	ContextMenu_Document_Lock = 120
	ContextMenu_Document_UnLock = 121
	ContextMenu_PublicAccess_CensorDocument = 122
	ContextMenu_DocumentAction_ShowActiveVersion_Pdf = 123
	ContextMenu_Document_Copy = 124
	ContextMenu_Document_CopyToPdf = 125
	ContextMenu_Document_CombineDocuments = 126
	ContextMenu_Document_MoveMultiple = 127
	ContextMenu_ShortCut_CreateToLocation = 128
	ContextMenu_OrganizationHierachy_LoadShortcutLocations = 129
	ContextMenu_Notification_Add = 130
	ContextMenu_Notification_ShowList = 131

	ContextMenu_Document_MarkOffline = 132
	ContextMenu_Note_ShowNoteList = 133
	ContextMenu_Document_EditThumbnail = 134
	ContextMenu_DocumentAction_ConvertToOffice2007 = 135

	ContextMenu_Permission_GetAll = 136


	ContextMenu_Document_ArchiveToZipToFile = 137
	ContextMenu_Document_ArchiveToZipToEmail = 138
	ContextMenu_Document_ArchiveToZipToClipBoard = 139
	ContextMenu_Document_ArchiveToZipToContact = 140

	ContextMenu_Document_CreateMeetingRequest = 141
	ContextMenu_Document_CreateOutlookTask = 142
	ContextMenu_Document_ChangeDocumentType = 143

	ContextMenu_Report_Execute = 144
	ContextMenu_UserDefinedMenu_Execute = 145

	ContextMenu_Workflow_Execute = 146
	ContextMenu_Workflow_ShowWFLog = 147

	ContextMenu_General_ViewReadPermissionsForItem = 148
	ContextMenu_General_ViewRolesForItem = 149

	ContextMenu_Diagnostics_ViewExtendedInformation = 150

	ContextMenu_Document_ViewLog = 151

	ContextMenu_General_ViewPermissionLog = 152

	ContextMenu_Document_UseAsSource = 153

	ContextMenu_Subscription_Manage = 154

	ContextMenu_Document_Locate = 155

	ContextMenu_Document_DeleteFromJournal = 156

	GartaNia_ComposePdf = 157
	ContextMenu_Document__ComposePdf = 158

	ContextMenu_Document_Model_ShowSpecificVersion = 159

	#End Region

	''' <summary>
	''' Numbering continues at 160 after the context menu region ends at 159.
	''' </summary>
	Distribution_AddContacts = 160
	OneNoteDocument_OpenOneEdit = 161

	SigningDistribution = 162

	RibbonBar_UploadNewDocumentVersion = 163

	MailList = 164

	LetterMergeDocument = 165

	ConvertingVideoToH264 = 166

	TNOAddInAttachFromGartaNia = 167


	DoubleClickToAddRemoveFromLists = 168

	AdvancedSearchInfoAfterSearch = 169
	''' <summary>
	''' Kept only to hold 170; any reference is a compile error.
	''' </summary>
	<Obsolete("obsolete since 6.3", True)>
	RibbonBar_SendToEboks = 170

	PDFTools_RenameDocumentByF2 = 171


	PreviewDocumentsOnMRU = 172

	ABUserManageResponsible = 173
	ABUserGetNextUsers = 174

	Distribution_FolderFromCaseType = 175

	Signing_TabShowed = 176
	Signing_Search = 177

	'telleRaOnline
	OneDrive_TabIsShown = 178
	OneDrive_TabIsOpened = 179

	OneDrive_DocumentIsPublished = 180

	Signing_TabIsOpened = 181

	HelpVideosInfo = 182

	''' <summary>
	''' Implicit: one more than HelpVideosInfo 182, so this is 183.
	''' </summary>
	MetaformFieldPermissions

	''' <summary>
	''' Must stay 184, right after the implicit 183 above, or two members would share a number.
	''' </summary>
	FileContextMenuCreateDocumentFromTemplate = 184

	''' <summary>
	''' Implicit from here on: this is 185, and each line below adds one.
	''' </summary>
	AddressDAWAAutocomplete

	SearchInRBAndDRB

	PagerControlInExplorer

	FilterViewInDigitalMail

	RecycleBin_Search

	'START PDF/UA
	PdfUaDocumentTest
	''' <summary>
	''' PdfUaDocumentTest is 190, so this is 191 and PdfUaTemplateAd is 195.
	''' </summary>
	PdfUaTemplateTest
	PdfUaSigningConversion
	PdfUaNgdpConversion
	PdfUaDocumentAd
	PdfUaTemplateAd

	MentionedUsers

	''' <summary>
	''' MentionedUsers is 196, so this is 197 and TNOAddInEmailInformation is 203.
	''' </summary>
	TNOAddInAdvancedSave
	TNOAddInNewFolderCreation
	TNOAddInNewCaseCreation
	TNOAddInSendAndSaveAdvancedSave
	TNOAddInNewOUCreation
	TNOAddInSendAndSaveQuickSave
	TNOAddInEmailInformation

	''' <summary>
	''' This is 204; append new members after it so earlier implicit numbers stay put.
	''' </summary>
	PublicAccessGetMaterials

    ' Further members that callers use, numbered after the last value in order of first use.
    ContextMenuEditor = 205
    Signing = 206
    AddressbookColumnView = 207
    AddressbookManageResponsible = 208
    RelatedDocuments = 209
    ContextFilter = 210
    PreviewPanel = 211
    AdvancedShortcutSearch = 212
    SearchShortcutsCreateQuickSearchButton = 213
    Module_AddressBook = 214
    PDFUAPartialAndFullValidation = 215
    UserPreference_DocumentSummaryCard = 216
    PeoplePermissions = 217
    Rules = 218
    ' Further members that callers use, numbered after the last value in order of first use.
    QUICK_SEARCH = 219
    SendToOutlook = 220
    Carousel_Viewbuttons_Documents = 221
    Preview_Panel_item = 222
    Last_used_elements = 223
    Signing_Ribbon_TabItem = 224
    OneDrive_Ribbon_TabItem = 225
    Settings_UserBalloon = 226
    Sign_Out_UserBalloon = 227
    Change_style = 228
    Lock_View_Bar = 229
    Show_Version = 230
End Enum
End Namespace
