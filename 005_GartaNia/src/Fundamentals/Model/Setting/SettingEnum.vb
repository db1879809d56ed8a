' Gives every setting member a fixed Integer value. Visual Basic's implicit numbering, where a
' member without "= n" takes the value above it plus one, is mixed with explicit "= n" values that
' start new runs and leave gaps. Attributes change no value: Obsolete marks retired members, as a
' warning by default or with False and as a compile error with True; LicenseDependences pairs a
' LicenseType with a LicenseTypeDependence, or passes only the type; IsHiddenInCloudMode takes no
' arguments. Traced member by member, the values rise strictly from top to bottom, so declaration
' order equals numeric order and no value repeats. From Filter_Vorm (802) on, every member carries
' an explicit value.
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
        ''' <summary>
        ''' SettingGuid takes 0 implicitly, so this member is 1 and the two below are 2 and 3.
        ''' Nothing pins this run. A member added above it would turn these three into 2, 3 and 4,
        ''' and the first would then no longer match the "(1)" quoted in the Obsolete message of
        ''' DNWE_NotificationService_Smtp_UserName further down.
        ''' </summary>
        Notification_Smtp_UserName
        Notification_Smtp_Password
        ''' <summary>
        ''' Notification_Smtp_Server is 3. The Obsolete message on
        ''' DNWE_NotificationService_Smtp_Server names it as "(3)", but that message is a plain
        ''' string, so the compiler does not check it against this value if the member moves.
        ''' </summary>
        Notification_Smtp_Server
        ''' <summary>
        ''' DateTest holds 4, and this obsolete member must stay. Removing it would move
        ''' Notification_Smtp_MailFrom from 5 to 4 and Notification_Smtp_NameFrom from 6 to 5, which
        ''' breaks their stored keys and the "(5)" and "(6)" in the obsolete messages further down.
        ''' </summary>
        <Obsolete("This item is no longer used")> DateTest
        Notification_Smtp_MailFrom
        ''' <summary>
        ''' Notification_Smtp_NameFrom ends the first implicit run at 6. One extra member anywhere
        ''' in the run from SettingGuid to here pushes this member to 7, which is free. A second
        ''' pushes it to 8, the explicit value of CheckVersion_Database, and Visual Basic gives no
        ''' error for the duplicate.
        ''' </summary>
        Notification_Smtp_NameFrom
        ''' <summary>
        ''' The attribute only attaches metadata to the member and does not change its value. The
        ''' explicit 8 leaves 7 unused, because Notification_Smtp_NameFrom is 6.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_Database = 8
        ''' <summary>
        ''' From CheckVersion_Database at 8 the count runs with no explicit value until
        ''' CheckVersion_LastEditLabelsInDBTimeStamp = 20. This member is 9, the Notification_Email
        ''' members run to 16, and General_FileOrProject and Document_Double_Click follow at 17 and
        ''' 18. Only 19 is spare, so one insertion in this stretch is absorbed and a second makes
        ''' Document_Double_Click 20.
        ''' </summary>
        Notification_Email_ReminderAssignedToMe
        Notification_Email_ReminderAssignedByMe
        Notification_Email_ReminderPrivateTask
        ''' <summary>
        ''' Notification_Email_StatusInterval is 12.
        ''' Notification_Email_StatusChanged_CheckBoxDefault near the end of the enum is a different
        ''' member at the explicit 1794; the two share a prefix but not a value.
        ''' </summary>
        Notification_Email_StatusInterval
        Notification_Email_AssignedTaskCompleted
        ''' <summary>
        ''' Notification_Email_AssignedTaskCompleted_Checkdef is 14, directly after
        ''' Notification_Email_AssignedTaskCompleted at 13. Neither value is written out, so
        ''' swapping the two lines would swap their numbers.
        ''' </summary>
        Notification_Email_AssignedTaskCompleted_Checkdef
        Notification_Email_TaskAssigned
        Notification_Email_TaskAssigned_CheckBoxDefault
        ''' <summary>
        ''' General_FileOrProject is 17 and Document_Double_Click is 18. The explicit 20 on the next
        ''' line leaves 19 unused.
        ''' </summary>
        <Obsolete("This item is no longer used")> General_FileOrProject
        ''' <summary>
        ''' Document_Double_Click is 18 only because of where it stands; StartUp_Double_Click
        ''' further down is 58. Moved elsewhere in the enum, this member would get a new value under
        ''' the same name, because it has no "= n".
        ''' </summary>
        Document_Double_Click
        ''' <summary>
        ''' The explicit 20 starts a three-member run. The obsolete
        ''' Diagnostics_Services_KeepLogForXDays takes 21 and Template_NumberSeries takes 22, which
        ''' leaves 23 free before the explicit 24. Because 20 is written here, the members above can
        ''' grow by one without moving this value.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastEditLabelsInDBTimeStamp = 20
        ''' <summary>
        ''' This Obsolete attribute has no second argument, so using the member gives only a
        ''' warning. It still fills 21; removing it would pull Template_NumberSeries down from 22 to
        ''' 21.
        ''' </summary>
        <Obsolete("This item is no longer used")> Diagnostics_Services_KeepLogForXDays
        ''' <summary>
        ''' IsHiddenInCloudMode is applied without arguments and leaves the value at 22.
        ''' MailList_NumberSeries at 64 carries the same attribute and is a separate value.
        ''' </summary>
        <IsHiddenInCloudMode> Template_NumberSeries
        ''' <summary>
        ''' The value 23 is skipped here, because Template_NumberSeries is 22.
        ''' </summary>
        Document_Title_ViewDraft = 24
        ''' <summary>
        ''' Document_Title_ViewPublished is 25 and Document_Title_Edit below is 26, both counted
        ''' from the explicit 24. Document_Title_SendTo, far down at 884, shares the prefix but has
        ''' its own explicit value.
        ''' </summary>
        Document_Title_ViewPublished
        Document_Title_Edit
        ''' <summary>
        ''' The values 27 and 28 are unused, because Document_Title_Edit is 26.
        ''' </summary>
        Document_DefaultDocumentType = 29
        ''' <summary>
        ''' Counting from Document_DefaultDocumentType at 29, this member is 30, followed by 31, 32,
        ''' 33 and 34 for Administrator_User_Password, with 35 spare before the explicit 36. One
        ''' insertion between 29 and 34 is absorbed; two make Administrator_User_Password 36, the
        ''' value of Document_ShowUnknownExtensioInExplorer.
        ''' </summary>
        Document_OutlookAddin_DefaultDocumentType
        Document_AfterUploadAction
        ''' <summary>
        ''' SpeedIndex_UseSpeedIndex keeps 32 although it is obsolete. Deleting it would make
        ''' CheckVersion_LastSyncrhonizeLabelXMLandDB 32 and Administrator_User_Password 33, and the
        ''' compiler would give no message about either change.
        ''' </summary>
        <Obsolete("This item is no longer used")> SpeedIndex_UseSpeedIndex
        ''' <summary>
        ''' The LicenseType.Undefined and LoadButNotShowIndependOnLic pair here is the same one
        ''' carried by the other CheckVersion members at 8, 20 and 85. It is metadata only, and the
        ''' value stays 33.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastSyncrhonizeLabelXMLandDB
        ''' <summary>
        ''' Administrator_User_Password is 34. DNWE_Security_Password (1238) and DefaultUserPassword
        ''' (1786) are separate values, so converting 34 back to SettingEnum yields only this
        ''' member.
        ''' </summary>
        Administrator_User_Password
        ''' <summary>
        ''' The value 35 is unused, because Administrator_User_Password is 34.
        ''' </summary>
        Document_ShowUnknownExtensioInExplorer = 36
        ''' <summary>
        ''' Counting from the explicit 36, this member is 37, and the run goes on to
        ''' FuzzinessDocumentSearch at 54: eighteen members with no explicit value. Deleting any one
        ''' of them lowers every later member of the run by one. Deleting MRU_On_Page itself, for
        ''' example, would make FuzzinessDocumentSearch 53 and leave 54 and 55 free.
        ''' </summary>
        MRU_On_Page
        SendShortcut_Action
        ''' <summary>
        ''' CurrentLanguage is 39. Setting39_Language further down is a different member at 839; the
        ''' 39 in that name is not its value.
        ''' </summary>
        CurrentLanguage
        ''' <summary>
        ''' DefaultTemplateDesign is 40 and carries LicenseDependences with LicenseType.Undefined.
        ''' The attribute does not touch the implicit count, so SQLView_ViewLogin stays 41.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> DefaultTemplateDesign
        ''' <summary>
        ''' SQLView_ViewLogin (41), SQLView_ViewPassword (42), SQLView_EditLogin (43) and
        ''' SQLView_EditPassword (44) get their values from this order. Reordering the four only
        ''' swaps these numbers among them and changes nothing outside them.
        ''' </summary>
        SQLView_ViewLogin
        SQLView_ViewPassword
        SQLView_EditLogin
        SQLView_EditPassword
        ''' <summary>
        ''' License_Key is 45. Setting45_LicenseKey (838), EnteredLicenseKey (856),
        ''' DNWE_Licencesettings_License_Key (1561) and LicenseService_LicenseKey (2246) are
        ''' separate values, so each name converts to its own Integer.
        ''' </summary>
        License_Key
        General_ShowStatusBar
        File_DisplayNameFormat
        <IsHiddenInCloudMode> AddressBook_Show_Relation_Projects
        Document_SendToDocumetnts
        Document_SendToShortCut
        ''' <summary>
        ''' The four Fuzziness members here are 51 to 54, each marked IsHiddenInCloudMode.
        ''' FuzzinessFileFolderSearch (71) and FuzzinessACSearch (337) share the prefix and the
        ''' attribute but sit elsewhere with their own values.
        ''' </summary>
        <IsHiddenInCloudMode> FuzzinessUserSearch
        <IsHiddenInCloudMode> FuzzinessContactSearch
        <IsHiddenInCloudMode> FuzzinessFileSearch
        <IsHiddenInCloudMode> FuzzinessDocumentSearch
        ''' <summary>
        ''' The implicit run before this line ends at FuzzinessDocumentSearch = 54, so 55 is unused.
        ''' Adding a member in that run would push the run to 56 and duplicate this key.
        ''' </summary>
        Search_SearchIndexPath = 56
        ''' <summary>
        ''' CountConcurentUsers follows the explicit 56 and is 57.
        ''' LicenseService_CountConcurentUsers_Invisible at 2675 is a separate value.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CountConcurentUsers
        ''' <summary>
        ''' StartUp_Double_Click is 58, the last of a two-member run after the explicit 56. The free
        ''' 59 allows one member to be added between Search_SearchIndexPath and here; a second would
        ''' make this member 60, the value of CheckTemplatePermissions.
        ''' </summary>
        StartUp_Double_Click
        ''' <summary>
        ''' StartUp_Double_Click is 58, so 59 is unused. The next line jumps to 63, leaving 61 and
        ''' 62 unused.
        ''' </summary>
        <IsHiddenInCloudMode> CheckTemplatePermissions = 60
        ''' <summary>
        ''' The explicit 63 opens the longest run before the explicit 98: 34 members in a row, from
        ''' 63 here to 96 at EmptyDocumentClipboardOnEmailSendFromClipboard, with only 97 free.
        ''' Counted out, Contact_FreeTextPosition is 72, the LogModule block starts at 73 and
        ''' Document_DefaultNameFormat is 84.
        ''' </summary>
        EditSynchronizedProjects = 63
        <IsHiddenInCloudMode> MailList_NumberSeries
        ''' <summary>
        ''' Workflow_UserSearchBehaviorInIfElseActivity is 65. Templates_SearchbehaviorIfElse at
        ''' 1823 is another member with its own explicit value.
        ''' </summary>
        <IsHiddenInCloudMode> Workflow_UserSearchBehaviorInIfElseActivity
        <IsHiddenInCloudMode> Contact_AllowEditSynchronized
        Contact_ShortcutDirection
        <IsHiddenInCloudMode> OutlookImport_CreatedDate
        ''' <summary>
        ''' ImportUpload_CreatedDate is 69, while ImportUpload_LastEditedDate is 107. The two
        ''' ImportUpload members are not adjacent in value, so neither can be computed from the
        ''' other.
        ''' </summary>
        <IsHiddenInCloudMode> ImportUpload_CreatedDate
        ''' <summary>
        ''' CheckProjectTypePermissions is 70. CheckTemplatePermissions (60) and
        ''' CheckDocumentTypePermissions (140) are set apart from it, so Enum.GetValues, which
        ''' returns values in ascending order, lists the three apart rather than grouped.
        ''' </summary>
        CheckProjectTypePermissions
        <IsHiddenInCloudMode> FuzzinessFileFolderSearch
        ''' <summary>
        ''' Contact_FreeTextPosition, at 72, is the last member before the LogModule block. Because
        ''' the run continues, a member added here would move LogModule_ActivateLog to 74 and push
        ''' every later member down to EmptyDocumentClipboardOnEmailSendFromClipboard, which would
        ''' land on the free 97.
        ''' </summary>
        Contact_FreeTextPosition
        ''' <summary>
        ''' Obsolete with True makes any reference to the member a compile error, but Enum.GetValues
        ''' and Enum.GetNames still return it. These members still hold 73 and 75 to 83, and
        ''' removing them would shift Document_DefaultNameFormat (84) and everything after it down,
        ''' until the explicit 98.
        ''' </summary>
        <Obsolete("obsolete", True)> LogModule_ActivateLog
        ''' <summary>
        ''' LogModule_SaveLogForDays (74) is the only member of this LogModule block without
        ''' Obsolete True, so source code can still name it, while naming LogModule_ActivateLog
        ''' above or LogModule_OU through LogModule_LogInLogOut below is a compile error. Enum.Parse
        ''' with any of those names still succeeds at run time, because the attribute acts only on
        ''' the compiler.
        ''' </summary>
        LogModule_SaveLogForDays
        <Obsolete("obsolete", True)> LogModule_OU
        <Obsolete("obsolete", True)> LogModule_Files
        <Obsolete("obsolete", True)> LogModule_ArchiveCabinets
        <Obsolete("obsolete", True)> LogModule_DocumentFolders
        ''' <summary>
        ''' LogModule_Documents is 79 by position. CType(79, SettingEnum) still produces it, and its
        ''' ToString returns the name, even though writing SettingEnum.LogModule_Documents does not
        ''' compile.
        ''' </summary>
        <Obsolete("obsolete", True)> LogModule_Documents
        <Obsolete("obsolete", True)> LogModule_Note
        <Obsolete("obsolete", True)> LogModule_SendTo
        <Obsolete("obsolete", True)> LogModule_AccessToLog
        <Obsolete("obsolete", True)> LogModule_LogInLogOut
        ''' <summary>
        ''' Document_DefaultNameFormat is 84, counted through the eleven LogModule values above.
        ''' Deleting those compile-error members would give this member and the twelve below it new
        ''' values.
        ''' </summary>
        Document_DefaultNameFormat
        ''' <summary>
        ''' CheckVersion_LastEditIconsInDBTimeStamp is 85 and carries the same LicenseDependences
        ''' pair as the other CheckVersion members.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CheckVersion_LastEditIconsInDBTimeStamp
        Document_RememberParentWhenSendMail
        Notes_ShowExpanded
        AddressBook_AmountOfItemsShown
        ''' <summary>
        ''' ExternalPublish_RepublishToExternalSite is 89. ExternalPublish_AllowDeletePublished
        ''' (163) and ExternalPublish_IsActive (2357) are separate values.
        ''' </summary>
        ExternalPublish_RepublishToExternalSite
        ''' <summary>
        ''' AB_UsePermissionType is 90 and carries IsHiddenInCloudMode. AB_ExplorerView (330) and
        ''' AB_ContactNamePattern (332) share the prefix but are not in this run.
        ''' </summary>
        <IsHiddenInCloudMode> AB_UsePermissionType
        Document_DisableMergeUploadedXls
        ''' <summary>
        ''' Document_NoMergeWorksheetsExceedingMBytes is 92. DisableMergeOverSize at 1840 is another
        ''' member with its own value.
        ''' </summary>
        Document_NoMergeWorksheetsExceedingMBytes
        OpenDnoInSameClient
        ''' <summary>
        ''' Template_DefaultDocumentType is obsolete with a warning and keeps 94. Removing it would
        ''' make the two members below 94 and 95 and leave 96 and 97 free before the explicit 98.
        ''' </summary>
        <Obsolete("This item is no longer used")> Template_DefaultDocumentType
        EmptyDocumentClipboardAtGartaNiaExit
        ''' <summary>
        ''' EmptyDocumentClipboardOnEmailSendFromClipboard closes the run that began at 63. With one
        ''' spare value before the explicit 98, two members added anywhere from
        ''' EditSynchronizedProjects down to here would make this member 98, the value of
        ''' Document_UsePdfA_Word.
        ''' </summary>
        EmptyDocumentClipboardOnEmailSendFromClipboard
        ''' <summary>
        ''' EmptyDocumentClipboardOnEmailSendFromClipboard is 96, so 97 is unused.
        ''' </summary>
        Document_UsePdfA_Word = 98
        ''' <summary>
        ''' Document_UsePdfA_PowerPoint is 99, counted from the explicit 98. The run then passes the
        ''' obsolete Document_UseDefaultPrinter at 100 and AddressBook_SortRemoveGarbage at 101 and
        ''' goes on to ImportUpload_LastEditedDate at 107.
        ''' </summary>
        Document_UsePdfA_PowerPoint
        ''' <summary>
        ''' Document_UseDefaultPrinter keeps 100 although it is obsolete. Removing it would move
        ''' AddressBook_SortRemoveGarbage to 100, and the five Moving_Confirm members and
        ''' ImportUpload_LastEditedDate down by one as well.
        ''' </summary>
        <Obsolete("This item is no longer used")> Document_UseDefaultPrinter
        ''' <summary>
        ''' AddressBook_SortRemoveGarbage is 101. RemoveGarbageSortingName at 936 is a separate
        ''' value.
        ''' </summary>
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
        ''' <summary>
        ''' ImportUpload_LastEditedDate ends the run from 98, with 108 free. A second insertion in
        ''' that run would make it 109, the value of Moving_ConfirmFormFolderMoving.
        ''' </summary>
        <IsHiddenInCloudMode> ImportUpload_LastEditedDate
        ''' <summary>
        ''' The value 108 is unused, because ImportUpload_LastEditedDate is 107.
        ''' </summary>
        <Obsolete("This item is no longer used")> Moving_ConfirmFormFolderMoving = 109
        ''' <summary>
        ''' Moving_ConfirmFavouriteFolderMoving is 110, counted from the explicit 109.
        ''' Moving_ConfirmFileProjectShortcutMoving and Moving_ConfirmDocumentShortcutMoving, which
        ''' share the prefix and the Obsolete warning, sit later at 133 and 134.
        ''' </summary>
        <Obsolete("This item is no longer used")> Moving_ConfirmFavouriteFolderMoving
        Explorer_SaveUserSorting
        ''' <summary>
        ''' Search_ShowSearchPreviewAs is 112 and Search_UsePermissionCheckWhileSearching below is
        ''' 113. With no free number before the explicit 114, deleting one member from 109 upward
        ''' leaves 113 free, while adding one collides at once.
        ''' </summary>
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
        ''' <summary>
        ''' Notes_UseExtendedReadPermissions is 116, in a run that starts at 114 and has no explicit
        ''' value until Merge_LogMerge at 139. The run ends at DocumentCheckInType, 136. Two
        ''' insertions are absorbed by 137 and 138, and a third makes DocumentCheckInType 139.
        ''' </summary>
        <IsHiddenInCloudMode> Notes_UseExtendedReadPermissions
        ''' <summary>
        ''' Notes_MandatoryToChooseExtendedReadPermission is 117. Unlike
        ''' Use_Extended_Overwrite_Permissions at 115, it is not obsolete; both carry
        ''' IsHiddenInCloudMode. Permissions_ChooseExtendedRead at 1854 is a separate value.
        ''' </summary>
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
        ''' <summary>
        ''' Explorer_TemplatePreviewsView is 123 and Explorer_ExplorerView below is 124.
        ''' ExplorerViewType (1038), TemplatePreviewsViewType (1039) and General_ExplorerView (1857)
        ''' are different members with explicit values.
        ''' </summary>
        Explorer_TemplatePreviewsView
        Explorer_ExplorerView
        General_FreeTextDateInput
        ''' <summary>
        ''' General_WeekNumberingRule is 126. It has no explicit value, so its number holds only
        ''' while every member from ADSync_LastSynchronization (114) down to here stays in place.
        ''' </summary>
        General_WeekNumberingRule
        Merge_UseNewMerge
        GoogeMapsUrl
        <IsHiddenInCloudMode> GartaNiaWebEditionUrl
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> TemporaryLicenseServiceUrl
        ''' <summary>
        ''' HomeDirectory is 131. HomeDirectoryPattern (833), LinkHomeDirectory (1859) and
        ''' HomeDirectoryNumber (1864) are separate values, so none of them can stand in for this
        ''' one.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> HomeDirectory
        HotKeys
        ''' <summary>
        ''' The two obsolete Moving_Confirm shortcut members keep 133 and 134. Removing both would
        ''' bring Offline_RootFolder to 133 and DocumentCheckInType to 134, leaving four free
        ''' numbers before Merge_LogMerge.
        ''' </summary>
        <Obsolete("This item is no longer used")> Moving_ConfirmFileProjectShortcutMoving
        <Obsolete("This item is no longer used")> Moving_ConfirmDocumentShortcutMoving
        ''' <summary>
        ''' Offline_RootFolder is 135: ADSync_LastSynchronization is 114, and 21 more members follow
        ''' it down to here.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Offline_RootFolder
        ''' <summary>
        ''' DocumentCheckInType is 136, the last value of the run that began at 114. The member
        ''' above is 135, and 137 and 138 stay free before the explicit 139.
        ''' </summary>
        DocumentCheckInType
        ''' <summary>
        ''' The values 137 and 138 are unused, because Offline_RootFolder is 136.
        ''' </summary>
        Merge_LogMerge = 139
        ''' <summary>
        ''' CheckDocumentTypePermissions is 140, the first of seven members counted from
        ''' Merge_LogMerge at 139. API_iPhone_LoginOnRestart ends the run at 146, with one free
        ''' number before SendExceptions at 148.
        ''' </summary>
        <IsHiddenInCloudMode> CheckDocumentTypePermissions
        ''' <summary>
        ''' Timeout_WebService (141), Timeout_DecupleWebService (142), Timeout_HeavySqlCommand (143)
        ''' and Timeout_DtSearchSP (144) follow in this order. WebserviceTimeout2 (1870),
        ''' HeavySqltimeout (1871) and Settings_General_GetSettingTimeout_HeavySqlCommand (2233) are
        ''' separate members with explicit values.
        ''' </summary>
        Timeout_WebService
        Timeout_DecupleWebService
        Timeout_HeavySqlCommand
        Timeout_DtSearchSP
        ''' <summary>
        ''' API_iPhone_ExpireTime is 145. API_iPhone_ConvertMsgToMhtml is 169 and
        ''' API_iPhone_AllowAutoMobileLogin is 529, so in numeric order the API_iPhone members are
        ''' spread over three places.
        ''' </summary>
        API_iPhone_ExpireTime
        API_iPhone_LoginOnRestart
        ''' <summary>
        ''' The value 147 is unused, because API_iPhone_LoginOnRestart is 146. The next line skips
        ''' 149.
        ''' </summary>
        SendExceptions = 148
        ''' <summary>
        ''' Explorer_DepartmentCustomView restarts the numbering at 150, leaving 149 free after
        ''' SendExceptions. The run then counts to ExternalPublish_AllowDeletePublished at 163:
        ''' fourteen members, with one free number before the explicit 165.
        ''' </summary>
        Explorer_DepartmentCustomView = 150
        Explorer_ArchiveCabinetCustomView
        Explorer_FileCustomView
        Explorer_DocumentFolderCustomView
        ''' <summary>
        ''' Merge_DisableNotMSOPmerge is 154 and LastLogEntryClear below is 155. Both carry the
        ''' LicenseType.Undefined and LoadButNotShowIndependOnLic pair, which does not alter the
        ''' count.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Merge_DisableNotMSOPmerge
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> LastLogEntryClear
        Document_OutlookAddin_DefaultAttachmentDocumentType
        <IsHiddenInCloudMode> OutlookImport_LastEditedDate
        <IsHiddenInCloudMode> OutlookImport_PublishedDate
        <IsHiddenInCloudMode> DocumentImport_PublishedDate
        ''' <summary>
        ''' Contact_CheckDisabled is 160. Check_disabled_contacts_at_file_creation_editing (550) and
        ''' HideDisabledContactsOnFile (2042) are separate values.
        ''' </summary>
        Contact_CheckDisabled
        Explorer_RelatedProjectsInABView
        ''' <summary>
        ''' LogModule_Templates is obsolete with True, so naming it in source does not compile, yet
        ''' it still takes 162 and keeps ExternalPublish_AllowDeletePublished at 163. Removing it
        ''' would leave both 163 and 164 free.
        ''' </summary>
        <Obsolete("obsolete", True)> LogModule_Templates
        ExternalPublish_AllowDeletePublished
        ''' <summary>
        ''' The value 164 is unused, because ExternalPublish_AllowDeletePublished is 163.
        ''' </summary>
        OptimizePicturesBeforeUpload = 165
        ''' <summary>
        ''' From OptimizePicturesBeforeUpload at 165 the members count up to
        ''' DtSearchGetTopRecordsValue at 192, twenty-eight in a row. The next explicit value is
        ''' 330, so this run has 137 free numbers. Insertions here cannot cause a duplicate, but
        ''' each one still renumbers every member below it down to 192.
        ''' </summary>
        OptimizedPictureSize
        ShowConfirmationMessageOnGartaniaExit
        <IsHiddenInCloudMode> AddressBook_Show_Relation_Documents
        <IsHiddenInCloudMode> API_iPhone_ConvertMsgToMhtml
        ''' <summary>
        ''' AD_setup_has_priority_over_HD_Manager is 170 and AD_FieldMapping_Enabled two members
        ''' down is 172. DisableADmapping at 1896 is a separate value.
        ''' </summary>
        <IsHiddenInCloudMode> AD_setup_has_priority_over_HD_Manager
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> StartNetviewerCommandParameter
        AD_FieldMapping_Enabled
        ''' <summary>
        ''' Notification_NotificationSendTime is 173. NotificationService_SendTime (2492) and
        ''' DNWENotificationService_SendTime (2523) are other members with explicit values.
        ''' </summary>
        Notification_NotificationSendTime
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> CustomContextMenu_Document
        Notification_SendRemindersForOverdueTasks
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> NotifyAboutNewFeatures
        AutorotateImagesWhileUploading
        ''' <summary>
        ''' The seven Web_FontStyleName members run from 178 for Body to 184 for H6, in the order
        ''' written. Changing their order changes which of them gets which value.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_Body
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H1
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H2
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H3
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H4
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H5
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_FontStyleName_H6
        ''' <summary>
        ''' Web_DefaultMasterPage is 185, after H6 at 184. DNWE_DefaultPageTemplate (1910) is a
        ''' separate member.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_DefaultMasterPage
        ''' <summary>
        ''' Web_DefaultTheme (186) and Web_DefaultThemeLayout (187) are obsolete with a warning and
        ''' still hold their values, which keeps Web_DefaultZoneTemplate at 188. WebSiteTheme
        ''' (1217), WebThemeLayout (1218), SiteTheme (1773) and SiteThemeLayouts (1774) are separate
        ''' values.
        ''' </summary>
        <Obsolete("This item is no longer used")> Web_DefaultTheme
        <Obsolete("This item is no longer used")> Web_DefaultThemeLayout
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> Web_DefaultZoneTemplate
        ''' <summary>
        ''' Document_AllowCreatingDocumentRegistrations is 189.
        ''' DocumentRegistration_DefaultDocumentType is 333, on the far side of the free range from
        ''' 193 to 329.
        ''' </summary>
        Document_AllowCreatingDocumentRegistrations
        ''' <summary>
        ''' AutomaticDiscarding_TimeOfExecution is 190 and obsolete with a warning. The next member,
        ''' AutomaticDiscarding_NumberOfDays at 191, pairs LicenseType.AutomaticDiscarding with
        ''' LoadAndShowIfExistsLic, while AutomaticDiscarding_LastRun further down at 684 pairs the
        ''' same licence type with LicenseTypeDependence.Undefined.
        ''' </summary>
        <Obsolete("This item is no longer used")> AutomaticDiscarding_TimeOfExecution
        ''' <summary>
        ''' Unlike most dependences here, this member is tied to a specific licence type and not to
        ''' LicenseType.Undefined.
        ''' </summary>
        <LicenseDependences(LicenseType.AutomaticDiscarding, LicenseTypeDependence.LoadAndShowIfExistsLic)> AutomaticDiscarding_NumberOfDays
        ''' <summary>
        ''' DtSearchGetTopRecordsValue ends the implicit run. SearchRecentGetTopRecordsValue (1058)
        ''' and GetTopRecords (1913) are other members with explicit values.
        ''' </summary>
        DtSearchGetTopRecordsValue
        ''' <summary>
        ''' DtSearchGetTopRecordsValue is 192, so 193 to 329 belong to no member.
        ''' </summary>
        <LicenseDependences(LicenseType.Undefined, LicenseTypeDependence.LoadButNotShowIndependOnLic)> AB_ExplorerView = 330
        ''' <summary>
        ''' IndentInTreeView is 331, counted from AB_ExplorerView at 330. The five members from 330
        ''' to 334 have a single free number before the explicit 336, so one insertion is absorbed
        ''' and a second duplicates LogModule_FormFolder. Indent_char (1915) and
        ''' View_TreeView_Indentation (2245) are separate values.
        ''' </summary>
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
        ' Further members that callers use, numbered after the last value in order of first use.
        Filter_Vorm = 802
        Permissie_Aanmaken = 803
        Filter_Type_e_mail = 804
        Filter_Type_Bijlagen = 805
        Outlook_e_mailadressen_als_link = 806
        None = 808
        DefaultEMailDocumentType = 809
        DefaultEMailAttachmentDocumentType = 810
        DefaultDailyMailAttachmentDocumentType = 811
        UpdateDocuments_NewVersionProcessingMode_OL = 813
        EnableDocumentTagging = 814
        EnableDocumentDirections = 815
        AllEmailAddressesOfCurrentUser = 816
        File_CreationDate = 817
        File_LastModifyDate = 818
        Published_LastModifyDate = 819
        CurrFolderOpt = 820
        AutoCopySelectedPartsForEmailMessages = 821
        OutlookEmailAddress = 822
        CreatedLocalTime = 824
        LastEditedLocalTime = 825
        PublishedLocalTime = 826
        MRUonOUFilePage = 827
        GeneralExplorerGridGridOrCustom = 831
        GetHomeDirList = 832
        HomeDirectoryPattern = 833
        Setting_ExtendedInfoFromServer = 835
        Setting_CheckSendErrorIsActive = 836
        SendError = 837
        Setting45_LicenseKey = 838
        Setting39_Language = 839
        PerformanceStatisticsThresholdS = 840
        ShortcutsAndEmailBehavior = 841
        SecuritySecurityPermissions = 843
        DocumentMailListExplorerView = 844
        MailListTypeIdDefault = 845
        Setting_MaximalNumberOfSearchResults = 846
        ADD_WEB_LOCATOR_WITH_CLIENT_SHORTCUT_IN_EMAIL = 847
        ShowCrossreferenceFromShortcuts = 849
        SettingsField9 = 850
        AdministratorLoginMethod = 851
        MaxNumberOfMRUOnPage = 852
        ToggleExplorerView = 853
        CheckInDialogType = 854
        DocumentPermissionInheritFromCase = 855
        EnteredLicenseKey = 856
        ReadOnlyDocumentDefault = 857
        Local_CT_Module_OUTG = 858
        Local_CT_Mru_max = 859
        Local_SC_functions_extra_colored_expand_HO_AU = 860
        Local_BE_Search_Preview = 861
        Local_CT_OU_with_tree = 862
        Local_SC_Check_filename_for_uniqueness = 863
        Cnt_WindowsDrive = 864
        DocuSafeExitWithNotEmptyClipboard = 865
        stInteractionWithMicrosoftEntraID = 866
        SearchResultOnlyOneResultAction = 867
        Filterable_Lists = 868
        ApplyDefaultSettings = 869
        QueryDB_OrganisationsColumns = 870
        UiAllColumns = 871
        MailReadAllColumns = 872
        ADSynchronizedDate = 873
        LastDiscardedDate = 874
        LastEntraIdSyncDate = 875
        ApplicationLastUpdateTimeStamp = 876
        Language = 877
        searchBehaviour = 878
        Explorer_ColumnLayoutFolder = 879
        Explorer_ColumnLayoutOU = 880
        Explorer_ColumnLayoutFile = 881
        Explorer_ColumnLayoutFolderEMail = 882
        Explorer_ColumnLayoutFolderWinExplorer = 883
        Document_Title_SendTo = 884
        MailCopyDocuments = 885
        MailSendToDocuments = 886
        SearchWithinCVRAndCPR = 887
        GoogleMaps_RequestString = 889
        gr1 = 890
        gr2 = 891
        EnableCCRecipient = 892
        CCRecipientContactPicker = 893
        UseExtensions = 894
        ConvertDocumentsToPdfA1 = 895
        ConvertPresentationsToPdfA1 = 896
        IncludeStructureNameAsHeading = 897
        IncludeBookmarkEx = 898
        CaseHandlingLastNumberSeriesId = 900
        MaintainNamedPermissions = 902
        EmailNumber = 903
        UsePowerFeaturesInOutlook = 904
        xxJustForTestxxxEBoksProxyAddress = 905
        SubordinatedColumnViewLevel = 906
        FileColumnViewLevel = 907
        AccumulatedTasksColumnViewLevel = 908
        UploadQueueColumnViewLevel = 909
        AddressBook_ColumnView_For_MailList = 910
        ColumnViewForAddressBook = 911
        FileNamePatternSeparator = 912
        EmailFoldersDefault = 913
        DocumentFoldersDefault = 914
        SagsstyringPåBrugerniveau = 915
        SagsstyringVisForAlleAfJuraenhed = 916
        IconLastEditedDate = 918
        EncriptedLicense = 919
        ControlCenterMapSearchAreaSetting = 920
        SelectMapCoordinatesAndInitialZoom = 921
        DefaultCountry = 922
        OUVW_COLUMNS = 924
        OUFLDRVW_COLUMNS = 925
        FILEVW_COLUMNS = 926
        MAILLISTVW_COLUMNS = 927
        FileFolder_Emails_ColumnView = 928
        FLDRVW_COLUMNS = 929
        AB_USE_CONTACTTYPE_COLUMNS = 930
        AB_SEARCH_COLUMNS = 931
        SystemName = 932
        SoftwareVersion = 933
        AccessControlSettingAddressBook = 934
        explorer_list_include_custom_fields = 935
        RemoveGarbageSortingName = 936
        searchingGridLastExplorerView = 937
        externalSearchExplorerViewId = 938
        recentFilesGridLastExplorerView = 939
        recentDocumentsGridLastExplorerView = 940
        addressbookGridlastExplorerView = 941
        lastGlobalSearchExplorerViewId = 942
        FileStatusSelectionsEvaluatedByCondition = 943
        Interface_Explorer_ExplorerView = 944
        Interface_Explorer_Search_SortingOption = 945
        EmailClientSortingID = 946
        NodeSorting_WebEnabledCases = 947
        AllowEditSynchronizedObjectsSynchronization = 948
        NodesListColumnViewInListStandard = 949
        AddlicenseKey = 950
        LastArchievedOutlookSearchColor = 951
        OrganizationSortingLogicType = 952
        USE_EXTENDED_SEARCHABLE_CUSTOM_DATA = 953
        OrganizationHierachy_OnlyFileStatusAlter = 954
        OrganizationHierachy_DocumentSortingLogic = 955
        SortingType = 956
        System_Ordning_onsesSogning = 957
        GartaNia_Sikkerhed_medlemskabAfSuperBrugerGruppeAktiveraSuperbruger = 958
        GartaNia_Sikkerhed_aktiverSuperbruger = 959
        RegistrationInfo_License = 960
        SelectedInitialPage = 962
        ActiveDirectoryConfig_LDAPPath_Prefix = 963
        AutomaticStartDataExport = 964
        RegistrationInfo_APIKey = 965
        RegistrationInfo_InstallationId = 966
        DeleteStrategyMaxItemsToDeletePerBatch = 967
        ActiveDirectoryConfig_Password = 968
        ActiveDirectoryConfig_Username = 969
        CPR_conseilIDS_UserPassword = 970
        OSV_SMTPPassword = 971
        OSV_SMTPServiceUserPassword = 972
        CurrentAppVersion = 973
        DefaultDoubleClickActionFunction = 974
        ReminderDoubleClickActionFunction = 975
        ActiveDirectoryConfig_PasswordExpirationTimeInDay = 976
        MaxValuePropertyMaxAllowedSizeOfTblFileInDB = 977
        GlobalSeragingSortingType = 979
        ServerConnections = 980
        SEARCH_NAME_FIELD = 983
        DefaultMailTask = 984
        SendMailFromDocumentTask = 985
        SendMailFromUserTask = 986
        EMailNotificationsSending = 987
        EMailNotificationOfPlannedMaintenance = 988
        MultilanguageText = 989
        Scheduler_ApiKeyRequestsCleaner = 990
        Notification_OAuth2_Provider = 992
        ReadStatus = 993
        UpdateVersionsConnectedToDocument = 994
        CreateNewDocument = 995
        DefaultLetStatusShowDialogWhenSent = 996
        OSSettingTranslateDanishCharacters = 997
        ShowInternalDocsInUserPages = 998
        DoesAllowEditOrDelete = 999
        OfficeServerFileDisplayMode = 1000
        AllowEditPublishedDoc = 1001
        EmailAfterUpdate = 1002
        RecievedDate = 1003
        AltinnSectionHeader_ConvertOutlookPopup_FileDate_OutlookDateToUse = 1004
        AltinnSection_AddTasksAfterSendingCaseWithAttachmentOnOutlook = 1005
        DateToUse = 1006
        ClientApplication_FileDateToUse = 1007
        Web_FileDateToUse = 1008
        ReceiverFromOriginalMail = 1009
        ConvertEMLtoMSG = 1010
        PasswordKeepActive = 1011
        Security_ApplyPasswordPolicyToAuthenticationPIN = 1012
        AllowIdleTimeoutAccumulate = 1013
        UserPassword_ValidateOnNewPage = 1014
        Client_ShowHelpTipOfTheDay = 1015
        AllowChangeNameOfCreatedDocument = 1016
        AllowEditingAnyDraft = 1017
        AllowDelete = 1018
        AskCheckInForSeveralDocs = 1019
        Weekends = 1020
        ShowPreviewForFileType = 1021
        AllowMarkAsRead = 1022
        PasswordKeepActiveAfterXMinutes = 1023
        FileDoubleClickAction = 1024
        ShowAddDocumentDialog = 1025
        MultipleRowSelectInLanguageGrid = 1026
        UseGenericMailAttachmentsMacHandler = 1027
        ClearMailMessageFolderOnXDaysBasis = 1028
        ClearMailMessageFolder = 1029
        ClearEventLog = 1030
        IsTwainEnabled = 1031
        DocumentProperties = 1032
        FileListExtractedTextPropertyForText = 1033
        CheckUploadedDocHasMalware = 1034
        RemoveMacroInOfficeFiles = 1035
        CheckInOnSaveAs = 1036
        CheckDocStatusWhenOpenedByDoubleClick = 1037
        ExplorerViewType = 1038
        TemplatePreviewsViewType = 1039
        AllowNegativeTimer = 1040
        Timer_AskForNoteWhenManualTimeRecording = 1042
        AskForNoteWhenAutomaticTimeRecording = 1043
        UserDisableCalendarFunction = 1044
        CalendarWeekShow = 1045
        Inbox_Attachments_Auto_Delete_Enabled = 1046
        AllowEditingOfUserMotherOrgIDOnUserInfoPage = 1047
        UserReport_UpdateLastModifiedDate = 1048
        ApiKeyRequestsDeleteDefaultExpiration = 1049
        SigningDocumentCoordinateStorageEnabled = 1050
        BlockWebDocumentLists = 1051
        SimpleUpload = 1052
        SimpleExportOnDoubleclick = 1053
        SimpleExportAfterClickOK = 1054
        AllowCreateNewDocumentAsTiff = 1055
        AllowCreateNewDocumentAsHtml = 1056
        UseReCaptcha = 1057
        SearchRecentGetTopRecordsValue = 1058
        ShowCompanyByCVR_AddressInFile = 1059
        ABright_Inherit_UINumber_From_ParentCompany = 1060
        ClientSurveyDefaultAccess = 1061
        SurveySubscriberDefaultAccess = 1062
        FeedbackFormDefaultAccess = 1063
        APIAllowCallFromOldWebService = 1064
        ExtractInformationFromDocumentOnUpload = 1066
        ForceLogoutAfterAccess = 1067
        Encoding = 1068
        EBooksIntegration_Store = 1069
        ClientLoginMethod = 1071
        Scheduler_SendMailFromNewToAttachments = 1072
        ShowDocumentsAddedByCustomers = 1073
        UseStringReplacementInRecord_Title = 1074
        SaveExcelSheet = 1076
        SaveWordDoc = 1077
        SavePowerpointPresentation = 1078
        SaveExcelTemplate = 1079
        SaveWordTemplate = 1080
        CheckUploadedDocHasMalware_CheckExternalSystemAvailability = 1081
        Client_RevisionListPermission_Delete_AllowForMajorVersions = 1082
        AllowCreateOrUpdateDraftInCheckoutDirectory = 1083
        Client_AllowCustomerRoleForRegularUser = 1084
        DefaultLetStatusAutoCreatePdf = 1085
        AllowCreationOfDraft = 1086
        ShowABTypesForCustomers = 1087
        CaseList_ShowCases_ShowDocuments = 1088
        AllowWebCustomersToCreateCases = 1089
        AllowServiceCustomersToCreateCases = 1090
        AllowMailCustomersToCreateCases = 1091
        AllowAPICustomersToCreateCases = 1092
        ShowCasesOnServiceCustomer_ChildCasesEnabled = 1093
        DefaultToStayLogged = 1094
        GroupMemberShowInFolders = 1095
        GroupMemberCheckoutDirectoryAutoRemove = 1096
        Module_Disable_Checkout_Folder = 1097
        AllowCreatingCaseFromInboxOrArchive = 1098
        PublicAccess_CopyInternalDocuments_ReplaceCurrentContentWithPdf = 1100
        MapDocumentWordphraseToText = 1101
        UseCPRValidationForInputOnUserPages = 1102
        DetectTextInDocumentsUploadedOnAPI = 1103
        RequestNewPassword_Enabled = 1104
        CheckedOutDocument = 1105
        PublicAccess_CopyInternalDocuments_AllowCreatingDocumentIfPdfVersionPublished = 1106
        Security_ApplyApplicationPasswordPolicyToSettingsChanges = 1108
        Client_Scan_UseOptionalOutputPath = 1109
        SecurityPasswordHistoryCheck = 1110
        SecurityPasswordComplexityContainsUpperCase = 1114
        SecurityPasswordComplexityContainsLowerCase = 1115
        SecurityPasswordComplexityContainsSpecial = 1117
        PreviewStyle = 1118
        Explorer_PreviewCachingGeneration = 1120
        PreviewStyleType = 1121
        InsertTasksAfterCreatingACaseFromMail = 1122
        Inserttasksaftercreatingacasefrommailrecieved = 1123
        Inbox_AddAttachmentAs_AllowScanToSubcase = 1124
        MobileAllowManageAttachments = 1125
        MobileMarkDocAsFavourite = 1126
        MobileCanMakeCasesPublic = 1127
        MobileCanMakeDocumentsPublic = 1128
        ImportPropertyList_SearchProperesInNewestVersion = 1129
        Client_RevisionListPermission_Delete_OutOfDatePermission_Enabled = 1130
        AllowStaticOrganizational = 1131
        Adobe_API_CreateImageOnPdfOrigo = 1132
        Adobe_API_ExtractTextFromImagesInPDF = 1133
        AllowMoveDocument = 1134
        OutlookAddin_AttachWordToDocument_SavePopup_Enabled = 1135
        Web_ShowRelatedArchivedCases = 1136
        Module_Customer_ShowClosedCases = 1137
        OutlookAddin_ProcessDocument = 1138
        OutlookAddin_Action = 1139
        OutlookAddin_Version = 1140
        TwoFactorAuthentication = 1141
        FormLoginAuthentication_Enabled = 1142
        TwoFactorAuthentication_TypeAuthentication = 1143
        TwoFactorAuthentication_TextMessageAsContent = 1144
        FileListDoubleClickAction = 1145
        Scheduler_FixDocumentPermissions = 1146
        FileProperties_PropertyTab_ShowIfNoPropertyList = 1147
        Module_Customer_File_AllowOpen = 1148
        AllowChangeOfVirtualPath = 1149
        PasswordComplexity = 1151
        SecurityPasswordHistoryEnabled = 1152
        SignInReminder_ShowOnMobileIfRemindOn = 1153
        AllowGdprAccessToCustomers = 1154
        ShowActionlogAsArchive = 1155
        Security_FormAuthentication_CheckPasswordAgeOnLogin = 1156
        CompactDesign = 1157
        SecurityPasswordFailedAuthenticationLockEnabled = 1158
        ShowCompanyConsentAgreementAccess = 1159
        OrganizationSortingLogic = 1160
        User_AuthenticationUsers_AllowUpdateFromCitizenCard = 1161
        User_AuthenticationUsers_AllowUpdateFromIMM = 1162
        SearchByPhraseInAdd = 1163
        AutomaticalCheckInAfterSigning = 1164
        User_ksergDefaultPropertyListCaseDocMultiId = 1165
        User_AuthenticationUsers_AllowEditOwn = 1166
        EnabledSigningTypes = 1167
        DefaultPageView_UsageReport_UserSpecified = 1168
        DefaultPageView_UsageReport_ExternalConsultantsEnabled = 1169
        DefaultPageView_UsageReport_ExternalConsultantsOnly = 1170
        PasswordComplexity_KeepInDBInactiveUsersDays = 1171
        EntraId_API_UserProvisioning_SynchronizationMethod = 1172
        MyOrgLogo = 1173
        SystemAdmLogo = 1174
        ApiKey_CurrentUser_Rotation_SaveDir = 1175
        ApiKey_SystemAdm_Rotation_SaveDir = 1176
        ShowTaskUsage = 1177
        NumberSeriesType_TemplateGUID = 1178
        NumberSeriesType_DefaultDocumentNumberSerieGUID = 1179
        DocumentType_DefaultDocumentTypeGUID = 1180
        DocumentType_foreTelse = 1181
        DocumentType_handleCasesDocumentTypeGUIDs = 1182
        DocumentType_defaultAgendaTemplateEmailDocumentType = 1183
        DocumentType_ReportDocumentType_GUID = 1184
        DocumentType_DocumentRegistration_CheckInDocumentTypeGUID = 1185
        DictatingSettings_DefaultTypeTemplate = 1186
        Countries_AllCountries = 1187
        OrganizationalRole_GUID = 1188
        SendToExplorer_DocumentTypeGUID = 1189
        Languages_foreTelse = 1190
        CultureInfo_DisplayName = 1191
        CultureInfo_LCID = 1192
        AgendaTemplate_SystemActions_ChangeDocument_ParentId = 1193
        AgendaTemplate_SystemActions_Default_ParentId = 1194
        AgendaTemplate_SystemActions_Meeting_ParentId = 1195
        AgendaTemplate_SystemActions_Regardless_ParentId = 1196
        AgendaTemplate_SystemActions_Sms_ParentId = 1197
        AgendaTemplate_SystemActions_ChangeDocument_ParentId_MS = 1198
        AgendaTemplate_SystemActions_Default_ParentId_MS = 1199
        AgendaTemplate_SystemActions_Meeting_ParentId_MS = 1200
        AgendaTemplate_SystemActions_Regardless_ParentId_MS = 1201
        Searching_ListView_FileTypeId = 1202
        Searching_ListView_DocumentTypeGUID = 1203
        ReportManagement_NumberSeriesReport_ReportGuid = 1204
        ReportManagement_NumberSeriesReport_ReportGuid_MS = 1205
        Agenda_TextFieldID = 1206
        Agenda_OnlyTextFieldID = 1207
        BookingCalendar_AllowedCustomViews = 1208
        DocumentExplorer_AllowedCustomViews_FolderType = 1209
        DocumentExplorer_AllowedCustomViews_Cases = 1210
        DocumentExplorer_AllowedCustomViews_Meetings = 1211
        GartaNia_NewSubMeeting = 1212
        BookingCalendar_AllowedCustomViews_Meetings = 1213
        GartaNia_DocumentListView_Notices = 1214
        AddressBook_AllowedCustomViews_Document = 1215
        WebSiteTheme = 1217
        WebThemeLayout = 1218
        WebContentTemplate = 1220
        WebContentType_WebElement_HeadLine_FieldID = 1221
        DictatorDefaultEmailCaseGui = 1222
        AgendaTemplate_Actions_EmailSending_DefaultEmailMessageGUID = 1223
        UseTemplateRolePermissionsAction = 1225
        MergeDebugInfoAllowed = 1228
        Identifier = 1230
        DNWE_ApplicationTitle = 1231
        DNWE_Additional_ApplicationTitle = 1232
        DNWE_Disable_Printing_Watermark = 1233
        DNWE_Disable_Mailing_Watermark = 1234
        Disabled_DocumentMoving_Watermark_Watermark_String = 1235
        DNWE_Password_SMTP_User = 1236
        DNWE_Security_Active_Directory_Password = 1237
        DNWE_Security_Password = 1238
        DNWE_Password_Decryption = 1239
        DNWE_Developer_Certification = 1240
        DNWE_Serveradministrator_Database_User_Password = 1241
        DNWE_Secret_MFA = 1242
        DNWE_Plugin_Assemblies = 1243
        DNWE_Url_eDocumentationExtern = 1244
        DNWE_Admin_Access_Management_Help_Link = 1245
        DNWE_Varname_Fax_User = 1246
        DNWE_Email_Technical_Customer_Support = 1247
        DNWE_EMail_Debug = 1248
        DNWE_EMail_Error = 1249
        DNWE_Plugin_Installation_AppKey = 1250
        DNWE_Plugin_Installation_RedirectUri = 1251
        DNWE_PortalAdmin_SessionTimeout_CleanupInterval = 1252
        DNWE_AllowedDuration_SessionTimout = 1253
        DNWE_FirstStart = 1254
        DNWE_Varbinsert_Till = 1255
        DNWE_Licencesettings_First_Start_Runtime = 1256
        DNWE_Licencesettings_First_Start = 1257
        DNWE_Licencesettings_License_From = 1258
        DNWE_Documents_Reminder_Last_Execution = 1259
        DNWE_Licencesettings_License_Till = 1260
        DNWE_Varbinsert_ServerName = 1261
        DNWE_BooleanFlag_EMAIL_UseGlobalSMTPAccess = 1262
        DNWE_BooleanFlag_EMAIL_NotEncryptedConnection = 1263
        DNWE_IntegerValue_EMAIL_PortNumber = 1264
        DNWE_BooleanFlag_EMAIL_Authentication = 1265
        DNWE_Varname_FaxAccessCode = 1266
        DNWE_Varname_FaxShut = 1267
        DNWE_Varname_Fax_Password = 1268
        DNWE_Varbinsert_DBType = 1269
        DNWE_BooleanFlag_ENABLESYSADMIN = 1270
        DNWE_IntegerValue_MAXPAGECOUNTFAX = 1271
        DNWE_IntegerValue_VISIBLE_SPOOL_ENTRIES = 1272
        DNWE_IntegerValue_Min_DiskSpace = 1273
        DNWE_Documents_Cropping_BiggerX = 1274
        DNWE_Documents_Cropping_BiggerY = 1275
        DNWE_Documents_Cropping_SmallerX = 1276
        DNWE_Documents_Cropping_SmallerY = 1277
        DNWE_Documents_CleanBorder_Active = 1278
        DNWE_Documents_CleanBorder = 1279
        DNWE_Documents_CleanBorder_Percent = 1280
        DNWE_Documents_CleanBorder_Pixel_Or_Percent = 1281
        DNWE_IntegerValue_MaximumPathLength = 1282
        DNWE_IntegerValue_BooleanFlag_VB_Doc_Import_Export_Path_Available = 1283
        DNWE_IntegerValue_ExportMaxCallBatches = 1284
        DNWE_Documents_ImportJPG_BiggerX = 1285
        DNWE_Documents_ImportJPG_BiggerY = 1286
        DNWE_Documents_ImportJPG_SmallerX = 1287
        DNWE_Documents_ImportJPG_SmallerY = 1288
        DNWE_BooleanFlag_SignaturePad_CanSetFontAndSize = 1289
        DNWE_IntegerValue_SearchAndList_TimeOut_Till_Complete_Result = 1290
        DNWE_IntegerValue_Document_PreviewResolution_Grayscale = 1291
        DNWE_IntegerValue_Document_PreviewResolution_Bitonal = 1292
        DNWE_IntegerValue_Document_PreviewResolution_Colour = 1293
        DNWE_BooleanValue_Document_EmptyPages_Active = 1294
        DNWE_Documents_EmptyPages_Min_Black_Pixel_Limit = 1295
        DNWE_Documents_EmptyPages_Min_Black_Pixel_Percent = 1296
        DNWE_Documents_EmptyPages_Min_White_Pixel_Limit = 1297
        DNWE_Documents_EmptyPages_Min_White_Pixel_Percent = 1298
        DNWE_Documents_EmptyPages_Ignored_Black_Percent_Border = 1299
        DNWE_Documents_DeleteOwnLocks_Active = 1300
        DNWE_IntegerValue_TimeOut_Document_Worklist_Screen_Preview_and_Toolbar_Actions = 1301
        DNWE_Documents_ScanOCRManuallyAllowed = 1302
        DNWE_Processlist_Public_Files_Access_active = 1303
        DNWE_IntegerValue_TempFiles_LimitDiskSpace_In_MB = 1304
        DNWE_IntegerValue_TempFiles_TimeInterval_To_CheckDiskSpace_In_Minutes = 1305
        DNWE_IntegerValue_TempFiles_TimeInterval_To_CheckDate_In_Minutes = 1306
        DNWE_IntegerValue_TempFiles_TimeOut_For_HandlerToSetDateAgain_In_Minutes = 1307
        DNWE_IntegerValue_TempFiles_TimeInterval_To_DeleteRestricted_In_Hours = 1308
        DNWE_Documentcheckin_Form_DefaultMode = 1309
        DNWE_IntegerValue_MaxCountPublicFacetValues_Search_Results = 1310
        DNWE_IntegerValue_Time_To_CheckLDAP_Sync_In_Minutes = 1311
        DNWE_IntegerValue_Time_To_WaitAfter_One_LDAP_Sync_In_Minutes = 1312
        DNWE_IntegerValue_AgreementBatch_Limit_PageCount = 1313
        DNWE_IntegerValue_AgreementBatch_Limit_BindingsCount = 1314
        DNWE_IntegerValue_AgreementBatch_Limit_BuildingsCount = 1315
        DNWE_Documentcheckin_Form_AllowOnePageImages = 1316
        DNWE_CreateAgreementsLockDocumentsImmediately = 1317
        DNWE_IntegerValue_GlobalWatermark_CenterPosition_intermediate_pages = 1318
        DNWE_IntegerValue_GlobalWatermark_CenterPosition_only_intermediate_pages = 1319
        DNWE_IntegerValue_GlobalWatermark_DefaultValue_only_intermediate_pages = 1320
        DNWE_IntegerValue_GlobalWatermark_DefaultValue_intermediate_pages = 1321
        DNWE_Varname_Fax = 1322
        DNWE_IntegerValue_GlobalWatermark_DefaultValue_last_pages = 1323
        DNWE_IntegerValue_GlobalWatermark_CenterPosition_only_last_pages = 1324
        DNWE_IntegerValue_GlobalWatermark_CenterPosition_last_pages = 1325
        DNWE_Documents_OwnerChange_Max_Number_of_Batchchanges = 1326
        DNWE_BooleanFlag_ThirdPartyLibraries_ERMine_Active = 1327
        DNWE_Watermark_Entry_As_Own_Watermark = 1328
        DNWE_BooleanFlag_Active_Security_Password_Required_Smaller_4_FragenVerbot_Ziffern = 1329
        DNWE_BooleanFlag_Showing_SmartView_Gadgets_In_Treeview = 1330
        DNWE_IntegerValue_CPR_Timeout_Registry_Operation = 1331
        DNWE_IntegerValue_CPR_Index_Min_Count_Insert_As_Batch = 1332
        DNWE_Index_CPR_Update_Timer_In_Hours = 1333
        DNWE_Documents_DropFromProcess_DaysInProcess = 1334
        DNWE_Fax_ReminderTime = 1335
        DNWE_Fax_TimeOutAfterReminder = 1336
        DNWE_Fax_NumberOfRetries = 1337
        DNWE_Fax_NewTryTime = 1338
        DNWE_EMail_DeleteTime = 1339
        DNWE_BooleanFlag_Automatically_Value_For_Delete_Connection_Via_Domino = 1340
        DNWE_IntegerValue_DomainUser_ResyncTime_Minutes = 1341
        DNWE_IntegerValue_UserSync_ResyncTime_Minutes = 1342
        DNWE_IntegerValue_Processes_Allow_Assign_Revisor_Without_Access_Datastore = 1343
        DNWE_IntegerValue_Processes_Number_Days_To_Automatically_Finish_Process_Without_MaxTime = 1344
        DNWE_Process_Days_After_Revision_a_custom_Reminder_Created = 1345
        DNWE_Process_Days_After_Revision_First_Reminder = 1346
        DNWE_Process_Days_After_Revision_Second_Reminder = 1347
        DNWE_Process_Days_After_Revision_Third_Reminder = 1348
        DNWE_Process_Time_Frequency_Weekly_Timer_Revision_Reminder_Minutes = 1349
        DNWE_IntegerValue_Varbinsert_DBType_ExternalLogin = 1350
        DNWE_BooleanFlag_Varbinsert_DBVerify_ExternalLogin = 1351
        DNWE_IntegerValue_ExportCallDelayInMs = 1352
        DNWE_IntegerValue_ExportCallsPerBatch = 1353
        DNWE_IntegerValue_ExportAllowedQueryDurationInSeconds = 1354
        DNWE_IntegerValue_ExportCallOffset = 1355
        DNWE_IntegerValue_ImportLicence_Pointer_position_in_Excel_sheet = 1356
        DNWE_Bargraph_Archive_Processes_Documents_Timer_1440 = 1357
        DNWE_ExportDownloadDescriptorLineCount_As_Download = 1358
        DNWE_IntegerValue_ExportMaxBatchesPerClick = 1359
        DNWE_IntegerValue_ExportDaysBackOnDocumentSearch = 1360
        DNWE_ExportWebRequestTimeoutInMs = 1361
        DNWE_BooleanFlag_ShowBasicLicenceKeys_VB_ACD_Licence = 1362
        DNWE_BooleanFlag_ShowBasicLicenceKeys_VB_Webbrowser_Licence = 1363
        DNWE_BooleanFlag_EMAIL_AllowEncryptedConnection = 1364
        DNWE_IntegerValue_CoreLicence_CCs = 1365
        DNWE_IntegerValue_CoreLicence_Datastores = 1366
        DNWE_IntegerValue_CoreLicence_Bundles = 1367
        DNWE_IntegerValue_CoreLicence_Batches = 1368
        DNWE_IntegerValue_CoreLicence_Documents = 1369
        DNWE_IntegerValue_CoreLicence_PlannedDocuments = 1370
        DNWE_IntegerValue_CoreLicence_OCRDocuments = 1371
        DNWE_IntegerValue_CoreLicence_Pages = 1372
        DNWE_IntegerValue_CoreLicence_OCRPages = 1373
        DNWE_IntegerValue_CreationDates_Backwards_ACD_Live = 1374
        DNWE_IntegerValue_CreationDates_Backwards_ACD_Dispatched = 1375
        DNWE_IntegerValue_CreationDates_Backwards_ACD_Closed = 1376
        DNWE_IntegerValue_CreationDates_Backwards_ACD_Failed = 1377
        DNWE_IntegerValue_Send_2nd_Mail_ACD_Failed = 1378
        DNWE_Time_Entry_CC_user_account_disabled_notification_active = 1379
        DNWE_Process_Days_After_CC_userAccount_disabled_First_Reminder = 1380
        DNWE_Process_Days_After_CC_userAccount_disabled_Second_Reminder = 1381
        DNWE_Process_Days_After_CC_userAccount_disabled_Third_Reminder = 1382
        DNWE_IntegerValue_HintWarning = 1383
        DNWE_Storagestatistic_Days_Between_Execution = 1384
        DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionRepeatTimespan_In_Minutes = 1385
        DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionTimers_First_Time_In_Days_After_Startup = 1386
        DNWE_IntegerValue_Apply_Documents_Deletion_ExecutionTimers_First_Time_In_Minutes_After_Startup = 1387
        DNWE_IntegerValue_Apply_Documents_Deletion_ExecutionTimers_Frequence_In_Minutes = 1388
        DNWE_IntegerValue_Documentcheckin_MaxDocuments_StartWarning = 1389
        DNWE_IntegerValue_Documentcheckin_MaxPages_StartWarning = 1390
        DNWE_IntegerValue_Documentcheckin_MaxDays_StartWarning = 1391
        DNWE_IntegerValue_Documentcheckin_MaxDocuments_EndAbort = 1392
        DNWE_IntegerValue_Documentcheckin_MaxPages_EndAbort = 1393
        DNWE_IntegerValue_Documentcheckin_MaxDays_EndAbort = 1394
        DNWE_Documents_DropFromProcess_Activate = 1395
        DNWE_Documents_Reminder = 1396
        DNWE_Documents_Reminder_From_When_On_Days_In_Weeks = 1397
        DNWE_Documents_Reminder_From_When = 1398
        DNWE_Documents_Reminder_Days_In_Week_Numbers = 1399
        DNWE_Entry_ReminderProperties_StartPoint = 1400
        DNWE_Access_ReminderProperties_StartPoint = 1401
        DNWE_ReminderProperties_Accessrights_DaysCount_Reminder_MaxNumber = 1402
        DNWE_ReminderProperties_Entry_DaysCount_Reminder_MaxNumber = 1403
        DNWE_IntegerValue_Worklist_New_After_XX_Hour = 1404
        DNWE_IntegerValue_ContactSearch_Quick_Search_Length = 1405
        DNWE_IntegerValue_ContactSearch_Quick_Search_Timeout = 1406
        DNWE_IntegerValue_TimeOut_Worklist_Screen_User_Action = 1407
        DNWE_IntegerValue_Search_TimeOut_For_CCs = 1408
        DNWE_IntegerValue_Search_DocumentCount_Limit_Count_Themes_Datastores_Symbols_Links = 1409
        DNWE_BooleanFlag_ShowMoreThemeTreeviewsGadgetsTogether = 1410
        DNWE_IntegerValue_Mirage_Resolution = 1411
        DNWE_BooleanFlag_ShowRelatedDocsGadget = 1412
        DNWE_BooleanFlag_ShowDocumentImageInGadget = 1413
        DNWE_IntegerValue_InactivityTimeBeforeClearingSharedResultsAsDocuments = 1414
        DNWE_BooleanFlag_ThirdPartyLibraries_Puma_Active = 1415
        DNWE_IntegerValue_MinCountFolderInDesignerToShowSearchControl = 1416
        DNWE_Max_Count_Notbeforecounter_SendMail_Customer_Support_User_Account_Not_Working = 1417
        DNWE_Available_Connected_Systems = 1418
        DNWE_ClientJS_ErrorLog_ErrorMessage_Ignore = 1419
        DNWE_ClientJS_ErrorLog_ErrorMessage_Displayed = 1420
        DNWE_Typegroup_Phase_Context_Assignments = 1421
        DNWE_List_IDs_Disable_Independed_Processes = 1422
        DNWE_Activated_Modules = 1423
        DNWE_Typegroup_Localisation_Ignored_Typegroups = 1424
        DNWE_Processlist_FileExchange_Ignored_Extensions = 1425
        DNWE_GlobalWatermark_FontSize = 1426
        DNWE_GlobalWatermark_CenterPosition_Angle = 1427
        DNWE_GlobalWatermark_OnlyFirstPages_CenterPosition_Angle = 1428
        ThemenbaumleiterOID = 1429
        DNWE_Varname_eFormRTFMask_Language = 1430
        DNWE_Varname_eFormRTFMask_Dialect_of_Language = 1431
        DNWE_GlobalWatermark_VerticalFlowOfText = 1432
        DNWE_GlobalWatermark_CenterPosition_VerticalFlowOfText = 1433
        DNWE_GlobalWatermark_DefaultRelativePositionTo = 1434
        DNWE_GlobalWatermark_DefaultRelativePositionIndex = 1435
        DNWE_GlobalWatermark_OnlyFirstPages_CenterPosition_VerticalFlowOfText = 1436
        DNWE_GlobalWatermark_OnlyLastPages_CenterPosition_VerticalFlowOfText = 1437
        DNWE_List_CPR_Index_Columns = 1438
        DNWE_List_Fax_Recipients = 1439
        DNWE_List_Fax_Senders = 1440
        DNWE_List_Documents_Excluded_Types = 1441
        DNWE_List_Documents_Excluded_States = 1442
        DNWE_List_Allowed_File_Extensions = 1443
        DNWE_List_Blocked_File_Extensions = 1444
        DNWE_List_Worklist_Columns = 1445
        DNWE_List_Search_Columns = 1446
        DNWE_List_ContactSearch_Columns = 1447
        DNWE_Documents_Scanning_Page_Per_Image = 1448
        DNWE_Documents_Scanning_Import_Export_Path_Name = 1449
        DNWE_Varname_eFormRTFControlMode = 1450
        DNWE_Access_EntryRights_Details_Active = 1451
        DNWE_Security_Peppers = 1452
        DNWE_Varbinsert_DataBase = 1453
        DNWE_User_SMTP_Server = 1454
        DNWE_Index_CPRWorklist_Pagesize = 1455
        DNWE_LDAP_of_Client_Path = 1456
        DNWE_LDAP_of_Client_Filename = 1457
        DNWE_Documents_Backup_Path = 1458
        DNWE_Varbinsert_FieldDelimiter = 1459
        DNWE_ClientJS_ErrorLog_ErrorMessage_Blacklist = 1460
        DNWE_Available_Languages = 1461
        DNWE_Varbinsert_ExcludeTechnicalDocumentsWithState = 1462
        DNWE_Varbinsert_ExcludeDocumentsInVersion = 1463
        DNWE_Index_CPR_TreeView_Pagesize = 1464
        DNWE_Index_CPRSearchTree_Pagesize = 1465
        DNWE_IndexingSearch_Sql_LimitCount = 1466
        DNWE_IndexingTrees_SQL_LimitCount = 1467
        DNWE_IndexingTrees_SQL_LimitCount_Info_dialog = 1468
        DNWE_IntegerValue_NumberOfDocumentsForTagesbericht = 1469
        DNWE_Degree_of_Processing_Percent = 1470
        DNWE_IntegerValue_DaysOfShredderLOG = 1471
        DNWE_IntegerValue_Processlist_Check_Ready_For_Processing_Script_Path_Length = 1472
        DNWE_DisplayText_System_Messages = 1473
        DNWE_IntegerValue_AllowedWrongLogins = 1474
        DNWE_AllowedDowntime = 1475
        DNWE_IntegerValue_SafeConfiguration = 1476
        DNWE_IntegerValue_LogonTermDisableTime = 1477
        DNWE_Timer_Execution_Processes_Dispatch_And_Removing_Workactions_Assignment = 1478
        DNWE_Timer_Execution_Processes_Access_Movement = 1479
        DNWE_Timer_Execution_Processes_Access_Prepublishment = 1480
        DNWE_Timer_Execution_Processes_Access_Archiving = 1481
        DNWE_Timer_Execution_Processes_Approving = 1482
        DNWE_Timer_Execution_Processes_Expiration = 1483
        DNWE_Timer_Execution_Processes_Prepublishment = 1484
        DNWE_Processes_Time_Frequence_Selected_CDM_Attribute_For_WEBCC_Connection = 1485
        DNWE_Processes_Max_Duration_Selected_CDM_Attribute_For_WEBCC_Connection = 1486
        DNWE_SearchAndList_DBType = 1487
        DNWE_Activate_File_Name_Format = 1488
        DNWE_Boolean_Flag_No_Canonical = 1489
        DNWE_BooleanFlag_MFA_EntityCode_Generator = 1490
        DNWE_MFA_EntityCode_Length = 1491
        DNWE_IntegerValue_SAPERION_Username = 1492
        DNWE_IntegerValue_SAPERION_Password = 1493
        DNWE_IntegerValue_SAPERION_Server_Name = 1494
        DNWE_IntegerValue_SAPERION_Port = 1495
        DNWE_Client_Installer_Message = 1496
        DNWE_DAF_Service_Base_Address = 1497
        DNWE_DAF_Service_Certification = 1498
        DNWE_Base_Uri_Version = 1499
        DNWE_User_ID_of_Client_Integration = 1500
        DNWE_LISTCDMOBJECTS_Integration_Service_Version = 1501
        DNWE_DROPDOWNVALUE_ServiceMDMUser = 1502
        DNWE_IntegerValue_Varbinsert_ColumnWidth_DBType = 1503
        DNWE_IntegerValue_Varbinsert_ColumnWidth_DBPassword = 1504
        DNWE_IntegerValue_Varbinsert_ColumnWidth_DBName = 1505
        DNWE_IntegerValue_Varbinsert_ColumnWidth_ServerName = 1506
        DNWE_Security_Active_Encrypting_Access_Data = 1507
        DNWE_BooleanFlag_UseDirectCandidateOrderResultForSelection = 1508
        DNWE_BooleanFlag_DAF_Service_enable = 1509
        DNWE_BooleanFlag_Activate_Language_File = 1510
        DNWE_LicensedApplicationControlSelection_Active = 1511
        DNWE_LISTCDMOBJECTS_Integration_Service_Name = 1512
        DNWE_BooleanFlag_Sign_Mail_Cert_AutoStartTimer_Active = 1513
        DAF_Identity_Extension_Domain_Validation_List = 1514
        DAF_Identity_Extension_Mobile_Number_list_with_valid_digits = 1515
        DNWE_DROPDOWNVALUE_WebServiceHostUriTest = 1516
        DNWE_Processlist_FileExchange_Path_Identifiyable = 1517
        DNWE_Processlist_FileExchange_NamePattern_InAll_Filenames = 1518
        DNWE_Processlist_FileExchange_Action_Folder_Export_With_Timestamp = 1519
        DNWE_External_Document_Localisation_Root = 1520
        DNWE_Create_Agreement_Rootfolder_Themes = 1521
        DNWE_Agreement_Rootfolder_Themes_Locked_HeaderText = 1522
        DNWE_Agreement_Rootfolder_Themes_Locked_DescriptionText = 1523
        DNWE_IntegerValue_CDM_Symbol_Assignments_User = 1524
        DNWE_IntegerValue_CDM_Symbol_Bindings_User = 1525
        DNWE_IntegerValue_CDM_Keyword_Bindings_User = 1526
        DNWE_IntegerValue_CDM_Symbol_Defaults_DE = 1527
        DNWE_IntegerValue_CDM_Symbol_Defaults_LI = 1528
        DNWE_BooleanFlag_ImportAccordLDAP = 1529
        DNWE_LDAP_of_Client_Refresh_To_Close_Excel = 1530
        DNWE_DROPDOWNVALUE_WebServiceHostUriProd = 1531
        DNWE_IntegerValue_UploadFolder_MaxCountThemeLinks = 1532
        DNWE_BooleanFlag_MFA_Token_Code_Lifetime_Seconds = 1533
        DNWE_BooleanFlag_MFA_Token_Counter_Check_Timer_Minutes = 1534
        DNWE_BooleanFlag_BO_Origin_As_IntegrationServiceNameOfCertification = 1535
        DNWE_LicencingDateNewMilicinceKeyNotifyBefore = 1536
        DNWE_DropDownValueNew_ConditionalDisplay_AC_ClientCategory_AsLicenseOption = 1537
        DNWE_ClientLogs_Caching_Mode = 1538
        DNWE_Display_WORKLIST_DataTables_Show_DocumentName = 1539
        DNWE_APPLICATION_MODE = 1540
        DNWE_ClientJS_ErrorLog_CachingMode = 1541
        DNWE_Date_Time_Worklist_Selected_CDM_Attribute = 1542
        DNWE_Visibility_Forced_By_Older_Entity = 1543
        DNWE_Visibility_Forced_By_Older_Entity_Administrators_Granted = 1544
        DNWE_SearchAndList_DBType_Use_JOIN_or_EXIST = 1545
        DNWE_IntegerValue_Registry_TimeOut_Till_Complete_Result = 1546
        DNWE_Register_ErrorEmailForAppropriate_HintsEvaluation = 1547
        DNWE_Processlist_Convert_Uploaded_Files_To_Jpg_Active = 1548
        DNWE_Processlist_Convert_Uploaded_Files_To_Pdf_Active = 1549
        DNWE_BooleanFlag_IgnoreHTTPStatusCode = 1550
        DNWE_GlobalWatermark_Colour = 1551
        DNWE_CC_ContactData_Version_Barcode_Indication = 1552
        DNWE_Entry_CDM_Attribute_For_WEBCC_Connection = 1553
        DNWE_Order_CDM_Attribute_For_WEBCC_Connection = 1554
        DNWE_Documents_Lock_Creation_WorkRequest = 1555
        DNWE_Documents_Allow_On_BudgetStation = 1556
        DNWE_Mail_Subject_Reminder = 1557
        DNWE_Mail_Body_Reminder = 1558
        DNWE_Licencesettings_Customer_Number = 1559
        DNWE_Documents_Reminder_Mail_Subject = 1560
        DNWE_Licencesettings_License_Key = 1561
        DNWE_Varname_Fax_Prefix = 1562
        DNWE_Mail_Sender_Address = 1563
        DNWE_Documents_Reminder_Mail_Body = 1564
        DNWE_BooleanFlag_Activate_Signing = 1565
        DNWE_BooleanFlag_Activate_Signing_Pad = 1566
        DNWE_BooleanFlag_Activate_Audit_Log = 1567
        DNWE_BooleanFlag_Activate_Client_Logs = 1568
        DNWE_BooleanFlag_Varname_Fax_Active = 1569
        DNWE_BooleanFlag_Activate_Worklist_Filter = 1570
        DNWE_BooleanFlag_GuiElementVisibilityReport_Active = 1571
        DNWE_BooleanFlag_DAF_Identity_Extension_Active = 1572
        DNWE_BooleanFlag_Activate_Session_Abort = 1573
        DNWE_Signing_Pad_Devices = 1574
        DNWE_Mail_Subject_Access = 1575
        DNWE_Mail_Body_Access = 1576
        DNWE_Mail_Signature = 1577
        DNWE_IntegerValue_Type_Definitions = 1578
        DNWE_IntegerValue_Type_Personal_Definitions = 1579
        DNWE_IntegerValue_CDM_TypeParameter_Bindings = 1580
        DNWE_IntegerValue_CDM_TypeParameter_Symbols = 1581
        DNWE_IntegerValue_CDM_Theme_Bindings = 1582
        DNWE_IntegerValue_CDM_Datastore_Bindings = 1583
        DNWE_IntegerValue_CDM_Theme_Assignments = 1584
        DNWE_IntegerValue_CDM_Datastore_Assignments = 1585
        DNWE_IntegerValue_CDM_Theme_Personal_Bindings = 1586
        DNWE_IntegerValue_CDM_Datastore_Personal_Bindings = 1587
        DNWE_IntegerValue_CDM_Theme_Personal_Assignments = 1588
        DNWE_MailText_Entry_Reminder_Subject = 1589
        DNWE_MailText_Entry_Reminder_Body = 1590
        DNWE_MailText_Access_Reminder_Subject = 1591
        DNWE_MailText_Access_Reminder_Body = 1592
        DNWE_MailText_AccessRevoke_Reminder_Subject = 1593
        DNWE_MailText_AccessRevoke_Reminder_Body = 1594
        DNWE_MailText_Order_Reminder_Subject = 1595
        DNWE_MailText_Order_Reminder_Body = 1596
        DNWE_MailText_Revision_Reminder_Subject = 1597
        DNWE_MailText_Revision_Reminder_Body = 1598
        DNWE_MailText_Process_Finished_Subject = 1599
        DNWE_MailText_Process_Finished_Body = 1600
        DNWE_MailText_Process_Assigned_Subject = 1601
        DNWE_MailText_Process_Assigned_Body = 1602
        DNWE_MailText_Process_Expired_Subject = 1603
        DNWE_MailText_Process_Expired_Body = 1604
        DNWE_MailText_Account_Disabled_Subject = 1605
        DNWE_MailText_Account_Disabled_Body = 1606
        DNWE_MailText_Customer_Support_Subject = 1607
        DNWE_MailText_Customer_Support_Body = 1608
        DNWE_MailText_Password_Reset_Subject = 1609
        DNWE_MailText_Password_Reset_Body = 1610
        DNWE_MailText_Licence_Expiration_Subject = 1611
        DNWE_MailText_Licence_Expiration_Body = 1612
        DNWE_MailText_Signature = 1613
        DNWE_Varbinsert_User = 1614
        DNWE_Varbinsert_Schema = 1615
        DNWE_Varbinsert_ConnectionOptions = 1616
        DNWE_Plugin_Installation_TenantId = 1617
        DNWE_Plugin_Installation_Scope = 1618
        DNWE_Plugin_Installation_Authority = 1619
        DNWE_Mail_OAuth_TenantId = 1620
        DNWE_Mail_OAuth_ClientId = 1621
        DNWE_Mail_OAuth_Scope = 1622
        DNWE_Mail_OAuth_Authority = 1623
        DNWE_Mail_Imap_Server = 1624
        DNWE_Mail_Imap_User = 1625
        DNWE_Mail_Imap_Folder = 1626
        DNWE_IntegerValue_Mail_Imap_Port = 1627
        DNWE_BooleanFlag_Mail_Imap_UseSsl = 1628
        DNWE_IntegerValue_Mail_Imap_PollingInterval = 1629
        DNWE_BooleanFlag_Mail_Imap_Active = 1630
        DNWE_Mail_Imap_Processed_Folder = 1631
        DNWE_IntegerValue_BodySize_KeepInCache_SessionObjects = 1632
        DNWE_DROPDOWNVALUE_IntegrationServiceExpireDate = 1633
        DNWE_Mail_Imap_Error_Folder = 1634
        DNWE_Dispatching_Accesses_Entries_Timer_Revisions_XX_Minutes = 1635
        DNWE_Execute_Timer_ASSIGNING_FOR_REVISE_XX_Minutes = 1636
        DNWE_Execute_Timer_ASSIGNING_FOR_CLOSE_ACCESS_XX_Minutes = 1637
        DNWE_Delete_Old_Entries_Datasets_XX_Minutes = 1638
        DNWE_Revision_Change_Action_First_Reminder = 1639
        DNWE_Revision_Change_Action_Second_Reminder = 1640
        DNWE_Revision_Change_Action_Third_Reminder = 1641
        DNWE_BooleanFlag_MFA_Token_Expiration_Timer_In_Hours = 1642
        DNWE_Time_Delete_Inactive_Public_Contacts_In_Minutes = 1643
        DNWE_Time_Entry_Delete_Old_Entries_Datasets_In_Minutes = 1644
        DNWE_Time_Entry_Processes_Documents_In_Minutes = 1645
        DNWE_IntegerValue_Processes_Documents_Timer_Loop_Blocks = 1646
        DNWE_Mail_Imap_Archive_Folder = 1647
        DNWE_Mail_Imap_Filter = 1648
        DNWE_Client_Log_Path = 1649
        DNWE_Signing_Certificate_Subject = 1650
        DNWE_Signing_Certificate_Issuer = 1651
        DNWE_Signing_Certificate_Thumbprint = 1652
        DNWE_GlobalWatermark_PositionX = 1653
        DNWE_GlobalWatermark_PositionY = 1654
        DNWE_GlobalWatermark_OnlyFirstPages_PositionX = 1655
        DNWE_GlobalWatermark_MarginLeft = 1656
        DNWE_GlobalWatermark_MarginTop = 1657
        DNWE_GlobalWatermark_Transparency = 1658
        DNWE_GlobalWatermark_OnlyLastPages_PositionX = 1659
        DNWE_GlobalWatermark_OnlyLastPages_CenterPosition_Angle = 1660
        DNWE_GlobalWatermark_OnlyFirstPages_Colour = 1661
        DNWE_GlobalWatermark_OnlyLastPages_Colour = 1662
        DNWE_Signing_Reason = 1663
        DNWE_Signing_Location = 1664
        DNWE_Signing_Contact = 1665
        DNWE_Application_Mode_Description = 1666
        DNWE_Signing_Timestamp_Server = 1667
        DNWE_Signing_Timestamp_User = 1668
        DNWE_Signing_Timestamp_Policy = 1669
        DNWE_Client_Log_Filename = 1670
        DNWE_Client_Log_Pattern = 1671
        DNWE_Client_Log_Header = 1672
        DNWE_Signing_Mode = 1673
        DNWE_Signing_Hash_Algorithm = 1674
        DNWE_Signing_Certificate_Store = 1675
        DNWE_Signing_Certificate_Location = 1676
        DNWE_Signing_Visible_Position = 1677
        DNWE_IntegerValue_Processlists_AttachedDocuments_Timer_XX_Minutes = 1678
        DNWE_IntegerValue_Searchandlist_Resultcache_XX_Minutes = 1679
        DNWE_IntegerValue_TImeOutParameterDeletion = 1680
        DNWE_IntegerValue_Processlist_Actions_DaysSaved_Count = 1681
        DNWE_Timer_Execution_MaxProcess_AssignedCount_At_Max_User_FinishProcess = 1682
        DNWE_Timer_Execution_Signings_CleanUp_Interval = 1683
        CALL_API_MAX_RESULT_COUNT = 1684
        DNWE_Timer_Execution_Processes_Accesses_Rights_Finish_Access_By_Revision = 1685
        DNWE_Timer_Execution_Processes_Accesses_Rights_Close_Access = 1686
        DNWE_Entry_DaysCount_Reminder_MaxNumber = 1687
        DNWE_Access_DaysCount_Reminder_MaxNumber = 1688
        DNWE_AccessRevoke_From_When_On_Days_In_Weeks = 1689
        DNWE_Access_From_When_On_Days_In_Weeks = 1690
        DNWE_Entry_From_When_On_Days_In_Weeks = 1691
        DNWE_AccessRevoke_Reminder_MaxNumber = 1692
        DNWE_AccessRevoke_Reminder_DaysCount = 1693
        DNWE_Order_Reminder_Execution_In_Minutes = 1694
        DNWE_Order_ReminderProperties_Days_First_Reminder = 1695
        DNWE_Order_ReminderProperties_Days_Second_Reminder = 1696
        DNWE_Order_ReminderProperties_Days_Third_Reminder = 1697
        DNWE_Access_Finished_Cache_Archive_After_XX_days = 1698
        DNWE_Access_Finished_Cache_Expiration_After_XX_days = 1699
        DNWE_Access_Finished_Cache_Prepublish_After_XX_days = 1700
        DNWE_MFA_Issuer_Name = 1701
        DNWE_IntegerValue_SMS_Tool_Inactivity_Time_MobileTan = 1702
        DNWE_Transaction_Limit_ext = 1703
        DNWE_Transaction_Limit_int = 1704
        DNWE_IntegerValue_DAF_WebRequest_Retry_Count = 1705
        DAF_CollaborationRequestValidationMaxCustomFormSize = 1706
        DAF_Identity_Extension_Mobile_Number_valid_min_Length = 1707
        DAF_Identity_Extension_Mobile_Number_valid_max_Length = 1708
        DNWE_IntegerValue_COOKIES_LIFETIME_DAYS = 1709
        DNWE_IntegerValue_CDM_Expiration_Timer_Frequence = 1710
        DNWE_IntegerValue_AbortSessionRequests_DurationInMinutes = 1711
        DNWE_DAF_Service_Client_Id = 1712
        DNWE_DAF_Service_Tenant_Id = 1713
        DNWE_DAF_Service_Scope = 1714
        DNWE_DAF_Service_Authority = 1715
        DAF_Collaboration_Form_Title = 1716
        DAF_Collaboration_Form_Description = 1717
        DAF_Collaboration_Form_Footer = 1718
        DAF_Identity_Extension_Mail_Subject = 1719
        DAF_Identity_Extension_Mail_Body = 1720
        DAF_Identity_Extension_Sms_Text = 1721
        DAF_Identity_Extension_Sender_Name = 1722
        DAF_Identity_Extension_Sender_Address = 1723
        DAF_Identity_Extension_Country_Code = 1724
        DAF_Identity_Extension_Help_Text = 1725
        DNWE_RelatedDocsGadget_Title = 1726
        DNWE_GuiElementVisibilityReport_Mail_Subject = 1727
        DNWE_GuiElementVisibilityReport_Mail_Body = 1728
        DNWE_GuiElementVisibilityReport_Recipients = 1729
        DNWE_Session_Abort_Message = 1730
        DNWE_Session_Abort_Title = 1731
        DNWE_Maintenance_Message = 1732
        DNWE_Maintenance_Title = 1733
        DocumentNumbering = 1734
        ProjectNumbering = 1735
        FirstPreSelectedDocumentType = 1736
        SecondPreSelectedDocumentType = 1737
        DocumentTypes = 1738
        InvoiceDocumentTypes = 1739
        OCRHandlingRuleDocumentTypes = 1740
        ExternalSignatureDocumentTypes = 1741
        OriginCountry = 1742
        DefaultApplicationGroup = 1743
        InvoiceDocumentTypeNumberSeries = 1744
        DefaultLanguages = 1745
        PDFCreatorTempPrinterPorts = 1746
        ExchangeRateProvider = 1747
        InvoiceRuleFieldBy = 1748
        InvoiceRuleFieldType = 1749
        InvoiceRuleFieldTitle = 1750
        InvoiceRuleFieldLinesTitle = 1751
        InvoiceRuleFieldLinesType = 1752
        InvoiceRuleFieldLinesDirection = 1753
        InvoiceRuleFieldFirstTop = 1754
        InvoiceRuleFieldFirstLeft = 1755
        InvoiceRuleFieldFirstRight = 1756
        InvoiceRuleFieldFirstBottom = 1757
        InvoiceRuleFieldSecondTop = 1758
        DocumentTypeNumberSeriesArchiveDocument = 1759
        SpecialInvoiceIntakeGroup = 1760
        RelatedCasesView = 1761
        DefaultMetaFieldsToBeShownWhenReplaceDocument = 1762
        MetaFieldsToBeShownWhenReplaceDocument = 1763
        InvoiceCasesExplorerViews = 1764
        DocumentCasesExplorerViews = 1765
        CasesMobileExplorerViews = 1766
        MobileDocumentCasesExplorerViews = 1767
        EmailIntakeGroup = 1768
        InvoiceDocumentExplorerViews = 1769
        SpecialInvoiceIntakeView = 1770
        ExternalSignatureExplorerViews = 1771
        Sites = 1772
        SiteTheme = 1773
        SiteThemeLayouts = 1774
        SiteThemeZoneTemplate = 1775
        StyleSheets = 1776
        ConnectedSigningMessageShowCriteriaIsSet = 1777
        ExternalSigningMessageShowCriteriaIsSet = 1778
        vb = 1779
        DNWE_YearFolderFormat = 1780
        Zip_NumberOfFoldersUntilZip = 1781
        General_MaxTimeBackup = 1782
        General_MaxLogsEntries = 1783
        HasActiveCases_IsDigitalMailOld = 1784
        DocumentHash = 1785
        DefaultUserPassword = 1786
        UseDefaultUserPassword = 1787
        DNWE_Volumes = 1788
        Notification_Email_StatusChanged_CheckBoxDefault = 1794
        Document_opendocumentviaDoubleclick = 1795
        Setting_LabelViewTime = 1796
        Template_startnumberAssociatedProject = 1797
        Document_ViewDraft = 1798
        Document_ViewNewVersion = 1799
        Documentlockfeedbackmoduleinformation = 1800
        PredefinedDocumenttype = 1801
        DefaultDocumenttypeArchivedEmails = 1802
        Document_CloseDocument = 1803
        Setting_LabelViewTimeImportXML = 1804
        Document_DontOpenunknownextensionsinadocumentviewer = 1805
        MRU_Number_PageView = 1806
        DefaultLanguage = 1807
        EncryptedLicenseCode = 1808
        Document_ShowStatusBar = 1809
        FileProperties_FielViewInformation = 1810
        Document_ShowRelatedFiles = 1811
        Document_viewexporteddocument = 1812
        Document_opendocumentviaShortcut = 1813
        Rights_SearchPrivateMessages = 1814
        Rights_SearchPrivateManagedContacts = 1815
        Rights_SearchFiles = 1816
        Rights_SearchDocuments = 1817
        DNWE_Externalurl = 1818
        Document_OpenStartpage = 1819
        RoleTemplateCreationcheckbox = 1820
        SynchronizeSetting = 1821
        NumberSeriesList = 1822
        Templates_SearchbehaviorIfElse = 1823
        Company_PositionFirstRole = 1825
        Document_createddateimportfromoutlook = 1826
        CreatedDateAndTimeForImportedDocuments = 1827
        Rights_SearchFileFolders = 1829
        Free_textSearch_position = 1830
        DNWE_Expiretime = 1831
        Document_ReadtheTitleInFileHead = 1832
        Setting_IconViewTime = 1833
        Keep_selected_folder = 1834
        Number_of_EmployeesCompany = 1836
        Republish_DocumentWhenNewVersion = 1837
        DNWE_EnablePermission = 1838
        Summation_DisablePDFConversion = 1839
        DisableMergeOverSize = 1840
        Opendnolink = 1841
        DNWE_MakePDF = 1844
        GenerallyConvertPowerpointDocumentsToPDF = 1845
        DontMergeFieldListwiththename = 1846
        LastChangedDateUPdateIfcreateFromEmail = 1847
        SaveUsersessions = 1848
        WorlflowmailheaderClosed_rejedted_rejection = 1849
        ADSetupLastSynchronizeTime = 1851
        Allow_useofpermissionextendedOverwrite = 1852
        Allow_useofpermissionextendedRead = 1853
        Permissions_ChooseExtendedRead = 1854
        Template_PreviewPane = 1856
        General_ExplorerView = 1857
        FreeText_DateYear = 1858
        LinkHomeDirectory = 1859
        LinkHomeDirectorySettingTitle = 1860
        DNWE_Externalurl1 = 1862
        CustomerGartaNiaURL = 1863
        HomeDirectoryNumber = 1864
        Key_OpenerIni = 1865
        WindowsUserAccountSystemSettingName = 1866
        WorflowTypeDefaultCheckIn = 1867
        DNWE_CheckPerformance = 1868
        Rolecreationcheckbox = 1869
        WebserviceTimeout2 = 1870
        HeavySqltimeout = 1871
        ExtendedtimeoutForDtSearchSP = 1872
        Login_SessionTimeout = 1873
        DNWE_Login_AutoLogin = 1874
        DNWE_ADTree = 1876
        DNWE_ARTree = 1877
        DNWE_Protree = 1878
        DNWE_Filetree = 1879
        DisableMergeAttributFromFileCabinet = 1880
        DeleteLogFileData = 1881
        Document_CreatenewdocumentbasedonEmailwitha_ = 1882
        LastEditedTimeForArchivedEmails = 1883
        DefineTimeForArchivedEmails = 1884
        DefineTimeForImportedDocuments = 1885
        Contacts_IncludeinheritedcontactsinSearch = 1886
        General_RelatedProjectsInAB = 1887
        Document_AlllowDeleteExternallPublishedDocument = 1888
        SizeReductionAgent = 1889
        SizeReductionSize = 1890
        DNWE_Login_Showconfirmation = 1891
        Documentlist_OpenRelateddocument = 1892
        ConvertMSGtoMHTML = 1893
        User_UseCitrix = 1894
        NetViewerCommand = 1895
        DisableADmapping = 1896
        SendNotification = 1897
        CustomMenuGartaNia = 1898
        DNWE_DefaultPageTemplate = 1910
        DataViewer_NumberofDocumentstoGenerate = 1911
        Discardedittems_MoveItem = 1912
        GetTopRecords = 1913
        AddressBookView = 1914
        Indent_char = 1915
        DNWE_DefaultSubFolders = 1916
        DNWE_DefaultStylesheet = 1918
        HealthCareAccessControl = 1919
        EasywriterButtonLabel = 1920
        EnableFeaturesPlugin = 1924
        DoNotExcludeCountryNameFromAddresses = 1925
        EnableInvoicesLoginCheck = 1927
        InvoicesLoginCheckTimeout = 1928
        AttachmentBehaviour = 1932
        DefaultDocTypeDailyReports = 1936
        ManualRetrievalServiceURL = 1939
        PublishFTPEncoding = 1940
        LastPlace_Colour = 1941
        HideLogo = 1942
        MergeWithPDFCodebehindDebugInfoToTXT = 1943
        CreateShortcutsOutlook = 1944
        MaskinportenClientID = 1945
        MaskinportenClientSecret = 1946
        TestURLForMaskinporten = 1947
        MaskinportenClientCertificateStoreName = 1948
        MaskinportenClientCertificateStoreLocation = 1949
        MaskinportenClientCertificateThumbprint = 1950
        SystemIdenficator = 1951
        ChangeStatusForDigitalMail = 1952
        TimeSearch_EnabledAutocomplete = 1953
        DNWE_ToolbarShow = 1954
        MailRoomTitleExpression = 1955
        DigitalMailMessageDocumentTitleExpression = 1956
        DigitalMailAttachmentDocumentTitleExpression = 1957
        UniqueNumberPerProject = 1958
        InternalOutBoxTemplate = 1962
        InputTemplate = 1963
        InternalFormatLanguage = 1964
        InternalWeekDayFormat = 1965
        InternalDateFormat = 1966
        InternalHoursFormat = 1967
        InternalMinutesLabel = 1969
        InternalDecisionLabel = 1971
        InternalOpenLabel = 1972
        InternalClosedLabel = 1973
        ExternalOutBoxTemplate = 1978
        ExternalFormatLanguage = 1979
        ExternalWeekDayFormat = 1980
        ExternalDateFormat = 1981
        ExternalHoursFormat = 1982
        ExternalMinutesLabel = 1984
        ExternalDecisionLabel = 1986
        ExternalOpenLabel = 1987
        ExternalClosedLabel = 1988
        Subscription_EnableOnCompleteDebates = 1990
        Subscription_EnableOnSingleThreads = 1991
        Subscription_AskUserSubscribeWhenContributes = 1992
        Subscription_NottifyOnlyOnceSameSubscription = 1993
        NotificationTemplateForCreatingDocuments = 1995
        GartaNiaExternalURL = 1996
        NotificationTemplateForEditingDocuments = 1997
        IncludeUserGroupsIndexes = 1998
        GartaNiaStandalone_IncludeUserGroupsIndexes = 1999
        WorkWithPDFFiles_as_NewVersion = 2000
        AccentInsensitiveIndexing = 2001
        XPathPermissionQuery = 2002
        DataViewerRootFolderForImportedDocumentsTemplate = 2003
        DisableAlerts = 2004
        ShowPersonNumberField = 2005
        PersonNumberMask = 2006
        PersonNumberConversion = 2007
        SearchAreaFromDocument = 2008
        DNWE_OcrParam = 2009
        OcrUrl = 2010
        UseOpenStreetMaps = 2011
        CustomerXY = 2012
        SendEmailToInternalDomainsForExternalUsers = 2013
        DisableVSTO = 2014
        ScrollLoadMoreCount = 2015
        AddressBook_Filetypeicon = 2016
        JournalReportDecision = 2017
        Nodes_CopyInternalDocumentsToMinutes_TextNode = 2018
        PreviewSettings = 2019
        DocumentCategoryforPublishedNotes = 2020
        UseAutoLogin = 2021
        ReportEntriesInNote = 2022
        UseAddressBookView = 2023
        ColumnVisibility = 2024
        DNWE_InitRibbonOffice = 2025
        SendEmailButtonLabel = 2026
        DailyDocumentTemplate = 2027
        DailyDocumentTemplateKs = 2028
        CleanupFilesInDocuments = 2029
        DailyDocumentReportGenerationTime = 2030
        EnabledStamps = 2031
        SignAllAttachmentsTogether = 2032
        DaysSearchInInterval = 2033
        ExtractZipAutomatically = 2034
        LinkArchiveLocation = 2035
        FtpPath = 2036
        FTPUsername = 2037
        FTPPassword = 2038
        EnableDynamicDependenciesOnWorkflows = 2039
        ShowQuickSearch = 2040
        ShowQuickSearchOnAddressBookItems = 2041
        HideDisabledContactsOnFile = 2042
        DNWE_userpostPrefixDomain = 2043
        PortToFTP = 2044
        DNWE_HideUnusedRibbonButtons = 2046
        ConvertAttachmentsInAgendaItemToPDF = 2048
        ConvertPowerPointDocumentsInAgendaItemToPDF = 2049
        ConvertEmailsAttachedToAgendaItemToPDF = 2050
        EnableConditionBasedOnCaseStatus = 2051
        UseSearchLimitations = 2052
        IncludeDocumentMarkup = 2053
        EnableDesktopAlerts = 2057
        LastOpenAlertLoadTime = 2058
        CheckedAlertsLis = 2059
        ExpandPLTreeDefault = 2060
        UserDefaultInputTemplate = 2061
        EnableDesktopAlertWhenJournalized = 2063
        DNWE_HTMLFilename = 2065
        DNWE_ActiveLinkFilename = 2066
        DNWE_NoLinkFilename = 2067
        DNWE_MaxNumberOfDocumentPerArchive = 2068
        DNWE_MaxSizePerArchive = 2069
        DNWE_MaxNumberOfCharactersPerPath = 2070
        DNWE_MaxNumberOfCharactersPerExtension = 2071
        DNWE_MinNumberOfCharactersPerFilename = 2072
        DNWE_MaxNumberOfTreeLevels = 2073
        General_BackgroundColor = 2074
        General_BackgroundColour2 = 2075
        EnableAllowAnswer = 2076
        IdentifyAsCCRecipient = 2077
        SigningAPI = 2079
        ComfigurationApi = 2080
        DaysBeforeEnvelopeExpire = 2081
        ReminderFrequency = 2083
        EnvelopeAccessAfterCompletion = 2084
        StoreSignedDocsAs = 2085
        UnlockDocumentsOnRejectOrNotificationError = 2087
        LockCompletedSignedDocuments = 2088
        PersonIDForSigningAPIGartaNiaStandalone = 2089
        PersonIDForSigningAPIGartaNiaPortal = 2090
        ShowExistingAttachmentNamesInsteadOfNewName = 2091
        Outlook_add_version = 2092
        MultifactorAuthentication = 2093
        SMS_URL = 2094
        PinLength = 2095
        PinContent = 2096
        TemplateForNotificationPublishedAgenda = 2097
        FoundCaseBySearch = 2098
        ExtractAttachFromOutlook = 2099
        DNWE_EmailSendTimeout = 2102
        CtrlMultipleSelection = 2103
        FolderAutoselect = 2104
        ConvertWithBookmarks = 2106
        IncludeShortcuts = 2107
        ShowDomainField = 2108
        InternalUsersPasswordMinimumLength = 2109
        InternalUsersPasswordMixedUppercaseAndLowercase = 2110
        InternalUsersPasswordRequireNumbers = 2111
        InternalUsersPasswordRequireSymbols = 2112
        InternalUsersPasswordChecNameConflicts = 2113
        InternalUsersPasswordHistoryCheck = 2114
        InternalUsersPasswordChangeMinimumAge = 2115
        InternalUsersPasswordChangeMaximumAge = 2116
        InternalUsersAuthentication = 2117
        ExternalUsersAuthentication = 2118
        TwoFactorSigningDocsValidation = 2119
        PreviewMode = 2120
        DownloadLinkForInternalUsers = 2121
        EnableCaseStatusOnDialogBoxes = 2122
        EnableDocTypeOnDialogBoxes = 2123
        AddSignersAsCaseParties = 2124
        LoadPropertiesDynamically = 2125
        DocShippingInspection = 2126
        InspectUsersFromDefaultDomain = 2127
        LetExternalUsersLogin = 2128
        SMS_Validation_for_Sign_Docs = 2129
        DisableGoogleFontSelection = 2131
        ImportFolder = 2132
        DisableDynamicFields = 2133
        NotificationEmail = 2134
        MinDiskSpaceOnServers = 2135
        ElectronicSigning = 2136
        NemIDSigning = 2137
        BankIDSigning = 2138
        LastMonitoringCheckTime = 2139
        EboksProxyURL = 2140
        EnableSigningForm = 2141
        LastDiscardingRunTime = 2142
        MaxCountAttempts = 2143
        MaxCountAtteptsIPAddress = 2144
        GarretraLinkLifetime = 2147
        logging_convertexcelattach = 2148
        SigningAPIAllowDelegation = 2153
        PersonNumberValidationExceptions = 2155
        GartaNiaRestApiUrl = 2156
        GartaNiaRestApiLogin = 2157
        GartaNiaRestApiPassword = 2158
        GartaNiaRestApiUseSSL = 2159
        FormsAuthentication = 2160
        AddDetailedEmailInfo = 2162
        NumberOfDaysBeforeDiscard = 2164
        Setting_DeactivateAfterXDays = 2165
        Setting_DeactivateWhenAfterEndDate = 2166
        ExportDNO_IncludeWebPath = 2170
        DeletedEnvelopesInformationDays = 2172
        EForm_WebMetaForm_RegEx_DD_CaseFieldName = 2173
        Cases_Templates_DefaultCaseAccessType = 2174
        MailListView = 2175
        HiddenSettingngDPProxyURL = 2176
        FileSearch_FolderStructureExport = 2178
        DigitalMailCategory = 2179
        AutoCleanupMode = 2180
        WorkflowTrackingMaxInterval = 2181
        Setting_ngDP_BizDoc_URL = 2182
        Setting_ngDP_BizDoc_URL_IncomingAPI = 2183
        Setting_ngDP_BizDoc_URL_DownloadedAPI = 2184
        DNWE_AuthenticationMethod = 2187
        AzureClientId = 2188
        AzureTenantId = 2189
        AzureClientSecret = 2190
        AzureCloudInstance = 2191
        CachingEnabled_Preview = 2193
        QuickSearchBehavior = 2194
        ForceCopyDocumentToNewFromNote = 2195
        ConvertAllDocumentsToPDFA = 2196
        ConvertAllDocumentsToPDFA_For_PoliceSystem = 2197
        SecuritySettings = 2198
        Conversation_MaxDocumentsCount = 2199
        DefaultLoginMethod = 2200
        OpenIdLogin = 2201
        OpenID_TenantID = 2202
        OpenID_ClientID = 2203
        OpenID_ClientSecret = 2204
        AzureOpenAIDeployment = 2205
        AzureOpenAIEndpoint = 2206
        AzureOpenAIApiKey = 2207
        AzureOpenAIAIModel = 2208
        AzureOpenAIAIcompression = 2209
        NotificationsMessageTemplate = 2210
        MentionGartaNiaStandardMessageTemplate = 2211
        EntraIDSyncEnabled = 2212
        EntraIDUseSyncValueAsGartaNiaValue = 2213
        EntraIDLastSync = 2214
        DNWE_WorkflowWebRequestTimeout = 2215
        Index_NumberOfThreadsForDocumentIndexing = 2216
        Index_NumberOfThreadsForCaseIndexing = 2217
        Index_NumberOfThreadsForContactIndexing = 2218
        OpenID_SignConfig_TenantID = 2219
        OpenID_SignConfig_ClientID = 2220
        OpenID_SignConfig_ClientSecret = 2221
        MFA_TrustDevice = 2222
        DirectEditingExtensionsOffice = 2223
        DirectEditingExtensionsOffice_Default = 2224
        DirectEditingExtensionsOther = 2225
        DirectEditingExtensionsOther_Default = 2226
        Outlook_SaveMainMsg = 2227
        Debug_GetServersDriveInfo = 2229
        AddIn_SigningAPI = 2230
        SecurityPasswordHistoryMaxAge_PasswordHistoryOrder_NumberPasswordsRemembered = 2231
        Settings_General_GetSettingTimeout_HeavySqlCommand = 2233
        InstaldID = 2236
        Document_ColumnViewForMailList = 2239
        Notofications_Smtp_Auth_Method_EnabledAuthentication = 2240
        View_TreeView_Indentation = 2245
        LicenseService_LicenseKey = 2246
        IndexComponent_IndexPath = 2247
        LicenseService_CurrentLanguage = 2248
        LicenseService_AvailabeRecipientInternalChips = 2249
        LicenseService_AvailabeRecipientInternalChipsHighSecurity = 2250
        SMTPServer_CompanyAViationAuthority = 2251
        ScanNateMail_CompanyAViationAuthority = 2252
        ScanNateMail_CompanyAviationAuthorityShowPanel = 2253
        ScanNateMail_CompanyAViationAuthorityViewInList = 2254
        LicenseService_ExternalUserAccount = 2255
        AllowCribisCheck = 2256
        DefaultFromAddress = 2257
        LicenseService_EmailForNotifications = 2258
        ABSettings_ContactUpdateInterval = 2259
        ABSettings_AttemptsCount = 2260
        ABSettings_AttemptsInterval = 2261
        ABSettings_HideDisabledContacts = 2262
        SetDisabledUserForDisabledContacts = 2263
        CreateOUForContactsCompany = 2264
        EnableChangeExistingThesaurusOfMainProperties = 2265
        TimeZone = 2266
        UsersSettings_MinimumLoginAttemptsWithDelay = 2267
        UsersSettings_DelayInSecondsBeforeNextPossibleAttemptToLogin = 2268
        HowManyDaysToReportAnUnreadMessage = 2269
        DailyMail_TimeForSending = 2270
        SendLogAboutLoadingSettings = 2271
        log_ForceCompressLogFiles = 2272
        log_CompressFilesAfterDays = 2273
        MF_DefaulBackColorTitlePanel = 2274
        MF_DefaulForeColorListOrderCriteria = 2275
        DNWE_EnableDownloadAsZip = 2276
        DNWE_EncryptZipFile = 2277
        DNWE_SetPasswordType = 2278
        DNWE_UserLastPasswordAsPasswordOfZip = 2279
        DNWE_LenghtOfGeneratedPassword = 2280
        DNWE_DownloadDocumentsOffline = 2281
        FileSharingFolder = 2282
        ProjectCenter_ProjectNumberFormat = 2283
        ProjectCenter_AutoCreateFolderInFileExplorer = 2284
        PC_ProjectMember = 2285
        Projects_NewProjectToBeAssignedAfterCreation = 2286
        Doc_AllowDocumentsWithoutTitle = 2287
        DefaultTitleDate = 2288
        DefaultTitleFormat = 2289
        Doc_IndependentCopyOfSourceFile = 2290
        Doc_IndependentCopyOfSourceFileOnlyTitle = 2291
        DefaultCreateDocumentWithNativeFile = 2292
        Cleanup_InvisibleFiles_AfterDAys = 2293
        Doc_ARevisionOfDocumentIsCreatedAfter = 2294
        NotCreateRevision_WhenChangedOnlyTitleOrDescription = 2295
        Catalogue_AutoCreationFileFolderForNewDocument = 2296
        Catalogue_ShowPanelAfterAutoCreateFolderInFileExp = 2297
        Catalogue_ShowFullNameOfDocumentInFileExplorer = 2298
        AutoAddAuthor = 2299
        DocViewer_OpenToolWhenOpenDocument = 2300
        DocViewer_OpenToolWhenFinaliseAssignment = 2301
        Cleanup_PrintQue_AfterDAys = 2302
        DocVersion_MainFieldIsDocumentNumber = 2303
        DocVersion_ActivateMainField = 2304
        DocVersion_DocumentNumberFormat = 2305
        DocumentNumberFormat_GenerateDocumentNumberAvgLength = 2306
        DocumentNumberFormat_GenerateDocumentNumberPrefix = 2307
        RelatedDocs_MaxLevelsForInfinityAutoAdding = 2308
        AutoCheckInDocumentsAfterCloseOffice = 2309
        ConfirmToDeleteAllVersionsForDocumentWithMoreThanOneVersion = 2310
        DocumentsArchive_AutoCreateArchiveCodeForNewDocument = 2311
        DigitalPost_DenmarkSendOnlyDocumentsApprovedForSigning = 2312
        LicenseService_OptimizeDocumentExplorerInvoices = 2313
        CheckIn_SkipDocViewerWhenCheckInAndScanIsActive = 2314
        DocViewer_ExtraButtons_DisplayNumber = 2315
        DocViewer_ExtraButtons_DoNotDisplayUntil = 2316
        DocViewer_ExtraButtons_DisableToolTips = 2317
        Doc_Automatically_add_Documents_Permissions = 2318
        DefaultOwnercanEditPermissions = 2319
        ZIPFileCompressPercentSize = 2320
        TiffImage_UseTiffCompression = 2321
        Images_DefaultWidthImagesInCards = 2322
        CommonAB_DefaultTypeForFavorites = 2323
        CommonAB_TypeOfMainAddressbook = 2324
        CommonAB_ShowColumnExternalUserNumber = 2325
        CommonAB_CopyAuthorityInCCInEmailMessageWhenCaseAndThread = 2326
        CommonAB_AutoAddMainOccupationOnCaseHandlers = 2327
        CommonAB_WhenSMIsSentToCaseHandler_AutoAddCommentInAssignment = 2328
        UF_AutoAssignWhenCreateUser = 2329
        UF_AutoAssignByCVRNumber = 2330
        CommonAB_DateRangeForArchivedCasesViaNotification = 2331
        ShowRelatedDocuments_AddressBook = 2332
        ShowRelatedDocuments_AddressBook_ForMainDocument = 2333
        AO_FromWhereSyncRelatedContacts = 2334
        AO_CopySectionLinksForMainAO_AtNewExternalUser = 2335
        DifferentOccupationPositionsPerContactInOneCompany = 2336
        Permissions_ShowEnvelopeInheritedPermissions = 2337
        AB_CreateContactAsDisabled_WhenTheyAreNotFoundAndActiveIsFalse = 2338
        AB_RevertContact_WhenTheyAreFoundAndActiveIsTrue = 2339
        OUSearchFuzziness = 2340
        SearchService_Indexing_FilesWithMaxSizeInMB = 2346
        IndexComponent_UseSmartUserSearch = 2347
        SearchResult_CountDocumentsWhichWillBeVisiblePerPage_General = 2348
        SearchResult_MaxCountDocumentsWithoutSeeMoreButton_General = 2349
        Search_Document_CrawlNonQDocs = 2350
        Denied_Domains_For_DocQuality_Check = 2351
        Allowed_URLs_For_DocQuality_Check = 2352
        QualityCheck_RestartCrawlerAndSearchService = 2353
        LicenseService_Note_DaysFor_DeleteAPINotesFromAPI = 2354
        MaxMinutesCountForDisplayPopupNotes = 2355
        DisplayPopupNotes_TakeInConsiderationLoggedOnTimeSpan = 2356
        ExternalPublish_IsActive = 2357
        Publish_MaxAgeAllowedWithModifier = 2358
        PasswordComplexity_MustContainDigits = 2360
        PasswordComplexity_MustContainNonalphanumericCharacters = 2361
        PasswordComplexity_MustContainBothLowerAndUpperCases = 2362
        PasswordComplexity_MustContainExtendedASCII = 2363
        UserPasswordHistory_NumberOfHistoryRecords = 2364
        UserPasswordHistory_DayToChangeItAgain = 2365
        UserPasswordHistory_NumberOfFirstRecordsCantImportedFromAD = 2366
        APISettings_SignInThroughAD = 2367
        LibreOffice_SoLocalServer = 2368
        LibreOffice_i2pServer = 2369
        ConversionServer_RestartStartCounter = 2370
        Doc_IndependentCopyOfSourceFileOnlyTitleSOLocalServer = 2371
        Attachment_MaxWaitTimeForConversionToAttachmentAsPDF = 2372
        Attachment_MaxCountConvertionToAttachmentAsPDF = 2373
        DeleteLibreOfficeTempFiles = 2374
        NumberCasesShownInCaseExplorer = 2375
        FileExp_HierarchInsideColumn = 2376
        FileExp_ShowFilesInsideSubFolder = 2377
        DocExp_HierarchInsideColumn = 2378
        FileExp_ShowParentFileNameInList = 2379
        FileExp_ShowParentRootAreaInList = 2380
        FileExp_ShowParentProjectInList = 2381
        FileExp_ShowDirectParentsInList = 2382
        FileExp_UseActualPlacingInList = 2383
        DocExp_ShowFilesInsideSubFolder = 2384
        DP_NumberDocumentsShownInDocumentExplorer = 2385
        FileExp_ShowSubfilesInsideSubFolderInFileExplorer = 2386
        DocExp_MoreWaysToPlaceDocument = 2387
        DocExp_ShowParentFileNameInList = 2388
        Discarding_AvailableInDiscardExplorer = 2389
        EBooksIntegration_Sender_LogicalAddressForDanishMessages = 2390
        EBooksIntegration_Sender_SedexAccount = 2391
        EBooksIntegration_Sender_SedexPassword = 2392
        DigitalPost_CheckSertificateIfIsRevoked = 2393
        Folders_ReceivingSystemFor_DigitalPost_Folder = 2394
        EnterAsHotkeyInDocExplorer = 2395
        Map_Methods = 2396
        Map_ChoiceOptions = 2397
        Map_KMS_System = 2398
        Map_KMS_Password = 2399
        Map_KMS_Magistrat = 2400
        Map_KMS_UpdateInterval = 2401
        ACS_ActiveApplications = 2402
        ACS_URLForApplication = 2403
        DF_MaximumSearchResults = 2404
        ACS_DaysToKeepTokens = 2405
        AZDu_MapSearchRangeM = 2406
        Outlook_ShowAddin = 2407
        OpenEmailInSMWhenOpenedIn = 2408
        DaysForArchiveMailProcessResults = 2409
        SMTPServer_SysNotificationEmail = 2410
        Smtp_TimeOutQueue = 2411
        Smtp_NotEmptyPause = 2412
        SmtpNull_CheckStatusInterval = 2413
        Smtp_NumberEntriesSent = 2414
        Smtp_NumberEntriesReceived = 2415
        DN_RealLinksForUseingInEmails = 2416
        Email_CreateEmailNotificationWhenSentToExtAddForInntAndExtUsers = 2417
        Email_InternalAddressesAllowSettingForCcOrBcc = 2418
        Email_ExternalAddressesAutoSetAsCcOrBccForInternalUsers = 2419
        Email_ExternalAddressesAllowSettingForCcOrBcc = 2420
        SMTPServer_EnvelopeLinkInEMail = 2421
        Invoice_SendConfirmationForReceivedMail = 2422
        InfoInEmails_SendDNOutlook = 2423
        InfoInEmails_SendDNMobile = 2424
        ErrorExceptionEmailSendBackups = 2425
        Email_ConvertNonSupportedFilesToPDFWhenSent = 2426
        ForwardDocsToAnswer_SendWithPreviousSent = 2427
        NoteMail_AttachOriginalDocumentAsZIPFile = 2428
        LicenseService_ServiceAccount = 2429
        LicenseService_ServiceAccountPassword = 2430
        DailyMail_ShowImportAfterSorting = 2431
        DailyMail_ShowCorrespondanceAfterSorting = 2432
        LatestVersion = 2433
        UpdateVersions_UrlForAllUsers = 2434
        UrlForDownLoadTheLatestVersion = 2435
        Sign_RequreValidationOfElectronicSigning = 2436
        Sign_ShowOnlyProblemsInValidation = 2437
        Sign_ValidateDocument_WhenDocumentIsCheck_In = 2438
        SignerPDFReader_ValidationOfSignatures = 2439
        SignerPDFReader_CRLCheck = 2440
        SignerPDFReader_OCSPCheck = 2441
        SignerPDFReader_SearchPdfInCertificate = 2442
        SignerPDFReader_ValidationPeriod = 2443
        Sign_PosibilityToBeConfiguredMainSigner = 2444
        NemID_OnlyPublicServiceProvideIsAviable = 2445
        SignerPDFReader_PADESValidation = 2446
        ForceSignsInDocWhichWasPartSignedWhenItWasFirstCheckIn = 2447
        Sign_DontConvertAttachToPDF_ForEbooksIntegration = 2448
        IntegrateEDocs_RequireCVRCheck = 2449
        DK_InternationalCVROrContactNumber = 2450
        ElectronicSignatures_FirstStep = 2451
        ElectronicSignatures_SecondStep = 2452
        ElectronicSignatures_ThirdStep = 2453
        ElectronicSignatures_FourthStep = 2454
        DigitalSignatures_FirstStep = 2455
        DigitalSignatures_SecondStep = 2456
        DigitalSignatures_ThirdStep = 2457
        DigitalSignatures_SkipCreateExternalDigitalSignature = 2458
        DigitalSignatures_SkipCreateInternalDigitalSignature = 2459
        CVR_Current_RecipientSetting = 2460
        CVR_Setting_Suffix_Mode = 2461
        CVR_Setting_Suffix = 2462
        ExternalRecipientSetting = 2463
        SMTPServer_SMTPServerURL = 2464
        SMTPServer_Port = 2465
        SMTPServer_AccountIsTheSameAsLSP = 2466
        SMTPServer_UserName = 2467
        SMTPServer_Password = 2468
        Test_Email_After_Each_SMTP_Change = 2469
        i2p_UserPassword = 2470
        DNWEAuthenticationService_ApiKey = 2471
        DNWEAuthenticationService_ServerUrl = 2472
        OneDrive_RedirectUri = 2474
        MsGraph_UseAppPermissions = 2475
        NoteMail_ListOfMailBoxNotOrUsers = 2476
        ImportAllFoldersFromMainInboxOutlook = 2477
        NoteMail_APIImportMailboxes = 2478
        NoteMail_Metadata = 2479
        ExtraMetadata_NumberOfAvailableMetadatas = 2480
        NoImportOnlyAttachedFiles = 2481
        MinFileSizeForAddInfoInImportFromEmail = 2482
        SendStatus = 2483
        SendEmailReminder_IntervalDO = 2484
        SendEmailReminder_GroupToAddIn = 2485
        SendEmailReminder_GroupGetReminders = 2486
        SendEmailReminder_AddITInTask = 2487
        Notification_ExtraText = 2488
        Notification_ExtraLink = 2489
        SendForUpdatedCheckInOutDocumentStatements = 2490
        SendNotificationStatementsForReadDocuments = 2491
        NotificationService_SendTime = 2492
        SystemInfo_RecepientsOfEmails = 2493
        SystemInfo_DiskFreeSpaceStatementMBytes = 2494
        NumberDaysBackShownInWorkflowExplorer = 2495
        MobileApp_ServerAddress = 2496
        MobileApp_AllowLoginManyTime = 2497
        MobileApp_NumbersOfAttemptsBeforeLockoutFromAccount = 2498
        Caches_MaximumSizeOfCacheInMB = 2499
        DEL_Active = 2500
        MobileApp_TimeoutReloadPreview = 2501
        DNWE_ActiveAdminURL = 2502
        Folder_Window_AllowUploadEDocFiles = 2503
        LanguageToDisplay = 2504
        Onward_ActiveField = 2505
        Onward_ActiveFieldForRepresentative_DropDown = 2506
        Onward_AutoCheckOnDeadline = 2507
        Onward_ActiveFieldForRepresentative_TextBox = 2508
        Onward_AutoCheckForRepresentative_Dropdown = 2509
        Onward_AutoCheckForRepresentative_TextBox = 2510
        Onward_ActiveFieldForOutgoingDocCount = 2511
        Onward_ActiveFieldForOutgoingPastDocCount = 2512
        Onward_ActiveFieldForFreeTextCount = 2513
        Onward_ActiveFieldForIncomingDocCount = 2514
        Onward_ActiveFieldForIncomingPastDocCount = 2515
        Allow_DNWE_Basket = 2516
        DNWE_GenerateCopyOfXML = 2517
        Agenda_SystemInvite_AllowForward = 2518
        AllowAccessToMailBoxExternalUsersViaWebExAndSMS = 2519
        DNWE_Language_OtherLanguage = 2520
        DNWE_OneDrive_Sync_FolderURL = 2521
        DNWE_NS_UseShortDescriptionAllDocsToBePublished = 2522
        DNWENotificationService_SendTime = 2523
        DNWE_NS_IncludeInEmailTextShortDescriptionTitleOfDocsToBePublished = 2524
        Agenda_NotInternalParticipants_CreateArchiveCopyOnPublishAgenda = 2525
        Discussion_InternalParticipants_CreateArchiveCopyOnPublishAgenda = 2526
        PublishedAgendas_Number_DaysAfterCaseIsAutomaticArchived = 2527
        PublishedAgendas_DaysBeforeMeetingToReminderAttendee = 2528
        Discussion_NumberDaysRemains_ToSendNotificationThePollExpires = 2529
        Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated = 2530
        Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated_External = 2531
        Discussion_SendMeeting_WhenAllParticipantsHaveVoted = 2532
        Agenda_NotInternalParticipants_RemoveAccessOnPublishAgenda = 2533
        Security_SendBlockSessionAndIPEmail = 2534
        FailedAttemptsForCaptchaIsDisplayd = 2535
        MobileApp_AllowLoginsFromMoreThanOneIPAddress = 2536
        UsersSettings_FailedLoginAttemptsBeforeLockout = 2537
        UsersSettings_TimeoutInMinutesToReEnableUserAccountAfterLockout = 2538
        UsersSettings_MinutesLockedAccountVisible = 2539
        SMS_AllowLongInactivityPeriodInDNWEAttempts = 2540
        MobileApp_AllowOneClickLogin = 2541
        DNWEAuthentication_RequireEmailWhenLogin = 2542
        DNWEAuthentication_RequirePhoneWhenLogin = 2543
        DNWEAuthentication_OnDemandAskForEmailOrPhone = 2544
        DNWEAuthentication_RegisterNemID_UseWS = 2545
        LicenseService_AvailabeRecipientExternalCases = 2546
        Agenda_InternalParticipants_DefaultRole = 2547
        Agenda_InternalParticipants_MinimumRole = 2548
        Agenda_InternalParticipants_Default_EmailReminders_DaysAdvance = 2549
        Agenda_InternalParticipants_Default_SMSReminders_DaysAdvance = 2550
        Agenda_InternalParticipants_Default_AppNotifications_DaysAdvance = 2551
        Agenda_InternalParticipants_Allow_Default_CommentInCalendar = 2552
        Agenda_InternalParticipants_LocationBuilding = 2553
        Agenda_InternalParticipants_LocationRoom = 2554
        Agenda_InternalParticipants_LocationStreet = 2555
        Agenda_InternalParticipants_LocationArea = 2556
        Agenda_InternalParticipants_LocationCity = 2557
        AgendaInternal_ShowTime = 2558
        Agenda_InternalParticipants_AllowRepeats = 2559
        Agenda_InternalParticipants_AllowDeadLine = 2560
        Agenda_InternalParticipants_AllowSelectLocationAttendees = 2561
        Agenda_InternalParticipants_EnterLocationSeparateWhenAddParticipant = 2562
        Agenda_ExternalParticipants_DefaultRole = 2563
        Agenda_ExternalParticipants_MinimumRole = 2564
        Agenda_ExternalParticipants_Default_EmailReminders_DaysAdvance = 2565
        Agenda_ExternalParticipants_Default_SMSReminders_DaysAdvance = 2566
        Agenda_ExternalParticipants_Default_AppNotifications_DaysAdvance = 2567
        Agenda_ExternalParticipants_Allow_Default_CommentInCalendar = 2568
        Agenda_ExternalParticipants_LocationBuilding = 2569
        Agenda_ExternalParticipants_LocationRoom = 2570
        Agenda_ExternalParticipants_LocationStreet = 2571
        Agenda_ExternalParticipants_LocationArea = 2572
        Agenda_ExternalParticipants_LocationCity = 2573
        AgendaExternal_ShowTime = 2574
        Agenda_ExternalParticipants_AllowRepeats = 2575
        Agenda_ExternalParticipants_AllowDeadLine = 2576
        Agenda_ExternalParticipants_AllowSelectLocationAttendees = 2577
        Agenda_ExternalParticipants_EnterLocationSeparateWhenAddParticipant = 2578
        Agenda_ExternalParticipants_DefaultAddRoom = 2579
        Agenda_ExternalParticipants_LocationZipCode = 2580
        Agenda_ExternalParticipants_LocationCountry = 2581
        Agenda_Allow_Comment_In_Calendar = 2582
        Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaPoint = 2583
        Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment = 2584
        Agenda_Convert_DocsToPDF_WhenAdded_To_Discussion = 2585
        Assignment_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment = 2586
        Agenda_ParticipatingAddedToDiscussion_CreateVoteReminder = 2587
        Agenda_ParticipatingAddedToDiscussion_CreateCommentReminder = 2588
        Agenda_AddAgendaPoint_CreateTopicFollowUpReminder = 2589
        Agenda_AddPostponedTask_CreateTaskFollowUpReminder = 2590
        Agenda_TaskOwner_ShowArchivedItemsInTaskExplorer = 2591
        PublishedAgenda_SendReminder = 2592
        AutomaticSearchPanelInOfficeIsOpened = 2593
        ArchiveDB_FinishProcess = 2594
        BackupSettings_LastDateTimeBackup = 2595
        IndexComponent_CountOfIndexSearchService = 2596
        ABSettings_LastExecutionTime = 2597
        SystemService_LastDateAndTimeSystemMaintenance = 2598
        UserSetting_NumberOfViewsBeforeDetailsOpen = 2599
        ABSettings_TimeForLastUpdate = 2600
        EmailForService_LastExecution = 2601
        Error_Exception_EmailSender_LastExecution = 2602
        AutoReminder_LastTime = 2603
        CrawlerStartedAfterDBUpdate = 2604
        Discard_IndexComponent_CalculateTime = 2605
        Discard_SecretaryToDoListJob_LastTimeRan = 2606
        Discard_BatchProcessorJob_LastTimeRan = 2607
        Discard_CreateVoucherJob_LastTimeRan = 2608
        Outlook_LastTimeLogin = 2609
        UserModifyToAvoidALot = 2610
        Outlook_LastTimePassword = 2611
        SMTPServer_SSLCertificate = 2612
        SystemService_DateTimeUpdateCaughtSendEmailToAddress = 2613
        SystemService_LastExecutionTime = 2614
        SystemService_LastTimeExecutedInParallel = 2615
        SystemService_LastTimeRanError = 2616
        SystemService_LastTimeGotError = 2617
        SystemService_LastTimeCheckResourceUsage = 2618
        SystemService_IsRunning = 2619
        SystemService_ListOfSystemInfo = 2620
        SystemService_ListOfSystemError = 2621
        SystemService_OutOfDiskSpaceEmailSended = 2622
        Email_LastExecutionTime_ImportSystem_Mails = 2623
        Email_LastExecutionTime_ImportScanMail_Mails = 2624
        Geniesearch_Last_ImportDate = 2625
        Geniesearch_Imported_Contacts = 2626
        Geniesearch_Last_DeletedContactsCheckDate = 2627
        Server_InstallationGUID = 2628
        SystemService_ExceptionsEmailControlPanel = 2629
        ACS_LastDateTimeDeleteTokens = 2630
        SystemService_ExeprionForBackAsyncMethodForSaveDocumentsFiles = 2631
        DNWENotificationService_LastExecutionTime = 2632
        Agenda_External_Email_Import_EmailID = 2633
        Agenda_InternalParticipants_DefaultAddRoom = 2634
        Conversion_SkipOldMsoffice = 2635
        SystemService_BeforeSofficeEmailSend = 2636
        SystemService_LastARSMSCheck = 2637
        DeactivateUsersWhenEndDateHadPassedComplateJobLastTime = 2638
        ScanNateMail_CompanyAviationAuthorityLastExceptionSendingEmail = 2639
        LicenseService_LastDateMoreSMSAdded = 2640
        DigitalPost_DenmarkStartFromDateTime = 2641
        DigitalPost_DenmarkStartFromDateTimeOutlook = 2642
        SearchService_Indexing_LDAPUrl = 2643
        ExecutionInNextJobIsStarted = 2645
        DeviationCaseCPR = 2646
        CurrentVersionNumber = 2647
        GeneralSearch_SearchProviderIsWorking = 2648
        AllowCribis_LastDateTimeCheck = 2649
        DigitalPost_LastDateForJob = 2650
        SystemService_NextTimeExecuteDnWeServiceJob = 2651
        SystemService_NextTimeExecuteDnAPIServiceJob = 2652
        SystemService_NextTimeExecuteVPNServiceJob = 2653
        SystemService_NextTimeExecuteNoteMailServiceJob = 2654
        SystemService_NextTimeExecuteOutLookServiceJob = 2655
        SystemService_NextTimeExecuteDepositServiceJob = 2656
        SystemService_NextTimeExecutePublicAccessServiceJob = 2657
        SystemService_NextTimeExecuteInvoiceServiceJob = 2658
        SystemService_NextTimeExecuteMapJob = 2659
        SystemService_NextTimeExecuteSMSJob = 2660
        SystemService_NextTimeExecuteVisualsJob = 2661
        NemID_CheckForValidation = 2662
        Sign_NemID_NumberProcesses = 2663
        Sign_NemID_StartFromSigningSession = 2664
        ContentLayout_MinimumSizeOfContentColumn2 = 2665
        Discard_SecretaryToDoListJob_IfProcessHasNotHandled = 2666
        Discard_BatchProcessorJob_CountProcessesStartFromLastTimeRan = 2667
        Discard_BatchProcessorJob_CountProcessIteration = 2668
        Discard_Batch_Processor_Extend_Number_Of_Processes = 2669
        Discard_CreateVoucherJob_IfProcessHasNotHandled = 2670
        GUI_InstallURL_Office_Integration_FromSMDetail_UserName = 2671
        GUI_InstallURL_Office_Integration_FromDocExp_UserName = 2672
        GUI_InstallURL_Office_Integration_FromSMDetail_UserIndependent = 2673
        GUI_InstallURL_Office_Integration_FromDocExp_UserIndependent = 2674
        LicenseService_CountConcurentUsers_Invisible = 2675
        SystemService_LastExecutionChecklogTime = 2676
        ShowRelatedDocuments_Files = 2677
        LastDateTimeUpdatePackagesFromSoftwareUpdate = 2678
        ADO_PathToLogFile = 2679
        LicenseService_ConnectionString = 2681
        LicenseService_HardwareId = 2682
        NumberHtmlObjectID = 2683
        ScanNateMail_CompanyAviationAuthorityInstanceName = 2684
        DigitalPost_SynхronizedFromCVR = 2685
        Notification_EmailSettings_Port = 2691
        Notification_EmailSettings_Use_Ssl = 2692
        Email_OutlookSuggestedContact = 2693
        Email_OutlookSuggestedContactInProcessMainThread = 2694
        BoolShowAdvancedDetailsWhenCheckInDocument = 2695
        ReadOnlyAttachment = 2696
        UseResizeImage = 2697
        ImageResolution = 2698
        AutoRotateImgesInDoc4HandlerOnLoad = 2699
        AgendaAttachmentTemplate = 2700
        AgendaMinutesAttachmentTemplate = 2701
        AgendaAnnualReportTemplateId = 2702
        AgendaAttachmentToPrintTemplateId = 2703
        AgendaMinutesToPrintTemplateId = 2704
        AgendaPersonalMinuteTemplateId = 2705
        MeetingApprovalDocumentToPrint = 2706
        MeetingApprovalDocumentTemplate = 2707
        DocumentLinkGarretraTimeInMinutes = 2708
        WebSiteBaseUrl = 2709
        Document_Number_FolderName = 2710
        CompanyPortalBaseURL = 2711
        WatchFolderPath = 2712
        AddInUseFuzzySearchNew = 2713
        ABQuickSearchuseFuzzySearchNew = 2714
        OrganizationSort = 2715
        SigningLanguageId = 2716
        SigningInstallationId = 2718
        SigningAPIKey = 2719
        UserVariable_WorkflowVersion = 2720
        Settings_AdminWebServiceAddress = 2721
        Show_All_File_Statuses = 2722
    End Enum

End Namespace
