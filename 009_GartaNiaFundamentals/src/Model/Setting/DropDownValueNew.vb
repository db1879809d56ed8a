' Wraps a stored setting whose value is one choice from a fixed set, and supplies two lookup
' tables for such settings: which items each setting offers, and which item applies when nothing
' can be read. Reading an instance takes the raw strings held by the Value base class, prefers the
' user-level string over the administrator-level one, and parses the chosen string as a number to
' get a SettingDropDownItemNew; writing stores the item's number back as text.
' GetSettingValueDropDownItemNew joins the parts: shared settings cache first, then a load through
' the provider, then GetDefaultItemForDropDownListItem. GetDropDownListItems reads no stored data
' and only maps a setting to its choices.
Option Explicit On
Option Strict On
Option Infer Off

Imports GartaNia.Fundamentals.Model

Namespace Model.Setting
Partial Public Class DropDownValueNew
    Inherits Value

    ''' <summary>
    ''' Friend, so only code in the same assembly can create one. The constructor does no checking
    ''' of its own; all four arguments go unchanged to the Value base constructor, and the two
    ''' strings become what ValueString later returns for the two levels.
    ''' </summary>
    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
        MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    ''' <summary>
    ''' Shadows the base Clone so that a caller holding a DropDownValueNew gets the derived type
    ''' back without a cast. DirectCast throws InvalidCastException if the base copy is not a
    ''' DropDownValueNew. Because Shadows hides rather than overrides, a call made through a Value
    ''' reference reaches the base Clone and returns the base type.
    ''' </summary>
    Public Shadows Function Clone() As DropDownValueNew
        Return DirectCast(MyBase.Clone, DropDownValueNew)
    End Function

    ''' <summary>
    ''' The override body is empty: Reload on this type does nothing and does not call
    ''' MyBase.Reload, so any reloading the base class performs is skipped for drop-down values.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    ''' <summary>The item chosen at the user's level (else the administrator's) as its number; 0 for none.</summary>
    Public Overrides ReadOnly Property UserSetting As String
        Get
            ' Reads through the default Value property with UserSetting, so the user string wins
            ' when non-empty and the administrator string is the fallback. CInt takes the item's
            ' number, and ToString with the invariant culture gives plain digits whatever the
            ' current culture is. Example: an empty user string and an administrator string of
            ' "12" give "12".
            Return CInt(Me(TypeSetting.UserSetting)).ToString(Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>
    ''' Default and indexed by TypeSetting, so Me(TypeSetting.UserSetting) elsewhere in the class
    ''' reads through here. Shadows hides the base member of the same name instead of overriding it,
    ''' so code holding a plain Value reference does not reach this getter or setter.
    ''' </summary>
    Default Public Shadows Property Value(typeSetting As TypeSetting) As SettingDropDownItemNew
        Get
            ' valString holds the single raw string the getter will interpret, and it is chosen
            ' before any parsing. A non-empty user string therefore replaces the administrator
            ' string completely, even when it cannot be parsed: a user string of "abc" with an
            ' administrator string of "3" gives Nothing, not item 3.
            Dim valString As String
            ' Only a UserSetting request with a non-empty user string reads the user level. An
            ' AdminSetting request, or a UserSetting request whose user string is empty or
            ' Nothing, reads the administrator string, so an AdminSetting request never sees the
            ' user string.
            If typeSetting = typeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(ValueString(TypeSetting.UserSetting, False)) Then
                valString = Me.ValueString(TypeSetting.UserSetting, False)
            Else
                valString = Me.ValueString(TypeSetting.AdminSetting, False)
            End If
            ' After the fallback above, an empty string means nothing is stored at the level that
            ' was read; for a UserSetting request both strings are then empty. The getter returns
            ' Nothing here and does not consult GetDefaultItemForDropDownListItem.
            If String.IsNullOrEmpty(valString) Then
                Return Nothing
            Else
                Dim returnVal As Long
                ' Long.TryParse uses the current culture with integer rules: it accepts
                ' surrounding white space and a leading sign, and rejects text such as "abc" or
                ' "1.5". A rejected string ends in the Else branch with Nothing rather than an
                ' exception.
                If Long.TryParse(valString, returnVal) Then
                    ' CInt narrows the parsed Long to Integer, so a string that parses but lies
                    ' outside the Integer range, such as "3000000000", throws OverflowException
                    ' from this getter instead of returning Nothing.
                    ' GetSettingValueDropDownItemNew catches that exception and returns
                    ' NotDefined.
                    Return CType(CType(CInt(returnVal), SettingDropDownItemNew), SettingDropDownItemNew)
                Else
                    ' Unparsable text stops here; no retry with the other level and no fallback to
                    ' the default table happens inside the getter.
                    Return Nothing
                End If
            End If
        End Get
        Set(ByVal value As SettingDropDownItemNew)
            ' Stores the item as its number in decimal text at the level named by typeSetting,
            ' with no user-to-administrator fallback as the getter has. Example: an item whose
            ' number is 7 is written as "7", which the getter parses back to the same item, so the
            ' round trip holds for any item in the Integer range.
            SetValueString(typeSetting) = CType(CType(value, Integer), Long).ToString
        End Set
    End Property

    ''' <summary>
    ''' Returns the item that applies to a setting when no stored value can be read;
    ''' GetSettingValueDropDownItemNew calls it as its last fallback. Only the EnabledSigningTypes
    ''' case reads the provider; every other case is a fixed mapping.
    ''' </summary>
    Public Shared Function GetDefaultItemForDropDownListItem(provider As Provider, setting As SettingEnum) As SettingDropDownItemNew

        ' Only settings whose Values.ValueType is SettingValueType.DropDownValueNew are accepted.
        ' Any other setting throws ArgumentException before the table is consulted, so a caller
        ' never gets NotDefined back for a setting of another kind; NotDefined is reserved for
        ' drop-down settings that no Case names.
        If Values.ValueType(setting) <> SettingValueType.DropDownValueNew Then
            Throw New ArgumentException("Value, to method GetDefaultItemForDropDownListItem can get only DropDownValueNew settings")
        Else

            ' Select Case tests the clauses from the top and returns on the first match, so each
            ' setting gets the item of the first clause that names it. A new drop-down setting
            ' needs a clause here and another in GetDropDownListItems to get both a default other
            ' than NotDefined and a non-empty list.
            Select Case setting
                ' The three mail-task settings share NoEMail as default, which is also the first
                ' of the three items GetDropDownListItems offers them, before SingleTask and
                ' ListOfTasks.
                Case SettingEnum.DefaultMailTask, SettingEnum.SendMailFromDocumentTask, SettingEnum.SendMailFromUserTask
                    Return SettingDropDownItemNew.NoEMail
                ' Never is the default for all four settings and the first item of each of their
                ' lists: the first two are offered Never followed by SevenDaysAWeek, FiveDaysAWeek
                ' and OnceAWeek, the last two Never, Ask, CheckBox and Always.
                Case SettingEnum.EMailNotificationsSending, SettingEnum.EMailNotificationOfPlannedMaintenance, SettingEnum.MultilanguageText, SettingEnum.Scheduler_ApiKeyRequestsCleaner
                    Return SettingDropDownItemNew.Never
                ' Authentication_Basic is the first of the two items offered for this setting;
                ' Authentication_OAuth2 is the other.
                Case SettingEnum.Notification_Smtp_Auth_Method
                    Return SettingDropDownItemNew.Authentication_Basic
                Case SettingEnum.Notification_OAuth2_Provider
                    Return SettingDropDownItemNew.OAuth2_AzurePublic
                ' Unchecked is the second of the two items offered for these settings, after
                ' Checked, so a default is not always the first entry of its list.
                ' CheckedOutDocument, with a three-item list, defaults to Checked instead.
                Case SettingEnum.ReadStatus, SettingEnum.UpdateVersionsConnectedToDocument
                    Return SettingDropDownItemNew.Unchecked
                ' File is the first of the two items File and Project offered for
                ' CreateNewDocument.
                Case SettingEnum.CreateNewDocument
                    Return SettingDropDownItemNew.File
                ' DefaultLetStatusShowDialogWhenSent belongs to the shared Yes/No clause of
                ' GetDropDownListItems, so its default is the first item of that list.
                Case SettingEnum.DefaultLetStatusShowDialogWhenSent
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.OSSettingTranslateDanishCharacters
                    Return SettingDropDownItemNew.No
                Case SettingEnum.ShowInternalDocsInUserPages
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.DoesAllowEditOrDelete
                    Return SettingDropDownItemNew.No
                ' Search is the first of the two items Search and List offered for this setting.
                Case SettingEnum.OfficeServerFileDisplayMode
                    Return SettingDropDownItemNew.Search
                Case SettingEnum.AllowEditPublishedDoc
                    Return SettingDropDownItemNew.No
                ' OneWay is the first of the two items OneWay and BothWay offered for this
                ' setting.
                Case SettingEnum.EmailAfterUpdate
                    Return SettingDropDownItemNew.OneWay
                Case SettingEnum.RecievedDate
                    Return SettingDropDownItemNew.OutlookSentDate
                Case SettingEnum.AltinnSectionHeader_ConvertOutlookPopup_FileDate_OutlookDateToUse, SettingEnum.AltinnSection_AddTasksAfterSendingCaseWithAttachmentOnOutlook
                    Return SettingDropDownItemNew.OutlookCurrentDate
                ' DateToUse, ClientApplication_FileDateToUse and Web_FileDateToUse are all offered
                ' UploadCurrentDate, UploadCreatedDate and UploadLastModifiedDate in that order,
                ' yet each gets a different default: DateToUse the second item,
                ' ClientApplication_FileDateToUse the third, Web_FileDateToUse the first.
                Case SettingEnum.DateToUse
                    Return SettingDropDownItemNew.UploadCreatedDate
                Case SettingEnum.ClientApplication_FileDateToUse
                    Return SettingDropDownItemNew.UploadLastModifiedDate
                Case SettingEnum.Web_FileDateToUse
                    Return SettingDropDownItemNew.UploadCurrentDate
                Case SettingEnum.ReceiverFromOriginalMail
                    Return SettingDropDownItemNew.No
                Case SettingEnum.ConvertEMLtoMSG
                    Return SettingDropDownItemNew.No
                Case SettingEnum.PasswordKeepActive
                    Return SettingDropDownItemNew.No
                Case SettingEnum.Security_ApplyPasswordPolicyToAuthenticationPIN
                    Return SettingDropDownItemNew.No
                Case SettingEnum.AllowIdleTimeoutAccumulate
                    Return SettingDropDownItemNew.No
                Case SettingEnum.UserPassword_ValidateOnNewPage
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Client_ShowHelpTipOfTheDay
                    Return SettingDropDownItemNew.Yes
                ' AllowChangeNameOfCreatedDocument, AllowEditingAnyDraft and AllowDelete share Ask
                ' as default. Each has its own list in GetDropDownListItems, and Ask is the first
                ' item of all three; the remaining items differ per setting.
                Case SettingEnum.AllowChangeNameOfCreatedDocument, SettingEnum.AllowEditingAnyDraft, SettingEnum.AllowDelete
                    Return SettingDropDownItemNew.Ask
                ' UseModuleRole is the first of the two items offered, before UseABRole.
                Case SettingEnum.AskCheckInForSeveralDocs
                    Return SettingDropDownItemNew.UseModuleRole
                Case SettingEnum.Weekends
                    Return SettingDropDownItemNew.No
                Case SettingEnum.ShowPreviewForFileType
                    Return SettingDropDownItemNew.No
                ' AllowMarkAsRead shares its list with ShowPreviewForFileType: Yes, No, Ask, built
                ' with AddRange. The two settings have different defaults, Ask here and No for
                ' ShowPreviewForFileType above.
                Case SettingEnum.AllowMarkAsRead
                    Return SettingDropDownItemNew.Ask
                ' Fifteen is the third of the six minute items Five, Ten, Fifteen, Twenty,
                ' TwentyFive and Thirty offered for this setting.
                Case SettingEnum.PasswordKeepActiveAfterXMinutes
                    Return SettingDropDownItemNew.Fifteen
                ' Locate is the first of four items for FileDoubleClickAction.
                ' FileListDoubleClickAction also defaults to Locate but is offered only Locate and
                ' ShowProperties.
                Case SettingEnum.FileDoubleClickAction
                    Return SettingDropDownItemNew.Locate
                Case SettingEnum.ShowAddDocumentDialog
                    Return SettingDropDownItemNew.No
                Case SettingEnum.MultipleRowSelectInLanguageGrid
                    Return SettingDropDownItemNew.No
                Case SettingEnum.UseGenericMailAttachmentsMacHandler
                    Return SettingDropDownItemNew.No
                ' These two neighbouring settings are both in the shared Yes/No clause but have
                ' opposite defaults: No for ClearMailMessageFolderOnXDaysBasis, Yes for
                ' ClearMailMessageFolder.
                Case SettingEnum.ClearMailMessageFolderOnXDaysBasis
                    Return SettingDropDownItemNew.No
                Case SettingEnum.ClearMailMessageFolder
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.ClearEventLog, SettingEnum.IsTwainEnabled
                    Return SettingDropDownItemNew.No
                ' LocateDocument is the first of the four items offered: LocateDocument,
                ' ShowDocument, ShowDocument_DraftVersion and Ask.
                Case SettingEnum.DocumentProperties
                    Return SettingDropDownItemNew.LocateDocument
                ' ExtractedText is the first of the three items offered, before ImagePreview and
                ' OSHandler.
                Case SettingEnum.FileListExtractedTextPropertyForText
                    Return SettingDropDownItemNew.ExtractedText
                Case SettingEnum.CheckUploadedDocHasMalware
                    Return SettingDropDownItemNew.No
                Case SettingEnum.RemoveMacroInOfficeFiles
                    Return SettingDropDownItemNew.No
                Case SettingEnum.CheckInOnSaveAs
                    Return SettingDropDownItemNew.No
                Case SettingEnum.CheckDocStatusWhenOpenedByDoubleClick
                    Return SettingDropDownItemNew.No
                ' Both view-type settings default to the first item of their two-item lists:
                ' Details before List for ExplorerViewType, Thumbnails before Details for
                ' TemplatePreviewsViewType.
                Case SettingEnum.ExplorerViewType
                    Return SettingDropDownItemNew.ExplorerViewType_Details
                Case SettingEnum.TemplatePreviewsViewType
                    Return SettingDropDownItemNew.TemplatePreviewsViewType_Thumbnails
                Case SettingEnum.AllowNegativeTimer
                    Return SettingDropDownItemNew.Yes
                ' WeekNumberingRule_FirstFourDayWeek is the third of the three rules offered,
                ' after FirstDay and FirstFullWeek.
                Case SettingEnum.General_WeekNumberingRule
                    Return SettingDropDownItemNew.WeekNumberingRule_FirstFourDayWeek
                Case SettingEnum.Timer_AskForNoteWhenManualTimeRecording
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.AskForNoteWhenAutomaticTimeRecording
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.UserDisableCalendarFunction
                    Return SettingDropDownItemNew.No
                Case SettingEnum.CalendarWeekShow
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Inbox_Attachments_Auto_Delete_Enabled
                    Return SettingDropDownItemNew.No
                Case SettingEnum.AllowEditingOfUserMotherOrgIDOnUserInfoPage
                    Return SettingDropDownItemNew.No
                ' DocumentCheckInMinorVersion is the second of the three items offered, between
                ' the major-version and last-user-choice items.
                Case SettingEnum.UserReport_UpdateLastModifiedDate
                    Return SettingDropDownItemNew.DocumentCheckInMinorVersion
                ' The default is the first of the ten expiry items offered for this setting, which
                ' run from five minutes up to one day and then the Never item.
                Case SettingEnum.ApiKeyRequestsDeleteDefaultExpiration
                    Return SettingDropDownItemNew.API_iPhone_ExpireTime_5_Minutes
                Case SettingEnum.SigningDocumentCoordinateStorageEnabled
                    Return SettingDropDownItemNew.No
                Case SettingEnum.BlockWebDocumentLists
                    Return SettingDropDownItemNew.Yes
                ' OptimizePicturesBeforeUpload defaults to the first of its two items;
                ' OptimizedPictureSize defaults to OptimizedPictureSize_Original_Size, the last of
                ' its five, after four fixed sizes.
                Case SettingEnum.OptimizePicturesBeforeUpload
                    Return SettingDropDownItemNew.OptimizePicturesBeforeUpload_Never
                Case SettingEnum.OptimizedPictureSize
                    Return SettingDropDownItemNew.OptimizedPictureSize_Original_Size
                Case SettingEnum.SimpleUpload
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.SimpleExportOnDoubleclick
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.SimpleExportAfterClickOK
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.AllowCreateNewDocumentAsTiff
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.AllowCreateNewDocumentAsHtml
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.UseReCaptcha
                    Return SettingDropDownItemNew.No
                ' TwoHundred is the first of the five item counts offered, before FiveHundred,
                ' Thousand and the two larger values.
                Case SettingEnum.SearchRecentGetTopRecordsValue
                    Return SettingDropDownItemNew.TwoHundred
                ' No is the default for all six settings. ClientSurveyDefaultAccess,
                ' SurveySubscriberDefaultAccess and FeedbackFormDefaultAccess are offered No, Ask
                ' and CopyAutomatically; the other three are offered Yes and No, so the same
                ' default is the first item for some and the second for others.
                Case SettingEnum.ShowCompanyByCVR_AddressInFile, SettingEnum.ABright_Inherit_UINumber_From_ParentCompany,
                    SettingEnum.ClientSurveyDefaultAccess, SettingEnum.SurveySubscriberDefaultAccess, SettingEnum.FeedbackFormDefaultAccess,
                    SettingEnum.APIAllowCallFromOldWebService
                    Return SettingDropDownItemNew.No
                ' AB_ExplorerViewType_Companies is the first of the two items offered, before the
                ' Persons item.
                Case SettingEnum.AB_ExplorerView
                    Return SettingDropDownItemNew.AB_ExplorerViewType_Companies
                Case SettingEnum.ExtractInformationFromDocumentOnUpload
                    Return SettingDropDownItemNew.Yes
                ' CPR_Validation_Comply is the first of the two items offered, before
                ' CPR_Validation_Warning.
                Case SettingEnum.CPR_Validation
                    Return SettingDropDownItemNew.CPR_Validation_Comply
                Case SettingEnum.ForceLogoutAfterAccess
                    Return SettingDropDownItemNew.No
                ' MobileDocumentSorting_ByName is the first of the three sort orders offered,
                ' before ByLastEdited and ByCreated.
                Case SettingEnum.MobileDocumentSorting
                    Return SettingDropDownItemNew.MobileDocumentSorting_ByName
                ' Encoding_UTF7 is the fifth of the six encoding items offered for this setting,
                ' listed after ASCII, Default, Unicode and UTF32.
                Case SettingEnum.Encoding
                    Return SettingDropDownItemNew.Encoding_UTF7
                Case SettingEnum.EBooksIntegration_Store
                    Return SettingDropDownItemNew.EBooksIntegration_Store_My
                Case SettingEnum.EBooksIntegration_CertificateStoreLocation
                    Return SettingDropDownItemNew.EBooksIntegration_StoreLocation_LocalMachine
                ' ClientLoginMethod_Regular is the first of the two login methods offered for this
                ' setting.
                Case SettingEnum.ClientLoginMethod
                    Return SettingDropDownItemNew.ClientLoginMethod_Regular
                Case SettingEnum.Scheduler_SendMailFromNewToAttachments
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.ShowDocumentsAddedByCustomers
                    Return SettingDropDownItemNew.No
                Case SettingEnum.UseStringReplacementInRecord_Title
                    Return SettingDropDownItemNew.No
                ' The combined title-and-extension item is the third of the three offered, after
                ' MustBeUnique and CanBeEqual.
                Case SettingEnum.UniqueDocumentTitles
                    Return SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined
                ' CopyDocToNew_AsSource is the first of the three items offered, before Draft and
                ' Published.
                Case SettingEnum.Copy_Document_To_New
                    Return SettingDropDownItemNew.CopyDocToNew_AsSource
                ' Every setting in this group is also named in the shared Yes/No clause of
                ' GetDropDownListItems, so its default No is the second item of its list.
                Case SettingEnum.SaveExcelSheet, SettingEnum.SaveWordDoc, SettingEnum.SavePowerpointPresentation,
                    SettingEnum.SaveExcelTemplate, SettingEnum.SaveWordTemplate,
                    SettingEnum.CheckUploadedDocHasMalware_CheckExternalSystemAvailability, SettingEnum.Client_RevisionListPermission_Delete_AllowForMajorVersions, SettingEnum.AllowCreateOrUpdateDraftInCheckoutDirectory, SettingEnum.Client_AllowCustomerRoleForRegularUser,
                    SettingEnum.DefaultLetStatusAutoCreatePdf, SettingEnum.AllowCreationOfDraft, SettingEnum.ShowABTypesForCustomers, SettingEnum.CaseList_ShowCases_ShowDocuments,
                    SettingEnum.AllowWebCustomersToCreateCases, SettingEnum.AllowServiceCustomersToCreateCases, SettingEnum.AllowMailCustomersToCreateCases,
                    SettingEnum.AllowAPICustomersToCreateCases, SettingEnum.ShowCasesOnServiceCustomer_ChildCasesEnabled,
                    SettingEnum.DefaultToStayLogged, SettingEnum.GroupMemberShowInFolders, SettingEnum.GroupMemberCheckoutDirectoryAutoRemove, SettingEnum.Module_Disable_Checkout_Folder
                    Return SettingDropDownItemNew.No
                ' Each setting here is offered Yes then No, most through the shared Yes/No clause
                ' and PublicAccess_CopyInternalDocuments_ReplaceCurrentContentWithPdf through a
                ' clause of its own, so Yes is the first item of every list.
                Case SettingEnum.AllowCreatingCaseFromInboxOrArchive, SettingEnum.PublicAccess_CopyInternalDocuments,
                    SettingEnum.PublicAccess_CopyInternalDocuments_ReplaceCurrentContentWithPdf, SettingEnum.MapDocumentWordphraseToText,
                    SettingEnum.UseCPRValidationForInputOnUserPages, SettingEnum.DetectTextInDocumentsUploadedOnAPI,
                    SettingEnum.RequestNewPassword_Enabled
                    Return SettingDropDownItemNew.Yes
                ' Checked is the first of the three items offered, before Unchecked and
                ' ForceChecked.
                Case SettingEnum.CheckedOutDocument
                    Return SettingDropDownItemNew.Checked
                ' The AllowIfDocumentPublished item is the first of the three offered, before
                ' CopyLatestVersion and DontAllow.
                Case SettingEnum.PublicAccess_CopyInternalDocuments_AllowCreatingDocumentIfPdfVersionPublished
                    Return SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_AllowIfDocumentPublished
                ' AllExpanded is the first of the three states offered, before AllCollapsed and
                ' RememberLastUsed.
                Case SettingEnum.OfficeIntegration_WordPhrasesTreeExpandDefaultState
                    Return SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllExpanded
                Case SettingEnum.Security_ApplyApplicationPasswordPolicyToSettingsChanges
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Client_Scan_UseOptionalOutputPath
                    Return SettingDropDownItemNew.Yes
                ' The password-history defaults sit at different positions in their lists:
                ' HistoryCheck_0 is the first of seven, MinAge_30 the last of four, MaxAge_90 the
                ' fourth of seven.
                Case SettingEnum.SecurityPasswordHistoryCheck
                    Return SettingDropDownItemNew.SecurityPasswordHistoryCheck_0
                Case SettingEnum.PasswordPolicyHistoryOrder_MinimumAge
                    Return SettingDropDownItemNew.SecurityPasswordHistoryMinAge_30
                Case SettingEnum.PasswordPolicyHistoryOrder_MaximumAge
                    Return SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90
                ' PasswordPolicyComplexity_MinLength has a one-item list, so its default is the
                ' only choice offered.
                Case SettingEnum.PasswordPolicyComplexity_MinLength
                    Return SettingDropDownItemNew.SecurityPasswordComplexityMinLength
                Case SettingEnum.SecurityPasswordComplexityContainsUpperCase, SettingEnum.SecurityPasswordComplexityContainsLowerCase,
                    SettingEnum.PasswordPolicyComplexity_RequireNumbers, SettingEnum.SecurityPasswordComplexityContainsSpecial
                    Return SettingDropDownItemNew.Yes
                ' PreviewStyle defaults to the second of its two items, Vertical, while
                ' PreviewStyleType defaults to the first of its three, NoPreview.
                Case SettingEnum.PreviewStyle
                    Return SettingDropDownItemNew.PreviewStyle_Vertical
                ' Explorer_PreviewType has a one-item list, so this default is the only choice
                ' offered.
                Case SettingEnum.Explorer_PreviewType
                    Return SettingDropDownItemNew.Explorer_PreviewType_DynamicPdf
                ' Immediately is the first of the two items offered, before Dayly.
                Case SettingEnum.Explorer_PreviewCachingGeneration
                    Return SettingDropDownItemNew.Immediately
                Case SettingEnum.PreviewStyleType
                    Return SettingDropDownItemNew.PreviewStyle_NoPreview
                ' GroupsAndUsers is the first of the three items offered, before GroupsOnly and
                ' UsersOnly.
                Case SettingEnum.Permission_Target_Selection
                    Return SettingDropDownItemNew.Permission_Target_Selection_GroupsAndUsers
                Case SettingEnum.InsertTasksAfterCreatingACaseFromMail
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Inserttasksaftercreatingacasefrommailrecieved
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Inbox_AddAttachmentAs_AllowScanToSubcase
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.MobileAllowManageAttachments
                    Return SettingDropDownItemNew.No
                Case SettingEnum.MobileMarkDocAsFavourite
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.MobileCanMakeCasesPublic
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.MobileCanMakeDocumentsPublic
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.ImportPropertyList_SearchProperesInNewestVersion
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Client_RevisionListPermission_Delete_OutOfDatePermission_Enabled
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.AllowStaticOrganizational
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.Adobe_API_CreateImageOnPdfOrigo, SettingEnum.Adobe_API_ExtractTextFromImagesInPDF
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.AllowMoveDocument
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.OutlookAddin_AttachWordToDocument_SavePopup_Enabled, SettingEnum.Web_ShowRelatedArchivedCases, SettingEnum.Module_Customer_ShowClosedCases
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.OutlookAddin_ProcessDocument
                    Return SettingDropDownItemNew.No
                Case SettingEnum.OutlookAddin_Action
                    Return SettingDropDownItemNew.OutlookAddin_Action_NewVersionOfExisting
                Case SettingEnum.OutlookAddin_Version
                    Return SettingDropDownItemNew.OutlookAddin_Version_Classic
                ' TwoFactorAuthentication and FormLoginAuthentication_Enabled share the Normal
                ' default but not their lists: the first is offered four items, the second only
                ' the first three of those.
                Case SettingEnum.TwoFactorAuthentication, SettingEnum.FormLoginAuthentication_Enabled
                    Return SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Normal
                ' Numbers is the first of the three pin-content items, before Letters and Mixed.
                Case SettingEnum.TwoFactorAuthentication_PinContent
                    Return SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Numbers
                ' Both settings share a three-item list, and this default is its first item,
                ' before the optional and mandatory two-factor items.
                Case SettingEnum.TwoFactorAuthentication_TypeAuthentication, SettingEnum.TwoFactorAuthentication_TextMessageAsContent
                    Return SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly
                Case SettingEnum.FileListDoubleClickAction
                    Return SettingDropDownItemNew.Locate
                Case SettingEnum.Scheduler_FixDocumentPermissions
                    Return SettingDropDownItemNew.QuickSearch_SearchByTitleName
                ' Properties is the third of the three items offered, after Ask and Locate.
                Case SettingEnum.FileProperties_PropertyTab_ShowIfNoPropertyList
                    Return SettingDropDownItemNew.Properties
                ' Locate is the second of the four items offered, after Ask and before Properties
                ' and View.
                Case SettingEnum.Module_Customer_File_AllowOpen
                    Return SettingDropDownItemNew.Locate
                Case SettingEnum.AllowChangeOfVirtualPath
                    Return SettingDropDownItemNew.Document_Preview_Cache_1_Month
                ' CombinedAndNewVersion is the third of the three storage items offered for this
                ' setting.
                Case SettingEnum.ElectronicSigning_StoreSignedDocumentsAs
                    Return SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_CombinedAndNewVersion
                ' All four settings are in the shared Yes/No clause, so their default No is the
                ' second item of their lists.
                Case SettingEnum.PasswordComplexity, SettingEnum.SecurityPasswordHistoryEnabled, SettingEnum.SignInReminder_ShowOnMobileIfRemindOn, SettingEnum.AllowGdprAccessToCustomers
                    Return SettingDropDownItemNew.No
                Case SettingEnum.ShowActionlogAsArchive
                    Return SettingDropDownItemNew.No
                ' Each of these is offered Yes then No, three through the shared clause and
                ' CompactDesign through its own, so Yes is the first item.
                Case SettingEnum.Security_FormAuthentication_CheckPasswordAgeOnLogin, SettingEnum.CompactDesign, SettingEnum.SecurityPasswordFailedAuthenticationLockEnabled, SettingEnum.ShowCompanyConsentAgreementAccess
                    Return SettingDropDownItemNew.Yes
                ' Alphanumeric is the first of the two items offered, before Alphabetic.
                Case SettingEnum.OrganizationSortingLogic
                    Return SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric
                Case SettingEnum.User_AuthenticationUsers_AllowUpdateFromCitizenCard, SettingEnum.User_AuthenticationUsers_AllowUpdateFromIMM
                    Return SettingDropDownItemNew.Yes
                ' None is the first of the five items offered, before Incoming, Outgoing, Internal
                ' and Working_document.
                Case SettingEnum.SearchByPhraseInAdd
                    Return SettingDropDownItemNew.None
                Case SettingEnum.AutomaticalCheckInAfterSigning
                    Return SettingDropDownItemNew.Yes
                ' AuthenticationUsers_CPR_Optional is the second of the five items in the list
                ' both settings share.
                Case SettingEnum.User_ksergDefaultPropertyListCaseDocMultiId, SettingEnum.User_AuthenticationUsers_AllowEditOwn
                    Return SettingDropDownItemNew.AuthenticationUsers_CPR_Optional
                ' The only default that depends on stored data:
                ' Settings.GetLanguageFromSettings(provider) decides, DanishDk giving
                ' EnabledSigningTypes_Both and any other language
                ' EnabledSigningTypes_OnlyElectronic. An exception from that lookup leaves this
                ' method; GetSettingValueDropDownItemNew catches it and returns NotDefined.
                Case SettingEnum.EnabledSigningTypes
                    If Settings.GetLanguageFromSettings(provider) = Enums.Languages.DanishDk Then
                        Return SettingDropDownItemNew.EnabledSigningTypes_Both
                    Else
                        Return SettingDropDownItemNew.EnabledSigningTypes_OnlyElectronic
                    End If
                ' All three usage-report settings share one Yes/No list; two default to Yes, and
                ' ExternalConsultantsOnly, just below, defaults to No.
                Case SettingEnum.DefaultPageView_UsageReport_UserSpecified,
                    SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsEnabled
                    Return SettingDropDownItemNew.Yes
                Case SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsOnly
                    Return SettingDropDownItemNew.No
                ' Never is the first of the seven items offered, followed by day-count items
                ' ending with the 360-day item.
                Case SettingEnum.PasswordComplexity_KeepInDBInactiveUsersDays
                    Return SettingDropDownItemNew.Never
                Case SettingEnum.Adobe_API_DefaultCompression
                    Return SettingDropDownItemNew.No
                Case SettingEnum.EntraId_API_UserProvisioning_SynchronizationMethod
                    Return SettingDropDownItemNew.EntraId_SynchronizationMethod_List
                ' Both logo settings default to DirEditing_HD, the first of their two items; the
                ' two rotation settings below default to DirEditing_AppDataLocal, also the first
                ' of theirs.
                Case SettingEnum.MyOrgLogo, SettingEnum.SystemAdmLogo
                    Return SettingDropDownItemNew.DirEditing_HD
                Case SettingEnum.ApiKey_CurrentUser_Rotation_SaveDir,
                    SettingEnum.ApiKey_SystemAdm_Rotation_SaveDir
                    Return SettingDropDownItemNew.DirEditing_AppDataLocal
                Case SettingEnum.OutlookExtensionMainMessage
                    Return SettingDropDownItemNew.OutlookExtensionMainMessage_EML
                ' Reached by drop-down settings that no clause above names. For example,
                ' Notification_SMTP_SecurityMode and ShowTaskUsage have lists in
                ' GetDropDownListItems but no clause here, so their default is NotDefined.
                Case Else
                    Return SettingDropDownItemNew.NotDefined
            End Select
        End If

    End Function

    ''' <summary>
    ''' Maps a setting to the ordered choices a drop-down offers; items appear in the order they are
    ''' added. It reads no stored data and does not check the setting's value type, so a setting of
    ''' another kind, or a drop-down setting that no clause names, gets an empty list rather than
    ''' Nothing or an exception.
    ''' </summary>
    Public Shared Function GetDropDownListItems(settingEnum As SettingEnum) As List(Of SettingDropDownItemNew)
        ' A new list is built on every call, so a caller may change the returned list without
        ' affecting later calls.
        Dim dropDownItems As New List(Of SettingDropDownItemNew)
        ' As in the default table, the first Case that names a setting decides its items; nothing
        ' here checks that the default from GetDefaultItemForDropDownListItem is among them.
        Select Case settingEnum
            Case SettingEnum.DefaultMailTask, SettingEnum.SendMailFromDocumentTask, SettingEnum.SendMailFromUserTask
                dropDownItems.Add(SettingDropDownItemNew.NoEMail)
                dropDownItems.Add(SettingDropDownItemNew.SingleTask)
                dropDownItems.Add(SettingDropDownItemNew.ListOfTasks)

            Case SettingEnum.EMailNotificationsSending, SettingEnum.EMailNotificationOfPlannedMaintenance
                dropDownItems.Add(SettingDropDownItemNew.Never)

                dropDownItems.Add(SettingDropDownItemNew.SevenDaysAWeek)
                dropDownItems.Add(SettingDropDownItemNew.FiveDaysAWeek)
                dropDownItems.Add(SettingDropDownItemNew.OnceAWeek)

            Case SettingEnum.Notification_Smtp_Auth_Method
                dropDownItems.Add(SettingDropDownItemNew.Authentication_Basic)
                dropDownItems.Add(SettingDropDownItemNew.Authentication_OAuth2)

            ' Five security-mode items, listed from None through the StartTsl variants.
            Case SettingEnum.Notification_SMTP_SecurityMode
                dropDownItems.Add(SettingDropDownItemNew.Notification_SMTP_SecirityMode_None)
                dropDownItems.Add(SettingDropDownItemNew.Notification_SMTP_SecirityMode_Auto)
                dropDownItems.Add(SettingDropDownItemNew.Notification_SMTP_SecirityMode_SSlOnConnect)
                dropDownItems.Add(SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTsl)
                dropDownItems.Add(SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTslWhenAvailable)

            Case SettingEnum.Notification_OAuth2_Provider
                dropDownItems.Add(SettingDropDownItemNew.OAuth2_None)
                dropDownItems.Add(SettingDropDownItemNew.OAuth2_AzurePublic)
                dropDownItems.Add(SettingDropDownItemNew.OAuth2_AzureChina)
                dropDownItems.Add(SettingDropDownItemNew.OAuth2_AzureGermany)
                dropDownItems.Add(SettingDropDownItemNew.OAuth2_AzureUSGovernment)

            Case SettingEnum.MultilanguageText, SettingEnum.Scheduler_ApiKeyRequestsCleaner
                dropDownItems.Add(SettingDropDownItemNew.Never)
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.CheckBox)
                dropDownItems.Add(SettingDropDownItemNew.Always)

            Case SettingEnum.ReadStatus, SettingEnum.UpdateVersionsConnectedToDocument
                dropDownItems.Add(SettingDropDownItemNew.Checked)
                dropDownItems.Add(SettingDropDownItemNew.Unchecked)

            ' Two items; CreateNewDocument defaults to File, the first.
            Case SettingEnum.CreateNewDocument
                dropDownItems.Add(SettingDropDownItemNew.File)
                dropDownItems.Add(SettingDropDownItemNew.Project)

            ' Ask comes first, matching this setting's default.
            Case SettingEnum.AllowChangeNameOfCreatedDocument
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.ShowDocument)
                dropDownItems.Add(SettingDropDownItemNew.ShowDocument_DraftVersion)

            Case SettingEnum.DocumentProperties
                dropDownItems.Add(SettingDropDownItemNew.LocateDocument)
                dropDownItems.Add(SettingDropDownItemNew.ShowDocument)
                dropDownItems.Add(SettingDropDownItemNew.ShowDocument_DraftVersion)
                dropDownItems.Add(SettingDropDownItemNew.Ask)

            ' Two items, Ask first, which is also the default for AllowEditingAnyDraft.
            Case SettingEnum.AllowEditingAnyDraft
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.DocumentAfterUpload_DoNotAskAndRemainSource)

            ' The shared Yes/No clause: every setting named here is offered Yes then No. Their
            ' defaults vary per setting, for example Yes for DefaultLetStatusShowDialogWhenSent
            ' and No for ReceiverFromOriginalMail.
            Case SettingEnum.ReceiverFromOriginalMail, SettingEnum.DefaultLetStatusShowDialogWhenSent,
                SettingEnum.UseGenericMailAttachmentsMacHandler,
                SettingEnum.AllowCreatingCaseFromInboxOrArchive, SettingEnum.MultipleRowSelectInLanguageGrid, SettingEnum.AllowEditPublishedDoc, SettingEnum.ShowDocumentsAddedByCustomers,
                SettingEnum.Inbox_AddAttachmentAs_AllowScanToSubcase, SettingEnum.ShowCompanyConsentAgreementAccess, SettingEnum.Weekends, SettingEnum.SaveWordDoc,
                SettingEnum.SavePowerpointPresentation, SettingEnum.SaveExcelSheet,
                SettingEnum.SimpleUpload,
                SettingEnum.SimpleExportOnDoubleclick, SettingEnum.SimpleExportAfterClickOK,
                SettingEnum.PasswordKeepActive, SettingEnum.Security_ApplyPasswordPolicyToAuthenticationPIN, SettingEnum.OSSettingTranslateDanishCharacters, SettingEnum.ShowInternalDocsInUserPages,
                SettingEnum.ShowTaskUsage, SettingEnum.Timer_AskForNoteWhenManualTimeRecording, SettingEnum.ShowCasesOnServiceCustomer_ChildCasesEnabled, SettingEnum.APIAllowCallFromOldWebService,
                SettingEnum.UserDisableCalendarFunction, SettingEnum.AllowEditingOfUserMotherOrgIDOnUserInfoPage, SettingEnum.SigningDocumentCoordinateStorageEnabled,
                SettingEnum.Scheduler_SendMailFromNewToAttachments, SettingEnum.IsTwainEnabled, SettingEnum.ForceLogoutAfterAccess,
                SettingEnum.ExtractInformationFromDocumentOnUpload, SettingEnum.DetectTextInDocumentsUploadedOnAPI,
                SettingEnum.PublicAccess_CopyInternalDocuments, SettingEnum.ABright_Inherit_UINumber_From_ParentCompany,
                SettingEnum.Client_ShowHelpTipOfTheDay, SettingEnum.UserPassword_ValidateOnNewPage,
                SettingEnum.CheckUploadedDocHasMalware_CheckExternalSystemAvailability, SettingEnum.UseCPRValidationForInputOnUserPages, SettingEnum.DefaultToStayLogged, SettingEnum.Client_RevisionListPermission_Delete_AllowForMajorVersions,
                SettingEnum.Client_RevisionListPermission_Delete_OutOfDatePermission_Enabled, SettingEnum.AllowWebCustomersToCreateCases, SettingEnum.AllowServiceCustomersToCreateCases,
                SettingEnum.AllowMailCustomersToCreateCases, SettingEnum.AllowAPICustomersToCreateCases, SettingEnum.ShowABTypesForCustomers,
                SettingEnum.AllowIdleTimeoutAccumulate, SettingEnum.DefaultLetStatusAutoCreatePdf, SettingEnum.Client_AllowCustomerRoleForRegularUser, SettingEnum.UseStringReplacementInRecord_Title,
                SettingEnum.AllowCreationOfDraft, SettingEnum.AllowCreateOrUpdateDraftInCheckoutDirectory, SettingEnum.ImportPropertyList_SearchProperesInNewestVersion,
                SettingEnum.RequestNewPassword_Enabled,
                SettingEnum.ConvertEMLtoMSG, SettingEnum.GroupMemberShowInFolders, SettingEnum.GroupMemberCheckoutDirectoryAutoRemove,
                SettingEnum.Module_Customer_ShowClosedCases, SettingEnum.Web_ShowRelatedArchivedCases, SettingEnum.Module_Disable_Checkout_Folder,
                SettingEnum.InsertTasksAfterCreatingACaseFromMail, SettingEnum.Inserttasksaftercreatingacasefrommailrecieved, SettingEnum.MapDocumentWordphraseToText, SettingEnum.ShowActionlogAsArchive, SettingEnum.PasswordComplexity,
                SettingEnum.OutlookAddin_AttachWordToDocument_SavePopup_Enabled, SettingEnum.SecurityPasswordFailedAuthenticationLockEnabled, SettingEnum.SecurityPasswordHistoryEnabled,
                SettingEnum.Adobe_API_CreateImageOnPdfOrigo, SettingEnum.Adobe_API_ExtractTextFromImagesInPDF,
                SettingEnum.Security_FormAuthentication_CheckPasswordAgeOnLogin, SettingEnum.SignInReminder_ShowOnMobileIfRemindOn, SettingEnum.AutomaticalCheckInAfterSigning,
                SettingEnum.AllowGdprAccessToCustomers,
                SettingEnum.DoesAllowEditOrDelete, SettingEnum.ShowAddDocumentDialog, SettingEnum.ClearMailMessageFolderOnXDaysBasis, SettingEnum.ClearMailMessageFolder,
                SettingEnum.ClearEventLog, SettingEnum.CheckInOnSaveAs, SettingEnum.CheckDocStatusWhenOpenedByDoubleClick, SettingEnum.AllowNegativeTimer,
                SettingEnum.BlockWebDocumentLists, SettingEnum.UseReCaptcha, SettingEnum.Inbox_Attachments_Auto_Delete_Enabled, SettingEnum.AskForNoteWhenAutomaticTimeRecording,
                SettingEnum.CalendarWeekShow, SettingEnum.SaveExcelTemplate, SettingEnum.SaveWordTemplate, SettingEnum.CaseList_ShowCases_ShowDocuments,
                SettingEnum.MobileCanMakeCasesPublic, SettingEnum.MobileCanMakeDocumentsPublic, SettingEnum.AllowStaticOrganizational, SettingEnum.MobileMarkDocAsFavourite,
                SettingEnum.OutlookAddin_ProcessDocument, SettingEnum.MobileAllowManageAttachments

                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)
            ' A third item, ForceChecked, is added here; ReadStatus and
            ' UpdateVersionsConnectedToDocument are offered only Checked and Unchecked.
            Case SettingEnum.CheckedOutDocument
                dropDownItems.Add(SettingDropDownItemNew.Checked)
                dropDownItems.Add(SettingDropDownItemNew.Unchecked)
                dropDownItems.Add(SettingDropDownItemNew.ForceChecked)

            ' Six minute items in ascending order; the default, Fifteen, is the third.
            Case SettingEnum.PasswordKeepActiveAfterXMinutes
                dropDownItems.Add(SettingDropDownItemNew.Five)
                dropDownItems.Add(SettingDropDownItemNew.Ten)
                dropDownItems.Add(SettingDropDownItemNew.Fifteen)
                dropDownItems.Add(SettingDropDownItemNew.Twenty)
                dropDownItems.Add(SettingDropDownItemNew.TwentyFive)
                dropDownItems.Add(SettingDropDownItemNew.Thirty)

            ' Four items for FileDoubleClickAction; FileListDoubleClickAction further down is
            ' offered only Locate and ShowProperties, although both default to Locate.
            Case SettingEnum.FileDoubleClickAction
                dropDownItems.Add(SettingDropDownItemNew.Locate)
                dropDownItems.Add(SettingDropDownItemNew.Properties)
                dropDownItems.Add(SettingDropDownItemNew.View)
                dropDownItems.Add(SettingDropDownItemNew.Ask)

            Case SettingEnum.OfficeServerFileDisplayMode
                dropDownItems.Add(SettingDropDownItemNew.Search)
                dropDownItems.Add(SettingDropDownItemNew.List)

            Case SettingEnum.EmailAfterUpdate
                dropDownItems.Add(SettingDropDownItemNew.OneWay)
                dropDownItems.Add(SettingDropDownItemNew.BothWay)

            Case SettingEnum.FileListExtractedTextPropertyForText
                dropDownItems.Add(SettingDropDownItemNew.ExtractedText)
                dropDownItems.Add(SettingDropDownItemNew.ImagePreview)
                dropDownItems.Add(SettingDropDownItemNew.OSHandler)

            ' These two settings have clauses of their own but get the same Yes, No pair as the
            ' shared clause; both default to No.
            Case SettingEnum.CheckUploadedDocHasMalware
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            Case SettingEnum.RemoveMacroInOfficeFiles
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            Case SettingEnum.RecievedDate, SettingEnum.AltinnSectionHeader_ConvertOutlookPopup_FileDate_OutlookDateToUse, SettingEnum.AltinnSection_AddTasksAfterSendingCaseWithAttachmentOnOutlook
                dropDownItems.Add(SettingDropDownItemNew.OutlookCurrentDate)
                dropDownItems.Add(SettingDropDownItemNew.OutlookSentDate)

            Case SettingEnum.DateToUse
                dropDownItems.Add(SettingDropDownItemNew.UploadCurrentDate)
                dropDownItems.Add(SettingDropDownItemNew.UploadCreatedDate)
                dropDownItems.Add(SettingDropDownItemNew.UploadLastModifiedDate)

            Case SettingEnum.AskCheckInForSeveralDocs
                dropDownItems.Add(SettingDropDownItemNew.UseModuleRole)
                dropDownItems.Add(SettingDropDownItemNew.UseABRole)

            ' Three items, Ask first, which is also the default for AllowDelete.
            Case SettingEnum.AllowDelete
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.AutomaticRepublish)
                dropDownItems.Add(SettingDropDownItemNew.DoNothing)

            ' AddRange with an array adds Yes, No, Ask in array order; the two settings share this
            ' list but not their defaults.
            Case SettingEnum.ShowPreviewForFileType, SettingEnum.AllowMarkAsRead
                dropDownItems.AddRange(New SettingDropDownItemNew() {SettingDropDownItemNew.Yes, SettingDropDownItemNew.No, SettingDropDownItemNew.Ask})

            Case SettingEnum.AllowCreateNewDocumentAsHtml
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' The same three upload-date items in the same order as DateToUse, although each of
            ' the three settings defaults to a different one.
            Case SettingEnum.ClientApplication_FileDateToUse, SettingEnum.Web_FileDateToUse
                dropDownItems.Add(SettingDropDownItemNew.UploadCurrentDate)
                dropDownItems.Add(SettingDropDownItemNew.UploadCreatedDate)
                dropDownItems.Add(SettingDropDownItemNew.UploadLastModifiedDate)

            Case SettingEnum.TemplatePreviewsViewType
                dropDownItems.Add(SettingDropDownItemNew.TemplatePreviewsViewType_Thumbnails)
                dropDownItems.Add(SettingDropDownItemNew.TemplatePreviewsViewType_Details)

            Case SettingEnum.ExplorerViewType
                dropDownItems.Add(SettingDropDownItemNew.ExplorerViewType_Details)
                dropDownItems.Add(SettingDropDownItemNew.ExplorerViewType_List)

            ' Three rules; the default is the last, FirstFourDayWeek.
            Case SettingEnum.General_WeekNumberingRule
                dropDownItems.Add(SettingDropDownItemNew.WeekNumberingRule_FirstDay)
                dropDownItems.Add(SettingDropDownItemNew.WeekNumberingRule_FirstFullWeek)
                dropDownItems.Add(SettingDropDownItemNew.WeekNumberingRule_FirstFourDayWeek)

            Case SettingEnum.UserReport_UpdateLastModifiedDate
                dropDownItems.Add(SettingDropDownItemNew.DocumentCheckInMajorVersion)
                dropDownItems.Add(SettingDropDownItemNew.DocumentCheckInMinorVersion)
                dropDownItems.Add(SettingDropDownItemNew.DocumentCheckInLastUserChoice)

            ' Ten expiry items in ascending duration, ending with the Never item; the default is
            ' the first.
            Case SettingEnum.ApiKeyRequestsDeleteDefaultExpiration
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_5_Minutes)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_10_Minutes)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_15_Minutes)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_30_Minutes)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_1_Hour)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_2_Hours)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_4_Hours)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_8_Hours)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_1_Day)
                dropDownItems.Add(SettingDropDownItemNew.API_iPhone_ExpireTime_Never)

            Case SettingEnum.OptimizePicturesBeforeUpload
                dropDownItems.Add(SettingDropDownItemNew.OptimizePicturesBeforeUpload_Never)
                dropDownItems.Add(SettingDropDownItemNew.OptimizePicturesBeforeUpload_Always)

            ' Four fixed sizes from smallest to largest, then Original_Size, which is the default.
            Case SettingEnum.OptimizedPictureSize

                dropDownItems.Add(SettingDropDownItemNew.OptimizedPictureSize_Smaller_640x480)
                dropDownItems.Add(SettingDropDownItemNew.OptimizedPictureSize_Small_800x600)
                dropDownItems.Add(SettingDropDownItemNew.OptimizedPictureSize_Medium_1024x768)
                dropDownItems.Add(SettingDropDownItemNew.OptimizedPictureSize_Large_1280x1024)
                dropDownItems.Add(SettingDropDownItemNew.OptimizedPictureSize_Original_Size)

            Case SettingEnum.AllowCreateNewDocumentAsTiff
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' Five counts in ascending order; the default is the smallest, TwoHundred.
            Case SettingEnum.SearchRecentGetTopRecordsValue
                dropDownItems.Add(SettingDropDownItemNew.TwoHundred)
                dropDownItems.Add(SettingDropDownItemNew.FiveHundred)
                dropDownItems.Add(SettingDropDownItemNew.Thousand)
                dropDownItems.Add(SettingDropDownItemNew.SearchGetTopRecordsValue_TwoThousand)
                dropDownItems.Add(SettingDropDownItemNew.SearchGetTopRecordsValue_ThreeThousand)
            Case SettingEnum.ShowCompanyByCVR_AddressInFile,
                SettingEnum.PublicAccess_CopyInternalDocuments_ReplaceCurrentContentWithPdf,
                SettingEnum.CompactDesign
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' Ask, Locate, Properties here; Module_Customer_File_AllowOpen below adds View as a
            ' fourth item.
            Case SettingEnum.FileProperties_PropertyTab_ShowIfNoPropertyList
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.Locate)
                dropDownItems.Add(SettingDropDownItemNew.Properties)

            Case SettingEnum.AllowMoveDocument
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            Case SettingEnum.Module_Customer_File_AllowOpen
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.Locate)
                dropDownItems.Add(SettingDropDownItemNew.Properties)
                dropDownItems.Add(SettingDropDownItemNew.View)

            ' Three cache items; the default is the third, Document_Preview_Cache_1_Month.
            Case SettingEnum.AllowChangeOfVirtualPath
                dropDownItems.Add(SettingDropDownItemNew.Document_Preview_Cache_No)
                dropDownItems.Add(SettingDropDownItemNew.Document_Preview_Cache_1_Week)
                dropDownItems.Add(SettingDropDownItemNew.Document_Preview_Cache_1_Month)

            Case SettingEnum.AB_ExplorerView
                dropDownItems.Add(SettingDropDownItemNew.AB_ExplorerViewType_Companies)
                dropDownItems.Add(SettingDropDownItemNew.AB_ExplorerViewType_Persons)

            Case SettingEnum.CPR_Validation
                dropDownItems.Add(SettingDropDownItemNew.CPR_Validation_Comply)
                dropDownItems.Add(SettingDropDownItemNew.CPR_Validation_Warning)

            Case SettingEnum.MobileDocumentSorting
                dropDownItems.Add(SettingDropDownItemNew.MobileDocumentSorting_ByName)
                dropDownItems.Add(SettingDropDownItemNew.MobileDocumentSorting_ByLastEdited)
                dropDownItems.Add(SettingDropDownItemNew.MobileDocumentSorting_ByCreated)

            ' No, Ask, CopyAutomatically for the three access settings; all three default to No.
            Case SettingEnum.ClientSurveyDefaultAccess, SettingEnum.SurveySubscriberDefaultAccess, SettingEnum.FeedbackFormDefaultAccess
                dropDownItems.Add(SettingDropDownItemNew.No)
                dropDownItems.Add(SettingDropDownItemNew.Ask)
                dropDownItems.Add(SettingDropDownItemNew.CopyAutomatically)

            ' Six encoding items; the default is the fifth, Encoding_UTF7.
            Case SettingEnum.Encoding
                dropDownItems.Add(SettingDropDownItemNew.Encoding_ASCII)
                dropDownItems.Add(SettingDropDownItemNew.Encoding_Default)
                dropDownItems.Add(SettingDropDownItemNew.Encoding_Unicode)
                dropDownItems.Add(SettingDropDownItemNew.Encoding_UTF32)
                dropDownItems.Add(SettingDropDownItemNew.Encoding_UTF7)
                dropDownItems.Add(SettingDropDownItemNew.Encoding_UTF8)

            Case SettingEnum.EBooksIntegration_Store
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_Addressbook)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_AuthRoot)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_CertificateAuthority)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_Disallowed)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_My)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_Root)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_TrustedPeople)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_Store_TrustedPublisher)

            Case SettingEnum.EBooksIntegration_CertificateStoreLocation

                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_StoreLocation_CurrentUser)
                dropDownItems.Add(SettingDropDownItemNew.EBooksIntegration_StoreLocation_LocalMachine)

            Case SettingEnum.ClientLoginMethod
                dropDownItems.Add(SettingDropDownItemNew.ClientLoginMethod_Regular)
                dropDownItems.Add(SettingDropDownItemNew.ClientLoginMethod_EntraId)

            ' Three items; the default is the third, the combined title-and-extension item.
            Case SettingEnum.UniqueDocumentTitles
                dropDownItems.Add(SettingDropDownItemNew.UniqueDocumentTitles_MustBeUnique)
                dropDownItems.Add(SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual)
                dropDownItems.Add(SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined)

            Case SettingEnum.Copy_Document_To_New

                dropDownItems.Add(SettingDropDownItemNew.CopyDocToNew_AsSource)
                dropDownItems.Add(SettingDropDownItemNew.CopyDocToNew_Draft)
                dropDownItems.Add(SettingDropDownItemNew.CopyDocToNew_Published)

            Case SettingEnum.PublicAccess_CopyInternalDocuments_AllowCreatingDocumentIfPdfVersionPublished
                dropDownItems.Add(SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_AllowIfDocumentPublished)
                dropDownItems.Add(SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_CopyLatestVersion)
                dropDownItems.Add(SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_DontAllow)

            Case SettingEnum.OfficeIntegration_WordPhrasesTreeExpandDefaultState
                dropDownItems.Add(SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllExpanded)
                dropDownItems.Add(SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllCollapsed)
                dropDownItems.Add(SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_RememberLastUsed)

            Case SettingEnum.Security_ApplyApplicationPasswordPolicyToSettingsChanges
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            Case SettingEnum.PreviewStyle
                dropDownItems.Add(SettingDropDownItemNew.PreviewStyle_Horizontal)
                dropDownItems.Add(SettingDropDownItemNew.PreviewStyle_Vertical)

            Case SettingEnum.SecurityPasswordComplexityContainsUpperCase, SettingEnum.SecurityPasswordComplexityContainsLowerCase, SettingEnum.PasswordPolicyComplexity_RequireNumbers, SettingEnum.SecurityPasswordComplexityContainsSpecial
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' A one-item list, so the default is the only choice.
            Case SettingEnum.PasswordPolicyComplexity_MinLength
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordComplexityMinLength)
            ' Seven items numbered 0 to 6; the default is the first, HistoryCheck_0.
            Case SettingEnum.SecurityPasswordHistoryCheck
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_0)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_1)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_2)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_3)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_4)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_5)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryCheck_6)

            ' Four minimum ages 0, 1, 5 and 30; the default is the last.
            Case SettingEnum.PasswordPolicyHistoryOrder_MinimumAge
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMinAge_0)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMinAge_1)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMinAge_5)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMinAge_30)
            ' Seven maximum ages from 0 to 365; the default is the fourth, MaxAge_90.
            Case SettingEnum.PasswordPolicyHistoryOrder_MaximumAge
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_0)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_30)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_60)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_120)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_180)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_365)

            Case SettingEnum.Client_Scan_UseOptionalOutputPath
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' A one-item list, so the default is the only choice.
            Case SettingEnum.Explorer_PreviewType
                dropDownItems.Add(SettingDropDownItemNew.Explorer_PreviewType_DynamicPdf)

            Case SettingEnum.Explorer_PreviewCachingGeneration
                dropDownItems.Add(SettingDropDownItemNew.Immediately)
                dropDownItems.Add(SettingDropDownItemNew.Dayly)

            ' Three items with NoPreview first, which is the default; PreviewStyle above is
            ' offered only the Horizontal and Vertical items and defaults to Vertical.
            Case SettingEnum.PreviewStyleType
                dropDownItems.Add(SettingDropDownItemNew.PreviewStyle_NoPreview)
                dropDownItems.Add(SettingDropDownItemNew.PreviewStyle_Horizontal)
                dropDownItems.Add(SettingDropDownItemNew.PreviewStyle_Vertical)

            Case SettingEnum.Permission_Target_Selection
                dropDownItems.Add(SettingDropDownItemNew.Permission_Target_Selection_GroupsAndUsers)
                dropDownItems.Add(SettingDropDownItemNew.Permission_Target_Selection_GroupsOnly)
                dropDownItems.Add(SettingDropDownItemNew.Permission_Target_Selection_UsersOnly)

            Case SettingEnum.OutlookAddin_Action
                dropDownItems.Add(SettingDropDownItemNew.OutlookAddin_Action_NewVersionOfExisting)
                dropDownItems.Add(SettingDropDownItemNew.OutlookAddin_Action_SaveInSameLocation)

            Case SettingEnum.OutlookAddin_Version
                dropDownItems.Add(SettingDropDownItemNew.OutlookAddin_Version_Classic)
                dropDownItems.Add(SettingDropDownItemNew.OutlookAddin_Version_TNO)

            ' Four items for TwoFactorAuthentication; FormLoginAuthentication_Enabled, below, gets
            ' only the first three.
            Case SettingEnum.TwoFactorAuthentication
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Normal)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_TwoFactor)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_OneTimePasswords)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Authenticator)

            Case SettingEnum.FormLoginAuthentication_Enabled
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Normal)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_TwoFactor)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_OneTimePasswords)

            Case SettingEnum.TwoFactorAuthentication_PinContent
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Numbers)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Letters)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Mixed)

            ' Three items shared by both settings; the default for both is the first.
            Case SettingEnum.TwoFactorAuthentication_TypeAuthentication, SettingEnum.TwoFactorAuthentication_TextMessageAsContent
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_TwoFactorOptional)
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_TwoFactorMandatory)

            ' Only two items here, unlike the four offered for FileDoubleClickAction.
            Case SettingEnum.FileListDoubleClickAction
                dropDownItems.Add(SettingDropDownItemNew.Locate)
                dropDownItems.Add(SettingDropDownItemNew.ShowProperties)

            Case SettingEnum.Scheduler_FixDocumentPermissions
                dropDownItems.Add(SettingDropDownItemNew.QuickSearch_SearchByFreeText)
                dropDownItems.Add(SettingDropDownItemNew.QuickSearch_SearchByTitleName)

            ' Three storage items; the default is the third, CombinedAndNewVersion.
            Case SettingEnum.ElectronicSigning_StoreSignedDocumentsAs
                dropDownItems.Add(SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_NewCombinedDocument)
                dropDownItems.Add(SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_UpdateAsNewPDFVersion)
                dropDownItems.Add(SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_CombinedAndNewVersion)

            Case SettingEnum.OrganizationSortingLogic
                dropDownItems.Add(SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric)
                dropDownItems.Add(SettingDropDownItemNew.OrganizationSortingLogic_Alphabetic)

            Case SettingEnum.User_AuthenticationUsers_AllowUpdateFromCitizenCard, SettingEnum.User_AuthenticationUsers_AllowUpdateFromIMM
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' Five items with None first, which is the default.
            Case SettingEnum.SearchByPhraseInAdd
                dropDownItems.Add(SettingDropDownItemNew.None)
                dropDownItems.Add(SettingDropDownItemNew.Incoming)
                dropDownItems.Add(SettingDropDownItemNew.Outgoing)
                dropDownItems.Add(SettingDropDownItemNew.Internal)
                dropDownItems.Add(SettingDropDownItemNew.Working_document)

            ' Five items shared by both settings; the default is the second,
            ' AuthenticationUsers_CPR_Optional.
            Case SettingEnum.User_ksergDefaultPropertyListCaseDocMultiId, SettingEnum.User_AuthenticationUsers_AllowEditOwn
                dropDownItems.Add(SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly)
                dropDownItems.Add(SettingDropDownItemNew.AuthenticationUsers_CPR_Optional)
                dropDownItems.Add(SettingDropDownItemNew.AuthenticationUsers_CPR_Mandatory)
                dropDownItems.Add(SettingDropDownItemNew.AuthenticationUsers_SMS_Optional)
                dropDownItems.Add(SettingDropDownItemNew.AuthenticationUsers_SMS_Mandatory)
            ' Three items; which one is the default depends on the language read in
            ' GetDefaultItemForDropDownListItem: the first for most languages, the third for
            ' DanishDk.
            Case SettingEnum.EnabledSigningTypes
                dropDownItems.Add(SettingDropDownItemNew.EnabledSigningTypes_OnlyElectronic)
                dropDownItems.Add(SettingDropDownItemNew.EnabledSigningTypes_OnlyNemId)
                dropDownItems.Add(SettingDropDownItemNew.EnabledSigningTypes_Both)
            ' Yes then No for all three usage-report settings; two default to Yes,
            ' ExternalConsultantsOnly to No.
            Case SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsEnabled, SettingEnum.DefaultPageView_UsageReport_UserSpecified, SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsOnly
                dropDownItems.Add(SettingDropDownItemNew.Yes)
                dropDownItems.Add(SettingDropDownItemNew.No)

            ' Never first, then day-count items ending with the 360-day item; the default is
            ' Never.
            Case SettingEnum.PasswordComplexity_KeepInDBInactiveUsersDays
                dropDownItems.Add(SettingDropDownItemNew.Never)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_30)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_60)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_120)
                dropDownItems.Add(SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_180)
                dropDownItems.Add(SettingDropDownItemNew.User_KeepInDBDisabledUsersDays_360Days)
            Case SettingEnum.Adobe_API_DefaultCompression
                dropDownItems.Add(SettingDropDownItemNew.No)
                dropDownItems.Add(SettingDropDownItemNew.Adobe_API_DefaultCompression_Low)
                dropDownItems.Add(SettingDropDownItemNew.Adobe_API_DefaultCompression_Medium)
                dropDownItems.Add(SettingDropDownItemNew.Adobe_API_DefaultCompression_High)

            Case SettingEnum.EntraId_API_UserProvisioning_SynchronizationMethod
                dropDownItems.Add(SettingDropDownItemNew.EntraId_SynchronizationMethod_List)
                dropDownItems.Add(SettingDropDownItemNew.EntraId_SynchronizationMethod_Pattern)

            ' Two items each; the logo settings default to the first, DirEditing_HD, and the
            ' rotation settings below share the same second item.
            Case SettingEnum.MyOrgLogo, SettingEnum.SystemAdmLogo
                dropDownItems.Add(SettingDropDownItemNew.DirEditing_HD)
                dropDownItems.Add(SettingDropDownItemNew.DirEditing_OneDriveLocal)

            Case SettingEnum.ApiKey_CurrentUser_Rotation_SaveDir, SettingEnum.ApiKey_SystemAdm_Rotation_SaveDir
                dropDownItems.Add(SettingDropDownItemNew.DirEditing_AppDataLocal)
                dropDownItems.Add(SettingDropDownItemNew.DirEditing_OneDriveLocal)

            Case SettingEnum.OutlookExtensionMainMessage
                dropDownItems.Add(SettingDropDownItemNew.OutlookExtensionMainMessage_EML)
                dropDownItems.Add(SettingDropDownItemNew.OutlookExtensionMainMessage_MSG)
        End Select


        ' A setting named by no Case reaches this point with the list still empty.
        Return dropDownItems
    End Function

    ''' <summary>
    ''' Resolves the current item for a setting at the given level: shared cache first, then a
    ''' direct load through provider, then the fixed default. The outer Try catches every exception
    ''' raised along the way, including the ArgumentException GetDefaultItemForDropDownListItem
    ''' throws for a setting not of the drop-down type, and returns NotDefined, so no exception
    ''' leaves this method.
    ''' </summary>
    Public Shared Function GetSettingValueDropDownItemNew(provider As Provider, setting As SettingEnum, typeSetting As TypeSetting) As SettingDropDownItemNew
        Try
            Dim settingCache As Model.Setting.Setting = Nothing
            ' Any exception from the cache lookup is swallowed here, leaving settingCache as
            ' Nothing so the method moves on to the provider.
            Try
                settingCache = GartaNia.Fundamentals.Model.Settings.AllSettings(setting)
            Catch ex As Exception
                'ignore this exception - get the setting directly from the database
            End Try

            Dim dropDownListSetting As DropDownValueNew
            dropDownListSetting = Nothing
            ' The cached entry is used only when its Value is present and is a DropDownValueNew; a
            ' cached entry holding another value type is passed over just as a missing one is.
            If settingCache IsNot Nothing AndAlso settingCache.Value IsNot Nothing AndAlso TypeOf settingCache.Value Is Model.Setting.DropDownValueNew Then
                dropDownListSetting = TryCast(settingCache.Value, Model.Setting.DropDownValueNew)
            End If
            ' Reached when the cache gave nothing usable. A result of provider.Setting.LoadById
            ' that is Nothing or of another type leaves dropDownListSetting as Nothing and leads
            ' to the default below.
            If dropDownListSetting Is Nothing Then
                Dim setVal As Value = provider.Setting.LoadById(setting)
                If setVal IsNot Nothing AndAlso TypeOf setVal Is Model.Setting.DropDownValueNew Then
                    dropDownListSetting = TryCast(setVal, Model.Setting.DropDownValueNew)
                End If
            End If

            ' When a DropDownValueNew was found, its Value getter decides: the user string for
            ' UserSetting if non-empty, otherwise the administrator string. If the string read is
            ' empty or unparsable, that getter's Nothing result is returned as is; the default
            ' table is used only when no DropDownValueNew object was found at all.
            If dropDownListSetting IsNot Nothing Then
                Return dropDownListSetting.Value(typeSetting)
            Else
                ' Example: with neither the cache nor LoadById yielding a DropDownValueNew for
                ' CreateNewDocument, this returns File from the default table.
                Return GetDefaultItemForDropDownListItem(provider, setting)
            End If

        Catch ex As Exception
            'ignore this exception
            Return SettingDropDownItemNew.NotDefined
        End Try

    End Function
End Class
End Namespace
