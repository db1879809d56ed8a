' Maps a SettingEnum value to an alias string through the shared function GetSettingAlias on the
' partial Values class, and keeps no state between calls. The function first asks
' IsSettingObsolete, and when that reports True it returns the enum member's own name. Otherwise a
' long Select Case returns a fixed literal for the member. Results come in three shapes: tokens
' beginning with @, plain English phrases, and the member name from ToString for members listed
' for that purpose. Several members share one alias, so an alias cannot be traced back to a single
' setting, and a non-obsolete member with no Case makes the function return Nothing.
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Fundamentals.Enums

Namespace Model.Setting

    Partial Public Class Values

        ''' <summary>
        ''' Returns the alias for one setting, computed fresh on each call from the argument and
        ''' from IsSettingObsolete; nothing is cached. There are three possible outcomes: the
        ''' member's enum name, a literal chosen by the Select below, or Nothing. Nothing comes back
        ''' when a non-obsolete member matches no Case, because a VB function that reaches End
        ''' Function without a Return yields the default value of String. Calling a String method on
        ''' that result throws NullReferenceException. A new SettingEnum member therefore needs its
        ''' own Case here, unless it is obsolete, to get a usable alias.
        ''' </summary>
        Public Shared Function GetSettingAlias(setting As SettingEnum) As String
            ' The obsolete check runs before the Select, so it wins over any Case below. An
            ' obsolete member returns its enum name even if a Case further down gives it a
            ' literal. For example, if IsSettingObsolete returned True for
            ' Notification_Smtp_Server, the call would yield "Notification_Smtp_Server" instead of
            ' "@Setting_Smtp_Server". Moving this check after the Select would change the result
            ' for every obsolete member that also has a Case.
            If IsSettingObsolete(setting) Then
                ' ToString on a declared enum member gives the member name exactly as declared.
                ' Renaming a member in SettingEnum therefore changes what this branch returns for
                ' it, while the literal Cases below stay as written.
                Return setting.ToString()
            Else
                ' Select Case tests the Cases in order and runs only the first match; VB never
                ' falls through from one Case into the next. A member placed under two Cases would
                ' get the alias of the earlier one and never reach the later one. Apart from the
                ' ToString Cases, each alias is a literal typed into its Case, so nothing keeps it
                ' in step with the member name.
                Select Case setting
                    ' These nine members share one Case and return their own enum names, the same
                    ' result the obsolete branch gives. Because they are listed here, they get
                    ' their name as alias even when IsSettingObsolete reports them as current. To
                    ' give another member this name-as-alias result, add it to this comma list
                    ' instead of writing a separate Case.
                    Case SettingEnum.DNWE_YearFolderFormat,
                         SettingEnum.Zip_NumberOfFoldersUntilZip,
                         SettingEnum.General_MaxTimeBackup,
                         SettingEnum.General_MaxLogsEntries,
                         SettingEnum.HasActiveCases_IsDigitalMailOld,
                         SettingEnum.DocumentHash,
                         SettingEnum.DefaultUserPassword,
                         SettingEnum.UseDefaultUserPassword,
                         SettingEnum.DNWE_Volumes
                        ' The result here comes from ToString rather than from a literal, so
                        ' renaming any of the nine members above changes its alias. Renames do not
                        ' affect the literal Cases that follow.
                        Return setting.ToString()
                    ' The five SMTP members map to @Setting_Smtp_ tokens whose ending matches the
                    ' part of the member name after Notification_Smtp_. For example,
                    ' Notification_Smtp_MailFrom gives "@Setting_Smtp_MailFrom". The password
                    ' token from this group is also returned for FTPPassword further down, so two
                    ' different settings produce the same string.
                    Case SettingEnum.Notification_Smtp_UserName
                        Return "@Setting_Smtp_UserName"
                    Case SettingEnum.Notification_Smtp_Password
                        Return "@Setting_Smtp_Password"
                    Case SettingEnum.Notification_Smtp_Server
                        Return "@Setting_Smtp_Server"
                    Case SettingEnum.Notification_Smtp_MailFrom
                        Return "@Setting_Smtp_MailFrom"
                    Case SettingEnum.Notification_Smtp_NameFrom
                        Return "@Setting_Smtp_NameFrom"
                    ' Both the singular @Setting_ and the plural @Settings_ prefixes occur
                    ' throughout this list, often in neighbouring Cases. When adding a Case, copy
                    ' the exact prefix from the intended literal rather than inferring it from the
                    ' Cases around it.
                    Case SettingEnum.CheckVersion_Database
                        Return "@Setting_CheckVersion_Database"
                    ' The Notification_Email_ group returns each member name prefixed with @,
                    ' character for character. That includes the lower-case spelling of
                    ' Notification_Email_assignedtaskcompleted_checkdef. Because these are
                    ' literals, they match the member names only until a member is renamed; a
                    ' rename leaves the token unchanged.
                    Case SettingEnum.Notification_Email_ReminderAssignedToMe
                        Return "@Notification_Email_ReminderAssignedToMe"
                    Case SettingEnum.Notification_Email_ReminderAssignedByMe
                        Return "@Notification_Email_ReminderAssignedByMe"
                    Case SettingEnum.Notification_Email_ReminderPrivateTask
                        Return "@Notification_Email_ReminderPrivateTask"
                    Case SettingEnum.Notification_Email_StatusInterval
                        Return "@Notification_Email_StatusInterval"
                    Case SettingEnum.Notification_Email_AssignedTaskCompleted
                        Return "@Notification_Email_AssignedTaskCompleted"
                    Case SettingEnum.Notification_Email_assignedtaskcompleted_checkdef
                        Return "@Notification_Email_assignedtaskcompleted_checkdef"
                    Case SettingEnum.Notification_Email_TaskAssigned_CheckBoxDefault
                        Return "@Notification_Email_TaskAssigned_CheckBoxDefault"
                    Case SettingEnum.Notification_Email_StatusChanged_CheckBoxDefault
                        Return "@Notification_Email_StatusChanged_CheckBoxDefault"
                    ' From here on, most tokens stop echoing the member names. For example,
                    ' Document_opendocumentviaDoubleclick returns "@Setting_DoubleClickDocument"
                    ' and Template_startnumberAssociatedProject returns "@Template_Numberseries".
                    ' To find a member's alias you have to read its Case; the name does not
                    ' predict it.
                    Case SettingEnum.Document_opendocumentviaDoubleclick
                        Return "@Setting_DoubleClickDocument"
                    ' Not every alias starts with @: Setting_LabelViewTime returns the plain
                    ' phrase "Last edited labels in DB". The function treats both shapes alike and
                    ' applies no marker of its own, so the leading @ is the only visible
                    ' difference between a token and a phrase in the returned string.
                    Case SettingEnum.Setting_LabelViewTime
                        Return "Last edited labels in DB"
                    Case SettingEnum.Template_startnumberAssociatedProject
                        Return "@Template_Numberseries"
                    Case SettingEnum.Document_ViewDraft
                        Return "@Document_Title_ViewDraft"
                    Case SettingEnum.Document_ViewNewVersion
                        Return "@Document_Title_ViewPublished"
                    ' Within a few consecutive Cases the token prefix switches between @Settings_,
                    ' @Document_ and @General_. The prefix is part of each literal and is not tied
                    ' to the member's name or to its position in the list.
                    Case SettingEnum.Documentlockfeedbackmoduleinformation
                        Return "@Settings_DocumentUnderEdit"
                    Case SettingEnum.PredefinedDocumenttype
                        Return "@Document_DefaultDocumentType"
                    Case SettingEnum.DefaultDocumenttypeArchivedEmails
                        Return "@General_DefaultDocTypeForArchivedEmails"
                    Case SettingEnum.Document_CloseDocument
                        Return "@Document_AfterUploadAction"
                    ' Setting_LabelViewTimeImportXML returns a plain phrase, as its sibling
                    ' Setting_LabelViewTime does. The two phrases are different strings, so these
                    ' two settings do not share an alias.
                    Case SettingEnum.Setting_LabelViewTimeImportXML
                        Return "Last synchronized label.xml file"
                    Case SettingEnum.Document_DontOpenunknownextensionsinadocumentviewer
                        Return "@Document_ShowUnknownExtensioInExplorer"
                    ' Tokens may keep underscores and mixed case inside them, as in
                    ' "@General_MRU_On_Page". The function returns each literal as it is, with no
                    ' trimming, case folding or other normalisation.
                    Case SettingEnum.MRU_Number_PageView
                        Return "@General_MRU_On_Page"
                    Case SettingEnum.DefaultLanguage
                        Return "@General_Language"
                    Case SettingEnum.DefaultTemplateDesign
                        Return "@Settings_DefaultTemplateDesign"
                    Case SettingEnum.EncryptedLicenseCode
                        Return "@Settings_EncryptedLicenseCode"
                    Case SettingEnum.Document_ShowStatusBar
                        Return "@Setting_ShowStatusBar"
                    Case SettingEnum.FileProperties_FielViewInformation
                        Return "@Settings_FielViewInformation"
                    Case SettingEnum.Document_ShowRelatedFiles
                        Return "@Settings_ShowRelatedFiles"
                    ' This token begins "@settings_" in lower case, while neighbouring tokens use
                    ' "@Settings_". The returned casing is exactly the casing of the literal;
                    ' nothing in this function adjusts it.
                    Case SettingEnum.Document_viewexporteddocument
                        Return "@settings_viewexporteddocument"
                    Case SettingEnum.Document_opendocumentviaShortcut
                        Return "@Settings_ViewDocViaShortCut"
                    ' The four Rights_Search members here, plus Rights_SearchFileFolders further
                    ' down, map to tokens under the prefix @SettingsSearch_. That prefix has no
                    ' underscore between Settings and Search, so these tokens never begin with the
                    ' @Settings_ prefix used elsewhere.
                    Case SettingEnum.Rights_SearchPrivateMessages
                        Return "@SettingsSearch_SettingsSearchUser"
                    Case SettingEnum.Rights_SearchPrivateManagedContacts
                        Return "@SettingsSearch_SettingsSearchContact"
                    Case SettingEnum.Rights_SearchFiles
                        Return "@SettingsSearch_SettingsForFile"
                    Case SettingEnum.Rights_SearchDocuments
                        Return "@SettingsSearch_SettingsDocument"
                    ' DNWE_Externalurl and DNWE_Externalurl1 are separate members in separate
                    ' Cases with unrelated tokens; the second appears much further down. A
                    ' trailing digit on a member name does not put the two in the same Case.
                    Case SettingEnum.DNWE_Externalurl
                        Return "@Settings_PathTodtSearchIndex"
                    Case SettingEnum.Document_OpenStartpage
                        Return "@Settings_ClickDocumentStartPage"
                    ' RoleTemplateCreationcheckbox maps to
                    ' "@Settings_CheckPermissionsForTemplate". Rolecreationcheckbox, which appears
                    ' much later, maps to the similarly worded
                    ' "@Settings_CheckPermissionsForDocumentType". The two Cases are far apart in
                    ' the Select, so a change to one wording has to be repeated at the other by
                    ' hand if the pair is meant to stay parallel.
                    Case SettingEnum.RoleTemplateCreationcheckbox
                        Return "@Settings_CheckPermissionsForTemplate"
                    Case SettingEnum.SynchronizeSetting
                        Return "@Settings_EditSynchronizedProjects"
                    Case SettingEnum.NumberSeriesList
                        Return "@MailList_NumberSeries"
                    Case SettingEnum.Templates_SearchbehaviorIfElse
                        Return "@Settings_SearchBehaviorInIfElseActivity"
                    Case SettingEnum.Contact_AllowEditSynchronized
                        Return "@Settings_EditSynchronizedContacts"
                    Case SettingEnum.Company_PositionFirstRole
                        Return "@Settings_DirectionCompaniesLinks"
                    Case SettingEnum.Document_createddateimportfromoutlook
                        Return "@Settings_DocumentImportCreationDateFromOutlook"
                    Case SettingEnum.CreatedDateAndTimeForImportedDocuments
                        Return "@Settings_CreatedDateAndTimeForImportedDocuments"
                    Case SettingEnum.CheckProjectTypePermissions
                        Return "@Settings_CheckProjectTypePermissions"
                    Case SettingEnum.Rights_SearchFileFolders
                        Return "@SettingsSearch_SettingsSearchFileFolder"
                    Case SettingEnum.Free_textSearch_position
                        Return "@Settings_FreeTextPosition"
                    Case SettingEnum.DNWE_Expiretime
                        Return "@Settings_SaveLogInDays"
                    Case SettingEnum.Document_ReadtheTitleInFileHead
                        Return "@Settings_FillTitleFieldWhenCreatingDocuments"
                    ' Setting_IconViewTime returns another "Last edited ..." phrase, like the
                    ' label member above. The phrases share their opening words but differ after
                    ' them, so each is a distinct string, and code that compares them must use the
                    ' full text.
                    Case SettingEnum.Setting_IconViewTime
                        Return "Last edited icons in DB"
                    Case SettingEnum.Keep_selected_folder
                        Return "@General_RememberCurrentFolder"
                    Case SettingEnum.Notes_ShowExpanded
                        Return "@note_shownotesexpanded"
                    Case SettingEnum.Number_of_EmployeesCompany
                        Return "@Settings_ItemsAmount"
                    Case SettingEnum.Republish_DocumentWhenNewVersion
                        Return "@Settings_RepublishWhenNewVersionCheckedIn"
                    Case SettingEnum.DNWE_EnablePermission
                        Return "@Settings_UsePermissionType"
                    ' Summation_DisablePDFConversion returns an @Setting_ token, while the very
                    ' next member, DisableMergeOverSize, returns a plain phrase with similar
                    ' wording. The two shapes sit side by side and are not merged into one form.
                    Case SettingEnum.Summation_DisablePDFConversion
                        Return "@Setting_DisableMergeForExcelDocuments"
                    ' The phrase returned here contains a literal run of three dots followed by a
                    ' unit abbreviation. The function inserts nothing into it, so the caller
                    ' receives the string exactly as written.
                    Case SettingEnum.DisableMergeOverSize
                        Return "Disable merge for Excel documents that exceed ... Mbs"
                    Case SettingEnum.Opendnolink
                        Return "@Settings_OpenDNOLink"
                    ' The two clipboard members get separate tokens that differ only by a trailing
                    ' Email. If either literal is edited, keep the two distinct, otherwise both
                    ' settings would return the same alias.
                    Case SettingEnum.EmptyDocumentClipboardAtGartaNiaExit
                        Return "@Setting_EmptyDocumentClipboard"
                    Case SettingEnum.EmptyDocumentClipboardOnEmailSendFromClipboard
                        Return "@Setting_EmptyDocumentClipboardEmail"
                    Case SettingEnum.DNWE_MakePDF
                        Return "@Settings_UsePDFForWordDocuments"
                    Case SettingEnum.GenerallyConvertPowerpointDocumentsToPDF
                        Return "@General_UsePDFForPowerPointDocuments"
                    Case SettingEnum.DontMergeFieldListwiththename
                        Return "@Setting_RemoveExclusionEntries"
                    Case SettingEnum.LastChangedDateUPdateIfcreateFromEmail
                        Return "@Setting_LastEditedDateForImportedDocuments"
                    Case SettingEnum.SaveUsersessions
                        Return "@Settings_SaveUsersSorting"
                    ' Single Cases that return setting.ToString(), like this one, behave exactly
                    ' like the shared group at the top of the Select. They are scattered through
                    ' the list rather than gathered there. Searching the file for ToString finds
                    ' every member whose alias depends on its declared name.
                    Case SettingEnum.WorlflowmailheaderClosed_rejedted_rejection
                        Return setting.ToString()
                    ' Search_UsePermissionCheckWhileSearching and ADSetupLastSynchronizeTime
                    ' return plain phrases in the middle of a run of @ tokens. A member's position
                    ' in the Select has no bearing on which shape its alias takes.
                    Case SettingEnum.Search_UsePermissionCheckWhileSearching
                        Return "Check permissions when searching"
                    Case SettingEnum.ADSetupLastSynchronizeTime
                        Return "Last synchronized AD"
                    ' The Overwrite and Read members differ in token prefix, @Permissions_ against
                    ' @General_, although their names differ only in the last word.
                    ' Permissions_ChooseExtendedRead goes back to @Permissions_. Each prefix is
                    ' copied from its own literal; no rule shared by the three members sets it.
                    Case SettingEnum.Allow_useofpermissionextendedOverwrite
                        Return "@Permissions_UseExtendedOverwrite"
                    Case SettingEnum.Allow_useofpermissionextendedRead
                        Return "@General_UseExtendedRead"
                    Case SettingEnum.Permissions_ChooseExtendedRead
                        Return "@Permissions_MandatoryChooseExtendedRead"
                    Case SettingEnum.Explorer_ShowParentFileControlInExplorer
                        Return "@General_ShowParentFileControlInExplorer"
                    Case SettingEnum.Template_PreviewPane
                        Return "@Template_PreviewPane"
                    Case SettingEnum.General_ExplorerView
                        Return "@General_ExplorerView"
                    Case SettingEnum.FreeText_DateYear
                        Return "@Settings_FreeTextForDateInputs"
                    ' LinkHomeDirectory returns "@Settings_WeekNumberingRule", while
                    ' LinkHomeDirectorySettingTitle, in the next Case, returns its own enum name.
                    ' The two are independent Cases, and changing one leaves the other's result as
                    ' it was.
                    Case SettingEnum.LinkHomeDirectory
                        Return "@Settings_WeekNumberingRule"
                    Case SettingEnum.LinkHomeDirectorySettingTitle
                        Return setting.ToString()
                    Case SettingEnum.GoogeMapsUrl
                        Return "@Settings_GoogleMapsURL"
                    Case SettingEnum.DNWE_Externalurl1
                        Return "@General_DNWEurl"
                    Case SettingEnum.CustomerGartaNiaURL
                        Return "Temporary license service URL"
                    Case SettingEnum.HomeDirectoryNumber
                        Return "@General_HomeDirectory"
                    Case SettingEnum.Key_OpenerIni
                        Return "@Settings_HotkeysSettings"
                    ' Several plain phrases in this part of the list, such as "Root folder" here
                    ' and "Log merge" below, share no words with their member names. The Case is
                    ' the only place that ties such a phrase to its setting.
                    Case SettingEnum.WindowsUserAccountSystemSettingName
                        Return "Root folder"
                    Case SettingEnum.WorflowTypeDefaultCheckIn
                        Return "@Settings_DefaultOptionCheckIn"
                    Case SettingEnum.DNWE_CheckPerformance
                        Return "Log merge"
                    Case SettingEnum.Rolecreationcheckbox
                        Return "@Settings_CheckPermissionsForDocumentType"
                    ' The four timeout members here return plain phrases instead of @ tokens, and
                    ' each is returned verbatim. For example, Timeout_WebService yields "Web
                    ' service timeout" and HeavySqltimeout yields "Heavy SQL command timeout".
                    Case SettingEnum.Timeout_WebService
                        Return "Web service timeout"
                    Case SettingEnum.WebserviceTimeout2
                        Return "Web service decuple timeout"
                    Case SettingEnum.HeavySqltimeout
                        Return "Heavy SQL command timeout"
                    Case SettingEnum.ExtendedtimeoutForDtSearchSP
                        Return "DtSearch SP timeout"
                    ' Login_SessionTimeout returns an @General_ token, while the timeout members
                    ' just above return plain phrases. Ending a member name with Timeout therefore
                    ' does not decide the alias shape.
                    Case SettingEnum.Login_SessionTimeout
                        Return "@General_ExpireTime"
                    Case SettingEnum.DNWE_Login_AutoLogin
                        Return "@General_LogonOnRestart"
                    Case SettingEnum.SendExceptions
                        Return "Send exceptions"
                    ' DNWE_ADTree, DNWE_ARTree, DNWE_Protree and DNWE_Filetree each get their own
                    ' token, split between @Settings_ and @General_ prefixes. The four results are
                    ' all different, so these settings stay distinguishable by alias.
                    Case SettingEnum.DNWE_ADTree
                        Return "@Settings_DepartmentView"
                    Case SettingEnum.DNWE_ARTree
                        Return "@Settings_ArchiveCabinetView"
                    Case SettingEnum.DNWE_Protree
                        Return "@General_ProjectView"
                    Case SettingEnum.DNWE_Filetree
                        Return "@General_DocumentFolderView"
                    Case SettingEnum.DisableMergeAttributFromFileCabinet
                        Return "Merge data only from MSOP"
                    Case SettingEnum.DeleteLogFileData
                        Return "Last log entries delete"
                    ' This member name ends in an underscore, and the underscore is part of the
                    ' declared identifier. The Case has to spell it exactly; otherwise the name
                    ' would not resolve against SettingEnum and the code would not compile.
                    Case SettingEnum.Document_CreatenewdocumentbasedonEmailwitha_
                        Return "@General_DefaultDocTypeForEmailAttachments"
                    ' LastEditedTimeForArchivedEmails, DefineTimeForArchivedEmails and
                    ' DefineTimeForImportedDocuments each get their own @Settings_ token. The two
                    ' Define members map to tokens that contain Published rather than Define, so
                    ' searching the tokens for the member wording will not find them.
                    Case SettingEnum.LastEditedTimeForArchivedEmails
                        Return "@Settings_LastEditedTimeForArchivedEmails"
                    Case SettingEnum.DefineTimeForArchivedEmails
                        Return "@Settings_PublishedTimeForArchivedEmails"
                    Case SettingEnum.DefineTimeForImportedDocuments
                        Return "@Settings_PublishedTimeForImportedDocuments"
                    Case SettingEnum.Contacts_IncludeinheritedcontactsinSearch
                        Return "@General_CheckDisabledContacts"
                    Case SettingEnum.General_RelatedProjectsInAB
                        Return "@General_RelatedProjectsAndDocumentsInABView"
                    Case SettingEnum.Document_AlllowDeleteExternallPublishedDocument
                        Return "@General_AllowDeleteExternallyPublishedDocument"
                    Case SettingEnum.SizeReductionAgent
                        Return "@General_OptimizePicturesBeforeUpload"
                    Case SettingEnum.SizeReductionSize
                        Return "@General_OptimizedPictureSize"
                    Case SettingEnum.DNWE_Login_Showconfirmation
                        Return "@General_ShowConfirmationExit"
                    Case SettingEnum.Documentlist_OpenRelateddocument
                        Return "@General_ShowRelatedDocument"
                    Case SettingEnum.ConvertMSGtoMHTML
                        Return "@General_ConvertMSGToMHTML"
                    Case SettingEnum.User_UseCitrix
                        Return "@General_ADSetupWinsHD"
                    Case SettingEnum.NetViewerCommand
                        Return "NetViewer command start"
                    Case SettingEnum.DisableADmapping
                        Return "Enable AD fields mapping"
                    Case SettingEnum.SendNotification
                        Return "@General_NotificationSendTime"
                    ' CustomMenuGartaNia and CustomContextMenu_File, which are far apart in the
                    ' list, return parallel phrases: one ends "document context menu" and the
                    ' other "file context menu". Editing one phrase leaves the other unchanged.
                    Case SettingEnum.CustomMenuGartaNia
                        Return "Custom document context menu"
                    Case SettingEnum.Notification_SendRemindersForOverdueTasks
                        Return "@General_SendRemindersForOverdueTasks"
                    Case SettingEnum.NotifyAboutNewFeatures
                        Return "@General_NotifyAboutNewFeatures"
                    Case SettingEnum.AutorotateImagesWhileUploading
                        Return "@General_RotateWhileUploading"
                    ' The seven Web_FontStyleName members map to @DNWE_FontStyleName followed by
                    ' the member's last part without its underscore. For example,
                    ' Web_FontStyleName_H3 gives "@DNWE_FontStyleNameH3" and
                    ' Web_FontStyleName_Body gives "@DNWE_FontStyleNameBody".
                    Case SettingEnum.Web_FontStyleName_Body
                        Return "@DNWE_FontStyleNameBody"
                    Case SettingEnum.Web_FontStyleName_H1
                        Return "@DNWE_FontStyleNameH1"
                    Case SettingEnum.Web_FontStyleName_H2
                        Return "@DNWE_FontStyleNameH2"
                    Case SettingEnum.Web_FontStyleName_H3
                        Return "@DNWE_FontStyleNameH3"
                    Case SettingEnum.Web_FontStyleName_H4
                        Return "@DNWE_FontStyleNameH4"
                    Case SettingEnum.Web_FontStyleName_H5
                        Return "@DNWE_FontStyleNameH5"
                    Case SettingEnum.Web_FontStyleName_H6
                        Return "@DNWE_FontStyleNameH6"
                    ' Members with a Web_ prefix and members with a DNWE_ prefix both map to
                    ' @DNWE_ tokens here, so the token prefix does not follow the member prefix.
                    ' DNWE_DefaultPageTemplate returns a token containing Zone rather than Page.
                    Case SettingEnum.Web_DefaultMasterPage
                        Return "@DNWE_DefaultMasterPage"
                    Case SettingEnum.DNWE_DefaultPageTemplate
                        Return "@DNWE_DefaultZoneTemplate"
                    Case SettingEnum.DataViewer_NumberofDocumentstoGenerate
                        Return "@General_AllowCreatingDocumentRegistrations"
                    Case SettingEnum.Discardedittems_MoveItem
                        Return "@General_RemoveFromDiscardinBinAfter"
                    Case SettingEnum.GetTopRecords
                        Return "@General_GetTopRecords"
                    Case SettingEnum.AddressBookView
                        Return "@General_AddressBookView"
                    Case SettingEnum.Indent_char
                        Return "@General_Indent"
                    ' The token "@General_ContactNamePattern" returned here is the start of the
                    ' token returned later for Contact_Name_Pattern_In_Picker_Search. The two
                    ' strings are still different, so an exact comparison tells them apart,
                    ' whereas a StartsWith test on this token would match both.
                    Case SettingEnum.DNWE_DefaultSubFolders
                        Return "@General_ContactNamePattern"
                    Case SettingEnum.DocumentRegistration_DefaultDocumentType
                        Return "@General_DefaultDocTypeForRegistrations"
                    Case SettingEnum.DNWE_DefaultStylesheet
                        Return "@DNWE_DefaultStylesheet"
                    Case SettingEnum.HealthCareAccessControl
                        Return "@Settings_ACSettings"
                    Case SettingEnum.EasywriterButtonLabel
                        Return "@WelcomeLetterButton"
                    Case SettingEnum.EnableSuggestedContactsSave
                        Return "Enable suggested contacts save"
                    Case SettingEnum.RunSuggestedContactsSaveInMainThread
                        Return "Run suggested contacts save in main thread"
                    Case SettingEnum.Implicit_Document_Shortcut_Permissions
                        Return "@Settings_ImplicitDocShortcutPermissions"
                    Case SettingEnum.EnableFeaturesPlugin
                        Return "@Settings_EnableOutlookFeatures"
                    Case SettingEnum.DoNotExcludeCountryNameFromAddresses
                        Return "@Settings_ExcludeCountryFromAddresses"
                    Case SettingEnum.CPR_validation
                        Return "@General_CPRValidation"
                    Case SettingEnum.EnableInvoicesLoginCheck
                        Return "@Invoices_URLLoginEnabled"
                    Case SettingEnum.InvoicesLoginCheckTimeout
                        Return "@Invoices_SingleSignOnURL"
                    Case SettingEnum.Metaform_AllowWebForms
                        Return "Allow web metaforms"
                    Case SettingEnum.ForceMD5Check
                        Return "Force MD5 check"
                    Case SettingEnum.Email_CollapseMatchingFilesFolderDefault
                        Return "@Setting_CollapseMatchingFilesFolder"
                    Case SettingEnum.CustomContextMenu_File
                        Return "Custom file context menu"
                    Case SettingEnum.AttachmentBehaviour
                        Return "@Setting_AttachmentBehaviour"
                    Case SettingEnum.MobileDocumentSorting
                        Return "@Setting_MobileDocumentSorting"
                    Case SettingEnum.Related_role_for_responsible
                        Return "@Setting_RelatedRoleForResponsible"
                    Case SettingEnum.CopyDocumentContactsPartsToParent
                        Return "@General_CopyDocumentContactsToParent"
                    Case SettingEnum.DefaultDocTypeDailyReports
                        Return "@Setting_DefaultDocTypeForDailyMail"
                    Case SettingEnum.CopyDocumentUsersPartsToParent
                        Return "@General_CopyDocumentUsersToParent"
                    Case SettingEnum.CopyDocumentGroupsPartsToParent
                        Return "@General_CopyDocumentGroupsToParent"
                    ' A few tokens, such as those beginning @SKI_ here, use prefixes found in only
                    ' a handful of Cases. The function gives them no special handling; they are
                    ' returned like any other literal.
                    Case SettingEnum.ManualRetrievalServiceURL
                        Return "@SKI_CFRServiceURL"
                    Case SettingEnum.PublishFTPEncoding
                        Return "@SKI_PublishToFtpEncoding"
                    Case SettingEnum.LastPlace_Colour
                        Return "@Setting_LastArchivedLocationColour"
                    Case SettingEnum.HideLogo
                        Return "@Setting_CustomizeGartaNiaHeader"
                    Case SettingEnum.MergeWithPDFCodebehindDebugInfoToTXT
                        Return "Show merge debug info"
                    Case SettingEnum.CreateShortcutsOutlook
                        Return "@Setting_CreateShortcutsOutlook"
                    Case SettingEnum.MaskinportenClientID
                        Return "@General_CVRServiceLogin"
                    Case SettingEnum.MaskinportenClientSecret
                        Return "@General_CVRServicePassword"
                    Case SettingEnum.TestURLForMaskinporten
                        Return "@Settings_SOAPServicesURL"
                    Case SettingEnum.ClientLoginMethod
                        Return "@Settings_ClientLoginMethod"
                    Case SettingEnum.MaskinportenClientCertificateStoreName
                        Return "@Settings_CertificateStoreName"
                    Case SettingEnum.MaskinportenClientCertificateStoreLocation
                        Return "@Settings_CertificateStoreLocation"
                    Case SettingEnum.MaskinportenClientCertificateThumbprint
                        Return "@Settings_CertificateThumbprint"
                    Case SettingEnum.SystemIdenficator
                        Return "@Settings_SystemIdenficator"
                    Case SettingEnum.ChangeStatusForDigitalMail
                        Return "@Settings_ChangeDocStatusForDigitalMail"
                    Case SettingEnum.TimeSearch_EnabledAutocomplete
                        Return "@Setting_EnableAutocompleteInSearch"
                    Case SettingEnum.DNWE_ToolbarShow
                        Return "@Setting_ShowToolbar"
                    ' The three title-expression members map to tokens ending in TitlePattern,
                    ' each under its own prefix: @MailRoom_ for the first and @DigitalMail_ for
                    ' the other two. The member names end in Expression, while the tokens end in
                    ' Pattern.
                    Case SettingEnum.MailRoomTitleExpression
                        Return "@MailRoom_DocumentTitlePattern"
                    Case SettingEnum.DigitalMailMessageDocumentTitleExpression
                        Return "@DigitalMail_MessageTitlePattern"
                    Case SettingEnum.DigitalMailAttachmentDocumentTitleExpression
                        Return "@DigitalMail_AttachmentTitlePattern"
                    Case SettingEnum.UniqueNumberPerProject
                        Return "@Settings_DocUniquePerFolder"
                    ' The internal agenda members map to @Agenda_Internal tokens, and the external
                    ' group further down mirrors them one for one with @Agenda_External. For
                    ' example, InternalDateFormat gives "@Agenda_InternalDateFormat" and
                    ' ExternalDateFormat gives "@Agenda_ExternalDateFormat". Some members carry an
                    ' Agenda_Template_ prefix and others do not, but the tokens drop it in both
                    ' cases, so the member prefix does not predict the token.
                    Case SettingEnum.Agenda_Template_InternalTemplateAgenda
                        Return "@Agenda_InternalTemplateAgenda"
                    Case SettingEnum.Agenda_Template_InternalTemplateAgendaItem
                        Return "@Agenda_InternalTemplateAgendaItem"
                    Case SettingEnum.Agenda_Template_InternalTemplateDecision
                        Return "@Agenda_InternalTemplateDecision"
                    Case SettingEnum.InternalOutBoxTemplate
                        Return "@Agenda_InternalTemplateOutbox"
                    ' InputTemplate sits among the internal agenda members, but its token has no
                    ' Internal part, and the external group has no counterpart Case for it.
                    Case SettingEnum.InputTemplate
                        Return "@Agenda_TemplateDecisionInput"
                    Case SettingEnum.InternalFormatLanguage
                        Return "@Agenda_InternalFormatLanguage"
                    Case SettingEnum.InternalWeekDayFormat
                        Return "@Agenda_InternalWeekDayFormat"
                    Case SettingEnum.InternalDateFormat
                        Return "@Agenda_InternalDateFormat"
                    Case SettingEnum.InternalHoursFormat
                        Return "@Agenda_InternalHoursFormat"
                    Case SettingEnum.Agenda_Template_InternalAgendaLabel
                        Return "@Agenda_InternalAgendaLabel"
                    Case SettingEnum.InternalMinutesLabel
                        Return "@Agenda_InternalMinutesLabel"
                    Case SettingEnum.Agenda_Template_InternalAgendaSupplementLabel
                        Return "@Agenda_InternalAgendaSupplementLabel"
                    Case SettingEnum.InternalDecisionLabel
                        Return "@Agenda_InternalDecisionLabel"
                    Case SettingEnum.InternalOpenLabel
                        Return "@Agenda_InternalOpenLabel"
                    Case SettingEnum.InternalClosedLabel
                        Return "@Agenda_InternalClosedLabel"
                    Case SettingEnum.Agenda_Template_InternalDoubleClosedLabel
                        Return "@Agenda_InternalDoubleClosedLabel"
                    ' The external group lists its members in the same order as the internal
                    ' group, which makes a missing or mismatched pair easy to spot by reading the
                    ' two groups side by side. The outbox pair breaks the naming slightly:
                    ' ExternalOutBoxTemplate gives "@Agenda_ExternalTemplateOutbox".
                    Case SettingEnum.Agenda_Template_ExternalTemplateAgenda
                        Return "@Agenda_ExternalTemplateAgenda"
                    Case SettingEnum.Agenda_Template_ExternalTemplateAgendaItem
                        Return "@Agenda_ExternalTemplateAgendaItem"
                    Case SettingEnum.Agenda_Template_ExternalTemplateDecision
                        Return "@Agenda_ExternalTemplateDecision"
                    Case SettingEnum.ExternalOutBoxTemplate
                        Return "@Agenda_ExternalTemplateOutbox"
                    Case SettingEnum.ExternalFormatLanguage
                        Return "@Agenda_ExternalFormatLanguage"
                    Case SettingEnum.ExternalWeekDayFormat
                        Return "@Agenda_ExternalWeekDayFormat"
                    Case SettingEnum.ExternalDateFormat
                        Return "@Agenda_ExternalDateFormat"
                    Case SettingEnum.ExternalHoursFormat
                        Return "@Agenda_ExternalHoursFormat"
                    Case SettingEnum.Agenda_Template_ExternalAgendaLabel
                        Return "@Agenda_ExternalAgendaLabel"
                    Case SettingEnum.ExternalMinutesLabel
                        Return "@Agenda_ExternalMinutesLabel"
                    Case SettingEnum.Agenda_Template_ExternalAgendaSupplementLabel
                        Return "@Agenda_ExternalAgendaSupplementLabel"
                    Case SettingEnum.ExternalDecisionLabel
                        Return "@Agenda_ExternalDecisionLabel"
                    Case SettingEnum.ExternalOpenLabel
                        Return "@Agenda_ExternalOpenLabel"
                    Case SettingEnum.ExternalClosedLabel
                        Return "@Agenda_ExternalClosedLabel"
                    Case SettingEnum.Agenda_Template_ExternalDoubleClosedLabel
                        Return "@Agenda_ExternalDoubleClosedLabel"
                    ' The four Subscription members map to @Settings_ tokens that reword the
                    ' member names. For example, Subscription_EnableOnSingleThreads gives
                    ' "@Settings_EnableSubscriptionOnSingleThreads". The token for
                    ' Subscription_NottifyOnlyOnceSameSubscription is spelled Notify, so these
                    ' tokens are not mechanical copies of the names.
                    Case SettingEnum.Subscription_EnableOnCompleteDebates
                        Return "@Settings_EnableSubscriptionOnCompleteDebates"
                    Case SettingEnum.Subscription_EnableOnSingleThreads
                        Return "@Settings_EnableSubscriptionOnSingleThreads"
                    Case SettingEnum.Subscription_AskUserSubscribeWhenContributes
                        Return "@Settings_AskUserSubscribeWhenContributes"
                    Case SettingEnum.Subscription_NottifyOnlyOnceSameSubscription
                        Return "@Settings_NotifyOnlyOnceSameSubscription"
                    Case SettingEnum.DNWE_NotificationService_EnableNotificationsOnPublishedDocuments
                        Return "@DNWE_EnableNotificationsOnPublishedDocuments"
                    ' The notification templates for creating and for editing documents return
                    ' tokens of the same shape under different prefixes, @DNWE_ and @Settings_.
                    ' Code that selects aliases by one prefix would therefore find only one of the
                    ' pair.
                    Case SettingEnum.NotificationTemplateForCreatingDocuments
                        Return "@DNWE_TemplateForCreatingDocNotifications"
                    Case SettingEnum.GartaNiaExternalURL
                        Return "@Settings_DNWEExternalURL"
                    Case SettingEnum.NotificationTemplateForEditingDocuments
                        Return "@Settings_TemplateForEditingDocNotifications"
                    Case SettingEnum.IncludeUserGroupsIndexes
                        Return "Add user groups to permission query when searching"
                    Case SettingEnum.GartaNiaStandalone_IncludeUserGroupsIndexes
                        Return "Use xfilter for permission query when searching"
                    ' WorkWithPDFFiles_as_NewVersion, XPathPermissionQuery and
                    ' DataViewerRootFolderForImportedDocumentsTemplate each have a Case of their
                    ' own that returns the enum name. The output is the same as for the group at
                    ' the top of the Select, and renaming any of them changes its alias.
                    Case SettingEnum.WorkWithPDFFiles_as_NewVersion
                        Return setting.ToString()
                    Case SettingEnum.AccentInsensitiveIndexing
                        Return "Accent-insensitive indexing"
                    Case SettingEnum.XPathPermissionQuery
                        Return setting.ToString()
                    Case SettingEnum.DataViewerRootFolderForImportedDocumentsTemplate
                        Return setting.ToString()
                    Case SettingEnum.DisableAlerts
                        Return "@Setting_EmailFolderView"
                    ' ShowPersonNumberField returns "@General_Username" and PersonNumberMask
                    ' returns "@General_Password". The same two tokens come back later for
                    ' GartaNiaRestApiLogin and GartaNiaRestApiPassword, so each token belongs to
                    ' two settings, and any lookup from alias back to setting cannot choose
                    ' between them.
                    Case SettingEnum.ShowPersonNumberField
                        Return "@General_Username"
                    Case SettingEnum.PersonNumberMask
                        Return "@General_Password"
                    Case SettingEnum.PersonNumberConversion
                        Return setting.ToString()
                    ' SearchAreaFromDocument returns a token written entirely in lower case, and
                    ' OcrUrl below returns the generic "@General_URL". Both are returned
                    ' unchanged. Because the second token is generic, it does not identify its
                    ' setting by itself.
                    Case SettingEnum.SearchAreaFromDocument
                        Return "@scan_searcharea"
                    Case SettingEnum.DNWE_OcrParam
                        Return setting.ToString()
                    Case SettingEnum.OcrUrl
                        Return "@General_URL"
                    Case SettingEnum.UseOpenStreetMaps
                        Return "@Map_UseOpenStreetsMaps"
                    Case SettingEnum.CustomerXY
                        Return "@Map_DefaultCoordinates"
                    Case SettingEnum.SendEmailToInternalDomainsForExternalUsers
                        Return "@Setting_InternalMailDomains"
                    Case SettingEnum.DisableVSTO
                        Return setting.ToString()
                    Case SettingEnum.UseComForDocumentProcessing
                        Return "Use COM for document processing"
                    Case SettingEnum.ScrollLoadMoreCount
                        Return "Amount of items per load"
                    Case SettingEnum.AddressBook_Filetypeicon
                        Return "@Type_File"
                    Case SettingEnum.JournalReportDecision
                        Return "@Agenda_JournalListReport"
                    Case SettingEnum.Nodes_CopyInternalDocumentsToMinutes_TextNode
                        Return "@Agenda_CopyInternalDocuments"
                    Case SettingEnum.PreviewSettings
                        Return "@Setting_PreviewType"
                    Case SettingEnum.DocumentCategoryforPublishedNotes
                        Return "@PublicAccess_DocCategoryForNotes"
                    Case SettingEnum.UseAutoLogin
                        Return "@Setting_MobileAutoLogin"
                    Case SettingEnum.ReportEntriesInNote
                        Return "@Setting_ReportNotes"
                    Case SettingEnum.UseAddressBookView
                        Return "@Setting_UseABViews"
                    Case SettingEnum.ColumnVisibility
                        Return "@Setting_ABColumnView"
                    Case SettingEnum.DNWE_InitRibbonOffice
                        Return "@General_EnableAdvancedPaneInOffice"
                    Case SettingEnum.SendEmailButtonLabel
                        Return "@General_Send"
                    ' DailyDocumentTemplate and DailyDocumentTemplateKs map to tokens that differ
                    ' only in Created versus Edited. The Ks ending of the second member does not
                    ' appear in its token.
                    Case SettingEnum.DailyDocumentTemplate
                        Return "@DNWE_DailyTemplateForCreatedDocuments"
                    Case SettingEnum.DailyDocumentTemplateKs
                        Return "@DNWE_DailyTemplateForEditedDocuments"
                    Case SettingEnum.CleanupFilesInDocuments
                        Return setting.ToString()
                    Case SettingEnum.DailyDocumentReportGenerationTime
                        Return "@Setting_SendNotificationTime"
                    Case SettingEnum.EnabledStamps
                        Return setting.ToString()
                    Case SettingEnum.SignAllAttachmentsTogether
                        Return "@Setting_UseGartaNiaPlayer"
                    Case SettingEnum.DaysSearchInInterval
                        Return "@Agenda_PreviewSetting"
                    Case SettingEnum.ExtractZipAutomatically
                        Return "@Setting_ExtractZipAutomatically"
                    Case SettingEnum.LinkArchiveLocation
                        Return "@Setting_DefineArchiveLocation"
                    Case SettingEnum.FtpPath
                        Return "@Setting_FtpPath"
                    ' FTPUsername returns "@General_Login", while FTPPassword returns the same
                    ' token as Notification_Smtp_Password. PortToFTP, a few Cases further down,
                    ' returns "@General_Port". Because of the shared password token, the SMTP and
                    ' FTP password settings cannot be told apart by alias.
                    Case SettingEnum.FTPUsername
                        Return "@General_Login"
                    Case SettingEnum.FTPPassword
                        Return "@Setting_Smtp_Password"
                    Case SettingEnum.EnableDynamicDependenciesOnWorkflows
                        Return "@Setting_UseSmartSearch"
                    Case SettingEnum.ShowQuickSearch
                        Return "@Settings_QuickSearchAddin"
                    Case SettingEnum.ShowQuickSearchOnAddressBookItems
                        Return "@Settings_QuickSearchAddressBook"
                    Case SettingEnum.HideDisabledContactsOnFile
                        Return "@Setting_CheckDisabledContactsOnFile"
                    Case SettingEnum.DNWE_userpostPrefixDomain
                        Return "@DNWE_PrefillDomain"
                    Case SettingEnum.PortToFTP
                        Return "@General_Port"
                    Case SettingEnum.Explorers_HighlightNewVersionOfDocument
                        Return "@Setting_HighlightNewVersionOfDocument"
                    Case SettingEnum.DNWE_HideUnusedRibbonButtons
                        Return "@DNWE_HideUnusedRibbonButtons"
                    Case SettingEnum.Permission_Target_Selection
                        Return "@Setting_PermissionTargetSelection"
                    ' The three agenda conversion members map to @Agenda_Convert tokens. Only the
                    ' first of them keeps ToPDF at the end of its token; the other two end in
                    ' Attachments.
                    Case SettingEnum.ConvertAttachmentsInAgendaItemToPDF
                        Return "@Agenda_ConvertAttachmentsToPDF"
                    Case SettingEnum.ConvertPowerPointDocumentsInAgendaItemToPDF
                        Return "@Agenda_ConvertPowerPointAttachments"
                    Case SettingEnum.ConvertEmailsAttachedToAgendaItemToPDF
                        Return "@Agenda_ConvertEmailAttachments"
                    Case SettingEnum.EnableConditionBasedOnCaseStatus
                        Return "@Settings_EnabledCaseStatusConditions"
                    Case SettingEnum.UseSearchLimitations
                        Return "@Setting_UseSearchLimitationsInAB"
                    Case SettingEnum.IncludeDocumentMarkup
                        Return "@Settings_IncludeDocumentMarkup"
                    Case SettingEnum.ContractManagement
                        Return "@Settings_ContractManagement"
                    Case SettingEnum.Agenda_MakeAlertsForParticipants
                        Return "@Alerts_MakeAlertsForParticipants"
                    ' AlertSystem_ShowDesktopAlerts returns "@Alert_DesktopAlerts", and
                    ' EnableDesktopAlerts returns "@Alert_ShowDesktopAlerts". The word Show sits
                    ' in the member name of the first but in the token of the second, so pairing
                    ' members with tokens by shared words would go astray; each alias is fixed
                    ' only by its own Case.
                    Case SettingEnum.AlertSystem_ShowDesktopAlerts
                        Return "@Alert_DesktopAlerts"
                    Case SettingEnum.EnableDesktopAlerts
                        Return "@Alert_ShowDesktopAlerts"
                    ' Both phrases contain a literal X in place of a count, and no number is
                    ' inserted into them here. They differ in their opening words, Reload alerts
                    ' info and Show desktop alerts.
                    Case SettingEnum.LastOpenAlertLoadTime
                        Return "Reload alerts info each X mins"
                    Case SettingEnum.CheckedAlertsLis
                        Return "Show desktop alerts each X mins"
                    Case SettingEnum.ExpandPLTreeDefault
                        Return "@Settings_ExpandPLTreeDefault"
                    Case SettingEnum.UserDefaultInputTemplate
                        Return "@Agenda_UseDefaultInputTemplate"
                    Case SettingEnum.Agenda_JournalizeAlerts
                        Return "@Alert_AlertIfDecisionJournalized"
                    Case SettingEnum.EnableDesktopAlertWhenJournalized
                        Return "@Alert_DesktopAlertWhenDecisionJournalized"
                    Case SettingEnum.Agenda_ExternalPublishingPath
                        Return "@Settings_ExternalPublishingPath"
                    Case SettingEnum.DNWE_HTMLFilename
                        Return "@Settings_ExternalHTMLTemplate"
                    Case SettingEnum.DNWE_ActiveLinkFilename
                        Return "@Settings_ActiveLinkTemplate"
                    Case SettingEnum.DNWE_NoLinkFilename
                        Return "@Settings_NoLinkTemplate"
                    ' The six DNWE_Max and DNWE_Min members map to @DNWE_ tokens with shorter
                    ' wording. For example, DNWE_MaxNumberOfCharactersPerPath gives
                    ' "@DNWE_MaxPathLength" and DNWE_MinNumberOfCharactersPerFilename gives
                    ' "@DNWE_MinFileNameSize".
                    Case SettingEnum.DNWE_MaxNumberOfDocumentPerArchive
                        Return "@DNWE_MaxDocumentsInArchive"
                    Case SettingEnum.DNWE_MaxSizePerArchive
                        Return "@DNWE_MaxTotalDocumentsSize"
                    Case SettingEnum.DNWE_MaxNumberOfCharactersPerPath
                        Return "@DNWE_MaxPathLength"
                    Case SettingEnum.DNWE_MaxNumberOfCharactersPerExtension
                        Return "@DNWE_MaxExtensionSize"
                    Case SettingEnum.DNWE_MinNumberOfCharactersPerFilename
                        Return "@DNWE_MinFileNameSize"
                    Case SettingEnum.DNWE_MaxNumberOfTreeLevels
                        Return "@DNWE_MaxTreeLevel"
                    ' Both background members return their own names with @ in front, and each
                    ' keeps its spelling exactly: Color in the first, Colour2 in the second.
                    Case SettingEnum.General_BackgroundColor
                        Return "@General_BackgroundColor"
                    Case SettingEnum.General_BackgroundColour2
                        Return "@General_BackgroundColour2"
                    Case SettingEnum.EnableAllowAnswer
                        Return "@Settings_EnableAllowAnswer"
                    Case SettingEnum.EnableCCRecipient
                        Return "@Settings_EnableCCRecipient"
                    Case SettingEnum.IdentifyAsCCRecipient
                        Return "@Settings_IdentifyCCRecipients"
                    Case SettingEnum.AlertSystem_GenerateAlertsForEventCreator
                        Return "Generate alerts for the event creator"
                    ' The signing tokens here use both the @Sign_ and the @Signing_ prefixes.
                    ' UnlockDocumentsOnRejectOrNotificationError below also uses @Sign_, so there
                    ' is no single prefix that covers this group.
                    Case SettingEnum.SigningAPI
                        Return "@Sign_SigningAPI"
                    Case SettingEnum.ComfigurationApi
                        Return "@Signing_ComfigurationApi"
                    ' Several tokens in this signing group are @ followed by a bare name, with no
                    ' Settings_ or General_ part. For example, ReminderFrequency gives
                    ' "@ReminderFrequency", and ElectronicSigning_DaysBeforeFirstReminderSigner
                    ' drops its prefix to give "@DaysBeforeFirstReminderToSigner". The function
                    ' handles every token the same way, whatever its prefix.
                    Case SettingEnum.DaysBeforeEnvelopeExpire
                        Return "@DaysBeforeEnvelopeExpire"
                    Case SettingEnum.ElectronicSigning_DaysBeforeFirstReminderSigner
                        Return "@DaysBeforeFirstReminderToSigner"
                    Case SettingEnum.ReminderFrequency
                        Return "@ReminderFrequency"
                    Case SettingEnum.EnvelopeAccessAfterCompletion
                        Return "@EnvelopeAccessAfterCompletion"
                    Case SettingEnum.StoreSignedDocsAs
                        Return "@StoreSignedDocsAs"
                    Case SettingEnum.ElectronicSigning_LockDocumentsDuringSigning
                        Return "@LockDocumentsDuringSigning"
                    Case SettingEnum.UnlockDocumentsOnRejectOrNotificationError
                        Return "@Sign_UnlockFailedDocuments"
                    Case SettingEnum.LockCompletedSignedDocuments
                        Return "@LockCompletedSignedDocuments"
                    ' Both PersonIDForSigningAPI members return their enum names, so their aliases
                    ' differ from each other only in the last word of the member name. Renaming
                    ' either member changes its alias.
                    Case SettingEnum.PersonIDForSigningAPIGartaNiaStandalone
                        Return setting.ToString()
                    Case SettingEnum.PersonIDForSigningAPIGartaNiaPortal
                        Return setting.ToString()
                    Case SettingEnum.ShowExistingAttachmentNamesInsteadOfNewName
                        Return "@DocumentNameEqualExistAttachmentName"
                    Case SettingEnum.Outlook_add_version
                        Return "Outlook version"
                    ' MultifactorAuthentication, SMS_URL, PinLength and PinContent return @
                    ' followed by the unchanged member name, including the underscore in SMS_URL.
                    Case SettingEnum.MultifactorAuthentication
                        Return "@MultifactorAuthentication"
                    Case SettingEnum.SMS_URL
                        Return "@SMS_URL"
                    Case SettingEnum.PinLength
                        Return "@PinLength"
                    Case SettingEnum.PinContent
                        Return "@PinContent"
                    Case SettingEnum.TemplateForNotificationPublishedAgenda
                        Return "@TemplateForNotificationPublishedAgenda"
                    Case SettingEnum.FoundCaseBySearch
                        Return "@FoundCaseBySearch"
                    Case SettingEnum.ExtractAttachFromOutlook
                        Return "@ExtractAttachFromOutlook"
                    ' The two SendShortcut_Action members depart from the name-echo pattern of the
                    ' members just above. Case_SendShortcut_Action gives "@SendCaseShortcut" and
                    ' Document_SendShortcut_Action gives "@SendDocShortcut".
                    Case SettingEnum.Case_SendShortcut_Action
                        Return "@SendCaseShortcut"
                    Case SettingEnum.Document_SendShortcut_Action
                        Return "@SendDocShortcut"
                    ' The phrase carries its unit in parentheses at the end. The function returns
                    ' it unchanged and does no conversion or formatting.
                    Case SettingEnum.DNWE_EmailSendTimeout
                        Return "Subscription notification sending timeout (in minutes)"
                    Case SettingEnum.CtrlMultipleSelection
                        Return "@CtrlMultipleSelection"
                    Case SettingEnum.FolderAutoselect
                        Return "@FolderAutoselect"
                    Case SettingEnum.Document_UseCheckInMetaform
                        Return "@UseCheckInMetaform"
                    Case SettingEnum.ConvertWithBookmarks
                        Return "@Settings_ConvertWithBookmarks"
                    Case SettingEnum.IncludeShortcuts
                        Return "@Settings_IncludeShortcuts"
                    Case SettingEnum.ShowDomainField
                        Return "@Settings_ShowDomainField"
                    Case SettingEnum.PhoneValidationRegex
                        Return "@Settings_PhoneValidationRegex"
                    ' The InternalUsersPassword members map to @Settings_ tokens that drop the
                    ' InternalUsersPassword part of the name. For example,
                    ' InternalUsersPasswordMinimumLength gives "@Settings_MinimumLength".
                    ' Spellings inside the member names, such as ChecNameConflicts, are kept
                    ' exactly in the tokens.
                    Case SettingEnum.InternalUsersPasswordMinimumLength
                        Return "@Settings_MinimumLength"
                    Case SettingEnum.InternalUsersPasswordMixedUppercaseAndLowercase
                        Return "@Settings_MixedUppercaseAndLowercase"
                    Case SettingEnum.InternalUsersPasswordRequireNumbers
                        Return "@Settings_RequireNumbers"
                    Case SettingEnum.InternalUsersPasswordRequireSymbols
                        Return "@Settings_RequireSymbols"
                    Case SettingEnum.InternalUsersPasswordChecNameConflicts
                        Return "@Settings_ChecNameConflicts"
                    Case SettingEnum.InternalUsersPasswordHistoryCheck
                        Return "@Settings_HistoryCheck"
                    Case SettingEnum.InternalUsersPasswordChangeMinimumAge
                        Return "@Settings_ChangeMinimumAge"
                    Case SettingEnum.InternalUsersPasswordChangeMaximumAge
                        Return "@Settings_ChangeMaximumAge"
                    Case SettingEnum.OrganizationSortingLogic
                        Return "@Settings_OrganizationSortingLogic"
                    Case SettingEnum.InternalUsersAuthentication
                        Return "@Settings_InternalUsersAuthentication"
                    Case SettingEnum.ExternalUsersAuthentication
                        Return "@Settings_ExternalUsersAuthentication"
                    Case SettingEnum.TwoFactorSigningDocsValidation
                        Return "@Settings_TwoFactorSignDocsValidation"
                    Case SettingEnum.PreviewMode
                        Return "@Settings_DefaultPreviewMode"
                    Case SettingEnum.DownloadLinkForInternalUsers
                        Return "@Settings_DownloadLinkForInternalUsers"
                    Case SettingEnum.EnableCaseStatusOnDialogBoxes
                        Return "@Settings_ShowStatusOnDialogBoxes"
                    Case SettingEnum.EnableDocTypeOnDialogBoxes
                        Return "@Settings_DocTypeOnDialogBoxes"
                    Case SettingEnum.DefaultDocumentTypeOnImportWizard
                        Return "@Settings_DefaultDocTypeOnImportWizard"
                    Case SettingEnum.AddSignersAsCaseParties
                        Return "@Settings_SaveSignersAsCaseParties"
                    Case SettingEnum.LoadPropertiesDynamically
                        Return "@Settings_LoadPropertiesDynamically"
                    Case SettingEnum.EnabledSigningTypes
                        Return "@Settings_EnabledSigningTypes"
                    Case SettingEnum.DocShippingInspection
                        Return "@Settings_DocShippingInspection"
                    ' These three Cases return exactly the tokens already returned for
                    ' InternalUsersAuthentication, ExternalUsersAuthentication and
                    ' TwoFactorSigningDocsValidation above, so each of those tokens belongs to two
                    ' settings. Editing one literal of a pair without the other makes the two
                    ' results diverge.
                    Case SettingEnum.InspectUsersFromDefaultDomain
                        Return "@Settings_InternalUsersAuthentication"
                    Case SettingEnum.LetExternalUsersLogin
                        Return "@Settings_ExternalUsersAuthentication"
                    Case SettingEnum.SMS_Validation_for_Sign_Docs
                        Return "@Settings_TwoFactorSignDocsValidation"
                    Case SettingEnum.GartaNiaTaskRunnerUserName
                        Return "@Settings_GartaNiaTaskrunnerUserName"
                    Case SettingEnum.DisableGoogleFontSelection
                        Return "@Settings_DisableGoogleFontSelection"
                    Case SettingEnum.ImportFolder
                        Return "@Settings_ImportPath"
                    Case SettingEnum.DisableDynamicFields
                        Return setting.ToString()
                    Case SettingEnum.NotificationEmail
                        Return "@Settings_NotificationEmail"
                    Case SettingEnum.MinDiskSpaceOnServers
                        Return "@Settings_MinDiskSpaceOnServers"
                    Case SettingEnum.ElectronicSigning
                        Return "@Settings_ElectronicSigning"
                    Case SettingEnum.NemIDSigning
                        Return "@Settings_NemIdSigning"
                    Case SettingEnum.BankIDSigning
                        Return "@Settings_BankIdSigning"
                    ' LastMonitoringCheckTime and LastDiscardingRunTime return plain phrases that
                    ' begin with Last. They follow the earlier "Last edited" and "Last
                    ' synchronized" phrases rather than the @ tokens around them.
                    Case SettingEnum.LastMonitoringCheckTime
                        Return "Last date of check monitoring system"
                    Case SettingEnum.EboksProxyURL
                        Return "@Settings_EboksProxyURL"
                    Case SettingEnum.EnableSigningForm
                        Return "@Settings_EnableSigningForm"
                    Case SettingEnum.LastDiscardingRunTime
                        Return "Last Discarding run"
                    ' The second token keeps the Attepts spelling of its member name. The two
                    ' tokens differ by more than a suffix, so the settings stay distinct by alias.
                    Case SettingEnum.MaxCountAttempts
                        Return "@Settings_MaxCountAttempts"
                    Case SettingEnum.MaxCountAtteptsIPAddress
                        Return "@Settings_MaxCountAtteptsIPAddress"
                    Case SettingEnum.Search_SearchServiceURL
                        Return "@Settings_SearchServiceURL"
                    Case SettingEnum.Document_ContentPackageSize
                        Return "@Settings_DocContentPackageSize"
                    Case SettingEnum.GarretraLinkLifetime
                        Return "@Settings_GarretraLinkLifetime"
                    Case SettingEnum.logging_convertexcelattach
                        Return "@Settings_ConvertExcelAttach"
                    Case SettingEnum.API_LogDocumentContentAccess
                        Return "@Settings_Log_API_LogDocumentContentAccess"
                    Case SettingEnum.API_LogObjectPropertiesAccess
                        Return "@Settings_Log_API_LogObjectPropertiesAccess"
                    Case SettingEnum.ElectronicSignatures_DefaultEmailMessage
                        Return "@General_ESignaturesDefaultEmailMsg"
                    Case SettingEnum.NemIdBankIDSignatures_DefaultEmailMessage
                        Return "@General_NemIDBankIDDefaulEmailMsg"
                    Case SettingEnum.SigningAPIAllowDelegation
                        Return "@Signing_AllowDelegation"
                    Case SettingEnum.Reporting_Server_URL
                        Return "@Settings_ReportingServer"
                    Case SettingEnum.PersonNumberValidationExceptions
                        Return "Personal number validation exception"
                    Case SettingEnum.GartaNiaRestApiUrl
                        Return "@General_RestApiUrl"
                    ' GartaNiaRestApiLogin and GartaNiaRestApiPassword reuse "@General_Username"
                    ' and "@General_Password", the tokens of ShowPersonNumberField and
                    ' PersonNumberMask. GartaNiaRestApiUrl and GartaNiaRestApiUseSSL have tokens
                    ' of their own.
                    Case SettingEnum.GartaNiaRestApiLogin
                        Return "@General_Username"
                    Case SettingEnum.GartaNiaRestApiPassword
                        Return "@General_Password"
                    Case SettingEnum.GartaNiaRestApiUseSSL
                        Return "@General_UseSSL"
                    Case SettingEnum.FormsAuthentication
                        Return "@FormLloginAuthentication"
                    Case SettingEnum.Agenda_FirstAgenda_PublishingPath
                        Return "@Settings_FirstAgendaPath"
                    Case SettingEnum.AddDetailedEmailInfo
                        Return "@Settings_AddDetailedEmailInfo"
                    Case SettingEnum.Outlook_SaveSenderRecipientAsParty
                        Return "@General_SaveSenderOrRecipientAsParty"
                    Case SettingEnum.NumberOfDaysBeforeDiscard
                        Return "@General_NumberOfDaysBeforeDiscard"
                    Case SettingEnum.Setting_DeactivateAfterXDays
                        Return "@General_DeactivateAfterXdays"
                    ' This token starts with @Geberal_ instead of @General_ and is returned
                    ' exactly as written. Anything that groups aliases by prefix will place it
                    ' apart from the @General_ tokens.
                    Case SettingEnum.Setting_DeactivateWhenAfterEndDate
                        Return "@Geberal_DeactivateAfterExpired"
                    Case SettingEnum.OneDrive_ClientId
                        Return "OneDrive ClientId"
                    Case SettingEnum.OneDrive_ClientSecret
                        Return "OneDrive ClientSecret"
                    Case SettingEnum.OneDrive_TenantId
                        Return "OneDrive TenantId"
                    Case SettingEnum.ExportDNO_IncludeWebPath
                        Return "@General_IncludeWebPathWhenSendingDNO"
                    Case SettingEnum.Contact_Name_Pattern_In_Picker_Search
                        Return "@General_ContactNamePatternInSearch"
                    Case SettingEnum.DeletedEnvelopesInformationDays
                        Return "@General_KeepEnvelopesDays"
                    Case SettingEnum.EForm_WebMetaForm_RegEx_DD_CaseFieldName
                        Return "Field containing special characters"
                    Case SettingEnum.Cases_Templates_DefaultCaseAccessType
                        Return setting.ToString()
                    Case SettingEnum.MailListView
                        Return "@General_MailListView"
                    Case SettingEnum.HiddenSettingngDPProxyURL
                        Return "@General_HiddenSettingngDPProxyURL"
                    Case SettingEnum.Allow_Old_Workflows
                        Return "Allow old workflows"
                    Case SettingEnum.FileSearch_FolderStructureExport
                        Return "Allow folder structure export"
                    Case SettingEnum.DigitalMailCategory
                        Return "@Settings_CategoryForDigitailMail"
                    Case SettingEnum.AutoCleanupMode
                        Return "@Setting_AutoCleanup"
                    Case SettingEnum.WorkflowTrackingMaxInterval
                        Return "Amount of days to store Workflow tracking info"
                    ' The three Setting_ngDP_BizDoc_URL members return plain phrases that share
                    ' their opening words and differ at the end: URL, API path and downloaded API
                    ' path. Each setting therefore still has its own alias.
                    Case SettingEnum.Setting_ngDP_BizDoc_URL
                        Return "ngDP Business receipt push URL"
                    Case SettingEnum.Setting_ngDP_BizDoc_URL_IncomingAPI
                        Return "ngDP Business receipt push API path"
                    Case SettingEnum.Setting_ngDP_BizDoc_URL_DownloadedAPI
                        Return "ngDP Business receipt downloaded API path"
                    Case SettingEnum.EnableColumnViewCache
                        Return "Enable column view cache"
                    Case SettingEnum.EnableMSGConversionOnTheFly
                        Return "Enable MSG conversion on the fly"
                    ' DNWE_AuthenticationMethod returns an @ token. The members after it return
                    ' the plain strings "ClientId" and "TenantId" and the token
                    ' "@Settings_ClientSecret". AzureClientId, OpenID_ClientID, EntraID_ClientID
                    ' and OpenID_SignConfig_ClientID all return "ClientId", and the four matching
                    ' TenantId members all return "TenantId". Adding these results to a Dictionary
                    ' keyed by alias would throw on the duplicate keys.
                    Case SettingEnum.DNWE_AuthenticationMethod
                        Return "@Setting_AuthenticationMethod"
                    Case SettingEnum.AzureClientId
                        Return "ClientId"
                    Case SettingEnum.AzureTenantId
                        Return "TenantId"
                    Case SettingEnum.AzureClientSecret
                        Return "@Settings_ClientSecret"
                    Case SettingEnum.AzureCloudInstance
                        Return "Azure Cloud Instance"
                    Case SettingEnum.PDF_Password_Check_At_Import
                        Return "PDF Password check at import"
                    Case SettingEnum.CachingEnabled_Preview
                        Return "@Setting_CachePreview"
                    Case SettingEnum.QuickSearchBehavior
                        Return "@Setting_QuickSearchBehavior"
                    Case SettingEnum.ForceCopyDocumentToNewFromNote
                        Return "@Setting_CopyDocumentToNew"
                    ' The two ConvertAllDocumentsToPDFA members use different shapes for similar
                    ' wording: the first returns a plain phrase and the second an @Settings_
                    ' token. They do not share an alias.
                    Case SettingEnum.ConvertAllDocumentsToPDFA
                        Return "Default PDF/UA"
                    Case SettingEnum.ConvertAllDocumentsToPDFA_For_PoliceSystem
                        Return "@Settings_DefaultPdfUa"
                    Case SettingEnum.SecuritySettings
                        Return "@Settings_SecuritySettings"
                    Case SettingEnum.Conversation_MaxDocumentsCount
                        Return "@Settings_AmountOfConversations"
                    Case SettingEnum.DefaultLoginMethod
                        Return "@Settings_RegularLogin"
                    Case SettingEnum.OpenIdLogin
                        Return "@Settings_MsIdentLogin"
                    Case SettingEnum.OpenID_TenantID
                        Return "TenantId"
                    Case SettingEnum.OpenID_ClientID
                        Return "ClientId"
                    ' The aliases from here to AzureOpenAIAIcompression share no wording with
                    ' their member names. Some are plain phrases and some are @Setting_ tokens
                    ' with digits inside. Each result is simply the literal written in its Case.
                    Case SettingEnum.OpenID_ClientSecret
                        Return "Adobe API PrivateKey"
                    Case SettingEnum.AzureOpenAIDeployment
                        Return "Adobe API AccountId"
                    Case SettingEnum.AzureOpenAIEndpoint
                        Return "@Setting_766_Adobe_API_ClientId"
                    Case SettingEnum.AzureOpenAIApiKey
                        Return "Adobe API OrganizationId"
                    Case SettingEnum.AzureOpenAIAIModel
                        Return "@Setting_768_Adobe_API_ClientSecret"
                    Case SettingEnum.AzureOpenAIAIcompression
                        Return "@Setting_769_Adobe_API_DefaultCompression"
                    Case SettingEnum.NotificationsMessageTemplate
                        Return "@Setting_MentionedEmail"
                    Case SettingEnum.MentionGartaNiaStandardMessageTemplate
                        Return "@Setting_MetionedGartaNia"
                    Case SettingEnum.EntraIDSyncEnabled
                        Return "@EntraId_SyncMethod"
                    ' EntraIDUseSyncValueAsGartaNiaValue returns the short plain string "RegEx".
                    ' It is returned as text only; nothing here evaluates it as a pattern.
                    Case SettingEnum.EntraIDUseSyncValueAsGartaNiaValue
                        Return "RegEx"
                    Case SettingEnum.EntraID_TenantID
                        Return "TenantId"
                    Case SettingEnum.EntraID_ClientID
                        Return "ClientId"
                    Case SettingEnum.EntraID_ClientSecret
                        Return "@Settings_ClientSecret"
                    Case SettingEnum.EntraIDLastSync
                        Return "Last synchronized EntraId"
                    ' The workflow timeout and the three indexing-thread members return plain
                    ' phrases. The indexing phrases are parallel and differ only in their last
                    ' word: documents, cases or contacts.
                    Case SettingEnum.DNWE_WorkflowWebRequestTimeout
                        Return "Workflow Web Request Timeout"
                    Case SettingEnum.Index_NumberOfThreadsForDocumentIndexing
                        Return "Number of threads for indexing documents"
                    Case SettingEnum.Index_NumberOfThreadsForCaseIndexing
                        Return "Number of threads for indexing cases"
                    Case SettingEnum.Index_NumberOfThreadsForContactIndexing
                        Return "Number of threads for indexing contacts"
                    ' This group returns the same three strings as the EntraID group above it:
                    ' "TenantId", "ClientId" and "@Settings_ClientSecret". The tenant and client
                    ' members of these groups therefore cannot be told apart by alias.
                    Case SettingEnum.OpenID_SignConfig_TenantID
                        Return "TenantId"
                    Case SettingEnum.OpenID_SignConfig_ClientID
                        Return "ClientId"
                    Case SettingEnum.OpenID_SignConfig_ClientSecret
                        Return "@Settings_ClientSecret"
                    Case SettingEnum.MFA_TrustDevice
                        Return "@MultifactorAuthentication_TrustDeviceDays"
                    ' Each of these two Cases pairs a member with its _Default twin.
                    ' DirectEditingExtensionsOffice and DirectEditingExtensionsOffice_Default both
                    ' return "@DirEditing_OfficeDocs", and the Other pair both return
                    ' "@DirEditing_OtherDocs".
                    Case SettingEnum.DirectEditingExtensionsOffice,
                         SettingEnum.DirectEditingExtensionsOffice_Default
                        Return "@DirEditing_OfficeDocs"
                    Case SettingEnum.DirectEditingExtensionsOther,
                         SettingEnum.DirectEditingExtensionsOther_Default
                        Return "@DirEditing_OtherDocs"
                    Case SettingEnum.Outlook_SaveMainMsg
                        Return "Extension for import main message from Outlook"
                    ' This is the last Case. Any SettingEnum member that is not obsolete and not
                    ' listed in this Select leaves the Select without a Return, and the function
                    ' yields Nothing for it.
                    Case SettingEnum.Agenda_External_HTTPS_URL
                        Return "@Settings_Agenda_External_HTTPS_URL"
                End Select
            End If
        End Function

    End Class

End Namespace
