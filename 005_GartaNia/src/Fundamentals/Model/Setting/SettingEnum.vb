Imports GartaNia.Fundamentals.Model.License

Namespace Fundamentals.Model.Setting

    ''' <summary>
    ''' The numeric values are the keys that stored settings are looked up by, so a member's value
    ''' must never change once it is in use. Members without "= n" take the previous value plus one,
    ''' so inserting, removing or reordering one renumbers every implicit member after it, up to the
    ''' next explicit value. Visual Basic accepts two members with the same value without error, so
    ''' a run that grows past the next explicit value silently produces a duplicate key. New members
    ''' belong at the end with an explicit value. Some numbers are skipped and belong to no member;
    ''' for example, casting 7 gives a value that Enum.IsDefined reports as undefined.
    ''' </summary>
    Public Enum SettingEnum
        ''' <summary>
        ''' SettingGuid is 0, which is also the default of any SettingEnum variable or field that
        ''' was never assigned.
        ''' </summary>
        SettingGuid
        Notification_Smtp_UserName
        Notification_Smtp_Password
        Notification_Smtp_Server
        ''' <summary>
        ''' DateTest holds 4, and this obsolete member must stay. Removing it would move
        ''' Notification_Smtp_MailFrom from 5 to 4 and Notification_Smtp_NameFrom from 6 to 5, which
        ''' breaks their stored keys and the "(5)" and "(6)" in the obsolete messages further down.
        ''' </summary>
        <Obsolete("This item is no longer used")> DateTest
        Notification_Smtp_MailFrom
        Notification_Smtp_NameFrom
        ''' <summary>
        ''' The attribute only attaches metadata to the member and does not change its value. The
        ''' explicit 8 leaves 7 unused, because Notification_Smtp_NameFrom is 6.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_Database = 8
        Notification_Email_ReminderAssignedToMe
        Notification_Email_ReminderAssignedByMe
        Notification_Email_ReminderPrivateTask
        Notification_Email_StatusInterval
        Notification_Email_AssignedTaskCompleted
        Notification_Email_AssignedTaskCompleted_Checkdef
        Notification_Email_TaskAssigned
        Notification_Email_TaskAssigned_CheckBoxDefault
        ''' <summary>
        ''' General_FileOrProject is 17 and Document_Double_Click is 18. The explicit 20 on the next
        ''' line leaves 19 unused.
        ''' </summary>
        <Obsolete("This item is no longer used")> General_FileOrProject
        Document_Double_Click
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastEditLabelsInDBTimeStamp = 20
        <Obsolete("This item is no longer used")> Diagnostics_Services_KeepLogForXDays
        <IsHiddenInCloudMode> Template_NumberSeries
        ''' <summary>
        ''' The value 23 is skipped here, because Template_NumberSeries is 22.
        ''' </summary>
        Document_Title_ViewDraft = 24
        Document_Title_ViewPublished
        Document_Title_Edit
        ''' <summary>
        ''' The values 27 and 28 are unused, because Document_Title_Edit is 26.
        ''' </summary>
        Document_DefaultDocumentType = 29
        Document_OutlookAddin_DefaultDocumentType
        Document_AfterUploadAction
        <Obsolete("This item is no longer used")> SpeedIndex_UseSpeedIndex
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastSyncrhonizeLabelXMLandDB
        Administrator_User_Password
        ''' <summary>
        ''' The value 35 is unused, because Administrator_User_Password is 34.
        ''' </summary>
        Document_ShowUnknownExtensioInExplorer = 36
        MRU_On_Page
        SendShortcut_Action
        CurrentLanguage
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> DefaultTemplateDesign
        SQLView_ViewLogin
        SQLView_ViewPassword
        SQLView_EditLogin
        SQLView_EditPassword
        License_Key
        General_ShowStatusBar
        File_DisplayNameFormat
        <IsHiddenInCloudMode> AddressBook_Show_Relation_Projects
        Document_SendToDocumetnts
        Document_SendToShortCut
        <IsHiddenInCloudMode> FuzzinessUserSearch
        <IsHiddenInCloudMode> FuzzinessContactSearch
        <IsHiddenInCloudMode> FuzzinessFileSearch
        <IsHiddenInCloudMode> FuzzinessDocumentSearch
        ''' <summary>
        ''' The implicit run before this line ends at FuzzinessDocumentSearch = 54, so 55 is unused.
        ''' Adding a member in that run would push the run to 56 and duplicate this key.
        ''' </summary>
        Search_SearchIndexPath = 56
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CountConcurentUsers
        StartUp_Double_Click
        ''' <summary>
        ''' StartUp_Double_Click is 58, so 59 is unused. The next line jumps to 63, leaving 61 and
        ''' 62 unused.
        ''' </summary>
        <IsHiddenInCloudMode> CheckTemplatePermissions = 60
        EditSynchronizedProjects = 63
        <IsHiddenInCloudMode> MailList_NumberSeries
        <IsHiddenInCloudMode> Workflow_UserSearchBehaviorInIfElseActivity
        <IsHiddenInCloudMode> Contact_AllowEditSynchronized
        Contact_ShortcutDirection
        <IsHiddenInCloudMode> OutlookImport_CreatedDate
        <IsHiddenInCloudMode> ImportUpload_CreatedDate
        CheckProjectTypePermissions
        <IsHiddenInCloudMode> FuzzinessFileFolderSearch
        Contact_FreeTextPosition
        ''' <summary>
        ''' Obsolete with True makes any reference to the member a compile error, but Enum.GetValues
        ''' and Enum.GetNames still return it. These members still hold 73 and 75 to 83, and
        ''' removing them would shift Document_DefaultNameFormat (84) and everything after it down,
        ''' until the explicit 98.
        ''' </summary>
        <Obsolete("obsolete", True)> LogModule_ActivateLog
        LogModule_SaveLogForDays
        <Obsolete("obsolete", True)> LogModule_OU
        <Obsolete("obsolete", True)> LogModule_Files
        <Obsolete("obsolete", True)> LogModule_ArchiveCabinets
        <Obsolete("obsolete", True)> LogModule_DocumentFolders
        <Obsolete("obsolete", True)> LogModule_Documents
        <Obsolete("obsolete", True)> LogModule_Note
        <Obsolete("obsolete", True)> LogModule_SendTo
        <Obsolete("obsolete", True)> LogModule_AccessToLog
        <Obsolete("obsolete", True)> LogModule_LogInLogOut
        Document_DefaultNameFormat
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastEditIconsInDBTimeStamp
        Document_RememberParentWhenSendMail
        Notes_ShowExpanded
        AddressBook_AmountOfItemsShown
        ExternalPublish_RepublishToExternalSite
        <IsHiddenInCloudMode> AB_UsePermissionType
        Document_DisableMergeUploadedXls
        Document_NoMergeWorksheetsExceedingMBytes
        OpenDnoInSameClient
        <Obsolete("This item is no longer used")> Template_DefaultDocumentType
        EmptyDocumentClipboardAtGartaNiaExit
        EmptyDocumentClipboardOnEmailSendFromClipboard
        ''' <summary>
        ''' EmptyDocumentClipboardOnEmailSendFromClipboard is 96, so 97 is unused.
        ''' </summary>
        Document_UsePdfA_Word = 98
        Document_UsePdfA_PowerPoint
        <Obsolete("This item is no longer used")> Document_UseDefaultPrinter
        AddressBook_SortRemoveGarbage
        ''' <summary>
        ''' The Moving_Confirm members are only warnings when used. They hold 102 to 106 and keep
        ''' ImportUpload_LastEditedDate at 107.
        ''' </summary>
        <Obsolete("This item is no longer used")> Moving_ConfirmDepartmentMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmArchiveCabinetMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmFileProjectMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmDocumentFolderMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmDocumentMoving
        <IsHiddenInCloudMode> ImportUpload_LastEditedDate
        ''' <summary>
        ''' The value 108 is unused, because ImportUpload_LastEditedDate is 107.
        ''' </summary>
        <Obsolete("This item is no longer used")> Moving_ConfirmFormFolderMoving = 109
        <Obsolete("This item is no longer used")> Moving_ConfirmFavouriteFolderMoving
        Explorer_SaveUserSorting
        Search_ShowSearchPreviewAs
        Search_UsePermissionCheckWhileSearching
        ''' <summary>
        ''' The explicit 114 equals what implicit numbering gives after
        ''' Search_UsePermissionCheckWhileSearching (113). It pins the value, so an insertion above
        ''' it can no longer move it, but the insertion would duplicate 114.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> ADSync_LastSynchronization = 114
        ''' <summary>
        ''' Both attributes apply to the same member. The value continues as 115.
        ''' </summary>
        <Obsolete("This item is no longer used"), IsHiddenInCloudMode> Use_Extended_Overwrite_Permissions
        <IsHiddenInCloudMode> Notes_UseExtendedReadPermissions
        <IsHiddenInCloudMode> Notes_MandatoryToChooseExtendedReadPermission
        ' Pop3 setting are not used
        <Obsolete("This item is no longer used")> ReplyService_Pop3_Server
        ' Pop3 setting are not used
        <Obsolete("This item is no longer used")> ReplyService_Pop3_UserName
        ' Pop3 setting are not used
        <Obsolete("This item is no longer used")> ReplyService_Pop3_Password
        ' Pop3 setting are not used
        <Obsolete("This item is no longer used")> ReplyService_Pop3_Port
        ''' <summary>
        ''' The four Pop3 members above hold 118 to 121, which puts this member at 122. Deleting
        ''' them would renumber everything from here up to the explicit 139.
        ''' </summary>
        Explorer_ShowParentFileControlInExplorer
        Explorer_TemplatePreviewsView
        Explorer_ExplorerView
        General_FreeTextDateInput
        General_WeekNumberingRule
        Merge_UseNewMerge
        GoogeMapsUrl
        <IsHiddenInCloudMode> GartaNiaWebEditionUrl
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> TemporaryLicenseServiceUrl
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> HomeDirectory
        HotKeys
        <Obsolete("This item is no longer used")> Moving_ConfirmFileProjectShortcutMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmDocumentShortcutMoving
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Offline_RootFolder
        DocumentCheckInType
        ''' <summary>
        ''' The values 137 and 138 are unused, because Offline_RootFolder is 136.
        ''' </summary>
        Merge_LogMerge = 139
        <IsHiddenInCloudMode> CheckDocumentTypePermissions
        Timeout_WebService
        Timeout_DecupleWebService
        Timeout_HeavySqlCommand
        Timeout_DtSearchSP
        API_iPhone_ExpireTime
        API_iPhone_LoginOnRestart
        ''' <summary>
        ''' The value 147 is unused, because API_iPhone_LoginOnRestart is 146. The next line skips
        ''' 149.
        ''' </summary>
        SendExceptions = 148
        Explorer_DepartmentCustomView = 150
        Explorer_ArchiveCabinetCustomView
        Explorer_FileCustomView
        Explorer_DocumentFolderCustomView
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Merge_DisableNotMSOPmerge
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> LastLogEntryClear
        Document_OutlookAddin_DefaultAttachmentDocumentType
        <IsHiddenInCloudMode> OutlookImport_LastEditedDate
        <IsHiddenInCloudMode> OutlookImport_PublishedDate
        <IsHiddenInCloudMode> DocumentImport_PublishedDate
        Contact_CheckDisabled
        Explorer_RelatedProjectsInABView
        <Obsolete("obsolete", True)> LogModule_Templates
        ExternalPublish_AllowDeletePublished
        ''' <summary>
        ''' The value 164 is unused, because ExternalPublish_AllowDeletePublished is 163.
        ''' </summary>
        OptimizePicturesBeforeUpload = 165
        OptimizedPictureSize
        ShowConfirmationMessageOnGartaniaExit
        <IsHiddenInCloudMode> AddressBook_Show_Relation_Documents
        <IsHiddenInCloudMode> API_iPhone_ConvertMsgToMhtml
        <IsHiddenInCloudMode> AD_setup_has_priority_over_HD_Manager
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> StartNetviewerCommandParameter
        AD_FieldMapping_Enabled
        Notification_NotificationSendTime
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CustomContextMenu_Document
        Notification_SendRemindersForOverdueTasks
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> NotifyAboutNewFeatures
        AutorotateImagesWhileUploading
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_Body
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H1
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H2
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H3
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H4
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H5
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H6
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_DefaultMasterPage
        <Obsolete("This item is no longer used")> Web_DefaultTheme
        <Obsolete("This item is no longer used")> Web_DefaultThemeLayout
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_DefaultZoneTemplate
        Document_AllowCreatingDocumentRegistrations
        <Obsolete("This item is no longer used")> AutomaticDiscarding_TimeOfExecution
        ''' <summary>
        ''' Unlike most dependences here, this member is tied to a specific licence type and not to
        ''' LicenseType.Undefined.
        ''' </summary>
        <LicenseDependences(LicenseType.AutomaticDiscarding, LicenseTypeDependence.LoadAndShowIfExistsLic)> AutomaticDiscarding_NumberOfDays
        DtSearchGetTopRecordsValue
        ''' <summary>
        ''' DtSearchGetTopRecordsValue is 192, so 193 to 329 belong to no member.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> AB_ExplorerView = 330
        IndentInTreeView
        AB_ContactNamePattern
        DocumentRegistration_DefaultDocumentType
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_DefaultStyleSheet
        ''' <summary>
        ''' The value 335 is unused, because Web_DefaultStyleSheet is 334.
        ''' </summary>
        <Obsolete("obsolete", True)> LogModule_FormFolder = 336
        <IsHiddenInCloudMode> FuzzinessACSearch = 337
        <Obsolete("This item is no longer used"), LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_EnableEditingOfficeDocuments = 342
        ShowWelcomeLetterButton = 345
        <Obsolete("obsolete", True)> LogModule_Task = 346
        <Obsolete("obsolete", True)> LogModule_AddressBook = 347
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> EnableSuggestedContactsSave = 348
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> RunSuggestedContactsSaveInMainThread = 349
        Implicit_Document_Shortcut_Permissions = 352
        Enable_Advanced_Outlook_Features = 362
        Exclude_this_country_from_addresses = 394
        ''' <summary>
        ''' CPR_validation has no explicit value and is 395.
        ''' </summary>
        CPR_validation
        Web_UrlLoginEnabled = 408
        Web_SingleSignOnIpsApplicationUrl = 409
        ''' <summary>
        ''' Metaform_AllowWebForms is 410. The next explicit value leaves 411 and 412 unused.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Metaform_AllowWebForms
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> ForceMD5Check = 413
        Email_CollapseMatchingFilesFolderDefault = 416
        <Obsolete("obsolete", True)> LogModule_WebPageVisits = 419
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CustomContextMenu_File = 420
        Archiving_ForceEMailAttachmentsToBeArchivedSeparately = 421
        MobileDocumentSorting = 423
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Related_role_for_responsible = 424
        CopyDocumentContactsPartsToParent = 425
        <LicenseDependences(LicenseType.DailyMail, LicenseTypeDependence.LoadAndShowIfExistsLic)> DefaultDocumentTypeForDailyMail = 426
        CopyDocumentUsersPartsToParent = 427
        CopyDocumentGroupsPartsToParent = 428
        <LicenseDependences(LicenseType.CPR_integration, LicenseTypeDependence.LoadAndShowIfExistsLic)> General_CVRServiceURL = 430
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Ftp_EncodingType = 431
        ''' <summary>
        ''' Only the licence type is passed here, so the dependence kind is whatever the attribute's
        ''' other constructor uses.
        ''' </summary>
        <LicenseDependences(LicenseType.LogModule)> Outlook_LastArchievedLocationColor = 433
        GartaNia_HeaderFormat = 434
        Merge_ShowMergeDebugInfo = 435
        <LicenseDependences(LicenseType.LogModule)> Outlook_AllowShortcutsWhenMultipleImport = 436
        <LicenseDependences(LicenseType.CPR_integration, LicenseTypeDependence.LoadAndShowIfExistsLic)> General_CVRServiceLogin = 437
        <LicenseDependences(LicenseType.CPR_integration, LicenseTypeDependence.LoadAndShowIfExistsLic)> General_CVRServicePassword = 438
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_RESTServicesURL = 439
        ''' <summary>
        ''' EBooksIntegration_SOAPServicesURL is 440, and the members through
        ''' EBooksIntegration_SystemIdentificator run to 444.
        ''' </summary>
        <Obsolete("This item is no longer used")> EBooksIntegration_SOAPServicesURL
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_CertificateStoreName
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_CertificateStoreLocation
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_CertificateThumbpring
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_SystemIdentificator
        ''' <summary>
        ''' The value 445 is unused, because EBooksIntegration_SystemIdentificator is 444.
        ''' </summary>
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_AllowChangeDocumentStatusForDigitalMail = 446
        <Obsolete("This item is no longer used")> ExchangeServer_ExchangeURL = 447
        <Obsolete("This item is no longer used")> ExchangeServer_User
        <Obsolete("This item is no longer used")> ExchangeServer_Password
        <Obsolete("This item is no longer used")> SearchHints_Enable_AutocompleteInTheSearchBox
        ''' <summary>
        ''' The value 451 is unused, because SearchHints_Enable_AutocompleteInTheSearchBox is 450.
        ''' </summary>
        Documents_ShowToolbarForDocumentPreview = 452
        <LicenseDependences(LicenseType.DailyMail, LicenseTypeDependence.LoadAndShowIfExistsLic)> MailRoom_DocumentTitlePattern
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_MessageTitlePattern
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_AttachmentTitlePattern
        UniqueDocumentTitles
        ''' <summary>
        ''' The explicit 457 equals the implicit value after UniqueDocumentTitles (456). The False
        ''' argument makes use a warning, not an error.
        ''' </summary>
        <Obsolete("This item is no longer used", False)> Document_PDFConversionSite = 457
        ''' <summary>
        ''' The Agenda_Template members run implicitly from 458 to 488, and the DNWE members after
        ''' them reach 493. One extra member anywhere in this run would make
        ''' DNWE_NotificationService_EnableNotificationsOnPublishedDocuments 494, the same value as
        ''' DNWE_NotificationService_Smtp_UserName.
        ''' </summary>
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalTemplateAgenda
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalTemplateAgendaItem
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalTemplateDecision
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalTemplateOutbox
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_TemplateDecisionInput
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalFormatLanguage
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalWeekDayFormat
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalDateFormat
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalHoursFormat
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalAgendaLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalMinutesLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalAgendaSupplementLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalDecisionLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalOpenLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalClosedLabel
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_InternalDoubleClosedLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalTemplateAgenda
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalTemplateAgendaItem
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalTemplateDecision
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalTemplateOutbox
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalFormatLanguage
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalWeekDayFormat
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalDateFormat
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalHoursFormat
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalAgendaLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalMinutesLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalAgendaSupplementLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalDecisionLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalOpenLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalClosedLabel
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_ExternalDoubleClosedLabel
        DNWE_NotificationService_EnableSubscriptionOnComplete
        DNWE_NotificationService_EnableSubscriptionOnSingleThreadsInStreams
        DNWE_NotificationService_AskUserSubscribeWhenUserContribute
        DNWE_NotificationService_NotifyOnlyOnce
        DNWE_NotificationService_EnableNotificationsOnPublishedDocuments
        ''' <summary>
        ''' These five members keep their own keys, 494 to 498, distinct from the Notification_Smtp
        ''' members they point to (1, 2, 3, 5, 6). Using them gives only a warning.
        ''' </summary>
        <Obsolete("Use setting Notification_Smtp_UserName(1) instead", False)> DNWE_NotificationService_Smtp_UserName = 494
        <Obsolete("Use setting Notification_Smtp_Password(2) instead", False)> DNWE_NotificationService_Smtp_Password = 495
        <Obsolete("Use setting Notification_Smtp_Server(3) instead", False)> DNWE_NotificationService_Smtp_Server = 496
        <Obsolete("Use setting Notification_Smtp_MailFrom(5) instead", False)> DNWE_NotificationService_Smtp_MailFrom = 497
        <Obsolete("Use setting Notification_Smtp_NameFrom(6) instead", False)> DNWE_NotificationService_Smtp_NameFrom = 498
        DNWE_NotificationService_TemplateDocumentCreatingNotifications
        DNWE_NotificationService_ExternalURL
        ''' <summary>
        ''' The explicit 501 matches the implicit value after DNWE_NotificationService_ExternalURL
        ''' (500).
        ''' </summary>
        DNWE_NotificationService_TemplateDocumentEditingNotifications = 501
        dtSearch_UseGroupsInPermissionQuery = 502
        DNWE_NotificationService_LastLogEntryId = 503
        dtSearch_AccentSensitive = 504
        Explorer_ShowPropertiesInPreviewArea = 505
        ReportingConnectionString = 506
        Explorer_EmailFolderCustomView = 507
        ''' <summary>
        ''' The values 508 to 510 are unused, because Explorer_EmailFolderCustomView is 507.
        ''' </summary>
        MapIntegrartion_KMS_Methods_UserName = 511
        MapIntegrartion_KMS_Methods_Password = 512
        MapIntegrartion_KMS_Methods_Projection = 513
        MapIntegrartion_KMS_Methods_SearchArea = 514
        MapIntegrartion_KMS_Methods_OutputFormat = 515
        MapIntegrartion_KMS_Methods_URL = 516
        MapIntegrartion_Common_Use_Open_Street_Maps = 517
        MapIntegrartion_Common_DefaultMapCoordinats = 518
        InternalMail_Domains = 519
        Web_VisitStatusStartDate = 520
        UseCOMForDocumentProcessing = 521
        AmountOfItemsPerLoad = 522
        ''' <summary>
        ''' The value 523 is unused, because AmountOfItemsPerLoad is 522.
        ''' </summary>
        <LicenseDependences(LicenseType.PublicAccess, LicenseTypeDependence.LoadAndShowIfExistsLic)> PublicAccess_PublicAccessFileType = 524
        <LicenseDependences(LicenseType.PublicAccess, LicenseTypeDependence.LoadAndShowIfExistsLic)> PublicAccess_JournalListReport = 525
        <LicenseDependences(LicenseType.PublicAccess, LicenseTypeDependence.LoadAndShowIfExistsLic)> PublicAccess_CopyInternalDocuments = 526
        Explorer_PreviewType = 527
        <LicenseDependences(LicenseType.PublicAccess, LicenseTypeDependence.LoadAndShowIfExistsLic)> PublicAccess_PublicAccessDocumentType = 528
        API_iPhone_AllowAutoMobileLogin = 529
        <LicenseDependences(LicenseType.PublicAccess, LicenseTypeDependence.LoadAndShowIfExistsLic)> PublicAccess_NotesListReport = 530
        Explorer_UseABCustomColumnViews = 531
        Explorer_AddressBookCustomView = 532
        OfficeIntegration_EnableAdvancedPaneInWord = 533
        ''' <summary>
        ''' The next two members are 535 and 536, which the explicit 537 on
        ''' LogException_Save_Last_Cleanup expects.
        ''' </summary>
        DNWE_NotificationService_Dayly_WhenSend = 534
        DNWE_NotificationService_Dayly_Document_Creation_Template
        DNWE_NotificationService_Dayly_Document_Editing_Template
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> LogException_Save_Last_Cleanup = 537
        ''' <summary>
        ''' DNWE_NotificationService_TheSameTime is 538, directly below the explicit 539.
        ''' </summary>
        DNWE_NotificationService_TheSameTime
        Note_LastUsedNoteTypeId = 539
        General_UseEmbeddedGartaNiaPlayer = 540
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_PreviewStyle = 541
        ''' <summary>
        ''' The next four members are 543 to 546. The value 547 is unused.
        ''' </summary>
        OutlookZipArchive_AutomaticallyExtractZipOnArchivingAttachments = 542
        UseSelectedFileAsLocationForArchiving
        UpdateInfo_FTP_Path
        UpdateInfo_Login
        UpdateInfo_Password
        Search_UseSmartSearchWhenSearchingUsers = 548
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> BlockText
        Check_disabled_contacts_at_file_creation_editing = 550
        ''' <summary>
        ''' This member is 551 and gives only a warning when used.
        ''' </summary>
        <Obsolete("This item is no used while won't create 4.1 version")> Document_Force_Empty_Title_At_Import
        DNWE_Prefilled_Domain
        Notification_Smtp_Port = 553
        ''' <summary>
        ''' This member is superseded by Notification_Smtp_Port (553). It keeps 554, so the two stay
        ''' separate keys.
        ''' </summary>
        <Obsolete("Use setting Notification_Smtp_Port(553) instead", False)> DNWE_NotificationService_Smtp_Port = 554
        Explorers_HighlightNewVersionOfDocument
        DNWE_Explorer_Hide_Unused_Buttons
        Permission_Target_Selection = 557
        ''' <summary>
        ''' The values 558 to 566 are unused, because Permission_Target_Selection is 557.
        ''' </summary>
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_ConvertAttachmentsToPdf_Word = 567
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_ConvertAttachmentsToPdf_PowerPoint = 568
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_ConvertAttachmentsToPdf_Email = 569
        Case_EnabledCaseStatusConditions = 570
        Search_UseSearchLimitationsInAddressBook = 571
        IncludeMarkup = 572
        ContractManagement = 573
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_MakeAlertsForParticipants = 575
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_DesktopAlerts = 576
        AlertSystem_ShowDesktopAlerts = 577
        ''' <summary>
        ''' These members have explicit values, so removing them would not shift other members. Any
        ''' reference to them is already a compile error.
        ''' </summary>
        <Obsolete("This item is no longer used", True)> Document_LockPropertiesWhenDocumentIsLocked = 578
        <Obsolete("This item is no longer used", True)> Document_LockPropertiesWhenCaseIsLocked = 579
        <Obsolete("This item is no longer used", True)> Case_LockCasePropertiesWhenCaseIsLocked = 580
        AlertSystem_RelaodAlertsInfoSleep = 581
        AlertSystem_ShowDesktopAlertsSleep = 582
        OfficeIntegration_WordPhrasesTreeExpandDefaultState = 583
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_UseDefaultAgendaInputTemplate = 585
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_JournalizeAlerts = 586
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_JournalizeDesktopAlerts = 587
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_ExternalPublishingPath = 588
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_External_HTML_template = 589
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_External_Meeting_link_template = 590
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_External_Meeting_noLink_template = 591
        ''' <summary>
        ''' The implicit members after this line are 594 to 597, ending at the explicit 598. A
        ''' member inserted between them would duplicate 598 with DNWE_DownloadAsZip_MaxTreeLevels.
        ''' </summary>
        DNWE_DownloadAsZip_MaxDocumentsInArchive = 593
        DNWE_DownloadAsZip_MaxTotalDocumentsSizeInBytes
        DNWE_DownloadAsZip_MaxPathLength
        DNWE_DownloadAsZip_MaximumExtensionSize
        DNWE_DownloadAsZip_MinimumFileNameSize
        DNWE_DownloadAsZip_MaxTreeLevels = 598
        ''' <summary>
        ''' The values 599 and 600 are unused.
        ''' </summary>
        FieldGroupDelimiter_BackgroundColor = 601
        FieldGroupDelimiter_BackgroundColor2
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_EnableAllowAnswer = 603
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_EnableCCRecipient = 604
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_CCRecipient = 605
        AlertSystem_GenerateAlertsForEventCreator = 606
        ElectronicSigning_Signing_API = 607
        ''' <summary>
        ''' The values 608 to 611 are unused, because ElectronicSigning_Signing_API is 607.
        ''' </summary>
        ElectronicSigning_DaysBeforeEnvelopeExpire = 612
        ElectronicSigning_DaysBeforeFirstReminderSigner
        ElectronicSigning_ReminderFrequencyAfterFirstReminder
        ElectronicSigning_EnvelopeAccessAfterCompletion
        ''' <summary>
        ''' The value 616 is unused, because ElectronicSigning_EnvelopeAccessAfterCompletion is 615.
        ''' </summary>
        ElectronicSigning_StoreSignedDocumentsAs = 617
        ElectronicSigning_LockDocumentsDuringSigning
        ElectronicSigning_UnlockDocumentsThatFailedSigning
        ElectronicSigning_LockCompletedSignedDocuments
        ''' <summary>
        ''' The implicit members from here run 621 to 628, ending at
        ''' Agenda_Template_PublishingNotification. This matches the explicit 629 that follows.
        ''' </summary>
        LicenseService_InstallationAPIKey = 621
        LicenseService_InstallationId
        OutlookAddin_DefaultActionIfDocumentExists
        TwoFactorAuthentication_FormLoginAuthentication
        TwoFactorAuthentication_SMS_URL
        TwoFactorAuthentication_PinLength
        TwoFactorAuthentication_PinContent
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_Template_PublishingNotification
        SearchForCase_LocateOrShow = 629
        Extarct_Attahcments_When_DragDrop_From_Outlook
        Case_SendShortcut_Action
        Document_SendShortcut_Action
        Subscription_SendTimeout
        ''' <summary>
        ''' The value 634 is unused, because Subscription_SendTimeout is 633.
        ''' </summary>
        OfficeIntegration_OutlookArchiveSelectItemsByCTRL = 635
        OfficeIntegration_OutlookArchiveSelectLastUsedFolder
        Document_UseCheckInMetaform
        Document_ConvertToPdfIncludingBookmarks
        SearchContacts_IncludeShortcuts
        DNWE_ADLogin_Enabled
        ''' <summary>
        ''' The values 641 and 642 are unused, because DNWE_ADLogin_Enabled is 640. The password
        ''' policy members that follow run 644 to 652.
        ''' </summary>
        PhoneValidationRegex = 643
        PasswordPolicyComplexity_MinLength
        PasswordPolicyComplexity_MixedLowercaseUppercase
        PasswordPolicyComplexity_RequireNumbers
        PasswordPolicyComplexity_RequireSimbols
        PasswordPolicyComplexity_DomainNameConflicts
        PasswordPolicyHistoryOrder_CheckHistoryTimes
        PasswordPolicyHistoryOrder_MinimumAge
        PasswordPolicyHistoryOrder_MaximumAge
        OUTreeAndExplorer_OrganizationSortingLogic
        TwoFactorAuthentication_AuthenticationForInternalUsers
        TwoFactorAuthentication_AuthenticationForExternalUsers
        TwoFactorAuthentication_TwoFactorValidationForSignedDocuments
        Document_DefaultPreviewMode
        ElectronicSigning_DedicatedTemplateForInternalUsers
        ShowDocumentStatusOnDialogs
        ShowDocumentTypeOnDialogs
        DefaultDocumentTypeOnImportWizard
        ''' <summary>
        ''' The value 661 is unused, because DefaultDocumentTypeOnImportWizard is 660.
        ''' </summary>
        ElectronicSigning_CopyUserOrContactToParentCase = 662
        Properties_LoadOnDemand = 663
        ElectronicSigning_EnableElectronicSigning = 664
        ''' <summary>
        ''' The values 665 and 666 are unused. The next two members are 668 and 669, which matches
        ''' the explicit 670.
        ''' </summary>
        ElectronicSigning_DocumentInspectionBeforeShipping = 667
        DigitalSignatures_AuthenticationInternalUsers
        DigitalSignatures_AuthenticationExternalUsers
        TwoFactorValidationSignedDocuments = 670
        ''' <summary>
        ''' The implicit run from here covers 671 to 680.
        ''' </summary>
        GartaNiaTaskRunnerUserName
        ElectronicSigning_DisableGoogleFontSelection
        GartaNiaImport_Path
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> DebugInDataBaseProvider
        SystemInfo_NotificationEmail
        SystemInfo_MinSQLSize
        ElectronicSigning_SigningType_Electronic
        ElectronicSigning_SigningType_NemId
        ''' <summary>
        ''' This member holds 679 and still shifts SystemMonitoring_LastDateTimeCheck to 680 if
        ''' removed.
        ''' </summary>
        <Obsolete("This item is no longer used")> ElectronicSigning_SigningType_BankId
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> SystemMonitoring_LastDateTimeCheck
        ''' <summary>
        ''' The value 681 is unused, because SystemMonitoring_LastDateTimeCheck is 680.
        ''' </summary>
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBoksIntegration_ProxyURL = 682
        Signing_FormFunctionalityEnabled = 683
        ''' <summary>
        ''' AutomaticDiscarding_LastRun is 684, and the two DNWE_Login members are 685 and 686.
        ''' </summary>
        <LicenseDependences(LicenseType.AutomaticDiscarding, LicenseTypeDependence.Undefined)> AutomaticDiscarding_LastRun
        DNWE_Login_MaxAttemptsByAccount
        DNWE_Login_MaxAttemptsByIPAddress
        ''' <summary>
        ''' The values 687 and 688 are unused. Document_ContentPackageSize is 690.
        ''' </summary>
        Search_SearchServiceURL = 689
        Document_ContentPackageSize
        ''' <summary>
        ''' The values 691 and 692 are unused.
        ''' </summary>
        DNWE_Document_GARRETRA_Link_Lifetime = 693
        <LicenseDependences(LicenseType.Agenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_ConvertAttachmentsToPdf_Excel = 694
        API_LogDocumentContentAccess = 696
        API_LogObjectPropertiesAccess = 697
        ElectronicSignatures_DefaultEmailMessage = 698
        NemIdBankIDSignatures_DefaultEmailMessage = 699
        ElectronicSigning_AllowDelegation = 700
        Reporting_Server_URL = 701
        CPR_ValidationException = 702
        CVR_REST_API_URL = 703
        CVR_User_Name = 704
        CVR_Password = 705
        Notification_Smtp_Use_SSL = 706
        Mobile_TwoFactorAuthentication_FormLoginAuthentication = 711
        <LicenseDependences(LicenseType.AgendaPublishToFirstAgenda, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_FirstAgenda_PublishingPath = 712
        Outlook_EmailAddressAddWhenSave = 713
        Outlook_SaveSenderRecipientAsParty = 714
        RecycleBin_AutoCleanupInDays = 715
        DNWE_DeactivateInactiveUsersInXDays = 716
        DNWE_DeactivateExpiredUsers = 717
        OneDrive_ClientId = 718
        OneDrive_ClientSecret = 719
        OneDrive_TenantId = 720
        WebShortcutTogetherWithClientShortcut = 721
        Contact_Name_Pattern_In_Picker_Search = 722
        Signing_KeepEnvelopesDays = 723
        ''' <summary>
        ''' The values 724 to 730 are unused, because Signing_KeepEnvelopesDays is 723.
        ''' </summary>
        dtSearchIndexing_SpecialField = 731
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore = 732
        ColumnViewForMailList = 733
        DigitalPostProxyURL = 734
        Allow_Old_Workflows = 738
        Allow_Folder_Structure_Export = 739
        DigitalPost_DocumentCategoryForDistributedDocuments = 740
        User_KeepInDBDisabledUsersDays = 741
        WF_AmountDaysStoreTrackingInfo = 742
        ngDPProxyURL = 743
        ngDPProxyAPIPath = 744
        ngDPProxySetTransfered = 745
        EnableColumnViewCache = 746
        Notification_Smtp_Auth_Method = 747
        Notification_OAuth2_ClientId = 748
        Notification_OAuth2_TenantId = 749
        Notification_OAuth2_SecretId = 750
        Notification_OAuth2_AzureCloudInstance = 751
        PDF_Password_Check_At_Import = 752
        Document_Preview_Cache_Order = 753
        QuickSearch_NamingBehavior = 754
        Copy_Document_To_New = 755
        ElectronicSigning_Default_PDF_UA = 756
        <LicenseDependences(LicenseType.EBoksIntegration, LicenseTypeDependence.LoadAndShowIfExistsLic)> EBooksIntegration_Default_PDF_UA = 757
        Notification_Smtp_SecurityMode = 758
        Conversation_PagingCountOfItemsByOneLoading = 759
        DNWE_Authentication_RegularLogin = 760
        DNWE_Authentication_MicrosoftIdentityLogin = 761
        DNWE_Authentication_ClientID = 762
        DNWE_Authentication_TenantID = 763
        Adobe_API_PrivateKey = 764
        Adobe_API_AccountId = 765
        Adobe_API_ClientId = 766
        Adobe_API_OrganizationId = 767
        Adobe_API_ClientSecret = 768
        Adobe_API_DefaultCompression = 769
        Conversation_MentionedUsers_Notify_Email = 770
        Conversation_MentionedUsers_Notify_GartaNia = 771
        EntraId_SynchronizationMethod = 772
        EntraId_RegEx = 773
        EntraId_TenantId = 774
        EntraId_ClientId = 775
        EntraId_ClientSecret = 776
        EntraId_LastSynchronization = 777
        Outlook_VersionsSwitch = 778
        WorkflowWebRequestTimeout = 779
        dtSearchService_DocumentThreads = 780
        dtSearchService_FileThreads = 781
        dtSearchService_ContactThreads = 782
        Search_UseFuzziness_Addin = 783
        Search_UseFuzziness_ABQuickSearch = 784
        ''' <summary>
        ''' The values 785 and 786 are unused.
        ''' </summary>
        ClientLoginBy_Regular_EntraId = 787
        Outlook_TenantId = 788
        Outlook_ClientId = 789
        Outlook_ClientSecret = 790
        BearerToken_Secret = 791
        DNWE_AuthenticatorSilentDays = 792
        ElectronicSigning_Configuration_API = 793
        DirEditing_StandartUserUsed_OfficeDocs = 794
        DirEditing_StandartUserUsed_OtherDocs = 795
        DirEditing_LoggedUserUsed_OfficeDocs = 796
        DirEditing_LoggedUserUsed_OtherDocs = 797
        OutlookExtensionMainMessage = 798
        <LicenseDependences(LicenseType.AgendaPublishToHomepage, LicenseTypeDependence.LoadAndShowIfExistsLic)> Agenda_External_HTTPS_URL = 799
        EnableMSGConversionOnTheFly = 800
        dtSearch_UseXFlterPermissionQuery = 801
    End Enum

End Namespace
