' Numbers setting dropdown choices as plain integers from 10000 upward, one value per member
' rather than bit flags, so a setting holds exactly one choice: Or-ing NoEMail (10001) and
' SingleTask (10002) gives 10003, which is ListOfTasks. Many names repeat those of the flags-based
' SettingDropDownItem with different values, so converting between the two goes by name, not by
' numeric cast. Members group by prefix into per-setting choice sets, several numbers in the
' sequence are unassigned, and some members carry Obsolete attributes.
Namespace Model.Setting
    Public Enum SettingDropDownItemNew As Integer
        ''' <summary>
        ''' NotDefined keeps -1, the only member whose value matches its namesake in
        ''' SettingDropDownItem.
        ''' </summary>
        NotDefined = -1
        ''' <summary>
        ''' UseSystemSetting comes first at 10000 here, whereas SettingDropDownItem gives it bit
        ''' 2^26 (67108864).
        ''' </summary>
        UseSystemSetting = 10000
        ''' <summary>
        ''' For members carried over from SettingDropDownItem, the value is 10001 plus the old
        ''' flag's bit position: NoEMail was 2^0 and is 10001, No was 2^17 and is 10018, and
        ''' DocumentAfterUpload_DoNotAskAndRemainSource was 2^22 and is 10023, which is why 10019 to
        ''' 10022 are unassigned.
        ''' </summary>
        NoEMail = 10001
        SingleTask = 10002
        ListOfTasks = 10003
        Never = 10004
        SevenDaysAWeek = 10005
        FiveDaysAWeek = 10006
        OnceAWeek = 10007
        Checked = 10008
        Unchecked = 10009
        Ask = 10010
        CheckBox = 10011
        Always = 10012
        File = 10013
        Project = 10014
        ShowDocument = 10015
        EditDocument = 10016
        Yes = 10017
        No = 10018
        DocumentAfterUpload_DoNotAskAndRemainSource = 10023
        Five = 10024
        Ten = 10025
        Fifteen = 10026
        ''' <summary>
        ''' 10027, where bit 26 (UseSystemSetting) would map under that rule, is unassigned, so
        ''' Locate (2^27) lands on 10028.
        ''' </summary>
        Locate = 10028
        View = 10029
        Properties = 10030
        LocateDocument = 10031
        Search = 10032
        List = 10033
        OneWay = 10034
        BothWay = 10035
        OutlookCurrentDate = 10036
        OutlookSentDate = 10037
        UploadCurrentDate = 10038
        UploadCreatedDate = 10039
        DoNothing = 10040
        AutomaticRepublish = 10041
        UseModuleRole = 10042
        UseABRole = 10043
        Twenty = 10044
        TwentyFive = 10045
        Thirty = 10046
        ''' <summary>
        ''' Thirty (10046) is the last member carried over; from here on no member has a counterpart
        ''' in SettingDropDownItem.
        ''' </summary>
        UploadLastModifiedDate = 10047
        OfflineApplication_Gartania = 10048
        OfflineApplication_Outlook = 10049
        ExtractedText = 10050
        ImagePreview = 10051
        TemplatePreviewsViewType_Thumbnails = 10052
        TemplatePreviewsViewType_Details = 10053
        ExplorerViewType_Details = 10054
        ExplorerViewType_List = 10055
        OSHandler = 10056
        WeekNumberingRule_FirstFullWeek = 10057
        WeekNumberingRule_FirstFourDayWeek = 10058
        DocumentCheckInMinorVersion = 10059
        DocumentCheckInMajorVersion = 10060
        DocumentCheckInLastUserChoice = 10061
        ''' <summary>
        ''' The API_iPhone_ExpireTime members form one set of ten values, 10062 to 10071; the
        ''' duration appears only in the name, not the value.
        ''' </summary>
        API_iPhone_ExpireTime_5_Minutes = 10062
        API_iPhone_ExpireTime_10_Minutes = 10063
        API_iPhone_ExpireTime_15_Minutes = 10064
        API_iPhone_ExpireTime_30_Minutes = 10065
        API_iPhone_ExpireTime_1_Hour = 10066
        API_iPhone_ExpireTime_2_Hours = 10067
        API_iPhone_ExpireTime_4_Hours = 10068
        API_iPhone_ExpireTime_8_Hours = 10069
        API_iPhone_ExpireTime_1_Day = 10070
        API_iPhone_ExpireTime_Never = 10071
        OptimizePicturesBeforeUpload_Never = 10072
        OptimizePicturesBeforeUpload_Always = 10073
        ''' <summary>
        ''' Obsolete with False only warns where AskUser is referenced, while the three
        ''' AutomaticDiscarding members below pass True, so any reference to them fails to compile.
        ''' </summary>
        <Obsolete("This item is no longer used", False)>
        OptimizePicturesBeforeUpload_AskUser = 10074
        OptimizedPictureSize_Smaller_640x480 = 10075
        OptimizedPictureSize_Small_800x600 = 10076
        OptimizedPictureSize_Medium_1024x768 = 10077
        OptimizedPictureSize_Large_1280x1024 = 10078
        OptimizedPictureSize_Original_Size = 10079
        <Obsolete("This item is no longer used", True)>
        AutomaticDiscarding_StartOfEachMonth = 10080
        <Obsolete("This item is no longer used", True)>
        AutomaticDiscarding_StartOfEachQuarter = 10081
        <Obsolete("This item is no longer used", True)>
        AutomaticDiscarding_StartOfEachYear = 10082
        TwoHundred = 10083
        FiveHundred = 10084
        Thousand = 10085
        AB_ExplorerViewType_Companies = 10086
        AB_ExplorerViewType_Persons = 10087
        ShowDocument_DraftVersion = 10088
        InvoiceOutlookAddIn_TopSubpane = 10089
        InvoiceOutlookAddIn_BottomSubpane = 10090
        InvoiceOutlookAddIn_RightSubpane = 10091
        InvoiceOutlookAddIn_LeftSubpane = 10092
        ''' <summary>
        ''' 10093 to 10096 are unassigned, so the ReadingPane set starts at 10097, after the Subpane
        ''' set at 10089 to 10092.
        ''' </summary>
        InvoiceOutlookAddIn_TopReadingPane = 10097
        InvoiceOutlookAddIn_BottomReadingPane = 10098
        InvoiceOutlookAddIn_LeftReadingPane = 10099
        InvoiceOutlookAddIn_RightReadingPane = 10100
        ''' <summary>
        ''' FiveSeconds to FiveMinutes end at 10105, and the next member is ERP_C5 at 10201, leaving
        ''' 10106 to 10200 unassigned.
        ''' </summary>
        FiveSeconds = 10101
        TenSeconds = 10102
        ThirtySeconds = 10103
        OneMinute = 10104
        FiveMinutes = 10105
        ERP_C5 = 10201
        ERP_NAV = 10202
        ERP_SAP = 10203
        ERP_AX = 10204
        ''' <summary>
        ''' Two, Three and Four sit at 10205 to 10207, far from Five (10024) and Ten (10025), so
        ''' numeric order does not follow the counts the names spell.
        ''' </summary>
        Two = 10205
        Three = 10206
        Four = 10207
        Invoice_PDF = 10208
        Invoice_TIFF = 10209
        CPR_Validation_Comply = 10210
        CPR_Validation_Warning = 10211
        ''' <summary>
        ''' WindowsANSI, UTF8 and IBM865 (10212 to 10214) are a separate set from the Encoding_
        ''' members at 10225 to 10230, so UTF8 and Encoding_UTF8 are different values.
        ''' </summary>
        WindowsANSI = 10212
        UTF8 = 10213
        IBM865 = 10214
        VendorFolderHierarchy_Year = 10215
        VendorFolderHierarchy_Months = 10216
        Invoices_Bookkeeper = 10217
        Invoices_LastApprover = 10218
        MobileDocumentSorting_ByName = 10219
        MobileDocumentSorting_ByLastEdited = 10220
        MobileDocumentSorting_ByCreated = 10221
        CopyAutomatically = 10222
        DecimalDelimiter_Point = 10223
        DecimalDelimiter_Comma = 10224
        Encoding_ASCII = 10225
        Encoding_Default = 10226
        Encoding_Unicode = 10227
        Encoding_UTF32 = 10228
        Encoding_UTF7 = 10229
        Encoding_UTF8 = 10230
        StartSlideShow = 10231
        EBooksIntegration_Store_Addressbook = 10232
        EBooksIntegration_Store_AuthRoot = 10233
        EBooksIntegration_Store_CertificateAuthority = 10234
        EBooksIntegration_Store_Disallowed = 10235
        EBooksIntegration_Store_My = 10236
        EBooksIntegration_Store_Root = 10237
        EBooksIntegration_Store_TrustedPeople = 10238
        EBooksIntegration_Store_TrustedPublisher = 10239
        EBooksIntegration_StoreLocation_CurrentUser = 10240
        EBooksIntegration_StoreLocation_LocalMachine = 10241
        UniqueDocumentTitles_MustBeUnique = 10242
        UniqueDocumentTitles_CanBeEqual = 10243
        UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined = 10244
        Client = 10245
        Server = 10246
        ForceChecked = 10247
        SearchGetTopRecordsValue_TwoThousand = 10248
        SearchGetTopRecordsValue_ThreeThousand = 10249
        Invoice_InvoiceNumberValidation_DoNothing = 10250
        Invoice_InvoiceNumberValidation_Warning = 10251
        Invoice_InvoiceNumberValidation_RejectPreparing = 10252
        PublicAccess_CopyInternalDocuments_AllowIfDocumentPublished = 10253
        PublicAccess_CopyInternalDocuments_CopyLatestVersion = 10254
        PublicAccess_CopyInternalDocuments_DontAllow = 10255
        ''' <summary>
        ''' 10256 is unassigned, between PublicAccess_CopyInternalDocuments_DontAllow and
        ''' Explorer_PreviewType_DynamicPdf.
        ''' </summary>
        Explorer_PreviewType_DynamicPdf = 10257
        Dayly = 10258
        Immediately = 10259
        PreviewStyle_NoPreview = 10260
        PreviewStyle_Horizontal = 10261
        PreviewStyle_Vertical = 10262
        ERP_Maconomy = 10263
        Permission_Target_Selection_GroupsAndUsers = 10264
        Permission_Target_Selection_GroupsOnly = 10265
        Permission_Target_Selection_UsersOnly = 10266
        OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllExpanded = 10267
        OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllCollapsed = 10268
        OfficeIntegration_WordPhrasesTreeExpandDefaultState_RememberLastUsed = 10269
        OutlookAddin_Action_NewVersionOfExisting = 10270
        OutlookAddin_Action_SaveInSameLocation = 10271
        TwoFactorAuthentication_FormLoginAuthentication_Normal = 10272
        TwoFactorAuthentication_FormLoginAuthentication_TwoFactor = 10273
        TwoFactorAuthentication_FormLoginAuthentication_OneTimePasswords = 10274
        TwoFactorAuthentication_PinContent_Numbers = 10275
        TwoFactorAuthentication_PinContent_Letters = 10276
        TwoFactorAuthentication_PinContent_Mixed = 10277
        ShowProperties = 10278
        ElectronicSigning_StoreSigniedDocumentAs_NewCombinedDocument = 10279
        ElectronicSigning_StoreSigniedDocumentAs_UpdateAsNewPDFVersion = 10280
        ElectronicSigning_StoreSigniedDocumentAs_CombinedAndNewVersion = 10281
        ''' <summary>
        ''' WeekNumberingRule_FirstDay is 10282, away from the other two WeekNumberingRule members
        ''' at 10057 and 10058.
        ''' </summary>
        WeekNumberingRule_FirstDay = 10282
        ''' <summary>
        ''' The number after the underscore is part of the name only: SecurityPasswordHistoryCheck_0
        ''' is 10283 and SecurityPasswordHistoryCheck_6 is 10289.
        ''' </summary>
        SecurityPasswordHistoryCheck_0 = 10283
        SecurityPasswordHistoryCheck_1 = 10284
        SecurityPasswordHistoryCheck_2 = 10285
        SecurityPasswordHistoryCheck_3 = 10286
        SecurityPasswordHistoryCheck_4 = 10287
        SecurityPasswordHistoryCheck_5 = 10288
        SecurityPasswordHistoryCheck_6 = 10289
        SecurityPasswordHistoryMinAge_0 = 10290
        SecurityPasswordHistoryMinAge_1 = 10291
        SecurityPasswordHistoryMinAge_5 = 10292
        SecurityPasswordHistoryMinAge_30 = 10293
        SecurityPasswordHistoryMaxAge_0 = 10294
        SecurityPasswordHistoryMaxAge_30 = 10295
        SecurityPasswordHistoryMaxAge_60 = 10296
        SecurityPasswordHistoryMaxAge_90 = 10297
        SecurityPasswordHistoryMaxAge_120 = 10298
        SecurityPasswordHistoryMaxAge_180 = 10299
        SecurityPasswordComplexityMinLength = 10300
        OrganizationSortingLogic_Alphanumeric = 10301
        OrganizationSortingLogic_Alphabetic = 10302
        TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly = 10303
        TwoFactorAuthentication_TypeAuthentication_TwoFactorOptional = 10304
        TwoFactorAuthentication_TypeAuthentication_TwoFactorMandatory = 10305
        ''' <summary>
        ''' None is 10306, not zero, so a default-initialised value (0) is not None and names no
        ''' member.
        ''' </summary>
        None = 10306
        Incoming = 10307
        Outgoing = 10308
        Internal = 10309
        Working_document = 10310
        AuthenticationUsers_CPR_Optional = 10311
        AuthenticationUsers_CPR_Mandatory = 10312
        AuthenticationUsers_SMS_Optional = 10313
        AuthenticationUsers_SMS_Mandatory = 10314
        EnabledSigningTypes_OnlyElectronic = 10315
        EnabledSigningTypes_OnlyNemId = 10316
        EnabledSigningTypes_Both = 10317
        ''' <summary>
        ''' The six EBoksIntegration members pass True to Obsolete, so referencing any of them is a
        ''' compile error, although their values 10318 to 10323 are still defined.
        ''' </summary>
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_CompanyType_Public = 10318
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_CompanyType_Private = 10319
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_InterMailSendMethod_Regular = 10320
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_InterMailSendMethod_Realtime = 10321
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_DigitalMailType_eBoks = 10322
        <Obsolete("obsolete since 6.3", True)>
        EBoksIntegration_DigitalMailType_ngDP = 10323
        ''' <summary>
        ''' 10324 and 10325 are unassigned, before User_KeepInDBDisabledUsersDays_360Days at 10326.
        ''' </summary>
        User_KeepInDBDisabledUsersDays_360Days = 10326
        Authentication_Basic = 10327
        Authentication_OAuth2 = 10328
        OAuth2_None = 10329
        OAuth2_AzureChina = 10330
        OAuth2_AzureGermany = 10331
        OAuth2_AzurePublic = 10332
        OAuth2_AzureUSGovernment = 10333
        Document_Preview_Cache_No = 10334
        Document_Preview_Cache_1_Week = 10335
        Document_Preview_Cache_1_Month = 10336
        QuickSearch_SearchByTitleName = 10337
        QuickSearch_SearchByFreeText = 10338
        CopyDocToNew_AsSource = 10339
        CopyDocToNew_Draft = 10340
        CopyDocToNew_Published = 10341
        ''' <summary>
        ''' SecurityPasswordHistoryMaxAge_365 is 10342, outside the 10294 to 10299 run of the other
        ''' MaxAge members, so the MaxAge choices are not one contiguous range.
        ''' </summary>
        SecurityPasswordHistoryMaxAge_365 = 10342
        Notification_SMTP_SecirityMode_None = 10343
        Notification_SMTP_SecirityMode_Auto = 10344
        Notification_SMTP_SecirityMode_SSlOnConnect = 10345
        Notification_SMTP_SecirityMode_StartTsl = 10346
        Notification_SMTP_SecirityMode_StartTslWhenAvailable = 10347
        Adobe_API_DefaultCompression_Low = 10348
        Adobe_API_DefaultCompression_Medium = 10349
        Adobe_API_DefaultCompression_High = 10350
        EntraId_SynchronizationMethod_List = 10351
        EntraId_SynchronizationMethod_Pattern = 10352
        OutlookAddin_Version_Classic = 10353
        OutlookAddin_Version_TNO = 10354
        ClientLoginMethod_Regular = 10355
        ClientLoginMethod_EntraId = 10356
        ''' <summary>
        ''' The Authenticator login choice (10357) joins the FormLoginAuthentication set at 10272 to
        ''' 10274 from outside its run.
        ''' </summary>
        TwoFactorAuthentication_FormLoginAuthentication_Authenticator = 10357
        DirEditing_HD = 10358
        DirEditing_OneDriveLocal = 10359
        DirEditing_AppDataLocal = 10360
        OutlookExtensionMainMessage_EML = 10361
        OutlookExtensionMainMessage_MSG = 10362
        ' Further members that callers use, numbered after the last value in order of first use.
        CPR_Validation = 10363
        Sms_Validation = 10364
        Sms_Validation_With_Full_Phonelink = 10365
        Sms_Validation_With_LastFour_Phonelink = 10366
        ResolutionSmall = 10367
        Resolution800x600 = 10368
        ResolutionMedium = 10369
        ResolutionHigh = 10370
        ResolutionOriginal = 10371
        ShowOnly = 10372
        OrganizationSort_alphabetical = 10373
        OrganizationSort_LastEdited = 10374
        OrganizationSort_Created = 10375
        ' The workflow version a user works with (setting UserVariable_WorkflowVersion); New is 2.0.
        UserVariable_WorkflowVersion_New = 10376
        ' Further members the client's import dialogs use (003), numbered after the last value.
        ForceUnchecked = 10377
        ForceArchiveSeparatelyNotPossible = 10378
        NormalBehaviour = 10379
        EMailAttachmentIsNoDocumentType = 10380
        ArchiveTypeNotSet = 10381
        AutoVersionYesUseVersionHistory = 10382
        ResizeImageAutomaticWithoutGartaNiaSetting = 10383
        ' Further members that callers use, numbered after the last value in order of first use.
        General_ExplorerGridContextMenu_TypeOfControl_CustomViewMetroUi = 10384
        General_ExplorerGridContextMenu_TypeOfControl_CustomViewMetro = 10385
        Cache_Clear_Always = 10386
        Cache_Clear_Week = 10387
        Cache_Clear_Month = 10388
        SecurityPermission = 10389
        TreeExplorerView = 10390
        ShowCrossreferencesFromShortcuts_AccordingToUserPermissions = 10391
        GartaNia_ucOUItems_CheckOutDocument = 10392
        GartaNia_ucOUItems_EditDocument = 10393
        GartaNia_ucOUItems_OpenDocumentReadOnly = 10394
        GartaNia_ucOUItems_OpenDocument = 10395
        GartaNia_ucOUItems_LocateDocumentInMyTree = 10396
        FreeTextSearch = 10397
        CustomNaming = 10398
        ' Further members that callers use, numbered after the last value in order of first use.
        Advanced = 10399
        CompanyExplorerView = 10400
        PersonExplorerView = 10401
        ''' <summary>
        ''' The NotEmptyClipboard choices are separate members at 10402 to 10404, distinct from the
        ''' shared Yes (10017), No (10018) and Never (10004).
        ''' </summary>
        NotEmptyClipboardYes = 10402
        NotEmptyClipboardNo = 10403
        NotEmptyClipboardNever = 10404
        ShowExplorerToFile = 10405
        ShowPropertyFile = 10406
    End Enum
End Namespace
