' Classifies each setting identifier by the kind of value it stores, then derives three more
' answers: whether the setting must be filled in, which other setting it depends on, and whether
' its enum member is marked obsolete. ValueType is the central table, a long Select Case from
' SettingEnum to SettingValueType. It yields Unknown both for numbers that are not defined members
' and for members that no Case lists. IsSettingMandatory checks its own exception lists first and
' otherwise asks ValueType, so editing the type table also changes the mandatory rule.
' GetPrimarySettingBySecondary and IsSettingObsolete stand alone, and every member is Shared.
Imports System.ComponentModel
Imports GartaNia.AttributeMethods
Imports GartaNia.Fundamentals.Enums

Namespace Model.Setting
Partial Public Class Values
    ''' <summary>
    ''' Public Const values are copied into each assembly that references them when that assembly is
    ''' compiled. A caller built against 128 keeps using 128 until the caller itself is recompiled,
    ''' so changing any value in this block needs a rebuild of its users and not just of this
    ''' library.
    ''' </summary>
    Public Const MAX_UPDOWN_VALUE_FOR_SECURITY_PWD_LENGTH As Integer = 128
    Public Const DEFAULT_COUNTDAYS_OF_SAVE_LOG_MODULE As Integer = 91
    ''' <summary>
    ''' Because these are Const rather than Shared ReadOnly fields, other code can use them in
    ''' attribute arguments and in Case labels, which a ReadOnly field would not allow.
    ''' </summary>
    Public Const MAX_INDENT_IN_TREEVIEW As Integer = 40
    Public Const DNWE_LOGIN_MAX_ATTEMPTS_BYIPADDRESS_DEFAULT As Integer = 20
    Public Const DEFAULT_DNWE_DownloadAsZip_MaxPathLength As Integer = 160

    ''' <summary>
    ''' A parameterised Shared ReadOnly property, called as Values.ValueType(setting). It works out
    ''' the answer on every call from the Select Case below and caches nothing, so the mapping
    ''' cannot change at run time. Within this class, IsSettingMandatory is the only member that
    ''' calls it, and it does so for every setting that none of its explicit Cases names.
    ''' </summary>
    Public Shared ReadOnly Property ValueType(ByVal setting As SettingEnum) As SettingValueType
        Get
            ' When Enums.Convert.IsExistsEnumValue rejects the value, the property returns Unknown
            ' before the Select runs. An undefined number therefore can never be caught by the
            ' numeric range in the LDAP Case further down, which would otherwise match any value
            ' between its two ends. Defined members that no Case lists reach Unknown through Case
            ' Else instead, and a caller cannot tell the two routes apart.
            If Not Enums.Convert.IsExistsEnumValue(GetType(SettingEnum), setting) Then Return SettingValueType.Unknown
            ' VB checks the Cases from top to bottom and stops at the first one that matches. A
            ' member listed in more than one Case therefore gets the type of the earliest. Adding
            ' a member to a later group has no effect if an earlier group already names it, so
            ' search the whole Select for a member before moving it. Many groups return the same
            ' type; their order matters only for members that appear twice.
            Select Case setting
                ' The web service timeouts are whole seconds; the provider reads them on every call,
                ' so they must load with the other values (untyped, each read went back to the server).
                Case SettingEnum.Identifier, SettingEnum.Timeout_WebService, SettingEnum.Timeout_DecupleWebService, SettingEnum.LicenseService_CountConcurentUsers_Invisible
                    ' IntegerValue is one of the two types that IsSettingMandatory's fallback
                    ' treats as optional. These four settings are therefore optional without
                    ' appearing in any of its exception lists.
                    Return SettingValueType.IntegerValue
                ' Nine text settings. Three of them, DNWE_Disable_Printing_Watermark,
                ' DNWE_Disable_Mailing_Watermark and
                ' Disabled_DocumentMoving_Watermark_Watermark_String, are secondaries that
                ' GetPrimarySettingBySecondary maps to DNWE_Varname_Fax, which this table classes
                ' as DropDownValueNew.
                Case SettingEnum.DNWE_ApplicationTitle, SettingEnum.DNWE_Additional_ApplicationTitle, SettingEnum.DNWE_Disable_Printing_Watermark,
            SettingEnum.DNWE_Disable_Mailing_Watermark, SettingEnum.Disabled_DocumentMoving_Watermark_Watermark_String, SettingEnum.Setting45_LicenseKey,
            SettingEnum.EncriptedLicense, SettingEnum.LicenseService_LicenseKey, SettingEnum.WatchFolderPath
                    ' StringValue leaves all nine optional under the fallback in
                    ' IsSettingMandatory. This holds even though each of the three secondaries
                    ' named above hangs off a mandatory primary.
                    Return SettingValueType.StringValue
                ' Every member of this group returns PasswordValue, which the fallback in
                ' IsSettingMandatory treats as mandatory. None of the seven appears in its
                ' exception lists, so each one yields True there.
                Case SettingEnum.DNWE_Password_SMTP_User, SettingEnum.DNWE_Security_Active_Directory_Password,
                    SettingEnum.DNWE_Security_Password, SettingEnum.DNWE_Password_Decryption, SettingEnum.DNWE_Developer_Certification,
                    SettingEnum.DNWE_Serveradministrator_Database_User_Password, SettingEnum.DNWE_Secret_MFA
                    Return SettingValueType.PasswordValue
                ' UrlValue, mandatory by type. DNWE_Plugin_Assemblies is also one of the
                ' secondaries that GetPrimarySettingBySecondary maps to DNWE_Varname_Fax. Compare
                ' DNWE_IntegerValue_SAPERION_Server_Name further down: it is also UrlValue, but
                ' IsSettingMandatory exempts it by name.
                Case SettingEnum.DNWE_Plugin_Assemblies, SettingEnum.DNWE_Url_eDocumentationExtern, SettingEnum.DNWE_Admin_Access_Management_Help_Link
                    Return SettingValueType.UrlValue
                ' EmailValue is mandatory by type. DNWE_Varname_Fax_User maps to DNWE_Varname_Fax
                ' in GetPrimarySettingBySecondary, so both the secondary and its primary come out
                ' mandatory.
                Case SettingEnum.DNWE_Varname_Fax_User, SettingEnum.DNWE_Email_Technical_Customer_Support
                    Return SettingValueType.EmailValue
                ' A second StringValue group that differs from the first only in where it sits.
                ' DNWE_EMail_Debug and DNWE_Plugin_Installation_AppKey are secondaries of
                ' DNWE_Varname_Fax, and DNWE_EMail_Error is not mapped there.
                Case SettingEnum.DNWE_EMail_Debug, SettingEnum.DNWE_EMail_Error, SettingEnum.DNWE_Plugin_Installation_AppKey, SettingEnum.DNWE_Plugin_Installation_RedirectUri
                    Return SettingValueType.StringValue
                ' TimeSpanValue is mandatory by type. DNWE_AllowedDuration_SessionTimout is the
                ' secondary of DNWE_IntegerValue_ExportDaysBackOnDocumentSearch in
                ' GetPrimarySettingBySecondary. That pairs a TimeSpanValue secondary with a
                ' DropDownValueNew primary, because the mapping compares only identifiers and
                ' never their types.
                Case SettingEnum.DNWE_PortalAdmin_SessionTimeout_CleanupInterval, SettingEnum.DNWE_AllowedDuration_SessionTimout
                    Return SettingValueType.TimeSpanValue
                ' The seven DateValue settings. DateValue is mandatory by type, and none of these
                ' seven is exempted in IsSettingMandatory.
                Case SettingEnum.DNWE_FirstStart, SettingEnum.DNWE_Varbinsert_Till, SettingEnum.DNWE_Licencesettings_First_Start_Runtime,
                     SettingEnum.DNWE_Licencesettings_First_Start, SettingEnum.DNWE_Licencesettings_License_From,
                     SettingEnum.DNWE_Documents_Reminder_Last_Execution, SettingEnum.DNWE_Licencesettings_License_Till
                    Return SettingValueType.DateValue
                ' DNWE_Varbinsert_ServerName is StringValue and so already optional by type.
                ' IsSettingMandatory also gives it a Case of its own that returns False, so it
                ' stays optional even if this Case is later moved to a mandatory type.
                Case SettingEnum.DNWE_Varbinsert_ServerName
                    Return SettingValueType.StringValue
                ' The largest group. Members whose names contain IntegerValue or BooleanFlag still
                ' come back as DropDownValueNew, because the Case decides the type and the name
                ' does not. Under IsSettingMandatory they are all mandatory except those in its
                ' second exception group, such as DNWE_IntegerValue_MAXPAGECOUNTFAX and the three
                ' AgreementBatch limits. Worked example: DNWE_IntegerValue_ExportCallOffset
                ' matches here and gets DropDownValueNew; it is in no exception list, so
                ' IsSettingMandatory returns True for it.
                Case SettingEnum.DNWE_BooleanFlag_EMAIL_UseGlobalSMTPAccess,
            SettingEnum.DNWE_BooleanFlag_EMAIL_NotEncryptedConnection,
            SettingEnum.DNWE_IntegerValue_EMAIL_PortNumber,
            SettingEnum.DNWE_BooleanFlag_EMAIL_Authentication,
            SettingEnum.DNWE_Varname_FaxAccessCode,
            SettingEnum.DNWE_Varname_FaxShut,
            SettingEnum.DNWE_Varname_Fax_Password,
            SettingEnum.DNWE_Varbinsert_DBType,
            SettingEnum.DNWE_BooleanFlag_ENABLESYSADMIN,
            SettingEnum.DNWE_IntegerValue_MAXPAGECOUNTFAX,
            SettingEnum.DNWE_IntegerValue_VISIBLE_SPOOL_ENTRIES,
            SettingEnum.DNWE_IntegerValue_Min_DiskSpace,
            SettingEnum.DNWE_Documents_Cropping_BiggerX,
            SettingEnum.DNWE_Documents_Cropping_BiggerY,
            SettingEnum.DNWE_Documents_Cropping_SmallerX,
            SettingEnum.DNWE_Documents_Cropping_SmallerY,
            SettingEnum.DNWE_Documents_CleanBorder_Active,
            SettingEnum.DNWE_Documents_CleanBorder,
            SettingEnum.DNWE_Documents_CleanBorder_Percent,
            SettingEnum.DNWE_Documents_CleanBorder_Pixel_Or_Percent,
            SettingEnum.DNWE_IntegerValue_MaximumPathLength,
            SettingEnum.DNWE_IntegerValue_BooleanFlag_VB_Doc_Import_Export_Path_Available,
            SettingEnum.DNWE_IntegerValue_ExportMaxCallBatches,
            SettingEnum.DNWE_Documents_ImportJPG_BiggerX,
            SettingEnum.DNWE_Documents_ImportJPG_BiggerY,
            SettingEnum.DNWE_Documents_ImportJPG_SmallerX,
            SettingEnum.DNWE_Documents_ImportJPG_SmallerY,
            SettingEnum.DNWE_BooleanFlag_SignaturePad_CanSetFontAndSize,
            SettingEnum.DNWE_IntegerValue_SearchAndList_TimeOut_Till_Complete_Result,
            SettingEnum.DNWE_IntegerValue_Document_PreviewResolution_Grayscale,
            SettingEnum.DNWE_IntegerValue_Document_PreviewResolution_Bitonal,
            SettingEnum.DNWE_IntegerValue_Document_PreviewResolution_Colour,
            SettingEnum.DNWE_BooleanValue_Document_EmptyPages_Active,
            SettingEnum.DNWE_Documents_EmptyPages_Min_Black_Pixel_Limit,
            SettingEnum.DNWE_Documents_EmptyPages_Min_Black_Pixel_Percent,
            SettingEnum.DNWE_Documents_EmptyPages_Min_White_Pixel_Limit,
            SettingEnum.DNWE_Documents_EmptyPages_Min_White_Pixel_Percent,
            SettingEnum.DNWE_Documents_EmptyPages_Ignored_Black_Percent_Border,
            SettingEnum.DNWE_Documents_DeleteOwnLocks_Active,
            SettingEnum.DNWE_IntegerValue_TimeOut_Document_Worklist_Screen_Preview_and_Toolbar_Actions,
            SettingEnum.DNWE_Documents_ScanOCRManuallyAllowed,
            SettingEnum.DNWE_Processlist_Public_Files_Access_active,
            SettingEnum.DNWE_IntegerValue_TempFiles_LimitDiskSpace_In_MB,
            SettingEnum.DNWE_IntegerValue_TempFiles_TimeInterval_To_CheckDiskSpace_In_Minutes,
            SettingEnum.DNWE_IntegerValue_TempFiles_TimeInterval_To_CheckDate_In_Minutes,
            SettingEnum.DNWE_IntegerValue_TempFiles_TimeOut_For_HandlerToSetDateAgain_In_Minutes,
            SettingEnum.DNWE_IntegerValue_TempFiles_TimeInterval_To_DeleteRestricted_In_Hours,
            SettingEnum.DNWE_Documentcheckin_Form_DefaultMode,
            SettingEnum.DNWE_IntegerValue_MaxCountPublicFacetValues_Search_Results,
            SettingEnum.DNWE_IntegerValue_Time_To_CheckLDAP_Sync_In_Minutes,
            SettingEnum.DNWE_IntegerValue_Time_To_WaitAfter_One_LDAP_Sync_In_Minutes,
            SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_PageCount,
            SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_BindingsCount,
            SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_BuildingsCount,
            SettingEnum.DNWE_Documentcheckin_Form_AllowOnePageImages,
            SettingEnum.DNWE_CreateAgreementsLockDocumentsImmediately,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_CenterPosition_intermediate_pages,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_CenterPosition_only_intermediate_pages,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_DefaultValue_only_intermediate_pages,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_DefaultValue_intermediate_pages,
            SettingEnum.DNWE_Varname_Fax,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_DefaultValue_last_pages,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_CenterPosition_only_last_pages,
            SettingEnum.DNWE_IntegerValue_GlobalWatermark_CenterPosition_last_pages,
            SettingEnum.DNWE_Documents_OwnerChange_Max_Number_of_Batchchanges,
            SettingEnum.DNWE_BooleanFlag_ThirdPartyLibraries_ERMine_Active,
            SettingEnum.DNWE_Watermark_Entry_As_Own_Watermark,
            SettingEnum.DNWE_BooleanFlag_Active_Security_Password_Required_Smaller_4_FragenVerbot_Ziffern,
            SettingEnum.DNWE_BooleanFlag_Showing_SmartView_Gadgets_In_Treeview,
            SettingEnum.DNWE_IntegerValue_CPR_Timeout_Registry_Operation,
            SettingEnum.DNWE_IntegerValue_CPR_Index_Min_Count_Insert_As_Batch,
            SettingEnum.DNWE_Index_CPR_Update_Timer_In_Hours,
            SettingEnum.DNWE_Documents_DropFromProcess_DaysInProcess,
            SettingEnum.DNWE_Fax_ReminderTime,
            SettingEnum.DNWE_Fax_TimeOutAfterReminder,
            SettingEnum.DNWE_Fax_NumberOfRetries,
            SettingEnum.DNWE_Fax_NewTryTime,
            SettingEnum.DNWE_EMail_DeleteTime,
            SettingEnum.DNWE_BooleanFlag_Automatically_Value_For_Delete_Connection_Via_Domino,
            SettingEnum.DNWE_IntegerValue_DomainUser_ResyncTime_Minutes,
            SettingEnum.DNWE_IntegerValue_UserSync_ResyncTime_Minutes,
            SettingEnum.DNWE_IntegerValue_Processes_Allow_Assign_Revisor_Without_Access_Datastore,
            SettingEnum.DNWE_IntegerValue_Processes_Number_Days_To_Automatically_Finish_Process_Without_MaxTime,
            SettingEnum.DNWE_Process_Days_After_Revision_a_custom_Reminder_Created,
            SettingEnum.DNWE_Process_Days_After_Revision_First_Reminder,
            SettingEnum.DNWE_Process_Days_After_Revision_Second_Reminder,
            SettingEnum.DNWE_Process_Days_After_Revision_Third_Reminder,
            SettingEnum.DNWE_Process_Time_Frequency_Weekly_Timer_Revision_Reminder_Minutes,
            SettingEnum.DNWE_IntegerValue_Varbinsert_DBType_ExternalLogin,
            SettingEnum.DNWE_BooleanFlag_Varbinsert_DBVerify_ExternalLogin,
            SettingEnum.DNWE_IntegerValue_ExportCallDelayInMs,
            SettingEnum.DNWE_IntegerValue_ExportCallsPerBatch,
            SettingEnum.DNWE_IntegerValue_ExportAllowedQueryDurationInSeconds,
            SettingEnum.DNWE_IntegerValue_ExportCallOffset,
            SettingEnum.DNWE_IntegerValue_ImportLicence_Pointer_position_in_Excel_sheet,
            SettingEnum.DNWE_Bargraph_Archive_Processes_Documents_Timer_1440,
            SettingEnum.DNWE_ExportDownloadDescriptorLineCount_As_Download,
            SettingEnum.DNWE_IntegerValue_ExportMaxBatchesPerClick,
            SettingEnum.DNWE_IntegerValue_ExportDaysBackOnDocumentSearch,
            SettingEnum.DNWE_ExportWebRequestTimeoutInMs,
            SettingEnum.DNWE_BooleanFlag_ShowBasicLicenceKeys_VB_ACD_Licence,
            SettingEnum.DNWE_BooleanFlag_ShowBasicLicenceKeys_VB_Webbrowser_Licence,
            SettingEnum.DNWE_BooleanFlag_EMAIL_AllowEncryptedConnection,
            SettingEnum.DNWE_IntegerValue_CoreLicence_CCs,
            SettingEnum.DNWE_IntegerValue_CoreLicence_Datastores,
            SettingEnum.DNWE_IntegerValue_CoreLicence_Bundles,
            SettingEnum.DNWE_IntegerValue_CoreLicence_Batches,
            SettingEnum.DNWE_IntegerValue_CoreLicence_Documents,
            SettingEnum.DNWE_IntegerValue_CoreLicence_PlannedDocuments,
            SettingEnum.DNWE_IntegerValue_CoreLicence_OCRDocuments,
            SettingEnum.DNWE_IntegerValue_CoreLicence_Pages,
            SettingEnum.DNWE_IntegerValue_CoreLicence_OCRPages,
            SettingEnum.DNWE_IntegerValue_CreationDates_Backwards_ACD_Live,
            SettingEnum.DNWE_IntegerValue_CreationDates_Backwards_ACD_Dispatched,
            SettingEnum.DNWE_IntegerValue_CreationDates_Backwards_ACD_Closed,
            SettingEnum.DNWE_IntegerValue_CreationDates_Backwards_ACD_Failed,
            SettingEnum.DNWE_IntegerValue_Send_2nd_Mail_ACD_Failed,
            SettingEnum.DNWE_Time_Entry_CC_user_account_disabled_notification_active,
            SettingEnum.DNWE_Process_Days_After_CC_userAccount_disabled_First_Reminder,
            SettingEnum.DNWE_Process_Days_After_CC_userAccount_disabled_Second_Reminder,
            SettingEnum.DNWE_Process_Days_After_CC_userAccount_disabled_Third_Reminder,
            SettingEnum.DNWE_IntegerValue_HintWarning,
            SettingEnum.DNWE_Storagestatistic_Days_Between_Execution,
            SettingEnum.DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionRepeatTimespan_In_Minutes,
            SettingEnum.DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionTimers_First_Time_In_Days_After_Startup,
            SettingEnum.DNWE_IntegerValue_Apply_Documents_Deletion_ExecutionTimers_First_Time_In_Minutes_After_Startup,
            SettingEnum.DNWE_IntegerValue_Apply_Documents_Deletion_ExecutionTimers_Frequence_In_Minutes,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxDocuments_StartWarning,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxPages_StartWarning,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxDays_StartWarning,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxDocuments_EndAbort,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxPages_EndAbort,
            SettingEnum.DNWE_IntegerValue_Documentcheckin_MaxDays_EndAbort,
            SettingEnum.DNWE_Documents_DropFromProcess_Activate,
            SettingEnum.DNWE_Documents_Reminder,
            SettingEnum.DNWE_Documents_Reminder_From_When_On_Days_In_Weeks,
            SettingEnum.DNWE_Documents_Reminder_From_When,
            SettingEnum.DNWE_Documents_Reminder_Days_In_Week_Numbers,
            SettingEnum.DNWE_Entry_ReminderProperties_StartPoint,
            SettingEnum.DNWE_Access_ReminderProperties_StartPoint,
            SettingEnum.DNWE_ReminderProperties_Accessrights_DaysCount_Reminder_MaxNumber,
            SettingEnum.DNWE_ReminderProperties_Entry_DaysCount_Reminder_MaxNumber,
            SettingEnum.DNWE_IntegerValue_Worklist_New_After_XX_Hour,
            SettingEnum.DNWE_IntegerValue_ContactSearch_Quick_Search_Length,
            SettingEnum.DNWE_IntegerValue_ContactSearch_Quick_Search_Timeout,
            SettingEnum.DNWE_IntegerValue_TimeOut_Worklist_Screen_User_Action,
            SettingEnum.DNWE_IntegerValue_Search_TimeOut_For_CCs,
            SettingEnum.DNWE_IntegerValue_Search_DocumentCount_Limit_Count_Themes_Datastores_Symbols_Links,
            SettingEnum.DNWE_BooleanFlag_ShowMoreThemeTreeviewsGadgetsTogether,
            SettingEnum.DNWE_IntegerValue_Mirage_Resolution,
            SettingEnum.DNWE_BooleanFlag_ShowRelatedDocsGadget,
            SettingEnum.DNWE_BooleanFlag_ShowDocumentImageInGadget,
            SettingEnum.DNWE_IntegerValue_InactivityTimeBeforeClearingSharedResultsAsDocuments,
            SettingEnum.DNWE_BooleanFlag_ThirdPartyLibraries_Puma_Active,
            SettingEnum.DNWE_IntegerValue_MinCountFolderInDesignerToShowSearchControl,
            SettingEnum.DNWE_Max_Count_Notbeforecounter_SendMail_Customer_Support_User_Account_Not_Working
                    ' Several GetPrimarySettingBySecondary pairs lie entirely inside this group,
                    ' so the primary and the secondary share one type. Examples are the three
                    ' export secondaries with their primary DNWE_IntegerValue_ExportCallDelayInMs,
                    ' DNWE_CreateAgreementsLockDocumentsImmediately with
                    ' DNWE_Documentcheckin_Form_AllowOnePageImages, and
                    ' DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionRepeatTimespan_In_Minutes
                    ' with DNWE_Storagestatistic_Days_Between_Execution. DNWE_Varname_Fax, the
                    ' primary with the most secondaries, is also in this group.
                    Return SettingValueType.DropDownValueNew
                ' GartaniaObjectListValue is mandatory by type. None of these eight is in
                ' IsSettingMandatory's exception lists, unlike several of the list settings
                ' further down, so all eight yield True there.
                Case SettingEnum.DNWE_Available_Connected_Systems,
                     SettingEnum.DNWE_ClientJS_ErrorLog_ErrorMessage_Ignore,
                     SettingEnum.DNWE_ClientJS_ErrorLog_ErrorMessage_Displayed,
                     SettingEnum.DNWE_Typegroup_Phase_Context_Assignments,
                     SettingEnum.DNWE_List_IDs_Disable_Independed_Processes,
                     SettingEnum.DNWE_Activated_Modules,
                     SettingEnum.DNWE_Typegroup_Localisation_Ignored_Typegroups,
                     SettingEnum.DNWE_Processlist_FileExchange_Ignored_Extensions
                    Return SettingValueType.GartaniaObjectListValue
                ' DoubleValue, mandatory by type. The third CenterPosition_Angle setting, the
                ' OnlyLastPages one, returns DoubleValue from a Case much further down, so all
                ' three angle settings share this type even though they are listed apart.
                Case SettingEnum.DNWE_GlobalWatermark_FontSize, SettingEnum.DNWE_GlobalWatermark_CenterPosition_Angle,
                    SettingEnum.DNWE_GlobalWatermark_OnlyFirstPages_CenterPosition_Angle
                    Return SettingValueType.DoubleValue
                ' ThemenbaumleiterOID is a whole number in its own Case, and optional by type.
                Case SettingEnum.ThemenbaumleiterOID
                    Return SettingValueType.IntegerValue
                ' These list settings split two ways in IsSettingMandatory. It exempts
                ' DNWE_GlobalWatermark_DefaultRelativePositionTo, DNWE_List_CPR_Index_Columns,
                ' DNWE_List_Fax_Recipients, DNWE_List_Fax_Senders, the two Excluded lists and the
                ' two File_Extensions lists. The others, such as DNWE_List_Worklist_Columns and
                ' DNWE_GlobalWatermark_DefaultRelativePositionIndex, remain mandatory by type.
                Case SettingEnum.DNWE_Varname_eFormRTFMask_Language,
                     SettingEnum.DNWE_Varname_eFormRTFMask_Dialect_of_Language,
                     SettingEnum.DNWE_GlobalWatermark_VerticalFlowOfText,
                     SettingEnum.DNWE_GlobalWatermark_CenterPosition_VerticalFlowOfText,
                     SettingEnum.DNWE_GlobalWatermark_DefaultRelativePositionTo,
                     SettingEnum.DNWE_GlobalWatermark_DefaultRelativePositionIndex,
                     SettingEnum.DNWE_GlobalWatermark_OnlyFirstPages_CenterPosition_VerticalFlowOfText,
                     SettingEnum.DNWE_GlobalWatermark_OnlyLastPages_CenterPosition_VerticalFlowOfText,
                     SettingEnum.DNWE_List_CPR_Index_Columns,
                     SettingEnum.DNWE_List_Fax_Recipients,
                     SettingEnum.DNWE_List_Fax_Senders,
                     SettingEnum.DNWE_List_Documents_Excluded_Types,
                     SettingEnum.DNWE_List_Documents_Excluded_States,
                     SettingEnum.DNWE_List_Allowed_File_Extensions,
                     SettingEnum.DNWE_List_Blocked_File_Extensions,
                     SettingEnum.DNWE_List_Worklist_Columns,
                     SettingEnum.DNWE_List_Search_Columns,
                     SettingEnum.DNWE_List_ContactSearch_Columns
                    Return SettingValueType.GartaniaObjectListValue
                ' StringValue, optional by type, whatever the names suggest.
                ' DNWE_Access_EntryRights_Details_Active is classed as text here and not as
                ' BooleanValue, so it is optional, whereas a BooleanValue setting would be
                ' mandatory.
                Case SettingEnum.DNWE_Documents_Scanning_Page_Per_Image, SettingEnum.DNWE_Documents_Scanning_Import_Export_Path_Name,
                     SettingEnum.DNWE_Varname_eFormRTFControlMode, SettingEnum.DNWE_Access_EntryRights_Details_Active,
                     SettingEnum.DNWE_Security_Peppers
                    Return SettingValueType.StringValue
                ' DNWE_User_SMTP_Server is StringValue and therefore optional, while
                ' Notification_Smtp_Server further down is UrlValue and therefore mandatory. Two
                ' server settings can get opposite answers from IsSettingMandatory purely because
                ' of the Case that lists them.
                Case SettingEnum.DNWE_Varbinsert_DataBase, SettingEnum.DNWE_User_SMTP_Server
                    Return SettingValueType.StringValue
                ' DNWE_Index_CPRWorklist_Pagesize is IntegerValue and optional. The other CPR page
                ' sizes return IntegerValue from a later Case, so all of them agree.
                Case SettingEnum.DNWE_Index_CPRWorklist_Pagesize
                    Return SettingValueType.IntegerValue
                ' A range Case: it matches every value whose underlying number lies between the
                ' two members, both ends included, so what it covers depends on how SettingEnum is
                ' numbered. A new member inserted between them becomes StringValue here unless an
                ' earlier Case already names it. Values outside the enum never get this far,
                ' because of the existence check at the top.
                Case SettingEnum.DNWE_LDAP_of_Client_Path To SettingEnum.DNWE_LDAP_of_Client_Filename
                    Return SettingValueType.StringValue
                ' DNWE_Documents_Backup_Path is text and optional by type.
                Case SettingEnum.DNWE_Documents_Backup_Path
                    Return SettingValueType.StringValue
                ' DNWE_Varbinsert_FieldDelimiter is StringValue and optional by type. It is also
                ' in IsSettingMandatory's second exception group, so giving it another type here
                ' would still not make it mandatory.
                Case SettingEnum.DNWE_Varbinsert_FieldDelimiter
                    Return SettingValueType.StringValue
                ' Together with the ErrorMessage_Ignore and ErrorMessage_Displayed members in the
                ' first list group, all three DNWE_ClientJS_ErrorLog_ErrorMessage lists are
                ' GartaniaObjectListValue and mandatory.
                Case SettingEnum.DNWE_ClientJS_ErrorLog_ErrorMessage_Blacklist
                    Return SettingValueType.GartaniaObjectListValue
                ' DNWE_Available_Languages is a list and mandatory by type.
                Case SettingEnum.DNWE_Available_Languages
                    Return SettingValueType.GartaniaObjectListValue
                ' Both settings are text here and optional by type.
                ' DNWE_List_Documents_Excluded_States, by contrast, is a list and is optional only
                ' because IsSettingMandatory names it explicitly.
                Case SettingEnum.DNWE_Varbinsert_ExcludeTechnicalDocumentsWithState, SettingEnum.DNWE_Varbinsert_ExcludeDocumentsInVersion
                    Return SettingValueType.StringValue
                ' Page sizes, SQL limit counts and DNWE_Degree_of_Processing_Percent, all
                ' IntegerValue and so optional. IntegerValue carries no bounds of its own: this
                ' table fixes only the type, not any allowed range.
                Case SettingEnum.DNWE_Index_CPR_TreeView_Pagesize,
                    SettingEnum.DNWE_Index_CPRSearchTree_Pagesize,
                    SettingEnum.DNWE_IndexingSearch_Sql_LimitCount,
                    SettingEnum.DNWE_IndexingTrees_SQL_LimitCount,
                    SettingEnum.DNWE_IndexingTrees_SQL_LimitCount_Info_dialog,
                    SettingEnum.DNWE_IntegerValue_NumberOfDocumentsForTagesbericht,
                    SettingEnum.DNWE_Degree_of_Processing_Percent
                    Return SettingValueType.IntegerValue
                ' Whole number, optional by type.
                Case SettingEnum.DNWE_IntegerValue_DaysOfShredderLOG
                    Return SettingValueType.IntegerValue
                ' Whole number, optional by type.
                Case SettingEnum.DNWE_IntegerValue_Processlist_Check_Ready_For_Processing_Script_Path_Length
                    Return SettingValueType.IntegerValue
                ' Text, optional by type.
                Case SettingEnum.DNWE_DisplayText_System_Messages
                    Return SettingValueType.StringValue
                ' Login, downtime and logon limits as whole numbers. IsSettingMandatory therefore
                ' returns False for each of the four through its type fallback.
                Case SettingEnum.DNWE_IntegerValue_AllowedWrongLogins,
                     SettingEnum.DNWE_AllowedDowntime,
                     SettingEnum.DNWE_IntegerValue_SafeConfiguration,
                     SettingEnum.DNWE_IntegerValue_LogonTermDisableTime
                    Return SettingValueType.IntegerValue
                ' Timer and frequency settings classed as DropDownValueNew and so mandatory by
                ' type. None of them is in IsSettingMandatory's exception lists.
                Case SettingEnum.DNWE_Timer_Execution_Processes_Dispatch_And_Removing_Workactions_Assignment,
                     SettingEnum.DNWE_Timer_Execution_Processes_Access_Movement,
                     SettingEnum.DNWE_Timer_Execution_Processes_Access_Prepublishment,
                     SettingEnum.DNWE_Timer_Execution_Processes_Access_Archiving,
                     SettingEnum.DNWE_Timer_Execution_Processes_Approving,
                     SettingEnum.DNWE_Timer_Execution_Processes_Expiration,
                     SettingEnum.DNWE_Timer_Execution_Processes_Prepublishment,
                     SettingEnum.DNWE_Processes_Time_Frequence_Selected_CDM_Attribute_For_WEBCC_Connection,
                     SettingEnum.DNWE_Processes_Max_Duration_Selected_CDM_Attribute_For_WEBCC_Connection,
                     SettingEnum.DNWE_Processes_Time_Frequence_Selected_CDM_Attribute_For_WEBCC_Connection,
                     SettingEnum.DNWE_Processes_Max_Duration_Selected_CDM_Attribute_For_WEBCC_Connection
                    Return SettingValueType.DropDownValueNew
                ' DNWE_SearchAndList_DBType is a drop-down and mandatory, while its
                ' DNWE_SearchAndList_DBType_Use_JOIN_or_EXIST companion returns DropDownValueNew
                ' from a later Case.
                Case SettingEnum.DNWE_SearchAndList_DBType
                    Return SettingValueType.DropDownValueNew
                ' Two BooleanValue settings. BooleanValue is mandatory by type.
                Case SettingEnum.DNWE_Activate_File_Name_Format, SettingEnum.DNWE_Boolean_Flag_No_Canonical
                    Return SettingValueType.BooleanValue
                ' DNWE_BooleanFlag_MFA_EntityCode_Generator returns DropDownValueNew despite the
                ' BooleanFlag in its name. It is the primary of DNWE_MFA_EntityCode_Length, the
                ' next Case, in GetPrimarySettingBySecondary, so the pair shares one type and both
                ' are mandatory.
                Case SettingEnum.DNWE_BooleanFlag_MFA_EntityCode_Generator
                    Return SettingValueType.DropDownValueNew
                Case SettingEnum.DNWE_MFA_EntityCode_Length
                    Return SettingValueType.DropDownValueNew
                ' The four SAPERION settings get four different types, although all their names
                ' contain IntegerValue: Username is text, Password is PasswordValue, Server_Name
                ' is UrlValue and Port is a whole number. IsSettingMandatory exempts Username,
                ' Server_Name and Port by name, so only the password is mandatory. For Server_Name
                ' that exemption is the only thing making it optional.
                Case SettingEnum.DNWE_IntegerValue_SAPERION_Username
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_IntegerValue_SAPERION_Password
                    Return SettingValueType.PasswordValue
                Case SettingEnum.DNWE_IntegerValue_SAPERION_Server_Name
                    Return SettingValueType.UrlValue
                Case SettingEnum.DNWE_IntegerValue_SAPERION_Port
                    Return SettingValueType.IntegerValue
                ' A run of single-member StringValue Cases. Each is optional by type, and no
                ' member repeats within the run, so their order has no effect on any result.
                Case SettingEnum.DNWE_Client_Installer_Message
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_DAF_Service_Base_Address
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_DAF_Service_Certification
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Base_Uri_Version
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_User_ID_of_Client_Integration
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_LISTCDMOBJECTS_Integration_Service_Version
                    Return SettingValueType.StringValue
                ' DNWE_DROPDOWNVALUE_ServiceMDMUser is DropDownValueNew and mandatory by type.
                Case SettingEnum.DNWE_DROPDOWNVALUE_ServiceMDMUser
                    Return SettingValueType.DropDownValueNew
                ' Four ColumnWidth settings as whole numbers, optional by type.
                Case SettingEnum.DNWE_IntegerValue_Varbinsert_ColumnWidth_DBType,
                    SettingEnum.DNWE_IntegerValue_Varbinsert_ColumnWidth_DBPassword,
                    SettingEnum.DNWE_IntegerValue_Varbinsert_ColumnWidth_DBName,
                    SettingEnum.DNWE_IntegerValue_Varbinsert_ColumnWidth_ServerName
                    Return SettingValueType.IntegerValue
                ' This Case and the three after it each return BooleanValue, so all five settings
                ' in them are mandatory by type.
                Case SettingEnum.DNWE_Security_Active_Encrypting_Access_Data
                    Return SettingValueType.BooleanValue
                Case SettingEnum.DNWE_BooleanFlag_UseDirectCandidateOrderResultForSelection
                    Return SettingValueType.BooleanValue
                Case SettingEnum.DNWE_BooleanFlag_DAF_Service_enable, SettingEnum.DNWE_BooleanFlag_Activate_Language_File
                    Return SettingValueType.BooleanValue
                Case SettingEnum.DNWE_LicensedApplicationControlSelection_Active
                    Return SettingValueType.BooleanValue
                ' DNWE_LISTCDMOBJECTS_Integration_Service_Name is text, like the _Version setting
                ' with the same prefix listed earlier.
                Case SettingEnum.DNWE_LISTCDMOBJECTS_Integration_Service_Name
                    Return SettingValueType.StringValue
                ' BooleanValue, mandatory by type.
                Case SettingEnum.DNWE_BooleanFlag_Sign_Mail_Cert_AutoStartTimer_Active
                    Return SettingValueType.BooleanValue
                ' Both DAF_Identity_Extension lists are held as text and not as
                ' GartaniaObjectListValue, so IsSettingMandatory treats them as optional. The
                ' related min and max length settings are whole numbers in a later Case.
                Case SettingEnum.DAF_Identity_Extension_Domain_Validation_List,
                     SettingEnum.DAF_Identity_Extension_Mobile_Number_list_with_valid_digits
                    Return SettingValueType.StringValue
                ' DNWE_DROPDOWNVALUE_WebServiceHostUriTest is a drop-down. Its Prod counterpart
                ' also returns DropDownValueNew from a later Case, so both are mandatory.
                Case SettingEnum.DNWE_DROPDOWNVALUE_WebServiceHostUriTest
                    Return SettingValueType.DropDownValueNew
                ' Text settings for file exchange paths and agreement root folders. All are
                ' optional by type.
                Case SettingEnum.DNWE_Processlist_FileExchange_Path_Identifiyable,
                     SettingEnum.DNWE_Processlist_FileExchange_NamePattern_InAll_Filenames,
                     SettingEnum.DNWE_Processlist_FileExchange_Action_Folder_Export_With_Timestamp,
                     SettingEnum.DNWE_External_Document_Localisation_Root,
                     SettingEnum.DNWE_Create_Agreement_Rootfolder_Themes,
                     SettingEnum.DNWE_Agreement_Rootfolder_Themes_Locked_HeaderText,
                     SettingEnum.DNWE_Agreement_Rootfolder_Themes_Locked_DescriptionText
                    Return SettingValueType.StringValue
                ' These five are GartaniaObjectListValue despite the IntegerValue in their names,
                ' so they are mandatory. None of them is in IsSettingMandatory's exception lists.
                Case SettingEnum.DNWE_IntegerValue_CDM_Symbol_Assignments_User,
                     SettingEnum.DNWE_IntegerValue_CDM_Symbol_Bindings_User,
                     SettingEnum.DNWE_IntegerValue_CDM_Keyword_Bindings_User,
                     SettingEnum.DNWE_IntegerValue_CDM_Symbol_Defaults_DE,
                     SettingEnum.DNWE_IntegerValue_CDM_Symbol_Defaults_LI
                    Return SettingValueType.GartaniaObjectListValue
                ' BooleanValue, mandatory by type.
                Case SettingEnum.DNWE_BooleanFlag_ImportAccordLDAP
                    Return SettingValueType.BooleanValue
                ' Text, optional by type.
                Case SettingEnum.DNWE_LDAP_of_Client_Refresh_To_Close_Excel
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_DROPDOWNVALUE_WebServiceHostUriProd
                    Return SettingValueType.DropDownValueNew
                ' Whole number, optional by type.
                Case SettingEnum.DNWE_IntegerValue_UploadFolder_MaxCountThemeLinks
                    Return SettingValueType.IntegerValue
                ' This drop-down group contains DNWE_APPLICATION_MODE, the primary that
                ' GetPrimarySettingBySecondary returns for four secondaries of mixed types: a
                ' StringValue description, two IntegerValue intervals and
                ' DNWE_ClientJS_ErrorLog_CachingMode from this same group. The BooleanFlag, Date
                ' and Licencing words in these names do not make the values Boolean or dates; all
                ' thirteen are DropDownValueNew and mandatory.
                Case SettingEnum.DNWE_BooleanFlag_MFA_Token_Code_Lifetime_Seconds,
                     SettingEnum.DNWE_BooleanFlag_MFA_Token_Counter_Check_Timer_Minutes,
                     SettingEnum.DNWE_BooleanFlag_BO_Origin_As_IntegrationServiceNameOfCertification,
                     SettingEnum.DNWE_LicencingDateNewMilicinceKeyNotifyBefore,
                     SettingEnum.DNWE_DropDownValueNew_ConditionalDisplay_AC_ClientCategory_AsLicenseOption,
                     SettingEnum.DNWE_ClientLogs_Caching_Mode,
                     SettingEnum.DNWE_Display_WORKLIST_DataTables_Show_DocumentName,
                     SettingEnum.DNWE_APPLICATION_MODE,
                     SettingEnum.DNWE_ClientJS_ErrorLog_CachingMode,
                     SettingEnum.DNWE_Date_Time_Worklist_Selected_CDM_Attribute,
                     SettingEnum.DNWE_Visibility_Forced_By_Older_Entity,
                     SettingEnum.DNWE_Visibility_Forced_By_Older_Entity_Administrators_Granted,
                     SettingEnum.DNWE_SearchAndList_DBType_Use_JOIN_or_EXIST
                    Return SettingValueType.DropDownValueNew
                ' Whole number, optional by type.
                Case SettingEnum.DNWE_IntegerValue_Registry_TimeOut_Till_Complete_Result
                    Return SettingValueType.IntegerValue
                ' Text, optional by type.
                Case SettingEnum.DNWE_Register_ErrorEmailForAppropriate_HintsEvaluation
                    Return SettingValueType.StringValue
                ' The two conversion switches are BooleanValue and mandatory.
                Case SettingEnum.DNWE_Processlist_Convert_Uploaded_Files_To_Jpg_Active,
                     SettingEnum.DNWE_Processlist_Convert_Uploaded_Files_To_Pdf_Active
                    Return SettingValueType.BooleanValue
                ' BooleanValue, mandatory by type.
                Case SettingEnum.DNWE_BooleanFlag_IgnoreHTTPStatusCode
                    Return SettingValueType.BooleanValue
                ' DNWE_GlobalWatermark_Colour is ColourValue and mandatory. The OnlyFirstPages and
                ' OnlyLastPages colours return ColourValue from later Cases, so all three
                ' watermark colours share the type and the mandatory answer.
                Case SettingEnum.DNWE_GlobalWatermark_Colour
                    Return SettingValueType.ColourValue
                Case SettingEnum.DNWE_CC_ContactData_Version_Barcode_Indication
                    Return SettingValueType.StringValue
                ' A mixed set of text settings, mail subjects and bodies among them, all optional
                ' by type. DNWE_Mail_Sender_Address is StringValue and not EmailValue, so unlike
                ' DNWE_Email_Technical_Customer_Support it comes out optional.
                Case SettingEnum.DNWE_Entry_CDM_Attribute_For_WEBCC_Connection,
                     SettingEnum.DNWE_Order_CDM_Attribute_For_WEBCC_Connection,
                     SettingEnum.DNWE_Documents_Lock_Creation_WorkRequest,
                     SettingEnum.DNWE_Documents_Allow_On_BudgetStation,
                     SettingEnum.DNWE_Mail_Subject_Reminder,
                     SettingEnum.DNWE_Mail_Body_Reminder,
                     SettingEnum.DNWE_Licencesettings_Customer_Number,
                     SettingEnum.DNWE_Documents_Reminder_Mail_Subject,
                     SettingEnum.DNWE_Licencesettings_License_Key,
                     SettingEnum.DNWE_Varname_Fax_Prefix,
                     SettingEnum.DNWE_Mail_Sender_Address,
                     SettingEnum.DNWE_Documents_Reminder_Mail_Body
                    Return SettingValueType.StringValue
                ' These nine BooleanValue settings include two primaries from
                ' GetPrimarySettingBySecondary. DNWE_BooleanFlag_Activate_Signing_Pad is the
                ' primary for DNWE_Signing_Pad_Devices, and
                ' DNWE_BooleanFlag_DAF_Identity_Extension_Active is the primary for the DAF
                ' identity mail subject and body. DNWE_BooleanFlag_Varname_Fax_Active, by
                ' contrast, is itself a secondary that maps to DNWE_Varname_Fax.
                Case SettingEnum.DNWE_BooleanFlag_Activate_Signing,
                     SettingEnum.DNWE_BooleanFlag_Activate_Signing_Pad,
                     SettingEnum.DNWE_BooleanFlag_Activate_Audit_Log,
                     SettingEnum.DNWE_BooleanFlag_Activate_Client_Logs,
                     SettingEnum.DNWE_BooleanFlag_Varname_Fax_Active,
                     SettingEnum.DNWE_BooleanFlag_Activate_Worklist_Filter,
                     SettingEnum.DNWE_BooleanFlag_GuiElementVisibilityReport_Active,
                     SettingEnum.DNWE_BooleanFlag_DAF_Identity_Extension_Active,
                     SettingEnum.DNWE_BooleanFlag_Activate_Session_Abort
                    Return SettingValueType.BooleanValue
                ' DNWE_Signing_Pad_Devices is a list and mandatory by type, and its primary, the
                ' Activate_Signing_Pad flag above, is mandatory too.
                Case SettingEnum.DNWE_Signing_Pad_Devices
                    Return SettingValueType.GartaniaObjectListValue
                ' Text, optional by type.
                Case SettingEnum.DNWE_Mail_Subject_Access, SettingEnum.DNWE_Mail_Body_Access
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Mail_Signature
                    Return SettingValueType.StringValue
                ' Eleven list settings whose names contain IntegerValue. IsSettingMandatory
                ' exempts the first nine, up to and including
                ' DNWE_IntegerValue_CDM_Theme_Personal_Bindings.
                ' DNWE_IntegerValue_CDM_Datastore_Personal_Bindings and
                ' DNWE_IntegerValue_CDM_Theme_Personal_Assignments are not in its lists, so those
                ' two come out mandatory.
                Case SettingEnum.DNWE_IntegerValue_Type_Definitions,
                     SettingEnum.DNWE_IntegerValue_Type_Personal_Definitions,
                     SettingEnum.DNWE_IntegerValue_CDM_TypeParameter_Bindings,
                     SettingEnum.DNWE_IntegerValue_CDM_TypeParameter_Symbols,
                     SettingEnum.DNWE_IntegerValue_CDM_Theme_Bindings,
                     SettingEnum.DNWE_IntegerValue_CDM_Datastore_Bindings,
                     SettingEnum.DNWE_IntegerValue_CDM_Theme_Assignments,
                     SettingEnum.DNWE_IntegerValue_CDM_Datastore_Assignments,
                     SettingEnum.DNWE_IntegerValue_CDM_Theme_Personal_Bindings,
                     SettingEnum.DNWE_IntegerValue_CDM_Datastore_Personal_Bindings,
                     SettingEnum.DNWE_IntegerValue_CDM_Theme_Personal_Assignments
                    Return SettingValueType.GartaniaObjectListValue
                ' The MailText subject and body pairs plus a signature, all text and all optional
                ' by type.
                Case SettingEnum.DNWE_MailText_Entry_Reminder_Subject,
                     SettingEnum.DNWE_MailText_Entry_Reminder_Body,
                     SettingEnum.DNWE_MailText_Access_Reminder_Subject,
                     SettingEnum.DNWE_MailText_Access_Reminder_Body,
                     SettingEnum.DNWE_MailText_AccessRevoke_Reminder_Subject,
                     SettingEnum.DNWE_MailText_AccessRevoke_Reminder_Body,
                     SettingEnum.DNWE_MailText_Order_Reminder_Subject,
                     SettingEnum.DNWE_MailText_Order_Reminder_Body,
                     SettingEnum.DNWE_MailText_Revision_Reminder_Subject,
                     SettingEnum.DNWE_MailText_Revision_Reminder_Body,
                     SettingEnum.DNWE_MailText_Process_Finished_Subject,
                     SettingEnum.DNWE_MailText_Process_Finished_Body,
                     SettingEnum.DNWE_MailText_Process_Assigned_Subject,
                     SettingEnum.DNWE_MailText_Process_Assigned_Body,
                     SettingEnum.DNWE_MailText_Process_Expired_Subject,
                     SettingEnum.DNWE_MailText_Process_Expired_Body,
                     SettingEnum.DNWE_MailText_Account_Disabled_Subject,
                     SettingEnum.DNWE_MailText_Account_Disabled_Body,
                     SettingEnum.DNWE_MailText_Customer_Support_Subject,
                     SettingEnum.DNWE_MailText_Customer_Support_Body,
                     SettingEnum.DNWE_MailText_Password_Reset_Subject,
                     SettingEnum.DNWE_MailText_Password_Reset_Body,
                     SettingEnum.DNWE_MailText_Licence_Expiration_Subject,
                     SettingEnum.DNWE_MailText_Licence_Expiration_Body,
                     SettingEnum.DNWE_MailText_Signature
                    Return SettingValueType.StringValue
                ' The Varbinsert user, schema and connection options are each text in separate
                ' Cases, all optional.
                Case SettingEnum.DNWE_Varbinsert_User
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Varbinsert_Schema
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Varbinsert_ConnectionOptions
                    Return SettingValueType.StringValue
                ' OAuth and IMAP identifiers, server, user and folder as text, all optional by
                ' type.
                Case SettingEnum.DNWE_Plugin_Installation_TenantId,
                     SettingEnum.DNWE_Plugin_Installation_Scope,
                     SettingEnum.DNWE_Plugin_Installation_Authority,
                     SettingEnum.DNWE_Mail_OAuth_TenantId,
                     SettingEnum.DNWE_Mail_OAuth_ClientId,
                     SettingEnum.DNWE_Mail_OAuth_Scope,
                     SettingEnum.DNWE_Mail_OAuth_Authority,
                     SettingEnum.DNWE_Mail_Imap_Server,
                     SettingEnum.DNWE_Mail_Imap_User,
                     SettingEnum.DNWE_Mail_Imap_Folder
                    Return SettingValueType.StringValue
                ' The IMAP settings are spread over several Cases by type. Port and polling
                ' interval are whole numbers and optional, UseSsl and Active are BooleanValue and
                ' mandatory, and the server, user and folders are text and optional.
                Case SettingEnum.DNWE_IntegerValue_Mail_Imap_Port
                    Return SettingValueType.IntegerValue
                Case SettingEnum.DNWE_BooleanFlag_Mail_Imap_UseSsl
                    Return SettingValueType.BooleanValue
                Case SettingEnum.DNWE_IntegerValue_Mail_Imap_PollingInterval
                    Return SettingValueType.IntegerValue
                Case SettingEnum.DNWE_BooleanFlag_Mail_Imap_Active
                    Return SettingValueType.BooleanValue
                Case SettingEnum.DNWE_Mail_Imap_Processed_Folder
                    Return SettingValueType.StringValue
                ' Whole number, optional by type.
                Case SettingEnum.DNWE_IntegerValue_BodySize_KeepInCache_SessionObjects
                    Return SettingValueType.IntegerValue
                ' DropDownValueNew, mandatory by type.
                Case SettingEnum.DNWE_DROPDOWNVALUE_IntegrationServiceExpireDate
                    Return SettingValueType.DropDownValueNew
                Case SettingEnum.DNWE_Mail_Imap_Error_Folder
                    Return SettingValueType.StringValue
                ' Timer and reminder settings as DropDownValueNew, all mandatory by type.
                Case SettingEnum.DNWE_Dispatching_Accesses_Entries_Timer_Revisions_XX_Minutes,
                     SettingEnum.DNWE_Execute_Timer_ASSIGNING_FOR_REVISE_XX_Minutes,
                     SettingEnum.DNWE_Execute_Timer_ASSIGNING_FOR_CLOSE_ACCESS_XX_Minutes,
                     SettingEnum.DNWE_Delete_Old_Entries_Datasets_XX_Minutes,
                     SettingEnum.DNWE_Revision_Change_Action_First_Reminder,
                     SettingEnum.DNWE_Revision_Change_Action_Second_Reminder,
                     SettingEnum.DNWE_Revision_Change_Action_Third_Reminder
                    Return SettingValueType.DropDownValueNew
                ' By this Case, DNWE_BooleanFlag_MFA_Token_Expiration_Timer_In_Hours is a
                ' drop-down and not a Boolean.
                Case SettingEnum.DNWE_BooleanFlag_MFA_Token_Expiration_Timer_In_Hours
                    Return SettingValueType.DropDownValueNew
                ' Whole-number timers, optional by type.
                Case SettingEnum.DNWE_Time_Delete_Inactive_Public_Contacts_In_Minutes
                    Return SettingValueType.IntegerValue
                Case SettingEnum.DNWE_Time_Entry_Delete_Old_Entries_Datasets_In_Minutes,
                     SettingEnum.DNWE_Time_Entry_Processes_Documents_In_Minutes,
                     SettingEnum.DNWE_IntegerValue_Processes_Documents_Timer_Loop_Blocks
                    Return SettingValueType.IntegerValue
                ' Text settings for the IMAP archive and filter, the client log path and the
                ' signing certificate's subject, issuer and thumbprint, all optional.
                Case SettingEnum.DNWE_Mail_Imap_Archive_Folder, SettingEnum.DNWE_Mail_Imap_Filter
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Client_Log_Path
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Signing_Certificate_Subject
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Signing_Certificate_Issuer
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_Signing_Certificate_Thumbprint
                    Return SettingValueType.StringValue
                ' Watermark positions, margins and transparency are whole numbers and therefore
                ' optional, whereas the angles and font size are DoubleValue and mandatory. A
                ' watermark setting's answer in IsSettingMandatory thus depends on which of these
                ' Cases lists it.
                Case SettingEnum.DNWE_GlobalWatermark_PositionX,
                     SettingEnum.DNWE_GlobalWatermark_PositionY,
                     SettingEnum.DNWE_GlobalWatermark_OnlyFirstPages_PositionX,
                     SettingEnum.DNWE_GlobalWatermark_MarginLeft,
                     SettingEnum.DNWE_GlobalWatermark_MarginTop,
                     SettingEnum.DNWE_GlobalWatermark_Transparency,
                     SettingEnum.DNWE_GlobalWatermark_OnlyLastPages_PositionX
                    Return SettingValueType.IntegerValue
                ' The OnlyLastPages angle joins the two earlier angle settings as DoubleValue.
                Case SettingEnum.DNWE_GlobalWatermark_OnlyLastPages_CenterPosition_Angle
                    Return SettingValueType.DoubleValue
                ' The first-pages and last-pages colours match the main watermark colour's
                ' ColourValue type.
                Case SettingEnum.DNWE_GlobalWatermark_OnlyFirstPages_Colour
                    Return SettingValueType.ColourValue
                Case SettingEnum.DNWE_GlobalWatermark_OnlyLastPages_Colour
                    Return SettingValueType.ColourValue
                ' Signing and client log texts, all optional. DNWE_Application_Mode_Description is
                ' the one secondary among them; its primary is DNWE_APPLICATION_MODE.
                Case SettingEnum.DNWE_Signing_Reason,
                     SettingEnum.DNWE_Signing_Location,
                     SettingEnum.DNWE_Signing_Contact,
                     SettingEnum.DNWE_Application_Mode_Description,
                     SettingEnum.DNWE_Signing_Timestamp_Server,
                     SettingEnum.DNWE_Signing_Timestamp_User,
                     SettingEnum.DNWE_Signing_Timestamp_Policy,
                     SettingEnum.DNWE_Client_Log_Filename,
                     SettingEnum.DNWE_Client_Log_Pattern,
                     SettingEnum.DNWE_Client_Log_Header
                    Return SettingValueType.StringValue
                ' Signing choices as DropDownValueNew, mandatory by type.
                Case SettingEnum.DNWE_Signing_Mode,
                     SettingEnum.DNWE_Signing_Hash_Algorithm,
                     SettingEnum.DNWE_Signing_Certificate_Store,
                     SettingEnum.DNWE_Signing_Certificate_Location,
                     SettingEnum.DNWE_Signing_Visible_Position
                    Return SettingValueType.DropDownValueNew
                ' Whole-number timers and counts, optional by type.
                ' DNWE_Timer_Execution_Signings_CleanUp_Interval maps to DNWE_APPLICATION_MODE as
                ' its primary, so here an optional secondary hangs off a mandatory primary.
                Case SettingEnum.DNWE_IntegerValue_Processlists_AttachedDocuments_Timer_XX_Minutes, SettingEnum.DNWE_IntegerValue_Searchandlist_Resultcache_XX_Minutes,
                     SettingEnum.DNWE_IntegerValue_TImeOutParameterDeletion, SettingEnum.DNWE_IntegerValue_Processlist_Actions_DaysSaved_Count,
                     SettingEnum.DNWE_Timer_Execution_MaxProcess_AssignedCount_At_Max_User_FinishProcess, SettingEnum.DNWE_Timer_Execution_Signings_CleanUp_Interval,
                     SettingEnum.CALL_API_MAX_RESULT_COUNT
                    Return SettingValueType.IntegerValue
                ' Reminder counts and intervals classed as DropDownValueNew rather than
                ' IntegerValue, so each one is mandatory.
                Case SettingEnum.DNWE_Timer_Execution_Processes_Accesses_Rights_Finish_Access_By_Revision,
                     SettingEnum.DNWE_Timer_Execution_Processes_Accesses_Rights_Close_Access,
                     SettingEnum.DNWE_Entry_DaysCount_Reminder_MaxNumber,
                     SettingEnum.DNWE_Access_DaysCount_Reminder_MaxNumber,
                     SettingEnum.DNWE_AccessRevoke_From_When_On_Days_In_Weeks,
                     SettingEnum.DNWE_Access_From_When_On_Days_In_Weeks,
                     SettingEnum.DNWE_Entry_From_When_On_Days_In_Weeks,
                     SettingEnum.DNWE_AccessRevoke_Reminder_MaxNumber,
                     SettingEnum.DNWE_AccessRevoke_Reminder_DaysCount,
                     SettingEnum.DNWE_Order_Reminder_Execution_In_Minutes,
                     SettingEnum.DNWE_Order_ReminderProperties_Days_First_Reminder,
                     SettingEnum.DNWE_Order_ReminderProperties_Days_Second_Reminder,
                     SettingEnum.DNWE_Order_ReminderProperties_Days_Third_Reminder
                    Return SettingValueType.DropDownValueNew
                ' The three cache day settings as DropDownValueNew, mandatory by type.
                Case SettingEnum.DNWE_Access_Finished_Cache_Archive_After_XX_days,
                     SettingEnum.DNWE_Access_Finished_Cache_Expiration_After_XX_days,
                     SettingEnum.DNWE_Access_Finished_Cache_Prepublish_After_XX_days
                    Return SettingValueType.DropDownValueNew
                ' Text, optional by type.
                Case SettingEnum.DNWE_MFA_Issuer_Name
                    Return SettingValueType.StringValue
                Case SettingEnum.DNWE_IntegerValue_SMS_Tool_Inactivity_Time_MobileTan
                    Return SettingValueType.IntegerValue
                ' Whole numbers, optional by type. The DAF min and max lengths belong with the
                ' text lists earlier, and DNWE_IntegerValue_AbortSessionRequests_DurationInMinutes
                ' is a secondary of DNWE_APPLICATION_MODE.
                Case SettingEnum.DNWE_Transaction_Limit_ext,
                     SettingEnum.DNWE_Transaction_Limit_int,
                     SettingEnum.DNWE_IntegerValue_DAF_WebRequest_Retry_Count,
                     SettingEnum.DAF_CollaborationRequestValidationMaxCustomFormSize,
                     SettingEnum.DAF_Identity_Extension_Mobile_Number_valid_min_Length,
                     SettingEnum.DAF_Identity_Extension_Mobile_Number_valid_max_Length,
                     SettingEnum.DNWE_IntegerValue_COOKIES_LIFETIME_DAYS,
                     SettingEnum.DNWE_IntegerValue_CDM_Expiration_Timer_Frequence,
                     SettingEnum.DNWE_IntegerValue_AbortSessionRequests_DurationInMinutes
                    Return SettingValueType.IntegerValue
                ' DAF service identifiers, form and mail texts, and titles and messages, all
                ' StringValue and optional. DAF_Identity_Extension_Mail_Subject and _Body are
                ' secondaries of the DAF identity flag, and DNWE_RelatedDocsGadget_Title is a
                ' secondary of DNWE_BooleanFlag_ShowRelatedDocsGadget.
                Case SettingEnum.DNWE_DAF_Service_Client_Id,
                     SettingEnum.DNWE_DAF_Service_Tenant_Id,
                     SettingEnum.DNWE_DAF_Service_Scope,
                     SettingEnum.DNWE_DAF_Service_Authority,
                     SettingEnum.DAF_Collaboration_Form_Title,
                     SettingEnum.DAF_Collaboration_Form_Description,
                     SettingEnum.DAF_Collaboration_Form_Footer,
                     SettingEnum.DAF_Identity_Extension_Mail_Subject,
                     SettingEnum.DAF_Identity_Extension_Mail_Body,
                     SettingEnum.DAF_Identity_Extension_Sms_Text,
                     SettingEnum.DAF_Identity_Extension_Sender_Name,
                     SettingEnum.DAF_Identity_Extension_Sender_Address,
                     SettingEnum.DAF_Identity_Extension_Country_Code,
                     SettingEnum.DAF_Identity_Extension_Help_Text,
                     SettingEnum.DNWE_RelatedDocsGadget_Title,
                     SettingEnum.DNWE_GuiElementVisibilityReport_Mail_Subject,
                     SettingEnum.DNWE_GuiElementVisibilityReport_Mail_Body,
                     SettingEnum.DNWE_GuiElementVisibilityReport_Recipients,
                     SettingEnum.DNWE_Session_Abort_Message,
                     SettingEnum.DNWE_Session_Abort_Title,
                     SettingEnum.DNWE_Maintenance_Message,
                     SettingEnum.DNWE_Maintenance_Title
                    Return SettingValueType.StringValue
                ' The drop-down settings the Outlook e-mail import and its wizard read; each reader takes the
                ' value as a DropDownValueNew.
                Case SettingEnum.OutlookExtensionMainMessage, SettingEnum.OutlookEmailAddress, SettingEnum.UniqueDocumentTitles,
                     SettingEnum.PDF_Password_Check_At_Import, SettingEnum.AutoCopySelectedPartsForEmailMessages, SettingEnum.EnableDocumentTagging,
                     SettingEnum.CreatedLocalTime, SettingEnum.LastEditedLocalTime, SettingEnum.PublishedLocalTime,
                     SettingEnum.Archiving_ForceEMailAttachmentsToBeArchivedSeparately, SettingEnum.EnableDocumentDirections,
                     SettingEnum.UpdateDocuments_NewVersionProcessingMode_OL, SettingEnum.OfficeIntegration_OutlookArchiveSelectItemsByCTRL,
                     SettingEnum.Outlook_AllowShortcutsWhenMultipleImport, SettingEnum.UseSelectedFileAsLocationForArchiving,
                     SettingEnum.OfficeIntegration_OutlookArchiveSelectLastUsedFolder, SettingEnum.MaintainNamedPermissions
                    ' Mandatory by type. UniqueDocumentTitles is listed again in the large
                    ' drop-down group further down, but this earlier Case is the one that matches;
                    ' both give DropDownValueNew anyway.
                    Return SettingValueType.DropDownValueNew
                ' The e-mail import wizard's default document types (read as whole numbers) and the
                ' user's own addresses (read as text).
                Case SettingEnum.DefaultEMailDocumentType, SettingEnum.DefaultEMailAttachmentDocumentType, SettingEnum.DefaultDailyMailAttachmentDocumentType
                    ' The three default document types are optional by type.
                    Return SettingValueType.IntegerValue
                Case SettingEnum.AllEmailAddressesOfCurrentUser
                    Return SettingValueType.StringValue
                ' The Office add-in reads these at logon: whether Word shows its advanced panels (a
                ' drop-down, Yes 10017 / No 10018) and the icons' last edit (a date number, as text).
                Case SettingEnum.BoolShowAdvancedDetailsWhenCheckInDocument
                    ' DropDownValueNew makes this setting mandatory, while the StringValue of the
                    ' icon date leaves that one optional.
                    Return SettingValueType.DropDownValueNew
                Case SettingEnum.IconLastEditedDate
                    Return SettingValueType.StringValue
                ' Whether the Outlook add-in keeps the addresses of sent mails as suggested contacts, and
                ' whether it does so on the calling thread (both read as a BooleanValue).
                Case SettingEnum.Email_OutlookSuggestedContact, SettingEnum.Email_OutlookSuggestedContactInProcessMainThread
                    ' BooleanValue, so both are mandatory.
                    Return SettingValueType.BooleanValue
                ' The password policy settings that the policy getters read as a DropDownValueNew.
                Case SettingEnum.PasswordPolicyComplexity_MixedLowercaseUppercase, SettingEnum.PasswordPolicyComplexity_RequireNumbers,
                     SettingEnum.PasswordPolicyComplexity_RequireSimbols, SettingEnum.PasswordPolicyComplexity_DomainNameConflicts,
                     SettingEnum.PasswordPolicyHistoryOrder_CheckHistoryTimes, SettingEnum.PasswordPolicyHistoryOrder_MinimumAge
                    ' Mandatory by type. PasswordPolicyComplexity_RequireNumbers and
                    ' PasswordPolicyHistoryOrder_MinimumAge also appear in the long drop-down
                    ' group below. This earlier Case matches first, and the result is the same.
                    Return SettingValueType.DropDownValueNew
                ' Read by the code as text (a StringValue, or the stored text itself).
                Case SettingEnum.Notification_Smtp_UserName, SettingEnum.Notification_Smtp_NameFrom, SettingEnum.Document_Title_ViewDraft,
                     SettingEnum.Document_Title_ViewPublished, SettingEnum.Document_Title_Edit, SettingEnum.File_DisplayNameFormat,
                     SettingEnum.Document_SendToDocumetnts, SettingEnum.StartNetviewerCommandParameter, SettingEnum.AB_ContactNamePattern,
                     SettingEnum.General_CVRServiceURL, SettingEnum.General_CVRServiceLogin, SettingEnum.General_CVRServicePassword,
                     SettingEnum.ElectronicSigning_Signing_API, SettingEnum.LicenseService_InstallationAPIKey, SettingEnum.CVR_REST_API_URL,
                     SettingEnum.CVR_User_Name, SettingEnum.OneDrive_ClientId, SettingEnum.OneDrive_ClientSecret,
                     SettingEnum.OneDrive_TenantId, SettingEnum.Adobe_API_ClientId, SettingEnum.Adobe_API_ClientSecret,
                     SettingEnum.GetHomeDirList, SettingEnum.HomeDirectoryPattern, SettingEnum.CheckVersion_Database,
                     SettingEnum.Setting_ExtendedInfoFromServer, SettingEnum.SettingsField9, SettingEnum.EnteredLicenseKey,
                     SettingEnum.Document_Title_SendTo, SettingEnum.MailCopyDocuments, SettingEnum.MailSendToDocuments,
                     SettingEnum.GoogleMaps_RequestString, SettingEnum.xxJustForTestxxxEBoksProxyAddress,
                     SettingEnum.FileNamePatternSeparator, SettingEnum.HotKeys, SettingEnum.ControlCenterMapSearchAreaSetting,
                     SettingEnum.SelectMapCoordinatesAndInitialZoom, SettingEnum.SystemName, SettingEnum.SoftwareVersion,
                     SettingEnum.AddlicenseKey, SettingEnum.OrganizationHierachy_OnlyFileStatusAlter,
                     SettingEnum.GartaNia_Sikkerhed_medlemskabAfSuperBrugerGruppeAktiveraSuperbruger,
                     SettingEnum.GartaNia_Sikkerhed_aktiverSuperbruger, SettingEnum.RegistrationInfo_License,
                     SettingEnum.ActiveDirectoryConfig_LDAPPath_Prefix, SettingEnum.RegistrationInfo_APIKey,
                     SettingEnum.ActiveDirectoryConfig_Username, SettingEnum.CurrentAppVersion, SettingEnum.GartaNiaTaskRunnerUserName,
                     SettingEnum.ServerConnections, SettingEnum.SEARCH_NAME_FIELD, SettingEnum.AddIn_SigningAPI,
                     SettingEnum.IndexComponent_IndexPath, SettingEnum.SystemInfo_RecepientsOfEmails,
                     SettingEnum.SearchService_Indexing_LDAPUrl, SettingEnum.dtSearchIndexing_SpecialField,
                     SettingEnum.DeviationCaseCPR, SettingEnum.Notification_OAuth2_ClientId,
                     SettingEnum.Notification_OAuth2_TenantId, SettingEnum.Notification_OAuth2_SecretId,
                     SettingEnum.Notification_EmailSettings_Port, SettingEnum.WebSiteBaseUrl, SettingEnum.Document_Number_FolderName,
                     SettingEnum.CompanyPortalBaseURL, SettingEnum.SigningAPIKey, SettingEnum.Settings_AdminWebServiceAddress
                    ' Every one of these is optional by type. Notification_EmailSettings_Port is
                    ' text here, whereas the settings parsed as whole numbers are in the
                    ' IntegerValue Case below.
                    Return SettingValueType.StringValue
                ' Passwords the code reads as a PasswordValue or that the database provider decrypts.
                Case SettingEnum.Notification_Smtp_Password, SettingEnum.CVR_Password, SettingEnum.ActiveDirectoryConfig_Password,
                     SettingEnum.CPR_conseilIDS_UserPassword, SettingEnum.OSV_SMTPPassword, SettingEnum.OSV_SMTPServiceUserPassword
                    ' PasswordValue makes all six mandatory.
                    Return SettingValueType.PasswordValue
                ' The mail server the SMTP arguments read as a UrlValue.
                Case SettingEnum.Notification_Smtp_Server
                    ' UrlValue makes the SMTP server mandatory, although
                    ' Notification_Smtp_UserName, listed as text above, is optional.
                    Return SettingValueType.UrlValue
                ' The sender address the SMTP arguments read as an EmailValue.
                Case SettingEnum.Notification_Smtp_MailFrom
                    ' EmailValue is mandatory by type.
                    Return SettingValueType.EmailValue
                ' Read by the code as whole numbers (an IntegerValue, or text it parses as one).
                Case SettingEnum.Template_NumberSeries, SettingEnum.Document_DefaultDocumentType, SettingEnum.DefaultTemplateDesign,
                     SettingEnum.Related_role_for_responsible, SettingEnum.LicenseService_InstallationId, SettingEnum.Filter_Vorm,
                     SettingEnum.Filter_Type_e_mail, SettingEnum.Filter_Type_Bijlagen, SettingEnum.Setting_CheckSendErrorIsActive,
                     SettingEnum.PerformanceStatisticsThresholdS, SettingEnum.MailListTypeIdDefault, SettingEnum.Document_ContentPackageSize,
                     SettingEnum.CaseHandlingLastNumberSeriesId, SettingEnum.DefaultDocumentTypeForDailyMail,
                     SettingEnum.DefaultCountry, SettingEnum.Interface_Explorer_ExplorerView, SettingEnum.LogModule_SaveLogForDays,
                     SettingEnum.RegistrationInfo_InstallationId, SettingEnum.DeleteStrategyMaxItemsToDeletePerBatch,
                     SettingEnum.ActiveDirectoryConfig_PasswordExpirationTimeInDay, SettingEnum.DefaultLanguage,
                     SettingEnum.Settings_General_GetSettingTimeout_HeavySqlCommand,
                     SettingEnum.AlertSystem_ShowDesktopAlertsSleep,
                     SettingEnum.AlertSystem_RelaodAlertsInfoSleep, SettingEnum.InstaldID,
                     SettingEnum.Conversation_PagingCountOfItemsByOneLoading, SettingEnum.View_TreeView_Indentation,
                     SettingEnum.OUSearchFuzziness, SettingEnum.FuzzinessFileFolderSearch, SettingEnum.FuzzinessDocumentSearch,
                     SettingEnum.FuzzinessFileSearch, SettingEnum.FuzzinessUserSearch, SettingEnum.FuzzinessContactSearch,
                     SettingEnum.SystemInfo_DiskFreeSpaceStatementMBytes, SettingEnum.AgendaAttachmentTemplate,
                     SettingEnum.AgendaMinutesAttachmentTemplate, SettingEnum.AgendaAnnualReportTemplateId,
                     SettingEnum.AgendaAttachmentToPrintTemplateId, SettingEnum.AgendaMinutesToPrintTemplateId,
                     SettingEnum.AgendaPersonalMinuteTemplateId, SettingEnum.MeetingApprovalDocumentToPrint,
                     SettingEnum.MeetingApprovalDocumentTemplate, SettingEnum.DocumentLinkGarretraTimeInMinutes,
                     SettingEnum.SigningInstallationId
                    ' All optional by type.
                    Return SettingValueType.IntegerValue
                ' Read as fractional numbers; the time stamps hold an OLE date (FixSettingsDateTimeAsTimeStamp).
                Case SettingEnum.ApplicationLastUpdateTimeStamp, SettingEnum.MaxValuePropertyMaxAllowedSizeOfTblFileInDB,
                     SettingEnum.ArchiveDB_FinishProcess, SettingEnum.BackupSettings_LastDateTimeBackup,
                     SettingEnum.SystemService_LastDateAndTimeSystemMaintenance
                    ' DoubleValue, mandatory by type.
                    Return SettingValueType.DoubleValue
                ' Read as dates (a DateValue, or date text the reader parses).
                Case SettingEnum.ADSynchronizedDate, SettingEnum.LastDiscardedDate, SettingEnum.LastEntraIdSyncDate,
                     SettingEnum.SystemMonitoring_LastDateTimeCheck,
                     SettingEnum.SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore,
                     SettingEnum.SystemService_LastExecutionChecklogTime
                    ' DateValue, mandatory by type.
                    Return SettingValueType.DateValue
                ' The notification services' sending times, read as a TimeSpanValue.
                Case SettingEnum.NotificationService_SendTime, SettingEnum.DNWENotificationService_SendTime
                    ' TimeSpanValue, mandatory by type.
                    Return SettingValueType.TimeSpanValue
                ' Read by the code as yes/no flags (a BooleanValue, or Boolean text).
                Case SettingEnum.CurrFolderOpt, SettingEnum.SendError, SettingEnum.EnableCCRecipient,
                     SettingEnum.explorer_list_include_custom_fields, SettingEnum.USE_EXTENDED_SEARCHABLE_CUSTOM_DATA,
                     SettingEnum.MobileApp_AllowLoginManyTime, SettingEnum.Notification_EmailSettings_Use_Ssl
                    ' BooleanValue, mandatory by type.
                    Return SettingValueType.BooleanValue
                ' Read by the code as a drop-down item (a DropDownValueNew, or Settings.GetDropDownValue,
                ' GetValue and GetBooleanSettingValueFromDropDown).
                Case SettingEnum.Contact_FreeTextPosition, SettingEnum.OpenDnoInSameClient,
                     SettingEnum.ShowConfirmationMessageOnGartaniaExit, SettingEnum.CPR_validation,
                     SettingEnum.Documents_ShowToolbarForDocumentPreview, SettingEnum.PublicAccess_CopyInternalDocuments,
                     SettingEnum.AlertSystem_ShowDesktopAlerts, SettingEnum.OfficeIntegration_WordPhrasesTreeExpandDefaultState,
                     SettingEnum.Document_DefaultPreviewMode, SettingEnum.ShowDocumentStatusOnDialogs,
                     SettingEnum.Notification_Smtp_SecurityMode, SettingEnum.DirEditing_StandartUserUsed_OfficeDocs,
                     SettingEnum.DirEditing_StandartUserUsed_OtherDocs, SettingEnum.DirEditing_LoggedUserUsed_OfficeDocs,
                     SettingEnum.DirEditing_LoggedUserUsed_OtherDocs, SettingEnum.Permissie_Aanmaken,
                     SettingEnum.Outlook_e_mailadressen_als_link, SettingEnum.UniqueDocumentTitles, SettingEnum.File_CreationDate,
                     SettingEnum.File_LastModifyDate, SettingEnum.Published_LastModifyDate, SettingEnum.MRUonOUFilePage,
                     SettingEnum.GeneralExplorerGridGridOrCustom, SettingEnum.ShortcutsAndEmailBehavior,
                     SettingEnum.Implicit_Document_Shortcut_Permissions, SettingEnum.SecuritySecurityPermissions,
                     SettingEnum.Setting_MaximalNumberOfSearchResults, SettingEnum.ADD_WEB_LOCATOR_WITH_CLIENT_SHORTCUT_IN_EMAIL,
                     SettingEnum.Document_AllowCreatingDocumentRegistrations, SettingEnum.ShowCrossreferenceFromShortcuts,
                     SettingEnum.AdministratorLoginMethod, SettingEnum.MaxNumberOfMRUOnPage, SettingEnum.CheckInDialogType,
                     SettingEnum.DocumentPermissionInheritFromCase, SettingEnum.ReadOnlyDocumentDefault,
                     SettingEnum.DocuSafeExitWithNotEmptyClipboard, SettingEnum.stInteractionWithMicrosoftEntraID,
                     SettingEnum.SearchResultOnlyOneResultAction, SettingEnum.Filterable_Lists, SettingEnum.ApplyDefaultSettings,
                     SettingEnum.QueryDB_OrganisationsColumns, SettingEnum.UiAllColumns, SettingEnum.MailReadAllColumns,
                     SettingEnum.searchBehaviour, SettingEnum.SearchWithinCVRAndCPR, SettingEnum.AB_UsePermissionType,
                     SettingEnum.UseExtensions, SettingEnum.ConvertDocumentsToPdfA1, SettingEnum.ConvertPresentationsToPdfA1,
                     SettingEnum.IncludeStructureNameAsHeading, SettingEnum.IncludeBookmarkEx, SettingEnum.EmailNumber,
                     SettingEnum.UsePowerFeaturesInOutlook, SettingEnum.SagsstyringPåBrugerniveau, SettingEnum.Metaform_AllowWebForms,
                     SettingEnum.AB_USE_CONTACTTYPE_COLUMNS, SettingEnum.AccessControlSettingAddressBook,
                     SettingEnum.RemoveGarbageSortingName, SettingEnum.FileStatusSelectionsEvaluatedByCondition,
                     SettingEnum.Interface_Explorer_Search_SortingOption, SettingEnum.EmailClientSortingID,
                     SettingEnum.NodeSorting_WebEnabledCases, SettingEnum.AllowEditSynchronizedObjectsSynchronization,
                     SettingEnum.NodesListColumnViewInListStandard, SettingEnum.OrganizationSortingLogicType,
                     SettingEnum.OrganizationHierachy_DocumentSortingLogic, SettingEnum.SortingType,
                     SettingEnum.System_Ordning_onsesSogning, SettingEnum.SelectedInitialPage, SettingEnum.AutomaticStartDataExport,
                     SettingEnum.DefaultDoubleClickActionFunction, SettingEnum.ReminderDoubleClickActionFunction,
                     SettingEnum.GlobalSeragingSortingType, SettingEnum.EnabledSigningTypes, SettingEnum.UseTemplateRolePermissionsAction,
                     SettingEnum.EditSynchronizedProjects, SettingEnum.Contact_AllowEditSynchronized,
                     SettingEnum.MergeDebugInfoAllowed, SettingEnum.AlertSystem_GenerateAlertsForEventCreator, SettingEnum.EnableSigningForm,
                     SettingEnum.SecurityPasswordHistoryMaxAge_PasswordHistoryOrder_NumberPasswordsRemembered,
                     SettingEnum.Extarct_Attahcments_When_DragDrop_From_Outlook,
                     SettingEnum.Notofications_Smtp_Auth_Method_EnabledAuthentication, SettingEnum.Notification_Smtp_SecurityMode,
                     SettingEnum.Allow_Old_Workflows, SettingEnum.Adobe_API_DefaultCompression,
                     SettingEnum.IndexComponent_UseSmartUserSearch, SettingEnum.FileExp_HierarchInsideColumn,
                     SettingEnum.Notification_OAuth2_AzureCloudInstance, SettingEnum.ReadOnlyAttachment, SettingEnum.UseResizeImage,
                     SettingEnum.ImageResolution, SettingEnum.AutoRotateImgesInDoc4HandlerOnLoad, SettingEnum.AddInUseFuzzySearchNew,
                     SettingEnum.ABQuickSearchuseFuzzySearchNew, SettingEnum.OrganizationSort, SettingEnum.UserVariable_WorkflowVersion
                    ' Mandatory by type. Setting_MaximalNumberOfSearchResults,
                    ' MaxNumberOfMRUOnPage and similar count-like names are drop-downs here and
                    ' not whole numbers, so they are mandatory. UniqueDocumentTitles already
                    ' matched in the Outlook group above, so its entry here is never reached.
                    Return SettingValueType.DropDownValueNew
                ' Read as a ColourValue.
                Case SettingEnum.gr1, SettingEnum.gr2, SettingEnum.LastArchievedOutlookSearchColor
                    ' ColourValue, mandatory by type.
                    Return SettingValueType.ColourValue
                ' Read as a GartaNiaObjectListValue; Values.DefaultValue names each one's item type.
                Case SettingEnum.PublicAccess_PublicAccessFileType, SettingEnum.Setting39_Language,
                     SettingEnum.DocumentMailListExplorerView, SettingEnum.Language, SettingEnum.Explorer_ColumnLayoutFolder,
                     SettingEnum.Explorer_ColumnLayoutOU, SettingEnum.Explorer_ColumnLayoutFile,
                     SettingEnum.Explorer_ColumnLayoutFolderEMail, SettingEnum.Explorer_ColumnLayoutFolderWinExplorer,
                     SettingEnum.CCRecipientContactPicker, SettingEnum.SubordinatedColumnViewLevel, SettingEnum.FileColumnViewLevel,
                     SettingEnum.AccumulatedTasksColumnViewLevel, SettingEnum.UploadQueueColumnViewLevel,
                     SettingEnum.AddressBook_ColumnView_For_MailList, SettingEnum.ColumnViewForAddressBook, SettingEnum.EmailFoldersDefault,
                     SettingEnum.DocumentFoldersDefault, SettingEnum.SagsstyringVisForAlleAfJuraenhed, SettingEnum.OUVW_COLUMNS,
                     SettingEnum.OUFLDRVW_COLUMNS, SettingEnum.FILEVW_COLUMNS, SettingEnum.MAILLISTVW_COLUMNS,
                     SettingEnum.FileFolder_Emails_ColumnView, SettingEnum.FLDRVW_COLUMNS, SettingEnum.AB_SEARCH_COLUMNS,
                     SettingEnum.searchingGridLastExplorerView, SettingEnum.externalSearchExplorerViewId,
                     SettingEnum.recentFilesGridLastExplorerView, SettingEnum.recentDocumentsGridLastExplorerView,
                     SettingEnum.addressbookGridlastExplorerView, SettingEnum.lastGlobalSearchExplorerViewId,
                     SettingEnum.Explorer_RelatedProjectsInABView, SettingEnum.Document_ColumnViewForMailList,
                     SettingEnum.LicenseService_CurrentLanguage, SettingEnum.SigningLanguageId
                    ' None of these list settings is in IsSettingMandatory's exception lists, so
                    ' each is mandatory.
                    Return SettingValueType.GartaniaObjectListValue
                ' The drop-downs whose items DropDownValueNew.GetDropDownListItems lists or whose default
                ' GetDefaultItemForDropDownListItem gives (that method accepts DropDownValueNew settings only).
                Case SettingEnum.OptimizePicturesBeforeUpload, SettingEnum.OptimizedPictureSize, SettingEnum.MobileDocumentSorting,
                     SettingEnum.Permission_Target_Selection, SettingEnum.TwoFactorAuthentication_PinContent,
                     SettingEnum.Adobe_API_DefaultCompression, SettingEnum.DefaultMailTask, SettingEnum.SendMailFromDocumentTask,
                     SettingEnum.SendMailFromUserTask, SettingEnum.EMailNotificationsSending,
                     SettingEnum.EMailNotificationOfPlannedMaintenance, SettingEnum.MultilanguageText,
                     SettingEnum.Scheduler_ApiKeyRequestsCleaner, SettingEnum.Notification_Smtp_Auth_Method,
                     SettingEnum.Notification_OAuth2_Provider, SettingEnum.ReadStatus, SettingEnum.UpdateVersionsConnectedToDocument,
                     SettingEnum.CreateNewDocument, SettingEnum.DefaultLetStatusShowDialogWhenSent,
                     SettingEnum.OSSettingTranslateDanishCharacters, SettingEnum.ShowInternalDocsInUserPages,
                     SettingEnum.DoesAllowEditOrDelete, SettingEnum.OfficeServerFileDisplayMode, SettingEnum.AllowEditPublishedDoc,
                     SettingEnum.EmailAfterUpdate, SettingEnum.RecievedDate,
                     SettingEnum.AltinnSectionHeader_ConvertOutlookPopup_FileDate_OutlookDateToUse,
                     SettingEnum.AltinnSection_AddTasksAfterSendingCaseWithAttachmentOnOutlook, SettingEnum.DateToUse,
                     SettingEnum.ClientApplication_FileDateToUse, SettingEnum.Web_FileDateToUse, SettingEnum.ReceiverFromOriginalMail,
                     SettingEnum.ConvertEMLtoMSG, SettingEnum.PasswordKeepActive,
                     SettingEnum.Security_ApplyPasswordPolicyToAuthenticationPIN, SettingEnum.AllowIdleTimeoutAccumulate,
                     SettingEnum.UserPassword_ValidateOnNewPage, SettingEnum.Client_ShowHelpTipOfTheDay,
                     SettingEnum.AllowChangeNameOfCreatedDocument, SettingEnum.AllowEditingAnyDraft, SettingEnum.AllowDelete,
                     SettingEnum.AskCheckInForSeveralDocs, SettingEnum.Weekends, SettingEnum.ShowPreviewForFileType,
                     SettingEnum.AllowMarkAsRead, SettingEnum.PasswordKeepActiveAfterXMinutes, SettingEnum.FileDoubleClickAction,
                     SettingEnum.ShowAddDocumentDialog, SettingEnum.MultipleRowSelectInLanguageGrid,
                     SettingEnum.UseGenericMailAttachmentsMacHandler, SettingEnum.ClearMailMessageFolderOnXDaysBasis,
                     SettingEnum.ClearMailMessageFolder, SettingEnum.ClearEventLog, SettingEnum.IsTwainEnabled,
                     SettingEnum.DocumentProperties, SettingEnum.FileListExtractedTextPropertyForText,
                     SettingEnum.CheckUploadedDocHasMalware, SettingEnum.RemoveMacroInOfficeFiles, SettingEnum.CheckInOnSaveAs,
                     SettingEnum.CheckDocStatusWhenOpenedByDoubleClick, SettingEnum.ExplorerViewType, SettingEnum.TemplatePreviewsViewType,
                     SettingEnum.AllowNegativeTimer, SettingEnum.General_WeekNumberingRule, SettingEnum.Timer_AskForNoteWhenManualTimeRecording,
                     SettingEnum.AskForNoteWhenAutomaticTimeRecording, SettingEnum.UserDisableCalendarFunction,
                     SettingEnum.CalendarWeekShow, SettingEnum.Inbox_Attachments_Auto_Delete_Enabled,
                     SettingEnum.AllowEditingOfUserMotherOrgIDOnUserInfoPage, SettingEnum.UserReport_UpdateLastModifiedDate,
                     SettingEnum.ApiKeyRequestsDeleteDefaultExpiration, SettingEnum.SigningDocumentCoordinateStorageEnabled,
                     SettingEnum.BlockWebDocumentLists, SettingEnum.SimpleUpload, SettingEnum.SimpleExportOnDoubleclick,
                     SettingEnum.SimpleExportAfterClickOK, SettingEnum.AllowCreateNewDocumentAsTiff,
                     SettingEnum.AllowCreateNewDocumentAsHtml, SettingEnum.UseReCaptcha, SettingEnum.SearchRecentGetTopRecordsValue,
                     SettingEnum.ShowCompanyByCVR_AddressInFile, SettingEnum.ABright_Inherit_UINumber_From_ParentCompany,
                     SettingEnum.ClientSurveyDefaultAccess, SettingEnum.SurveySubscriberDefaultAccess,
                     SettingEnum.FeedbackFormDefaultAccess, SettingEnum.APIAllowCallFromOldWebService, SettingEnum.AB_ExplorerView,
                     SettingEnum.ExtractInformationFromDocumentOnUpload, SettingEnum.ForceLogoutAfterAccess, SettingEnum.Encoding,
                     SettingEnum.EBooksIntegration_Store, SettingEnum.EBooksIntegration_CertificateStoreLocation, SettingEnum.ClientLoginMethod,
                     SettingEnum.Scheduler_SendMailFromNewToAttachments, SettingEnum.ShowDocumentsAddedByCustomers,
                     SettingEnum.UseStringReplacementInRecord_Title, SettingEnum.Copy_Document_To_New, SettingEnum.SaveExcelSheet,
                     SettingEnum.SaveWordDoc, SettingEnum.SavePowerpointPresentation, SettingEnum.SaveExcelTemplate,
                     SettingEnum.SaveWordTemplate, SettingEnum.CheckUploadedDocHasMalware_CheckExternalSystemAvailability,
                     SettingEnum.Client_RevisionListPermission_Delete_AllowForMajorVersions,
                     SettingEnum.AllowCreateOrUpdateDraftInCheckoutDirectory, SettingEnum.Client_AllowCustomerRoleForRegularUser,
                     SettingEnum.DefaultLetStatusAutoCreatePdf, SettingEnum.AllowCreationOfDraft, SettingEnum.ShowABTypesForCustomers,
                     SettingEnum.CaseList_ShowCases_ShowDocuments, SettingEnum.AllowWebCustomersToCreateCases,
                     SettingEnum.AllowServiceCustomersToCreateCases, SettingEnum.AllowMailCustomersToCreateCases,
                     SettingEnum.AllowAPICustomersToCreateCases, SettingEnum.ShowCasesOnServiceCustomer_ChildCasesEnabled,
                     SettingEnum.DefaultToStayLogged, SettingEnum.GroupMemberShowInFolders,
                     SettingEnum.GroupMemberCheckoutDirectoryAutoRemove, SettingEnum.Module_Disable_Checkout_Folder,
                     SettingEnum.AllowCreatingCaseFromInboxOrArchive, SettingEnum.PublicAccess_CopyInternalDocuments,
                     SettingEnum.PublicAccess_CopyInternalDocuments_ReplaceCurrentContentWithPdf, SettingEnum.MapDocumentWordphraseToText,
                     SettingEnum.UseCPRValidationForInputOnUserPages, SettingEnum.DetectTextInDocumentsUploadedOnAPI,
                     SettingEnum.RequestNewPassword_Enabled, SettingEnum.CheckedOutDocument,
                     SettingEnum.PublicAccess_CopyInternalDocuments_AllowCreatingDocumentIfPdfVersionPublished,
                     SettingEnum.OfficeIntegration_WordPhrasesTreeExpandDefaultState,
                     SettingEnum.Security_ApplyApplicationPasswordPolicyToSettingsChanges, SettingEnum.Client_Scan_UseOptionalOutputPath,
                     SettingEnum.SecurityPasswordHistoryCheck, SettingEnum.PasswordPolicyHistoryOrder_MinimumAge,
                     SettingEnum.PasswordPolicyHistoryOrder_MaximumAge, SettingEnum.PasswordPolicyComplexity_MinLength,
                     SettingEnum.SecurityPasswordComplexityContainsUpperCase, SettingEnum.SecurityPasswordComplexityContainsLowerCase,
                     SettingEnum.PasswordPolicyComplexity_RequireNumbers, SettingEnum.SecurityPasswordComplexityContainsSpecial,
                     SettingEnum.PreviewStyle, SettingEnum.Explorer_PreviewType, SettingEnum.Explorer_PreviewCachingGeneration,
                     SettingEnum.PreviewStyleType, SettingEnum.InsertTasksAfterCreatingACaseFromMail,
                     SettingEnum.Inserttasksaftercreatingacasefrommailrecieved, SettingEnum.Inbox_AddAttachmentAs_AllowScanToSubcase,
                     SettingEnum.MobileAllowManageAttachments, SettingEnum.MobileMarkDocAsFavourite, SettingEnum.MobileCanMakeCasesPublic,
                     SettingEnum.MobileCanMakeDocumentsPublic, SettingEnum.ImportPropertyList_SearchProperesInNewestVersion,
                     SettingEnum.Client_RevisionListPermission_Delete_OutOfDatePermission_Enabled, SettingEnum.AllowStaticOrganizational,
                     SettingEnum.Adobe_API_CreateImageOnPdfOrigo, SettingEnum.Adobe_API_ExtractTextFromImagesInPDF,
                     SettingEnum.AllowMoveDocument, SettingEnum.OutlookAddin_AttachWordToDocument_SavePopup_Enabled,
                     SettingEnum.Web_ShowRelatedArchivedCases, SettingEnum.Module_Customer_ShowClosedCases,
                     SettingEnum.OutlookAddin_ProcessDocument, SettingEnum.OutlookAddin_Action, SettingEnum.OutlookAddin_Version,
                     SettingEnum.TwoFactorAuthentication, SettingEnum.FormLoginAuthentication_Enabled,
                     SettingEnum.TwoFactorAuthentication_TypeAuthentication, SettingEnum.TwoFactorAuthentication_TextMessageAsContent,
                     SettingEnum.FileListDoubleClickAction, SettingEnum.Scheduler_FixDocumentPermissions,
                     SettingEnum.FileProperties_PropertyTab_ShowIfNoPropertyList, SettingEnum.Module_Customer_File_AllowOpen,
                     SettingEnum.AllowChangeOfVirtualPath, SettingEnum.ElectronicSigning_StoreSignedDocumentsAs,
                     SettingEnum.PasswordComplexity, SettingEnum.SecurityPasswordHistoryEnabled,
                     SettingEnum.SignInReminder_ShowOnMobileIfRemindOn, SettingEnum.AllowGdprAccessToCustomers,
                     SettingEnum.ShowActionlogAsArchive, SettingEnum.Security_FormAuthentication_CheckPasswordAgeOnLogin,
                     SettingEnum.CompactDesign, SettingEnum.SecurityPasswordFailedAuthenticationLockEnabled,
                     SettingEnum.ShowCompanyConsentAgreementAccess, SettingEnum.OrganizationSortingLogic,
                     SettingEnum.User_AuthenticationUsers_AllowUpdateFromCitizenCard,
                     SettingEnum.User_AuthenticationUsers_AllowUpdateFromIMM, SettingEnum.SearchByPhraseInAdd,
                     SettingEnum.AutomaticalCheckInAfterSigning, SettingEnum.User_ksergDefaultPropertyListCaseDocMultiId,
                     SettingEnum.User_AuthenticationUsers_AllowEditOwn, SettingEnum.DefaultPageView_UsageReport_UserSpecified,
                     SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsEnabled,
                     SettingEnum.DefaultPageView_UsageReport_ExternalConsultantsOnly,
                     SettingEnum.PasswordComplexity_KeepInDBInactiveUsersDays,
                     SettingEnum.EntraId_API_UserProvisioning_SynchronizationMethod, SettingEnum.MyOrgLogo, SettingEnum.SystemAdmLogo,
                     SettingEnum.ApiKey_CurrentUser_Rotation_SaveDir, SettingEnum.ApiKey_SystemAdm_Rotation_SaveDir,
                     SettingEnum.ShowTaskUsage
                    ' Mandatory by type. Members also named in earlier Cases, such as
                    ' Adobe_API_DefaultCompression and PublicAccess_CopyInternalDocuments, are
                    ' matched there first. PasswordPolicyComplexity_MinLength is listed here and
                    ' again among the IntegerValue settings near the end; this Case comes first,
                    ' so its type is DropDownValueNew.
                    Return SettingValueType.DropDownValueNew
                ' The list settings whose choices GartaNiaObjectListValue.ValueList builds, and those whose item
                ' type Values.DefaultValue names; each has its Case there.
                Case SettingEnum.NumberSeriesType_TemplateGUID, SettingEnum.NumberSeriesType_DefaultDocumentNumberSerieGUID,
                     SettingEnum.DocumentType_DefaultDocumentTypeGUID, SettingEnum.DocumentType_foreTelse,
                     SettingEnum.DocumentType_handleCasesDocumentTypeGUIDs, SettingEnum.DocumentType_defaultAgendaTemplateEmailDocumentType,
                     SettingEnum.DocumentType_ReportDocumentType_GUID,
                     SettingEnum.DocumentType_DocumentRegistration_CheckInDocumentTypeGUID,
                     SettingEnum.DictatingSettings_DefaultTypeTemplate, SettingEnum.Countries_AllCountries,
                     SettingEnum.OrganizationalRole_GUID, SettingEnum.SendToExplorer_DocumentTypeGUID, SettingEnum.Languages_foreTelse,
                     SettingEnum.CultureInfo_DisplayName, SettingEnum.CultureInfo_LCID,
                     SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId,
                     SettingEnum.AgendaTemplate_SystemActions_Default_ParentId, SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId,
                     SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId, SettingEnum.AgendaTemplate_SystemActions_Sms_ParentId,
                     SettingEnum.AgendaTemplate_SystemActions_ChangeDocument_ParentId_MS,
                     SettingEnum.AgendaTemplate_SystemActions_Default_ParentId_MS,
                     SettingEnum.AgendaTemplate_SystemActions_Meeting_ParentId_MS,
                     SettingEnum.AgendaTemplate_SystemActions_Regardless_ParentId_MS, SettingEnum.Searching_ListView_FileTypeId,
                     SettingEnum.Searching_ListView_DocumentTypeGUID, SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid,
                     SettingEnum.ReportManagement_NumberSeriesReport_ReportGuid_MS, SettingEnum.Agenda_TextFieldID,
                     SettingEnum.Agenda_OnlyTextFieldID, SettingEnum.BookingCalendar_AllowedCustomViews,
                     SettingEnum.DocumentExplorer_AllowedCustomViews_FolderType, SettingEnum.DocumentExplorer_AllowedCustomViews_Cases,
                     SettingEnum.DocumentExplorer_AllowedCustomViews_Meetings, SettingEnum.GartaNia_NewSubMeeting,
                     SettingEnum.BookingCalendar_AllowedCustomViews_Meetings, SettingEnum.GartaNia_DocumentListView_Notices,
                     SettingEnum.AddressBook_AllowedCustomViews_Document, SettingEnum.Web_DefaultMasterPage, SettingEnum.WebSiteTheme,
                     SettingEnum.WebThemeLayout, SettingEnum.Web_DefaultStyleSheet, SettingEnum.WebContentTemplate,
                     SettingEnum.WebContentType_WebElement_HeadLine_FieldID, SettingEnum.DictatorDefaultEmailCaseGui,
                     SettingEnum.AgendaTemplate_Actions_EmailSending_DefaultEmailMessageGUID, SettingEnum.DocumentNumbering,
                     SettingEnum.ProjectNumbering, SettingEnum.FirstPreSelectedDocumentType, SettingEnum.SecondPreSelectedDocumentType,
                     SettingEnum.DocumentTypes, SettingEnum.InvoiceDocumentTypes, SettingEnum.OCRHandlingRuleDocumentTypes,
                     SettingEnum.ExternalSignatureDocumentTypes, SettingEnum.OriginCountry, SettingEnum.DefaultApplicationGroup,
                     SettingEnum.InvoiceDocumentTypeNumberSeries, SettingEnum.DefaultLanguages, SettingEnum.PDFCreatorTempPrinterPorts,
                     SettingEnum.ExchangeRateProvider, SettingEnum.InvoiceRuleFieldBy, SettingEnum.InvoiceRuleFieldType,
                     SettingEnum.InvoiceRuleFieldTitle, SettingEnum.InvoiceRuleFieldLinesTitle, SettingEnum.InvoiceRuleFieldLinesType,
                     SettingEnum.InvoiceRuleFieldLinesDirection, SettingEnum.InvoiceRuleFieldFirstTop,
                     SettingEnum.InvoiceRuleFieldFirstLeft, SettingEnum.InvoiceRuleFieldFirstRight, SettingEnum.InvoiceRuleFieldFirstBottom,
                     SettingEnum.InvoiceRuleFieldSecondTop, SettingEnum.DocumentTypeNumberSeriesArchiveDocument,
                     SettingEnum.SpecialInvoiceIntakeGroup, SettingEnum.RelatedCasesView,
                     SettingEnum.DefaultMetaFieldsToBeShownWhenReplaceDocument, SettingEnum.MetaFieldsToBeShownWhenReplaceDocument,
                     SettingEnum.InvoiceCasesExplorerViews, SettingEnum.DocumentCasesExplorerViews, SettingEnum.CasesMobileExplorerViews,
                     SettingEnum.MobileDocumentCasesExplorerViews, SettingEnum.EmailIntakeGroup, SettingEnum.InvoiceDocumentExplorerViews,
                     SettingEnum.SpecialInvoiceIntakeView, SettingEnum.ExternalSignatureExplorerViews, SettingEnum.Sites,
                     SettingEnum.SiteTheme, SettingEnum.SiteThemeLayouts, SettingEnum.SiteThemeZoneTemplate, SettingEnum.StyleSheets,
                     SettingEnum.ConnectedSigningMessageShowCriteriaIsSet, SettingEnum.ExternalSigningMessageShowCriteriaIsSet
                    ' All mandatory by type, since none of them appears in the exception lists.
                    Return SettingValueType.GartaniaObjectListValue
                ' The settings the settings folders list (Settings.CreateAllSettings) and no code reads; each
                ' type follows the setting's name. Text:
                Case SettingEnum.SMTPServer_CompanyAViationAuthority, SettingEnum.ScanNateMail_CompanyAViationAuthority,
                     SettingEnum.LicenseService_ExternalUserAccount, SettingEnum.DefaultFromAddress,
                     SettingEnum.LicenseService_EmailForNotifications, SettingEnum.TimeZone, SettingEnum.DNWE_SetPasswordType,
                     SettingEnum.FileSharingFolder, SettingEnum.ProjectCenter_ProjectNumberFormat, SettingEnum.DefaultTitleFormat,
                     SettingEnum.DocVersion_DocumentNumberFormat, SettingEnum.DocumentNumberFormat_GenerateDocumentNumberPrefix,
                     SettingEnum.CommonAB_TypeOfMainAddressbook, SettingEnum.AO_FromWhereSyncRelatedContacts,
                     SettingEnum.Denied_Domains_For_DocQuality_Check, SettingEnum.Allowed_URLs_For_DocQuality_Check,
                     SettingEnum.LibreOffice_SoLocalServer, SettingEnum.LibreOffice_i2pServer,
                     SettingEnum.EBooksIntegration_Sender_LogicalAddressForDanishMessages,
                     SettingEnum.EBooksIntegration_Sender_SedexAccount, SettingEnum.Folders_ReceivingSystemFor_DigitalPost_Folder,
                     SettingEnum.Map_Methods, SettingEnum.Map_ChoiceOptions, SettingEnum.Map_KMS_System, SettingEnum.Map_KMS_Magistrat,
                     SettingEnum.ACS_ActiveApplications, SettingEnum.ACS_URLForApplication, SettingEnum.OpenEmailInSMWhenOpenedIn,
                     SettingEnum.SMTPServer_SysNotificationEmail, SettingEnum.LicenseService_ServiceAccount, SettingEnum.LatestVersion,
                     SettingEnum.UpdateVersions_UrlForAllUsers, SettingEnum.UrlForDownLoadTheLatestVersion,
                     SettingEnum.CVR_Current_RecipientSetting, SettingEnum.CVR_Setting_Suffix_Mode, SettingEnum.CVR_Setting_Suffix,
                     SettingEnum.ExternalRecipientSetting, SettingEnum.SMTPServer_SMTPServerURL, SettingEnum.SMTPServer_UserName,
                     SettingEnum.DNWEAuthenticationService_ApiKey, SettingEnum.DNWEAuthenticationService_ServerUrl,
                     SettingEnum.DNWE_Authentication_ClientID, SettingEnum.OneDrive_RedirectUri,
                     SettingEnum.NoteMail_ListOfMailBoxNotOrUsers, SettingEnum.NoteMail_APIImportMailboxes, SettingEnum.NoteMail_Metadata,
                     SettingEnum.Notification_ExtraText, SettingEnum.Notification_ExtraLink, SettingEnum.MobileApp_ServerAddress,
                     SettingEnum.DNWE_ActiveAdminURL, SettingEnum.DNWE_OneDrive_Sync_FolderURL,
                     SettingEnum.Agenda_InternalParticipants_LocationBuilding, SettingEnum.Agenda_InternalParticipants_LocationRoom,
                     SettingEnum.Agenda_InternalParticipants_LocationStreet, SettingEnum.Agenda_InternalParticipants_LocationArea,
                     SettingEnum.Agenda_InternalParticipants_LocationCity, SettingEnum.Agenda_ExternalParticipants_LocationBuilding,
                     SettingEnum.Agenda_ExternalParticipants_LocationRoom, SettingEnum.Agenda_ExternalParticipants_LocationStreet,
                     SettingEnum.Agenda_ExternalParticipants_LocationArea, SettingEnum.Agenda_ExternalParticipants_LocationCity,
                     SettingEnum.Agenda_ExternalParticipants_LocationZipCode, SettingEnum.Agenda_ExternalParticipants_LocationCountry,
                     SettingEnum.SMTPServer_SSLCertificate, SettingEnum.SystemService_ListOfSystemInfo,
                     SettingEnum.SystemService_ListOfSystemError, SettingEnum.Server_InstallationGUID,
                     SettingEnum.SystemService_ExceptionsEmailControlPanel,
                     SettingEnum.SystemService_ExeprionForBackAsyncMethodForSaveDocumentsFiles,
                     SettingEnum.Agenda_External_Email_Import_EmailID, SettingEnum.CurrentVersionNumber,
                     SettingEnum.GUI_InstallURL_Office_Integration_FromSMDetail_UserName,
                     SettingEnum.GUI_InstallURL_Office_Integration_FromDocExp_UserName,
                     SettingEnum.GUI_InstallURL_Office_Integration_FromSMDetail_UserIndependent,
                     SettingEnum.GUI_InstallURL_Office_Integration_FromDocExp_UserIndependent
                    ' Optional by type.
                    Return SettingValueType.StringValue
                ' Listed only; passwords.
                Case SettingEnum.EBooksIntegration_Sender_SedexPassword, SettingEnum.Map_KMS_Password,
                     SettingEnum.LicenseService_ServiceAccountPassword, SettingEnum.SMTPServer_Password, SettingEnum.i2p_UserPassword
                    ' PasswordValue, mandatory by type.
                    Return SettingValueType.PasswordValue
                ' Listed only; counts, days, minutes, sizes and ids.
                Case SettingEnum.LicenseService_AvailabeRecipientInternalChips,
                     SettingEnum.LicenseService_AvailabeRecipientInternalChipsHighSecurity, SettingEnum.ABSettings_ContactUpdateInterval,
                     SettingEnum.ABSettings_AttemptsCount, SettingEnum.ABSettings_AttemptsInterval,
                     SettingEnum.UsersSettings_MinimumLoginAttemptsWithDelay,
                     SettingEnum.UsersSettings_DelayInSecondsBeforeNextPossibleAttemptToLogin,
                     SettingEnum.HowManyDaysToReportAnUnreadMessage, SettingEnum.log_CompressFilesAfterDays,
                     SettingEnum.DNWE_LenghtOfGeneratedPassword, SettingEnum.PC_ProjectMember, SettingEnum.Cleanup_InvisibleFiles_AfterDAys,
                     SettingEnum.Doc_ARevisionOfDocumentIsCreatedAfter, SettingEnum.Cleanup_PrintQue_AfterDAys,
                     SettingEnum.DocumentNumberFormat_GenerateDocumentNumberAvgLength,
                     SettingEnum.RelatedDocs_MaxLevelsForInfinityAutoAdding, SettingEnum.DocViewer_ExtraButtons_DisplayNumber,
                     SettingEnum.DocViewer_ExtraButtons_DoNotDisplayUntil, SettingEnum.ZIPFileCompressPercentSize,
                     SettingEnum.Images_DefaultWidthImagesInCards, SettingEnum.CommonAB_DefaultTypeForFavorites,
                     SettingEnum.CommonAB_DateRangeForArchivedCasesViaNotification, SettingEnum.SearchService_Indexing_FilesWithMaxSizeInMB,
                     SettingEnum.SearchResult_CountDocumentsWhichWillBeVisiblePerPage_General,
                     SettingEnum.SearchResult_MaxCountDocumentsWithoutSeeMoreButton_General,
                     SettingEnum.LicenseService_Note_DaysFor_DeleteAPINotesFromAPI, SettingEnum.MaxMinutesCountForDisplayPopupNotes,
                     SettingEnum.Publish_MaxAgeAllowedWithModifier, SettingEnum.PasswordPolicyComplexity_MinLength,
                     SettingEnum.UserPasswordHistory_NumberOfHistoryRecords, SettingEnum.UserPasswordHistory_DayToChangeItAgain,
                     SettingEnum.UserPasswordHistory_NumberOfFirstRecordsCantImportedFromAD,
                     SettingEnum.ConversionServer_RestartStartCounter, SettingEnum.Attachment_MaxWaitTimeForConversionToAttachmentAsPDF,
                     SettingEnum.Attachment_MaxCountConvertionToAttachmentAsPDF, SettingEnum.NumberCasesShownInCaseExplorer,
                     SettingEnum.DP_NumberDocumentsShownInDocumentExplorer, SettingEnum.Map_KMS_UpdateInterval,
                     SettingEnum.DF_MaximumSearchResults, SettingEnum.ACS_DaysToKeepTokens, SettingEnum.AZDu_MapSearchRangeM,
                     SettingEnum.DaysForArchiveMailProcessResults, SettingEnum.Smtp_TimeOutQueue, SettingEnum.Smtp_NotEmptyPause,
                     SettingEnum.SmtpNull_CheckStatusInterval, SettingEnum.Smtp_NumberEntriesSent, SettingEnum.Smtp_NumberEntriesReceived,
                     SettingEnum.SignerPDFReader_ValidationPeriod, SettingEnum.SMTPServer_Port,
                     SettingEnum.ExtraMetadata_NumberOfAvailableMetadatas, SettingEnum.MinFileSizeForAddInfoInImportFromEmail,
                     SettingEnum.SendEmailReminder_IntervalDO, SettingEnum.SendEmailReminder_GroupToAddIn,
                     SettingEnum.SendEmailReminder_GroupGetReminders, SettingEnum.NumberDaysBackShownInWorkflowExplorer,
                     SettingEnum.MobileApp_NumbersOfAttemptsBeforeLockoutFromAccount, SettingEnum.Caches_MaximumSizeOfCacheInMB,
                     SettingEnum.MobileApp_TimeoutReloadPreview, SettingEnum.LanguageToDisplay, SettingEnum.DNWE_Language_OtherLanguage,
                     SettingEnum.PublishedAgendas_Number_DaysAfterCaseIsAutomaticArchived,
                     SettingEnum.PublishedAgendas_DaysBeforeMeetingToReminderAttendee,
                     SettingEnum.Discussion_NumberDaysRemains_ToSendNotificationThePollExpires,
                     SettingEnum.Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated,
                     SettingEnum.Discussion_NumberDaysRemains_ForVotingWhenPollIsCreated_External,
                     SettingEnum.FailedAttemptsForCaptchaIsDisplayd, SettingEnum.UsersSettings_FailedLoginAttemptsBeforeLockout,
                     SettingEnum.UsersSettings_TimeoutInMinutesToReEnableUserAccountAfterLockout,
                     SettingEnum.UsersSettings_MinutesLockedAccountVisible, SettingEnum.LicenseService_AvailabeRecipientExternalCases,
                     SettingEnum.Agenda_InternalParticipants_DefaultRole, SettingEnum.Agenda_InternalParticipants_MinimumRole,
                     SettingEnum.Agenda_InternalParticipants_Default_EmailReminders_DaysAdvance,
                     SettingEnum.Agenda_InternalParticipants_Default_SMSReminders_DaysAdvance,
                     SettingEnum.Agenda_InternalParticipants_Default_AppNotifications_DaysAdvance,
                     SettingEnum.Agenda_ExternalParticipants_DefaultRole, SettingEnum.Agenda_ExternalParticipants_MinimumRole,
                     SettingEnum.Agenda_ExternalParticipants_Default_EmailReminders_DaysAdvance,
                     SettingEnum.Agenda_ExternalParticipants_Default_SMSReminders_DaysAdvance,
                     SettingEnum.Agenda_ExternalParticipants_Default_AppNotifications_DaysAdvance,
                     SettingEnum.IndexComponent_CountOfIndexSearchService, SettingEnum.UserSetting_NumberOfViewsBeforeDetailsOpen,
                     SettingEnum.Geniesearch_Imported_Contacts, SettingEnum.Sign_NemID_NumberProcesses,
                     SettingEnum.ContentLayout_MinimumSizeOfContentColumn2,
                     SettingEnum.Discard_BatchProcessorJob_CountProcessesStartFromLastTimeRan,
                     SettingEnum.Discard_BatchProcessorJob_CountProcessIteration,
                     SettingEnum.Discard_Batch_Processor_Extend_Number_Of_Processes
                    ' Optional by type. Because Cases match in order, a member also named in an
                    ' earlier Case gets that earlier type here instead of IntegerValue.
                    Return SettingValueType.IntegerValue
                ' Listed only; the times of the last and next runs.
                Case SettingEnum.ABSettings_LastExecutionTime, SettingEnum.ABSettings_TimeForLastUpdate,
                     SettingEnum.EmailForService_LastExecution, SettingEnum.Error_Exception_EmailSender_LastExecution,
                     SettingEnum.AutoReminder_LastTime, SettingEnum.Discard_IndexComponent_CalculateTime,
                     SettingEnum.Discard_SecretaryToDoListJob_LastTimeRan, SettingEnum.Discard_BatchProcessorJob_LastTimeRan,
                     SettingEnum.Discard_CreateVoucherJob_LastTimeRan, SettingEnum.Outlook_LastTimeLogin,
                     SettingEnum.Outlook_LastTimePassword, SettingEnum.SystemService_DateTimeUpdateCaughtSendEmailToAddress,
                     SettingEnum.SystemService_LastExecutionTime, SettingEnum.SystemService_LastTimeExecutedInParallel,
                     SettingEnum.SystemService_LastTimeRanError, SettingEnum.SystemService_LastTimeGotError,
                     SettingEnum.SystemService_LastTimeCheckResourceUsage, SettingEnum.Email_LastExecutionTime_ImportSystem_Mails,
                     SettingEnum.Email_LastExecutionTime_ImportScanMail_Mails, SettingEnum.Geniesearch_Last_ImportDate,
                     SettingEnum.Geniesearch_Last_DeletedContactsCheckDate, SettingEnum.ACS_LastDateTimeDeleteTokens,
                     SettingEnum.DNWENotificationService_LastExecutionTime, SettingEnum.SystemService_LastARSMSCheck,
                     SettingEnum.DeactivateUsersWhenEndDateHadPassedComplateJobLastTime,
                     SettingEnum.ScanNateMail_CompanyAviationAuthorityLastExceptionSendingEmail,
                     SettingEnum.LicenseService_LastDateMoreSMSAdded, SettingEnum.DigitalPost_DenmarkStartFromDateTime,
                     SettingEnum.DigitalPost_DenmarkStartFromDateTimeOutlook, SettingEnum.AllowCribis_LastDateTimeCheck,
                     SettingEnum.DigitalPost_LastDateForJob, SettingEnum.SystemService_NextTimeExecuteDnWeServiceJob,
                     SettingEnum.SystemService_NextTimeExecuteDnAPIServiceJob, SettingEnum.SystemService_NextTimeExecuteVPNServiceJob,
                     SettingEnum.SystemService_NextTimeExecuteNoteMailServiceJob,
                     SettingEnum.SystemService_NextTimeExecuteOutLookServiceJob, SettingEnum.SystemService_NextTimeExecuteDepositServiceJob,
                     SettingEnum.SystemService_NextTimeExecutePublicAccessServiceJob,
                     SettingEnum.SystemService_NextTimeExecuteInvoiceServiceJob, SettingEnum.SystemService_NextTimeExecuteMapJob,
                     SettingEnum.SystemService_NextTimeExecuteSMSJob, SettingEnum.SystemService_NextTimeExecuteVisualsJob
                    ' DateValue, mandatory by type.
                    Return SettingValueType.DateValue
                ' Listed only; the daily mail's sending time.
                Case SettingEnum.DailyMail_TimeForSending
                    ' TimeSpanValue, mandatory by type.
                    Return SettingValueType.TimeSpanValue
                ' Listed only; yes/no flags (a BooleanValue needs no list of items).
                Case SettingEnum.ScanNateMail_CompanyAviationAuthorityShowPanel,
                     SettingEnum.ScanNateMail_CompanyAViationAuthorityViewInList, SettingEnum.AllowCribisCheck,
                     SettingEnum.ABSettings_HideDisabledContacts, SettingEnum.SetDisabledUserForDisabledContacts,
                     SettingEnum.CreateOUForContactsCompany, SettingEnum.EnableChangeExistingThesaurusOfMainProperties,
                     SettingEnum.SendLogAboutLoadingSettings, SettingEnum.log_ForceCompressLogFiles, SettingEnum.DNWE_EnableDownloadAsZip,
                     SettingEnum.DNWE_EncryptZipFile, SettingEnum.DNWE_UserLastPasswordAsPasswordOfZip,
                     SettingEnum.DNWE_DownloadDocumentsOffline, SettingEnum.ProjectCenter_AutoCreateFolderInFileExplorer,
                     SettingEnum.Projects_NewProjectToBeAssignedAfterCreation, SettingEnum.Doc_AllowDocumentsWithoutTitle,
                     SettingEnum.DefaultTitleDate, SettingEnum.Doc_IndependentCopyOfSourceFile,
                     SettingEnum.Doc_IndependentCopyOfSourceFileOnlyTitle, SettingEnum.DefaultCreateDocumentWithNativeFile,
                     SettingEnum.NotCreateRevision_WhenChangedOnlyTitleOrDescription,
                     SettingEnum.Catalogue_AutoCreationFileFolderForNewDocument,
                     SettingEnum.Catalogue_ShowPanelAfterAutoCreateFolderInFileExp,
                     SettingEnum.Catalogue_ShowFullNameOfDocumentInFileExplorer, SettingEnum.AutoAddAuthor,
                     SettingEnum.DocViewer_OpenToolWhenOpenDocument, SettingEnum.DocViewer_OpenToolWhenFinaliseAssignment,
                     SettingEnum.DocVersion_MainFieldIsDocumentNumber, SettingEnum.DocVersion_ActivateMainField,
                     SettingEnum.AutoCheckInDocumentsAfterCloseOffice,
                     SettingEnum.ConfirmToDeleteAllVersionsForDocumentWithMoreThanOneVersion,
                     SettingEnum.DocumentsArchive_AutoCreateArchiveCodeForNewDocument,
                     SettingEnum.DigitalPost_DenmarkSendOnlyDocumentsApprovedForSigning,
                     SettingEnum.LicenseService_OptimizeDocumentExplorerInvoices,
                     SettingEnum.CheckIn_SkipDocViewerWhenCheckInAndScanIsActive, SettingEnum.DocViewer_ExtraButtons_DisableToolTips,
                     SettingEnum.Doc_Automatically_add_Documents_Permissions, SettingEnum.DefaultOwnercanEditPermissions,
                     SettingEnum.TiffImage_UseTiffCompression, SettingEnum.CommonAB_ShowColumnExternalUserNumber,
                     SettingEnum.CommonAB_CopyAuthorityInCCInEmailMessageWhenCaseAndThread,
                     SettingEnum.CommonAB_AutoAddMainOccupationOnCaseHandlers,
                     SettingEnum.CommonAB_WhenSMIsSentToCaseHandler_AutoAddCommentInAssignment, SettingEnum.UF_AutoAssignWhenCreateUser,
                     SettingEnum.UF_AutoAssignByCVRNumber, SettingEnum.ShowRelatedDocuments_AddressBook,
                     SettingEnum.ShowRelatedDocuments_AddressBook_ForMainDocument,
                     SettingEnum.AO_CopySectionLinksForMainAO_AtNewExternalUser,
                     SettingEnum.DifferentOccupationPositionsPerContactInOneCompany,
                     SettingEnum.Permissions_ShowEnvelopeInheritedPermissions,
                     SettingEnum.AB_CreateContactAsDisabled_WhenTheyAreNotFoundAndActiveIsFalse,
                     SettingEnum.AB_RevertContact_WhenTheyAreFoundAndActiveIsTrue, SettingEnum.Search_Document_CrawlNonQDocs,
                     SettingEnum.QualityCheck_RestartCrawlerAndSearchService,
                     SettingEnum.DisplayPopupNotes_TakeInConsiderationLoggedOnTimeSpan, SettingEnum.ExternalPublish_IsActive,
                     SettingEnum.PasswordComplexity_MustContainDigits, SettingEnum.PasswordComplexity_MustContainNonalphanumericCharacters,
                     SettingEnum.PasswordComplexity_MustContainBothLowerAndUpperCases,
                     SettingEnum.PasswordComplexity_MustContainExtendedASCII, SettingEnum.APISettings_SignInThroughAD,
                     SettingEnum.Doc_IndependentCopyOfSourceFileOnlyTitleSOLocalServer, SettingEnum.DeleteLibreOfficeTempFiles,
                     SettingEnum.FileExp_ShowFilesInsideSubFolder, SettingEnum.FileExp_ShowParentFileNameInList,
                     SettingEnum.FileExp_ShowParentRootAreaInList, SettingEnum.FileExp_ShowParentProjectInList,
                     SettingEnum.FileExp_ShowDirectParentsInList, SettingEnum.FileExp_UseActualPlacingInList,
                     SettingEnum.DocExp_ShowFilesInsideSubFolder, SettingEnum.FileExp_ShowSubfilesInsideSubFolderInFileExplorer,
                     SettingEnum.DocExp_MoreWaysToPlaceDocument, SettingEnum.DocExp_ShowParentFileNameInList,
                     SettingEnum.Discarding_AvailableInDiscardExplorer, SettingEnum.DigitalPost_CheckSertificateIfIsRevoked,
                     SettingEnum.EnterAsHotkeyInDocExplorer, SettingEnum.Outlook_ShowAddin, SettingEnum.DN_RealLinksForUseingInEmails,
                     SettingEnum.Email_CreateEmailNotificationWhenSentToExtAddForInntAndExtUsers,
                     SettingEnum.Email_InternalAddressesAllowSettingForCcOrBcc,
                     SettingEnum.Email_ExternalAddressesAutoSetAsCcOrBccForInternalUsers,
                     SettingEnum.Email_ExternalAddressesAllowSettingForCcOrBcc, SettingEnum.SMTPServer_EnvelopeLinkInEMail,
                     SettingEnum.Invoice_SendConfirmationForReceivedMail, SettingEnum.InfoInEmails_SendDNOutlook,
                     SettingEnum.InfoInEmails_SendDNMobile, SettingEnum.ErrorExceptionEmailSendBackups,
                     SettingEnum.Email_ConvertNonSupportedFilesToPDFWhenSent, SettingEnum.ForwardDocsToAnswer_SendWithPreviousSent,
                     SettingEnum.NoteMail_AttachOriginalDocumentAsZIPFile, SettingEnum.DailyMail_ShowImportAfterSorting,
                     SettingEnum.DailyMail_ShowCorrespondanceAfterSorting, SettingEnum.Sign_RequreValidationOfElectronicSigning,
                     SettingEnum.Sign_ShowOnlyProblemsInValidation, SettingEnum.Sign_ValidateDocument_WhenDocumentIsCheck_In,
                     SettingEnum.SignerPDFReader_ValidationOfSignatures, SettingEnum.SignerPDFReader_CRLCheck,
                     SettingEnum.SignerPDFReader_OCSPCheck, SettingEnum.SignerPDFReader_SearchPdfInCertificate,
                     SettingEnum.Sign_PosibilityToBeConfiguredMainSigner, SettingEnum.NemID_OnlyPublicServiceProvideIsAviable,
                     SettingEnum.SignerPDFReader_PADESValidation, SettingEnum.ForceSignsInDocWhichWasPartSignedWhenItWasFirstCheckIn,
                     SettingEnum.Sign_DontConvertAttachToPDF_ForEbooksIntegration, SettingEnum.IntegrateEDocs_RequireCVRCheck,
                     SettingEnum.DK_InternationalCVROrContactNumber, SettingEnum.ElectronicSignatures_FirstStep,
                     SettingEnum.ElectronicSignatures_SecondStep, SettingEnum.ElectronicSignatures_ThirdStep,
                     SettingEnum.ElectronicSignatures_FourthStep, SettingEnum.DigitalSignatures_FirstStep,
                     SettingEnum.DigitalSignatures_SecondStep, SettingEnum.DigitalSignatures_ThirdStep,
                     SettingEnum.DigitalSignatures_SkipCreateExternalDigitalSignature,
                     SettingEnum.DigitalSignatures_SkipCreateInternalDigitalSignature, SettingEnum.SMTPServer_AccountIsTheSameAsLSP,
                     SettingEnum.Test_Email_After_Each_SMTP_Change, SettingEnum.MsGraph_UseAppPermissions,
                     SettingEnum.ImportAllFoldersFromMainInboxOutlook, SettingEnum.NoImportOnlyAttachedFiles, SettingEnum.SendStatus,
                     SettingEnum.SendEmailReminder_AddITInTask, SettingEnum.SendForUpdatedCheckInOutDocumentStatements,
                     SettingEnum.SendNotificationStatementsForReadDocuments, SettingEnum.DEL_Active,
                     SettingEnum.Folder_Window_AllowUploadEDocFiles, SettingEnum.Onward_ActiveField,
                     SettingEnum.Onward_ActiveFieldForRepresentative_DropDown, SettingEnum.Onward_AutoCheckOnDeadline,
                     SettingEnum.Onward_ActiveFieldForRepresentative_TextBox, SettingEnum.Onward_AutoCheckForRepresentative_Dropdown,
                     SettingEnum.Onward_AutoCheckForRepresentative_TextBox, SettingEnum.Onward_ActiveFieldForOutgoingDocCount,
                     SettingEnum.Onward_ActiveFieldForOutgoingPastDocCount, SettingEnum.Onward_ActiveFieldForFreeTextCount,
                     SettingEnum.Onward_ActiveFieldForIncomingDocCount, SettingEnum.Onward_ActiveFieldForIncomingPastDocCount,
                     SettingEnum.Allow_DNWE_Basket, SettingEnum.DNWE_GenerateCopyOfXML, SettingEnum.Agenda_SystemInvite_AllowForward,
                     SettingEnum.AllowAccessToMailBoxExternalUsersViaWebExAndSMS,
                     SettingEnum.DNWE_NS_UseShortDescriptionAllDocsToBePublished,
                     SettingEnum.DNWE_NS_IncludeInEmailTextShortDescriptionTitleOfDocsToBePublished,
                     SettingEnum.Agenda_NotInternalParticipants_CreateArchiveCopyOnPublishAgenda,
                     SettingEnum.Discussion_InternalParticipants_CreateArchiveCopyOnPublishAgenda,
                     SettingEnum.Discussion_SendMeeting_WhenAllParticipantsHaveVoted,
                     SettingEnum.Agenda_NotInternalParticipants_RemoveAccessOnPublishAgenda,
                     SettingEnum.Security_SendBlockSessionAndIPEmail, SettingEnum.MobileApp_AllowLoginsFromMoreThanOneIPAddress,
                     SettingEnum.SMS_AllowLongInactivityPeriodInDNWEAttempts, SettingEnum.MobileApp_AllowOneClickLogin,
                     SettingEnum.DNWEAuthentication_RequireEmailWhenLogin, SettingEnum.DNWEAuthentication_RequirePhoneWhenLogin,
                     SettingEnum.DNWEAuthentication_OnDemandAskForEmailOrPhone, SettingEnum.DNWEAuthentication_RegisterNemID_UseWS,
                     SettingEnum.Agenda_InternalParticipants_Allow_Default_CommentInCalendar, SettingEnum.AgendaInternal_ShowTime,
                     SettingEnum.Agenda_InternalParticipants_AllowRepeats, SettingEnum.Agenda_InternalParticipants_AllowDeadLine,
                     SettingEnum.Agenda_InternalParticipants_AllowSelectLocationAttendees,
                     SettingEnum.Agenda_InternalParticipants_EnterLocationSeparateWhenAddParticipant,
                     SettingEnum.Agenda_ExternalParticipants_Allow_Default_CommentInCalendar, SettingEnum.AgendaExternal_ShowTime,
                     SettingEnum.Agenda_ExternalParticipants_AllowRepeats, SettingEnum.Agenda_ExternalParticipants_AllowDeadLine,
                     SettingEnum.Agenda_ExternalParticipants_AllowSelectLocationAttendees,
                     SettingEnum.Agenda_ExternalParticipants_EnterLocationSeparateWhenAddParticipant,
                     SettingEnum.Agenda_ExternalParticipants_DefaultAddRoom, SettingEnum.Agenda_Allow_Comment_In_Calendar,
                     SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaPoint,
                     SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment,
                     SettingEnum.Agenda_Convert_DocsToPDF_WhenAdded_To_Discussion,
                     SettingEnum.Assignment_Convert_DocsToPDF_WhenAdded_To_AgendaAssignment,
                     SettingEnum.Agenda_ParticipatingAddedToDiscussion_CreateVoteReminder,
                     SettingEnum.Agenda_ParticipatingAddedToDiscussion_CreateCommentReminder,
                     SettingEnum.Agenda_AddAgendaPoint_CreateTopicFollowUpReminder,
                     SettingEnum.Agenda_AddPostponedTask_CreateTaskFollowUpReminder,
                     SettingEnum.Agenda_TaskOwner_ShowArchivedItemsInTaskExplorer, SettingEnum.PublishedAgenda_SendReminder,
                     SettingEnum.AutomaticSearchPanelInOfficeIsOpened, SettingEnum.CrawlerStartedAfterDBUpdate,
                     SettingEnum.UserModifyToAvoidALot, SettingEnum.SystemService_IsRunning,
                     SettingEnum.SystemService_OutOfDiskSpaceEmailSended, SettingEnum.Agenda_InternalParticipants_DefaultAddRoom,
                     SettingEnum.Conversion_SkipOldMsoffice, SettingEnum.SystemService_BeforeSofficeEmailSend,
                     SettingEnum.ExecutionInNextJobIsStarted, SettingEnum.GeneralSearch_SearchProviderIsWorking,
                     SettingEnum.NemID_CheckForValidation, SettingEnum.Sign_NemID_StartFromSigningSession,
                     SettingEnum.Discard_SecretaryToDoListJob_IfProcessHasNotHandled,
                     SettingEnum.Discard_CreateVoucherJob_IfProcessHasNotHandled
                    ' BooleanValue, mandatory by type.
                    Return SettingValueType.BooleanValue
                ' Listed only; read like its file explorer twin FileExp_HierarchInsideColumn.
                Case SettingEnum.DocExp_HierarchInsideColumn
                    ' Returns the same DropDownValueNew as FileExp_HierarchInsideColumn in the
                    ' drop-down group above, so IsSettingMandatory also treats the two alike.
                    Return SettingValueType.DropDownValueNew
                ' Listed only; colours.
                Case SettingEnum.MF_DefaulBackColorTitlePanel, SettingEnum.MF_DefaulForeColorListOrderCriteria
                    ' ColourValue, mandatory by type.
                    Return SettingValueType.ColourValue
                ' Case Else catches defined members that no Case above lists. They get Unknown,
                ' the same answer as an undefined number, and IsSettingMandatory then treats them
                ' as mandatory. A new SettingEnum member is therefore mandatory until it is added
                ' to a Case with an optional type.
                Case Else
                    Return SettingValueType.Unknown
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Without an As clause, the property is typed Object and starts as Nothing. Being Shared, it
    ''' holds one value for the whole application domain, and every caller reads and writes that
    ''' same value.
    ''' </summary>
    Public Shared Property AUTOMATIC_DISCARDING_NUMBER_OF_DAYS

    ''' <summary>
    ''' Worked traces. DNWE_IntegerValue_SAPERION_Server_Name hits the second explicit Case and
    ''' returns False, although ValueType gives UrlValue. DNWE_Mail_Imap_Server matches no explicit
    ''' Case and ValueType gives StringValue, so the result is False. DNWE_GlobalWatermark_Colour
    ''' matches no explicit Case and ValueType gives ColourValue, so the result is True.
    ''' </summary>
    Public Shared Function IsSettingMandatory(setting As SettingEnum) As Boolean
        ' The explicit Cases are checked before the type-based rule and take precedence over it.
        ' For example, DNWE_List_Fax_Recipients is GartaniaObjectListValue, which would be
        ' mandatory by type, but it returns False here. All three explicit groups give the same
        ' result and differ only in how they are grouped.
        Select Case setting
            ' Every member here is GartaniaObjectListValue in ValueType and would otherwise be
            ' mandatory; being listed here is what makes each one optional.
            Case SettingEnum.DNWE_GlobalWatermark_DefaultRelativePositionTo,
             SettingEnum.DNWE_List_CPR_Index_Columns,
             SettingEnum.DNWE_List_Fax_Recipients,
             SettingEnum.DNWE_List_Fax_Senders,
             SettingEnum.DNWE_IntegerValue_Type_Definitions,
             SettingEnum.DNWE_IntegerValue_Type_Personal_Definitions,
             SettingEnum.DNWE_IntegerValue_CDM_TypeParameter_Bindings,
             SettingEnum.DNWE_IntegerValue_CDM_TypeParameter_Symbols,
             SettingEnum.DNWE_IntegerValue_CDM_Theme_Bindings,
             SettingEnum.DNWE_IntegerValue_CDM_Datastore_Bindings,
             SettingEnum.DNWE_IntegerValue_CDM_Theme_Assignments,
             SettingEnum.DNWE_IntegerValue_CDM_Datastore_Assignments,
             SettingEnum.DNWE_IntegerValue_CDM_Theme_Personal_Bindings,
             SettingEnum.DNWE_List_Documents_Excluded_Types,
             SettingEnum.DNWE_List_Documents_Excluded_States,
             SettingEnum.DNWE_List_Blocked_File_Extensions,
             SettingEnum.DNWE_List_Allowed_File_Extensions
                Return False
            ' The members here are of mixed types. The drop-down and Url members change the answer
            ' from True to False. FieldDelimiter, the SAPERION Username and Port, and
            ' DNWE_CC_ContactData_Version_Barcode_Indication are already optional by type; listing
            ' them pins the answer to False even if ValueType later changes their type.
            Case SettingEnum.DNWE_Varbinsert_FieldDelimiter,
             SettingEnum.DNWE_IntegerValue_MAXPAGECOUNTFAX,
             SettingEnum.DNWE_IntegerValue_VISIBLE_SPOOL_ENTRIES,
             SettingEnum.DNWE_BooleanValue_Document_EmptyPages_Active,
             SettingEnum.DNWE_Documents_EmptyPages_Min_Black_Pixel_Limit,
             SettingEnum.DNWE_IntegerValue_TimeOut_Document_Worklist_Screen_Preview_and_Toolbar_Actions,
             SettingEnum.DNWE_IntegerValue_SAPERION_Server_Name,
             SettingEnum.DNWE_IntegerValue_SAPERION_Username,
             SettingEnum.DNWE_IntegerValue_SAPERION_Port,
             SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_PageCount,
             SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_BindingsCount,
             SettingEnum.DNWE_IntegerValue_AgreementBatch_Limit_BuildingsCount,
             SettingEnum.DNWE_CC_ContactData_Version_Barcode_Indication
                Return False
            ' A Case of its own for a StringValue setting, with the same pinning effect as the
            ' groups above.
            Case SettingEnum.DNWE_Varbinsert_ServerName
                Return False
            Case Else
                ' Only IntegerValue and StringValue are optional by type. Every other result is
                ' mandatory, including Unknown, PasswordValue, UrlValue, EmailValue, DateValue,
                ' TimeSpanValue, DoubleValue, ColourValue, BooleanValue, DropDownValueNew and
                ' GartaniaObjectListValue. Moving a setting to another Case in ValueType can
                ' therefore change whether it is mandatory.
                Select Case ValueType(setting)
                    Case SettingValueType.IntegerValue,
                     SettingValueType.StringValue
                        Return False
                    Case Else
                        Return True
                End Select
        End Select

    End Function

    ''' <summary>
    ''' Maps a dependent setting to the one setting it depends on, in a single step. No primary
    ''' returned here is itself listed as a secondary, so a caller needs no loop and cannot cycle.
    ''' Every primary returned is DropDownValueNew or BooleanValue in ValueType, so it is mandatory
    ''' under IsSettingMandatory even when its secondary is optional. There is no reverse lookup:
    ''' finding all secondaries of a primary means calling this for each member.
    ''' </summary>
    Public Shared Function GetPrimarySettingBySecondary(setting As SettingEnum) As SettingEnum
        Select Case setting
            ' Both members of this pair are in ValueType's large DropDownValueNew group.
            Case SettingEnum.DNWE_Time_Entry_CC_user_account_disabled_notification_active
                Return SettingEnum.DNWE_IntegerValue_Send_2nd_Mail_ACD_Failed
            Case SettingEnum.DNWE_IntegerValue_StoragestatisticsRuntime_ExecutionRepeatTimespan_In_Minutes
                Return SettingEnum.DNWE_Storagestatistic_Days_Between_Execution
            ' Five secondaries of mixed types share DNWE_Varname_Fax as primary: one Url, one
            ' Email, two text and one Boolean. Four more map to it in a later Case, so this
            ' primary has nine secondaries in total.
            Case SettingEnum.DNWE_Plugin_Assemblies,
                 SettingEnum.DNWE_Varname_Fax_User,
                 SettingEnum.DNWE_EMail_Debug,
                 SettingEnum.DNWE_Plugin_Installation_AppKey,
                 SettingEnum.DNWE_BooleanFlag_Varname_Fax_Active
                Return SettingEnum.DNWE_Varname_Fax
            ' The length setting depends on the generator setting, and both are DropDownValueNew.
            Case SettingEnum.DNWE_MFA_EntityCode_Length
                Return SettingEnum.DNWE_BooleanFlag_MFA_EntityCode_Generator
            Case SettingEnum.DNWE_CreateAgreementsLockDocumentsImmediately
                Return SettingEnum.DNWE_Documentcheckin_Form_AllowOnePageImages
            ' Worked example: DNWE_IntegerValue_ExportCallOffset returns
            ' DNWE_IntegerValue_ExportCallDelayInMs, and that result maps to nothing further,
            ' falling to Case Else.
            Case SettingEnum.DNWE_IntegerValue_ExportCallsPerBatch,
                 SettingEnum.DNWE_IntegerValue_ExportAllowedQueryDurationInSeconds,
                 SettingEnum.DNWE_IntegerValue_ExportCallOffset
                Return SettingEnum.DNWE_IntegerValue_ExportCallDelayInMs
            ' A TimeSpanValue secondary paired with a DropDownValueNew primary. The method pairs
            ' identifiers only and does not compare their types.
            Case SettingEnum.DNWE_AllowedDuration_SessionTimout
                Return SettingEnum.DNWE_IntegerValue_ExportDaysBackOnDocumentSearch
            ' This is a second Case returning DNWE_Varname_Fax. No member here repeats the earlier
            ' list for that primary, so the order of the two Cases does not affect any result.
            Case SettingEnum.DNWE_Disable_Printing_Watermark,
                 SettingEnum.DNWE_Disable_Mailing_Watermark,
                 SettingEnum.Disabled_DocumentMoving_Watermark_Watermark_String,
                 SettingEnum.DNWE_IntegerValue_GlobalWatermark_CenterPosition_only_last_pages
                Return SettingEnum.DNWE_Varname_Fax
            ' Both DAF identity mail texts depend on the BooleanValue DAF identity flag.
            Case SettingEnum.DAF_Identity_Extension_Mail_Subject,
                 SettingEnum.DAF_Identity_Extension_Mail_Body
                Return SettingEnum.DNWE_BooleanFlag_DAF_Identity_Extension_Active
            ' The signing pad device list depends on the Activate_Signing_Pad flag.
            Case SettingEnum.DNWE_Signing_Pad_Devices
                Return SettingEnum.DNWE_BooleanFlag_Activate_Signing_Pad
            ' The gadget title depends on the setting that shows the related documents gadget.
            Case SettingEnum.DNWE_RelatedDocsGadget_Title
                Return SettingEnum.DNWE_BooleanFlag_ShowRelatedDocsGadget
            ' Four secondaries of three different types (text, whole number and drop-down) share
            ' DNWE_APPLICATION_MODE as their primary.
            Case SettingEnum.DNWE_Application_Mode_Description,
                 SettingEnum.DNWE_Timer_Execution_Signings_CleanUp_Interval,
                 SettingEnum.DNWE_ClientJS_ErrorLog_CachingMode,
                 SettingEnum.DNWE_IntegerValue_AbortSessionRequests_DurationInMinutes
                Return SettingEnum.DNWE_APPLICATION_MODE
            Case Else
                ' Return 0 gives the SettingEnum whose underlying number is 0. If SettingEnum has
                ' a member with that number, a caller cannot tell "no primary" apart from that
                ' member being the primary.
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Reads System.ObsoleteAttribute from the enum member through TryGetAttribute. Both conditions
    ''' must hold for True: the call reports success and attrObsolete is no longer Nothing. Any
    ''' exception in the lookup is caught and discarded, so the method does not throw and reports
    ''' False, the same as for a member without the attribute.
    ''' </summary>
    Public Shared Function IsSettingObsolete(ByVal setting As SettingEnum) As Boolean
        Try
            ' Starting from Nothing means that a lookup which fails without assigning the variable
            ' leaves the second test false.
            Dim attrObsolete As System.ObsoleteAttribute = Nothing
            ' In VB, Is binds tighter than Not, so this reads as Not (attrObsolete Is Nothing).
            ' AndAlso skips that test when TryGetAttribute returns False.
            If TryGetAttribute(attrObsolete, setting) AndAlso Not attrObsolete Is Nothing Then
                Return True
            End If
        Catch ex As Exception
        End Try
        ' Reached both for members without the attribute and after a caught exception.
        Return False
    End Function

End Class
End Namespace
