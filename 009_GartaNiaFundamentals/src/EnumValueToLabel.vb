' Turns enum values into display text in three ways: some overloads return a label alias starting
' with "@" for the caller to translate later, some call Label.GetLabel themselves with a provider,
' a language id or neither, and some read the alias from a LabelAttribute on the enum member.
' StringToBaseFieldType runs the field type overload in reverse through a shared dictionary built
' on its first call. GetSyncSourceText chains two lookups: a private overload gives the source
' name, and a table-specific sentence takes that name as its argument. The None region normalizes
' or translates texts found in a lazily built list of none words.
Imports System.CodeDom
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.WorkFlow
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Mobile
''' <summary>
''' Maps coded values to label aliases (texts starting with "@"), to translated texts, or to fixed
''' texts. Some overloads return the alias for the caller to translate, while others translate
''' through Label.GetLabel, with or without a provider. Each method has its own rule for unknown
''' values: the member name, an empty text, Nothing, or an exception.
''' </summary>
Public Class EnumValueToLabel
    ''' <summary>
    ''' Reverse lookup from a field type's display text to the field type. It starts as Nothing and
    ''' is filled by StringToBaseFieldType on first use.
    ''' </summary>
    Private Shared BaseFieldTypeNameEnumItemDict As Dictionary(Of String, Enums.Designer.BaseFieldType)
    ''' <summary>
    ''' Public constant with two roles. It is one of the entries in the none list, so "None" counts
    ''' as a none word. None_ReplaceToCurrentLanguageText also returns it when the translated lookup
    ''' hands back the bare alias. Changing its value therefore changes both which input is
    ''' recognized as none and what is shown when no translation exists.
    ''' </summary>
    Public Const NONE_ENGLISH_TEXT As String = "None"
    ''' <summary>
    ''' Backing field for None_ListTextesForNoneAlias. It stays Nothing until the property is first
    ''' read.
    ''' </summary>
    Private Shared _None_ListTextesForNoneAlias As List(Of String)
    ''' <summary>
    ''' Every item listed here returns digits or plain text from EnumValueToStringNew rather than an
    ''' alias. NotNeedGetLabelSettingDropDownItemNew answers True only for these items.
    ''' </summary>
    Private Shared _NotNeedGelLabelSettingDropDownItemNew As SettingDropDownItemNew() = {
    SettingDropDownItemNew.Five,
    SettingDropDownItemNew.Ten,
    SettingDropDownItemNew.Fifteen,
    SettingDropDownItemNew.Twenty,
    SettingDropDownItemNew.TwentyFive,
    SettingDropDownItemNew.Thirty,
    SettingDropDownItemNew.Two,
    SettingDropDownItemNew.Three,
    SettingDropDownItemNew.Four,
    SettingDropDownItemNew.Explorer_PreviewType_DynamicPdf
    }
    ''' <summary>
    ''' Returns a search alias for a time period. A value with no case returns its member name,
    ''' which is not an alias and will not translate.
    ''' </summary>
    Public Shared Function EnumValueToStringNew(ByVal enumValue As Model.CustomTimePeriod.TimePeriodConstant) As String
        ' Each relative range has a separate First and Last member, and each has its own alias, so
        ' a caller showing a range maps the two ends separately. Every listed case returns at
        ' once, so the first Case equal to the value wins. A second Case for a member already
        ' listed would never be reached.
        Select Case enumValue
            Case model.CustomTimePeriod.TimePeriodConstant.Today
                Return "@Search_Today"
            ' Shares @Search_Yesterday with DefaultDate.Yesterday and
            ' AlertListDatePeriod.Yesterday further down. Today above shares @Search_Today with
            ' them, so these date choices show the same words wherever they appear.
            Case model.CustomTimePeriod.TimePeriodConstant.Yestersday
                Return "@Search_Yesterday"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisWeekFirstDay
                Return "@Search_ThisWeekFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisWeekLastDay
                Return "@Search_ThisWeekLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisMonthFirstDay
                Return "@Search_ThisMonthFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisMonthLastDay
                Return "@Search_ThisMonthLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisYearFirstDay
                Return "@Search_ThisYearFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.ThisYearLastDay
                Return "@Search_ThisYearLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastWeekFirstDay
                Return "@Search_LastWeekFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastWeekLastDay
                Return "@Search_LastWeekLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastMonthFirstDay
                Return "@Search_LastMonthFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastMonthLastDay
                Return "@Search_LastMonthLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastYearFirstDay
                Return "@Search_LastYearFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.LastYearLastDay
                Return "@Search_LastYearLastDay"
            ' Tomorrow is the one member here that returns a General alias instead of a Search
            ' alias. @General_Tomorrow is also what the DefaultDate and PredeterminedDate
            ' overloads use for their Tomorrow members.
            Case model.CustomTimePeriod.TimePeriodConstant.Tomorrow
                Return "@General_Tomorrow"
            Case model.CustomTimePeriod.TimePeriodConstant.Last7DaysFirstDay
                Return "@Search_Last7DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last7DaysLastDay
                Return "@Search_Last7DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next7DaysFirstDay
                Return "@Search_Next7DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next7DaysLastDay
                Return "@Search_Next7DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last14DaysFirstDay
                Return "@Search_Last14DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last14DaysLastDay
                Return "@Search_Last14DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next14DaysFirstDay
                Return "@Search_Next14DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next14DaysLastDay
                Return "@Search_Next14DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last30DaysFirstDay
                Return "@Search_Last30DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last30DaysLastDay
                Return "@Search_Last30DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next30DaysFirstDay
                Return "@Search_Next30DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next30DaysLastDay
                Return "@Search_Next30DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last365DaysFirstDay
                Return "@Search_Last365DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Last365DaysLastDay
                Return "@Search_Last365DaysLastDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next365DaysFirstDay
                Return "@Search_Next365DaysFirstDay"
            Case model.CustomTimePeriod.TimePeriodConstant.Next365DaysLastDay
                Return "@Search_Next365DaysLastDay"
            ' The member name is returned as it stands. Callers that pass the result on as an
            ' alias get the raw name back.
            Case Else
                Return enumValue.ToString
        End Select
    End Function
    ''' <summary>
    ''' Returns an alias for most setting items, but a number of items return digits, file
    ''' extensions or fixed English words that are not aliases. A caller deciding whether to
    ''' translate must tell these apart; for the array-listed items it can use
    ''' NotNeedGetLabelSettingDropDownItemNew. Several different items return the same alias, so the
    ''' text shown for an item does not identify it uniquely.
    ''' </summary>
    Public Shared Function EnumValueToStringNew(ByVal enumValue As Model.Setting.SettingDropDownItemNew, Optional ByVal throwNotImplementedCase As Boolean = True) As String
        ' Each Case returns directly, so the first Case equal to the value decides the result, and
        ' a later duplicate Case for the same item would never run. The position of an item within
        ' this list has no other effect on which alias it gets.
        Select Case enumValue
            Case SettingDropDownItemNew.NotDefined
                Return "@General_NotDefined"
            Case SettingDropDownItemNew.UseSystemSetting
                Return "@General_UseSystemSettings"
            Case SettingDropDownItemNew.SingleTask
                Return "@General_SingleTask"
            Case SettingDropDownItemNew.SevenDaysAWeek
                Return "@EnumVal_SevenDaysAWeek"
            Case SettingDropDownItemNew.OnceAWeek
                Return "@EnumVal_OnceAWeek"
            Case SettingDropDownItemNew.Unchecked
                Return "@General_Unchecked"
            Case SettingDropDownItemNew.Project
                Return "@{file}p"
            Case SettingDropDownItemNew.ShowDocument
                Return "@Document_ShowDocument"
            Case SettingDropDownItemNew.Yes
                Return "@General_Yes"
            Case SettingDropDownItemNew.No
                Return "@General_No"
            Case SettingDropDownItemNew.DocumentAfterUpload_DoNotAskAndRemainSource
                Return "@General_KeepSource"
            ' These items return digits. Together with Twenty to Thirty and Two to Four, they are
            ' listed in the no-lookup array.
            Case SettingDropDownItemNew.Five
                Return "5"
            Case SettingDropDownItemNew.Ten
                Return "10"
            Case SettingDropDownItemNew.Fifteen
                Return "15"
            Case SettingDropDownItemNew.Locate
                Return "@General_Locate"
            Case SettingDropDownItemNew.View
                Return "@General_View"
            Case SettingDropDownItemNew.Properties
                Return "@General_Properties"
            Case SettingDropDownItemNew.LocateDocument
                Return "@General_FindDocument"
            Case SettingDropDownItemNew.Search
                Return "@General_Search"
            Case SettingDropDownItemNew.List
                ' ExplorerViewType_List further down returns this same alias, so both items show
                ' identical text. Changing the alias here without changing it there makes the two
                ' items differ.
                Return "@UserPicker_PropButtBehaviourList"
            Case SettingDropDownItemNew.OneWay
                Return "@General_OneWay"
            Case SettingDropDownItemNew.BothWay
                Return "@General_BothWays"
            Case SettingDropDownItemNew.OutlookCurrentDate
                Return "@General_CurrentDate"
            Case SettingDropDownItemNew.OutlookSentDate
                Return "@General_SentDate"
            Case SettingDropDownItemNew.UploadCurrentDate
                Return "@General_CurrentDateAndTime"
            Case SettingDropDownItemNew.UploadCreatedDate
                Return "@General_CreatedDateAndTime"
            ' Invoice_InvoiceNumberValidation_DoNothing returns this same alias further down, so
            ' the publish choice and the validation choice show the same words.
            Case SettingDropDownItemNew.DoNothing
                Return "@ExternalPublish_DoNothing"
            Case SettingDropDownItemNew.AutomaticRepublish
                Return "@ExternalPublish_AutomaticRepublish"
            Case SettingDropDownItemNew.UseModuleRole
                Return "@General_ModuleRolePermission"
            Case SettingDropDownItemNew.UseABRole
                Return "@General_AddressBookPermission"
            Case SettingDropDownItemNew.Twenty
                Return "20"
            Case SettingDropDownItemNew.TwentyFive
                Return "25"
            Case SettingDropDownItemNew.Thirty
                Return "30"
            Case SettingDropDownItemNew.UploadLastModifiedDate
                Return "@General_LastModifiedDateAndTime"
            Case SettingDropDownItemNew.OfflineApplication_Gartania
                Return "@General_GartaNia"
            Case SettingDropDownItemNew.OfflineApplication_Outlook
                Return "@General_Outlook"
            Case SettingDropDownItemNew.ExtractedText
                Return "@General_ExtractedText"
            Case SettingDropDownItemNew.ImagePreview
                Return "@General_ImagePreview"
            Case SettingDropDownItemNew.OSHandler
                Return "@Settings_DocumentView"
            Case SettingDropDownItemNew.TemplatePreviewsViewType_Details
                Return "@General_Details"
            Case SettingDropDownItemNew.TemplatePreviewsViewType_Thumbnails
                Return "@General_Thumbnails"
            ' Shares its alias with the template preview details item. The two items show the same
            ' text.
            Case SettingDropDownItemNew.ExplorerViewType_Details
                Return "@General_Details"
            Case SettingDropDownItemNew.ExplorerViewType_List
                Return "@UserPicker_PropButtBehaviourList"
            Case SettingDropDownItemNew.WeekNumberingRule_FirstDay
                Return "@General_FirstDay"
            Case SettingDropDownItemNew.WeekNumberingRule_FirstFullWeek
                Return "@General_FirstFullWeek"
            Case SettingDropDownItemNew.WeekNumberingRule_FirstFourDayWeek
                Return "@General_FirstFourDayWeek"
            Case SettingDropDownItemNew.DocumentCheckInMajorVersion
                Return "@General_MajorVersion"
            Case SettingDropDownItemNew.DocumentCheckInMinorVersion
                Return "@General_MinorVersion"
            Case SettingDropDownItemNew.DocumentCheckInLastUserChoice
                Return "@General_UserLastChoice"
            ' The expire time items reuse General duration aliases. FiveMinutes further down
            ' returns the five-minute alias again. The one, two and four hour aliases are the ones
            ' the note modification overload translates for NextHour, Next2Hour and Next4Hour.
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_5_Minutes
                Return "@General_5Minutes"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_10_Minutes
                Return "@General_10Minutes"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_15_Minutes
                Return "@General_15Minutes"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_30_Minutes
                Return "@General_30Minutes"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_1_Hour
                Return "@General_1Hour"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_2_Hours
                Return "@General_2Hours"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_4_Hours
                Return "@General_4Hours"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_8_Hours
                Return "@General_8Hours"
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_1_Day
                Return "@General_1Day"
            ' Never further down returns this same @General_Never alias, and the note modification
            ' overload translates it for its own Never member.
            Case SettingDropDownItemNew.API_iPhone_ExpireTime_Never
                Return "@General_Never"
            Case SettingDropDownItemNew.OptimizePicturesBeforeUpload_Never
                Return "@General_NeverReduce"
            Case SettingDropDownItemNew.OptimizePicturesBeforeUpload_Always
                Return "@General_AlwaysReduce"
            Case SettingDropDownItemNew.OptimizePicturesBeforeUpload_AskUser
                Return "@General_AskUser"
            Case SettingDropDownItemNew.OptimizedPictureSize_Smaller_640x480
                Return "@General_PictureSizeSmaller"
            Case SettingDropDownItemNew.OptimizedPictureSize_Small_800x600
                Return "@General_PictureSizeSmall"
            Case SettingDropDownItemNew.OptimizedPictureSize_Medium_1024x768
                Return "@General_PictureSizeMedium"
            Case SettingDropDownItemNew.OptimizedPictureSize_Large_1280x1024
                Return "@General_PictureSizeLarge"
            Case SettingDropDownItemNew.OptimizedPictureSize_Original_Size
                Return "@General_OriginalSize"
            ' These result counts return Search aliases rather than digits, unlike Five to Thirty.
            ' They are not in the no-lookup array, so NotNeedGetLabelSettingDropDownItemNew gives
            ' False for them. The two- and three-thousand items further down follow the same
            ' pattern.
            Case SettingDropDownItemNew.TwoHundred
                Return "@Search_ReturnedResults200"
            Case SettingDropDownItemNew.FiveHundred
                Return "@Search_ReturnedResults500"
            Case SettingDropDownItemNew.Thousand
                Return "@Search_ReturnedResults1000"
            Case SettingDropDownItemNew.AB_ExplorerViewType_Companies
                Return "@General_ViewBasedOnCompanies"
            Case SettingDropDownItemNew.AB_ExplorerViewType_Persons
                Return "@General_ViewBasedOnPersons"
            Case Model.Setting.SettingDropDownItemNew.ShowDocument_DraftVersion
                Return "@General_ShowDraftVersion"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_TopSubpane
                Return "@Outlook_TopSubpane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_BottomSubpane
                Return "@Outlook_BottomSubpane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_RightSubpane
                Return "@Outlook_RightSubpane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_LeftSubpane
                Return "@Outlook_LeftSubpane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_TopReadingPane
                Return "@Outlook_TopReadingPane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_BottomReadingPane
                Return "@Outlook_BottomReadingPane"
            Case SettingDropDownItemNew.InvoiceOutlookAddIn_LeftReadingPane
                Return "@Outlook_LeftReadingPane"
            Case Model.Setting.SettingDropDownItemNew.InvoiceOutlookAddIn_RightReadingPane
                Return "@Outlook_RightReadingPane"
            ' The timing items take aliases with several different prefixes; only the alias string
            ' matters to the label lookup. FiveMinutes returns the same alias as the five-minute
            ' expire time above, so the two items read alike.
            Case Model.Setting.SettingDropDownItemNew.FiveSeconds
                Return "@Invoices_5seconds"
            Case Model.Setting.SettingDropDownItemNew.TenSeconds
                Return "@DNWE_10sec"
            Case Model.Setting.SettingDropDownItemNew.ThirtySeconds
                Return "@General_30sec"
            Case Model.Setting.SettingDropDownItemNew.OneMinute
                Return "@DNWE_OneMinute"
            Case Model.Setting.SettingDropDownItemNew.FiveMinutes
                Return "@General_5Minutes"
            Case Model.Setting.SettingDropDownItemNew.ERP_AX
                Return "@Invoices_AX"
            Case Model.Setting.SettingDropDownItemNew.ERP_C5
                Return "@Invoices_C5"
            Case Model.Setting.SettingDropDownItemNew.ERP_NAV
                Return "@Invoices_NAV"
            Case Model.Setting.SettingDropDownItemNew.ERP_SAP
                Return "@Invoices_SAP"
            ' Two, Three and Four are in the no-lookup array, so
            ' NotNeedGetLabelSettingDropDownItemNew gives True for them.
            ' SecurityPasswordHistoryCheck_2 to _4 further down return the same digits "2" to "4"
            ' but are not in the array. The same text therefore gets a different answer from that
            ' check depending on which item produced it.
            Case Model.Setting.SettingDropDownItemNew.Two
                Return "2"
            Case Model.Setting.SettingDropDownItemNew.Three
                Return "3"
            Case Model.Setting.SettingDropDownItemNew.Four
                Return "4"
            Case Model.Setting.SettingDropDownItemNew.Invoice_PDF
                Return "@General_PDF"
            Case Model.Setting.SettingDropDownItemNew.Invoice_TIFF
                Return "@si_tiff"
            Case Model.Setting.SettingDropDownItemNew.CPR_Validation_Comply
                Return "@General_Comply"
            ' Invoice_InvoiceNumberValidation_Warning returns this same alias further down, so
            ' both warning choices show the same word.
            Case Model.Setting.SettingDropDownItemNew.CPR_Validation_Warning
                Return "@DNWE_Warning"
            Case Model.Setting.SettingDropDownItemNew.WindowsANSI
                Return "@General_WindowsANSI"
            ' Encoding_UTF8 further down returns this same alias, so the two encoding lists show
            ' the same text for their UTF-8 entries.
            Case Model.Setting.SettingDropDownItemNew.UTF8
                Return "@General_UTF8"
            Case Model.Setting.SettingDropDownItemNew.IBM865
                Return "@General_IBM865"
            Case Model.Setting.SettingDropDownItemNew.VendorFolderHierarchy_Year
                Return "@General_Year"
            Case Model.Setting.SettingDropDownItemNew.VendorFolderHierarchy_Months
                Return "@General_Months"
            Case Model.Setting.SettingDropDownItemNew.Invoices_Bookkeeper
                Return "@General_Bookkeeper"
            Case Model.Setting.SettingDropDownItemNew.Invoices_LastApprover
                Return "@General_LastApprover"
            Case Model.Setting.SettingDropDownItemNew.MobileDocumentSorting_ByName
                Return "@General_ByName"
            Case Model.Setting.SettingDropDownItemNew.MobileDocumentSorting_ByLastEdited
                Return "@General_ByLastEdited"
            Case Model.Setting.SettingDropDownItemNew.MobileDocumentSorting_ByCreated
                Return "@General_ByCreated"
            Case Model.Setting.SettingDropDownItemNew.CopyAutomatically
                Return "@General_CopyAutomatically"
            Case Model.Setting.SettingDropDownItemNew.DecimalDelimiter_Point
                Return "@General_Point"
            Case Model.Setting.SettingDropDownItemNew.DecimalDelimiter_Comma
                Return "@General_Comma"
            ' The Encoding items form a second encoding list beside the three encoding items
            ' above. Each returns an alias rather than an encoding name, so the shown text comes
            ' from the label table and not from the platform's encoding names.
            Case Model.Setting.SettingDropDownItemNew.Encoding_ASCII
                Return "@General_ASCII"
            Case Model.Setting.SettingDropDownItemNew.Encoding_Default
                Return "@General_Default"
            Case Model.Setting.SettingDropDownItemNew.Encoding_Unicode
                Return "@General_Unicode"
            Case Model.Setting.SettingDropDownItemNew.Encoding_UTF32
                Return "@General_UTF32"
            Case Model.Setting.SettingDropDownItemNew.Encoding_UTF7
                Return "@General_UTF7"
            Case Model.Setting.SettingDropDownItemNew.Encoding_UTF8
                Return "@General_UTF8"
            ' The certificate store items map to aliases from several label groups; only the
            ' returned alias string matters. Each store and store location has its own alias, and
            ' none of them is shared with another item in this method.
            Case SettingDropDownItemNew.EBooksIntegration_Store_Addressbook
                Return "@DigitalMail_OtherPeople"
            Case SettingDropDownItemNew.EBooksIntegration_Store_AuthRoot
                Return "@General_AuthRoot"
            Case SettingDropDownItemNew.EBooksIntegration_Store_CertificateAuthority
                Return "@General_CertificateAuthority"
            Case SettingDropDownItemNew.EBooksIntegration_Store_Disallowed
                Return "@DigitalMail_RevokedCertificates"
            Case SettingDropDownItemNew.EBooksIntegration_Store_My
                Return "@digiatalmail_personal"
            Case SettingDropDownItemNew.EBooksIntegration_Store_Root
                Return "@DigitalMail_TrustedRoot"
            Case SettingDropDownItemNew.EBooksIntegration_Store_TrustedPeople
                Return "@General_TrustedPeople"
            Case SettingDropDownItemNew.EBooksIntegration_Store_TrustedPublisher
                Return "@General_TrustedPublisher"
            Case SettingDropDownItemNew.EBooksIntegration_StoreLocation_CurrentUser
                Return "@User_CurrentUser"
            Case SettingDropDownItemNew.EBooksIntegration_StoreLocation_LocalMachine
                Return "@General_LocalMachine"
            Case SettingDropDownItemNew.ClientLoginMethod_EntraId
                Return "@General_MicrosoftLogin"
            Case SettingDropDownItemNew.ClientLoginMethod_Regular
                Return "@General_ClientRegularLogin"
            ' The three title rules use aliases from two label groups. MustBeUnique and the
            ' combined title-and-extension rule have different aliases, even though both alias
            ' names contain TitlesMustBeUnique.
            Case SettingDropDownItemNew.UniqueDocumentTitles_MustBeUnique
                Return "@General_TitlesMustBeUnique"
            Case SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual
                Return "@Settings_TitlesCanBeEqual"
            Case SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined
                Return "@Settings_TitlesMustBeUnique"
            Case SettingDropDownItemNew.CopyDocToNew_AsSource
                Return "@Setting_AsSource"
            Case SettingDropDownItemNew.CopyDocToNew_Draft
                Return "@general_draft"
            Case SettingDropDownItemNew.CopyDocToNew_Published
                Return "@general_published"
            Case SettingDropDownItemNew.Client
                Return "@diagnostics_client"
            Case SettingDropDownItemNew.Server
                Return "@diagnostics_server"
            Case SettingDropDownItemNew.ForceChecked
                Return "@General_ForceChecked"
            Case SettingDropDownItemNew.SearchGetTopRecordsValue_TwoThousand
                Return "@Search_ReturnedResults2000"
            Case SettingDropDownItemNew.SearchGetTopRecordsValue_ThreeThousand
                Return "@Search_ReturnedResults3000"
            Case SettingDropDownItemNew.Invoice_InvoiceNumberValidation_DoNothing
                Return "@ExternalPublish_DoNothing"
            Case SettingDropDownItemNew.Invoice_InvoiceNumberValidation_Warning
                Return "@DNWE_Warning"
            Case SettingDropDownItemNew.Invoice_InvoiceNumberValidation_RejectPreparing
                Return "@General_RejectPreparing"
            Case SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_AllowIfDocumentPublished
                Return "@Setting_AllowIfDocPublished"
            Case SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_CopyLatestVersion
                Return "@Setting_CopyLatestVersion"
            Case SettingDropDownItemNew.PublicAccess_CopyInternalDocuments_DontAllow
                Return "@Setting_DoNotAllow"
            Case SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllCollapsed
                Return "@PL_AllCollapsed"
            Case SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_AllExpanded
                Return "@PL_AllExpanded"
            Case SettingDropDownItemNew.OfficeIntegration_WordPhrasesTreeExpandDefaultState_RememberLastUsed
                Return "@General_RememberLastUsed"
            ' Fixed text rather than an alias. It is listed in the no-lookup array, so it is shown
            ' as it stands.
            Case SettingDropDownItemNew.Explorer_PreviewType_DynamicPdf
                Return "Dynamic Pdf"
            Case SettingDropDownItemNew.Dayly
                Return "@General_Daily"
            Case SettingDropDownItemNew.Immediately
                Return "@General_Immediately"
            Case SettingDropDownItemNew.PreviewStyle_NoPreview
                Return "@general_nopreview"
            Case SettingDropDownItemNew.PreviewStyle_Horizontal
                Return "@general_horizontal"
            Case SettingDropDownItemNew.PreviewStyle_Vertical
                Return "@general_vertical"
            Case SettingDropDownItemNew.ERP_Maconomy
                Return "@company_maconomy"
            Case SettingDropDownItemNew.Permission_Target_Selection_GroupsAndUsers
                Return "@General_GroupsAndUsers"
            Case SettingDropDownItemNew.Permission_Target_Selection_GroupsOnly
                Return "@General_GroupsOnly"
            Case SettingDropDownItemNew.Permission_Target_Selection_UsersOnly
                Return "@General_UsersOnly"
            Case SettingDropDownItemNew.OutlookAddin_Action_NewVersionOfExisting
                Return "@NewVersionOfExistingDoc"
            Case SettingDropDownItemNew.OutlookAddin_Action_SaveInSameLocation
                Return "@SaveInTheSameLocation"
            Case SettingDropDownItemNew.OutlookAddin_Version_Classic
                Return "@TNO_Classic"
            Case SettingDropDownItemNew.OutlookAddin_Version_TNO
                Return "@TNO_NewOutlook"
            ' Each of the four login choices returns its own alias. The two-factor type items and
            ' the SMS items further down share aliases with each other, but these four do not.
            Case SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Normal
                Return "@MultifactorAuthentication_Normal"
            Case SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_TwoFactor
                Return "@MultifactorAuthentication_SMS_Pin_Code"
            Case SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_OneTimePasswords
                Return "@OneTimePasswords"
            Case SettingDropDownItemNew.TwoFactorAuthentication_FormLoginAuthentication_Authenticator
                Return "@MFA_Authenticator"
            Case SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Numbers
                Return "@General_Numbers"
            Case SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Letters
                Return "@General_Letters"
            Case SettingDropDownItemNew.TwoFactorAuthentication_PinContent_Mixed
                Return "@General_Mixed"
            Case SettingDropDownItemNew.ShowProperties
                Return "@shortcutAction_ShowProperties"
            Case SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_NewCombinedDocument
                Return "@NewCombinedDoc"
            Case SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_UpdateAsNewPDFVersion
                Return "@UpdateNewPDF"
            Case SettingDropDownItemNew.ElectronicSigning_StoreSigniedDocumentAs_CombinedAndNewVersion
                Return "@CombineToPDFVersions"
            ' Password history counts and ages return their number as digits. These items are not
            ' in the no-lookup array, so NotNeedGetLabelSettingDropDownItemNew gives False for
            ' them.
            Case SettingDropDownItemNew.SecurityPasswordHistoryCheck_0
                Return "0"
            Case SettingDropDownItemNew.SecurityPasswordHistoryCheck_1
                Return "1"
            Case SettingDropDownItemNew.SecurityPasswordHistoryCheck_2
                Return "2"
            Case SettingDropDownItemNew.SecurityPasswordHistoryCheck_3
                Return "3"
            Case SettingDropDownItemNew.SecurityPasswordHistoryCheck_4
                Return "4"
            Case Model.Setting.SettingDropDownItemNew.SecurityPasswordHistoryCheck_5
                Return "5"
            Case Model.Setting.SettingDropDownItemNew.SecurityPasswordHistoryCheck_6
                Return "6"
            ' MinAge and MaxAge values also come back as bare digits with no unit. MinAge_30 and
            ' MaxAge_30 both give "30", and MinAge_0 and MaxAge_0 both give "0", so the text alone
            ' does not tell which setting it belongs to.
            Case SettingDropDownItemNew.SecurityPasswordHistoryMinAge_0
                Return "0"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMinAge_1
                Return "1"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMinAge_5
                Return "5"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMinAge_30
                Return "30"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_0
                Return "0"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_30
                Return "30"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_60
                Return "60"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90
                Return "90"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_120
                Return "120"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_180
                Return "180"
            Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_365
                Return "365"
            ' This item always yields the digit text "8".
            Case SettingDropDownItemNew.SecurityPasswordComplexityMinLength
                Return "8"
            Case SettingDropDownItemNew.OrganizationSortingLogic_Alphanumeric
                Return "@EnumValueToLabel_Alphanumeric"
            Case SettingDropDownItemNew.OrganizationSortingLogic_Alphabetic
                Return "@EnumValueToLabel_Alphabetic"
            Case SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_EmailLinkOnly
                Return "@EnumValueToLabel_EmailLinkOnly"
            Case SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_TwoFactorOptional
                Return "@EnumValueToLabel_TwoFactorOptional"
            Case SettingDropDownItemNew.TwoFactorAuthentication_TypeAuthentication_TwoFactorMandatory
                Return "@EnumValueToLabel_TwoFactorMandatory"
            ' None returns @custom_none, which is not in the none list of the None region, so
            ' None_IsTextRelatedToAliasNone gives False for this alias. OAuth2_None and the SMTP
            ' none item further down return @general_none, which is a different alias again.
            Case SettingDropDownItemNew.None
                Return "@custom_none"
            ' These three directions, and Working_document below, return aliases. The
            ' DocumentDirection overload further down translates matching aliases straight away,
            ' and its Working_document case uses exactly the same alias as here.
            Case SettingDropDownItemNew.Incoming
                Return "@general_ingoing"
            Case SettingDropDownItemNew.Outgoing
                Return "@general_outgoing"
            Case SettingDropDownItemNew.Internal
                Return "@general_internal"
            Case SettingDropDownItemNew.Working_document
                Return "@EnumValueToLabel_WorkingDocument"
            Case SettingDropDownItemNew.AuthenticationUsers_CPR_Optional
                Return "@EnumValueToLabel_CPRoptional"
            Case SettingDropDownItemNew.AuthenticationUsers_CPR_Mandatory
                Return "@EnumValueToLabel_CPRmandatory"
            ' The SMS Optional and Mandatory items return the same aliases as the two-factor
            ' Optional and Mandatory type items above, so each pair shows identical text.
            Case SettingDropDownItemNew.AuthenticationUsers_SMS_Optional
                Return "@EnumValueToLabel_TwoFactorOptional"
            Case SettingDropDownItemNew.AuthenticationUsers_SMS_Mandatory
                Return "@EnumValueToLabel_TwoFactorMandatory"
            Case SettingDropDownItemNew.EnabledSigningTypes_OnlyElectronic
                Return "@EnumValueToLabel_OnlyElectronic"
            Case SettingDropDownItemNew.EnabledSigningTypes_OnlyNemId
                Return "@EnumValueToLabel_OnlyNemId"
            Case SettingDropDownItemNew.EnabledSigningTypes_Both
                Return "@EnumValueToLabel_Both"
            ' This item always yields the digit text "360".
            Case SettingDropDownItemNew.User_KeepInDBDisabledUsersDays_360Days
                Return "360"
            Case SettingDropDownItemNew.Authentication_Basic
                Return "@Setting_Basic"
            Case SettingDropDownItemNew.Authentication_OAuth2
                Return "@Setting_ModernAuthentication"
            ' The cloud region items return fixed English texts, except the public and none items,
            ' which return aliases.
            Case SettingDropDownItemNew.OAuth2_AzureChina
                Return "China"
            Case SettingDropDownItemNew.OAuth2_AzureGermany
                Return "Germany"
            Case SettingDropDownItemNew.OAuth2_AzurePublic
                Return "@general_public"
            Case SettingDropDownItemNew.OAuth2_AzureUSGovernment
                Return "US Government"
            Case SettingDropDownItemNew.OAuth2_None
                Return "@general_none"
            ' Preview cache durations return aliases, not digits, so they are translated like
            ' other choices. Compare the password ages above, which return bare numbers.
            Case SettingDropDownItemNew.Document_Preview_Cache_No
                Return "@Setting_NoCache"
            Case SettingDropDownItemNew.Document_Preview_Cache_1_Week
                Return "@Setting_OneWeek"
            Case SettingDropDownItemNew.Document_Preview_Cache_1_Month
                Return "@Setting_OneMonth"
            Case SettingDropDownItemNew.QuickSearch_SearchByTitleName
                Return "@General_SearchByTitle"
            Case SettingDropDownItemNew.QuickSearch_SearchByFreeText
                Return "@General_SearchByFreeText"
            ' The SMTP security modes return aliases for every mode. The none mode reuses
            ' @general_none from OAuth2_None above.
            Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_None
                Return "@general_none"
            Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_Auto
                Return "@Settings_Auto"
            Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_SSlOnConnect
                Return "@Settings_SslOnConnect"
            Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTsl
                Return "@Settings_StartTls"
            Case SettingDropDownItemNew.Notification_SMTP_SecirityMode_StartTslWhenAvailable
                Return "@Settings_startTlsIfAvailable"
            Case SettingDropDownItemNew.Adobe_API_DefaultCompression_Low
                Return "@General_Low"
            Case SettingDropDownItemNew.Adobe_API_DefaultCompression_Medium
                Return "@General_Medium"
            Case SettingDropDownItemNew.Adobe_API_DefaultCompression_High
                Return "@General_High"
            Case SettingDropDownItemNew.EntraId_SynchronizationMethod_List
                Return "@General_List"
            Case SettingDropDownItemNew.EntraId_SynchronizationMethod_Pattern
                Return "@FieldProp_Pattern"
            ' Each of the three editing locations has a DirEditing alias named exactly after the
            ' member.
            Case SettingDropDownItemNew.DirEditing_HD
                Return "@DirEditing_HD"
            Case SettingDropDownItemNew.DirEditing_OneDriveLocal
                Return "@DirEditing_OneDriveLocal"
            Case SettingDropDownItemNew.DirEditing_AppDataLocal
                Return "@DirEditing_AppDataLocal"
            ' File extensions, including the leading dot, are shown as they stand.
            Case SettingDropDownItemNew.OutlookExtensionMainMessage_EML
                Return ".eml"
            Case SettingDropDownItemNew.OutlookExtensionMainMessage_MSG
                Return ".msg"
            ' The items from here to the end of the list are matched by value like all the others.
            ' Their place after the newer items does not change how they are chosen.
            Case SettingDropDownItemNew.Always
                Return "@General_Always"
            Case SettingDropDownItemNew.Ask
                Return "@General_Ask"
            Case SettingDropDownItemNew.CheckBox
                Return "@General_Checkbox"
            Case SettingDropDownItemNew.Checked
                Return "@General_Checked"
            Case SettingDropDownItemNew.EditDocument
                Return "@Document_EditDocument"
            Case SettingDropDownItemNew.File
                Return "@{file}f"
            Case SettingDropDownItemNew.FiveDaysAWeek
                Return "@EnumVal_FiveDaysAWeek"
            Case SettingDropDownItemNew.ListOfTasks
                Return "@General_ListOfTasks"
            Case SettingDropDownItemNew.Never
                Return "@General_Never"
            Case SettingDropDownItemNew.NoEMail
                Return "@General_NoEmail"
            ' Unlisted items give Nothing. Callers that concatenate or compare the result must
            ' allow for that.
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Array.IndexOf returns -1 when the item is absent. Enum values compare by value, so any item
    ''' equal to one in the array counts.
    ''' </summary>
    Public Shared Function NotNeedGetLabelSettingDropDownItemNew(ByVal enumValue As GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew) As Boolean
        ' Example: Ten is in the array, so IndexOf returns its position rather than -1, and the
        ' result is True. SecurityPasswordHistoryCheck_2 returns "2" from EnumValueToStringNew but
        ' is not in the array, so IndexOf gives -1 and the result is False. The search is linear
        ' over the ten entries.
        If Array.IndexOf(_NotNeedGelLabelSettingDropDownItemNew, enumValue) = -1 Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' An unlisted reminder type throws a plain Exception whose message names the value.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.Notification.NotificationReminder.ReminderType) As String
        ' An unlisted value throws instead of returning a fallback, so every reminder type that
        ' can reach this method needs its own case. If a member is added to the enum without a
        ' case here, the first call with that member fails.
        Select Case enumValue
            Case Model.Notification.NotificationReminder.ReminderType.RemindOnce
                Return "@General_RemindOnce"
            Case Model.Notification.NotificationReminder.ReminderType.RepeatDay
                Return "@General_RemindDay"
            Case Model.Notification.NotificationReminder.ReminderType.RepeatMonth
                Return "@General_RemindMonth"
            Case Model.Notification.NotificationReminder.ReminderType.RepeatWeek
                Return "@General_RemindMeWeek"
            Case Else
                ' ToString on a value with no named member gives its number. The message therefore
                ' shows either the member name or the raw number, for example "7 is not
                ' implemented in EnumValueToString".
                Throw New Exception(String.Format("{0} is not implemented in EnumValueToString", enumValue.ToString))
        End Select
    End Function

    ''' <summary>
    ''' Only the three listed priorities give an alias. Any other value leaves the function without
    ''' a Return, so it yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal priorityType As Model.Notification.Notification.PriorityType) As String
        ' The three aliases are returned untranslated. Low and High are the same aliases that the
        ' compression Setting items return in EnumValueToStringNew, so those choices show the same
        ' words.
        Select Case priorityType
            Case model.Notification.Notification.PriorityType.High
                Return "@General_High"
            Case model.Notification.Notification.PriorityType.Low
                Return "@General_Low"
            Case model.Notification.Notification.PriorityType.Normal
                Return "@General_Normal"
        End Select
    End Function
    ''' <summary>
    ''' Only the five listed statuses give an alias. Other values yield Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal statusType As Model.Notification.Notification.StatusType) As String
        ' Completed returns @General_TaskCompleted. The envelope status overload further down
        ' translates the same alias for its Completed member, so a finished task and a finished
        ' envelope show the same word.
        Select Case statusType
            Case model.Notification.Notification.StatusType.Completed
                Return "@General_TaskCompleted"
            Case model.Notification.Notification.StatusType.Deferred
                Return "@General_Deferred"
            Case model.Notification.Notification.StatusType.InProgress
                Return "@General_InProgress"
            Case model.Notification.Notification.StatusType.NotStarted
                Return "@General_NotStarted"
            Case model.Notification.Notification.StatusType.WaitingOnSomeOneElse
                Return "@General_WaitingOnSomeoneElse"
        End Select
    End Function
    ''' <summary>
    ''' Unlisted default dates fall back to the not-set alias, so they look the same as NotSet.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal defaultDate As Model.MetaForms.DefaultDate) As String
        ' Most members map to General aliases. Today and Yesterday reuse the Search aliases of the
        ' time period overload, and Tomorrow reuses @General_Tomorrow, so these texts match across
        ' the date overloads in this class.
        Select Case defaultDate
            Case Model.MetaForms.DefaultDate.CurrentMonthFirstDay
                Return "@General_FirstDayInCurrentMonth"
            Case Model.MetaForms.DefaultDate.CurrentMonthLastDay
                Return "@General_LastDayInCurrentMonth"
            Case Model.MetaForms.DefaultDate.CurrentQuarterFirstDay
                Return "@General_FirstDayInCurrentQuarter"
            Case Model.MetaForms.DefaultDate.CurrentQuarterLastDay
                Return "@General_LastDayInCurrentQuarter"
            Case Model.MetaForms.DefaultDate.CurrentWeekFirstDay
                Return "@General_FirstDayInCurrentWeek"
            Case Model.MetaForms.DefaultDate.CurrentWeekLastDay
                Return "@General_LastDayInCurrentWeek"
            Case Model.MetaForms.DefaultDate.CurrentYearFirstDay
                Return "@General_FirstDayInCurrentYear"
            Case Model.MetaForms.DefaultDate.CurrentYearLatDay
                Return "@General_LastDayInCurrentYear"
            Case Model.MetaForms.DefaultDate.NextMonthFirstDay
                Return "@General_FirstDayNextMonth"
            Case Model.MetaForms.DefaultDate.NextMonthLastDay
                Return "@general_LastDayNextMonth"
            Case Model.MetaForms.DefaultDate.NextQuarterFirstDay
                Return "@General_FirstDayNextQuarter"
            Case Model.MetaForms.DefaultDate.NextQuarterLastDay
                Return "@General_LastDayNextQuarter"
            Case Model.MetaForms.DefaultDate.NextYearFirstDay
                Return "@General_FirstDayNextYear"
            Case Model.MetaForms.DefaultDate.NextYearLastDay
                Return "@General_LastDayNextYear"
            Case Model.MetaForms.DefaultDate.NotSet
                Return "@General_NotSet"
            Case Model.MetaForms.DefaultDate.Today
                Return "@Search_Today"
            ' Only the alias is returned here, with no day count. The PredeterminedDate overload
            ' with a days argument is the one in this class that passes a count to its label, and
            ' it uses different aliases.
            Case Model.MetaForms.DefaultDate.TodayPlusMinuse
                Return "@General_TodayPlusMinusDays"
            Case Model.MetaForms.DefaultDate.TodayPlusMinuseWorkingDays
                Return "@General_TodayPlusMinusworkDays"
            Case Model.MetaForms.DefaultDate.Tomorrow
                Return "@General_Tomorrow"
            Case Model.MetaForms.DefaultDate.Yesterday
                Return "@Search_Yesterday"
            Case Else
                Return "@General_NotSet"
        End Select
    End Function
    ''' <summary>
    ''' Returns translated text through the provider. Alternative1 to Alternative10 give the
    ''' translated word plus a space and a two-digit number: Alternative3 ends in " 03",
    ''' Alternative10 in " 10". An unlisted type throws NotImplementedException.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal OutlookType As Model.AddressBook.AddressType.OutlookAddressType) As String
        ' The suffix is appended after translation, so it is never translated and keeps its
        ' leading zero for 1 to 9. Because the suffix has a fixed width, a plain text sort puts
        ' "... 09" before "... 10", which matches the numeric order.
        Select Case OutlookType
            Case model.AddressBook.AddressType.OutlookAddressType.Home
                ' Home uses @UserSync_Home here, while the phone type overload below maps its Home
                ' member to @General_Privat. A home address and a home phone can therefore show
                ' different words.
                Return Label.GetLabel("@UserSync_Home", provider)
            Case model.AddressBook.AddressType.OutlookAddressType.None
                Return Label.GetLabel("@custom_none", provider)
            Case model.AddressBook.AddressType.OutlookAddressType.Other
                Return Label.GetLabel("@general_Other", provider)
            Case model.AddressBook.AddressType.OutlookAddressType.Work
                Return Label.GetLabel("@General_Work", provider)
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative1
                Return Label.GetLabel("@General_Alternative", provider) & " 01"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative2
                Return Label.GetLabel("@General_Alternative", provider) & " 02"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative3
                Return Label.GetLabel("@General_Alternative", provider) & " 03"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative4
                Return Label.GetLabel("@General_Alternative", provider) & " 04"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative5
                Return Label.GetLabel("@General_Alternative", provider) & " 05"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative6
                Return Label.GetLabel("@General_Alternative", provider) & " 06"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative7
                Return Label.GetLabel("@General_Alternative", provider) & " 07"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative8
                Return Label.GetLabel("@General_Alternative", provider) & " 08"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative9
                Return Label.GetLabel("@General_Alternative", provider) & " 09"
            Case model.AddressBook.AddressType.OutlookAddressType.Alternative10
                Return Label.GetLabel("@General_Alternative", provider) & " 10"
            Case Else
                ' Unlike the reminder overload, this message carries neither the type nor the
                ' value. The postal, email and phone overloads all throw the same text, so the
                ' message alone does not show which of them failed.
                Throw New NotImplementedException("This enum is not supported yet by system")
        End Select
    End Function
    ''' <summary>
    ''' Follows the same pattern as the postal address types: a two-digit suffix on the Alternative
    ''' entries, and NotImplementedException for unlisted values.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal OutlookType As Model.AddressBook.EmailAddressType.OutlookEmailAddressType) As String
        ' None and Other share their aliases with the postal address overload above, and Primary
        ' shares @General_Primary with the phone type overload below. Only the Alternative entries
        ' build a composite text.
        Select Case OutlookType
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.None
                Return Label.GetLabel("@custom_none", provider)
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Other
                Return Label.GetLabel("@general_Other", provider)
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Primary
                Return Label.GetLabel("@General_Primary", provider)
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative1
                Return Label.GetLabel("@General_Alternative", provider) & " 01"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative2
                Return Label.GetLabel("@General_Alternative", provider) & " 02"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative3
                Return Label.GetLabel("@General_Alternative", provider) & " 03"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative4
                Return Label.GetLabel("@General_Alternative", provider) & " 04"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative5
                Return Label.GetLabel("@General_Alternative", provider) & " 05"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative6
                Return Label.GetLabel("@General_Alternative", provider) & " 06"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative7
                Return Label.GetLabel("@General_Alternative", provider) & " 07"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative8
                Return Label.GetLabel("@General_Alternative", provider) & " 08"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative9
                Return Label.GetLabel("@General_Alternative", provider) & " 09"
            Case model.AddressBook.EmailAddressType.OutlookEmailAddressType.Alternative10
                Return Label.GetLabel("@General_Alternative", provider) & " 10"
            Case Else
                Throw New NotImplementedException("This enum is not supported yet by system")
        End Select
    End Function
    ''' <summary>
    ''' Unlike the two address overloads above, this returns aliases, not translated text. An
    ''' unlisted phone type throws NotImplementedException.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal OutlookType As Model.AddressBook.PhoneType.OutlookPhoneType) As String
        ' Business reuses @General_Work, the alias of the Work address type. Home returns
        ' @General_Privat rather than the Home alias used for addresses. Each fax variant has its
        ' own alias.
        Select Case OutlookType
            Case model.AddressBook.PhoneType.OutlookPhoneType.None
                Return "@custom_none"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Assistant
                Return "@general_Assistant"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Business
                Return "@General_Work"
            Case model.AddressBook.PhoneType.OutlookPhoneType.BusinessFax
                Return "@General_FaxWork"
            Case model.AddressBook.PhoneType.OutlookPhoneType.CallBack
                Return "@General_CallBack"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Car
                Return "@General_Car"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Company
                Return "@General_Company"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Home
                Return "@General_Privat"
            Case model.AddressBook.PhoneType.OutlookPhoneType.HomeFax
                Return "@General_FaxPrivat"
            Case model.AddressBook.PhoneType.OutlookPhoneType.ISDN
                Return "@general_Isdn"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Mobile
                Return "@General_Mobilephone"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Other
                Return "@general_Other"
            Case model.AddressBook.PhoneType.OutlookPhoneType.OtherFax
                Return "@General_OtherFax"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Pager
                Return "@General_Pager"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Primary
                Return "@General_Primary"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Radio
                Return "@General_Radio"
            Case model.AddressBook.PhoneType.OutlookPhoneType.Telex
                Return "@General_Telex"
            Case model.AddressBook.PhoneType.OutlookPhoneType.TTYTDD
                Return "@General_TTYTDD"
            Case Else
                Throw New NotImplementedException("This enum is not supported yet by system")
        End Select
    End Function
    ''' <summary>
    ''' Comparison operators come back as symbols and are never translated. Word operators are
    ''' translated through the provider. An unlisted operator leaves the empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal operation As Enums.Operations) As String
        Dim stringValue As String = String.Empty
        ' Each word operator calls Label.GetLabel once, so its text depends on the provider at
        ' call time. The symbol operators give the same text for every provider and are not looked
        ' up.
        Select Case operation
            Case Operations.Contains
                stringValue = Label.GetLabel("@General_Contains", provider)
            Case Operations.NotContains
                stringValue = Label.GetLabel("@Generla_DoesNotContain", provider)
            Case Operations.StartsWith
                stringValue = Label.GetLabel("@General_StartsWith", provider)
            Case Operations.NotStartsWith
                stringValue = Label.GetLabel("@General_DoesNotStartWith", provider)
            Case Operations.EndsWith
                stringValue = Label.GetLabel("@General_EndsWith", provider)
            Case Operations.NotEndsWith
                stringValue = Label.GetLabel("@General_DoesNotEndWith", provider)

            ' Equals yields the symbol "=", while Equal further down yields a translated word.
            ' They are separate members with separate texts.
            Case Operations.Equals
                stringValue = "="
            Case Operations.InList
                stringValue = Label.GetLabel("@General_In", provider)
            ' LessThen, LessThenOrEqual, MoreThen, MoreThenOrEqual and NotEqual return "<", "<=",
            ' ">", ">=" and "<>". Together with "=" above, these six texts are the same in every
            ' language.
            Case Operations.LessThen
                stringValue = "<"
            Case Operations.LessThenOrEqual
                stringValue = "<="
            Case Operations.MoreThen
                stringValue = ">"
            Case Operations.MoreThenOrEqual
                stringValue = ">="
            Case Operations.NotEqual
                stringValue = "<>"
            Case Operations.ContainsEach
                stringValue = Label.GetLabel("@General_ContainsEach", provider)
            Case Operations.DoesNotContainAny
                stringValue = Label.GetLabel("@General_DoesNotContainAny", provider)
            ' Equal and NotEquals give translated words, while Equals and NotEqual above give the
            ' symbols "=" and "<>". Whether the result is a word or a symbol follows from which
            ' member is passed, not from any flag.
            Case Operations.Equal
                stringValue = Label.GetLabel("@MetaForm_Equal", provider)
            Case Operations.NotEquals
                stringValue = Label.GetLabel("@MetaForms_NotEqual", provider)
            Case Operations.IsEmpty
                stringValue = Label.GetLabel("@General_IsEmpty", provider)
            Case Operations.NotInList
                stringValue = Label.GetLabel("@General_NotIn", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' Without a day count, the "today plus or minus days" entries use Search aliases, and no
    ''' number is filled in.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal predeterminedDate As PredeterminedDate) As String
        Dim stringValue As String = String.Empty
        ' An unlisted value keeps the empty text set above. No exception is thrown and nothing is
        ' logged, so the caller gets "" for it.
        Select Case predeterminedDate

            Case PredeterminedDate.CurrentWeekFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfCurrentWeek", provider)
            Case PredeterminedDate.NextWeekFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfNextWeek", provider)
            Case PredeterminedDate.QuarterFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfQuarter", provider)
            Case PredeterminedDate.YearFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfYear", provider)
            Case PredeterminedDate.CurrentWeekLastDay
                stringValue = Label.GetLabel("@General_LastDayOfCurrentWeek", provider)
            Case PredeterminedDate.NextWeekLastDay
                stringValue = Label.GetLabel("@General_LastDayOfNextWeek", provider)
            Case PredeterminedDate.QuarterLastDay
                stringValue = Label.GetLabel("@General_LastDayOfQuarter", provider)
            Case PredeterminedDate.YearLastDay
                stringValue = Label.GetLabel("@General_LastDayOfYear", provider)
            Case PredeterminedDate.Today
                stringValue = Label.GetLabel("@Search_Today", provider)
            Case PredeterminedDate.TodayMinDays
                stringValue = Label.GetLabel("@Search_TodayMinusXdays", provider)
            Case PredeterminedDate.TodayPlusDays
                stringValue = Label.GetLabel("@Search_TodayPlusXDays", provider)
            Case PredeterminedDate.Tomorrow
                stringValue = Label.GetLabel("@General_Tomorrow", provider)
            Case PredeterminedDate.Yesterday
                stringValue = Label.GetLabel("@Search_Yesterday", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' For TodayMinDays and TodayPlusDays, the day count is passed to the label as text: 7 is
    ''' passed as "7" and -3 as "-3". The count is ignored for every other value. An unlisted value
    ''' gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal predeterminedDate As PredeterminedDate, ByVal days As Integer) As String
        Dim stringValue As String = String.Empty
        ' This Select lists the same thirteen members as the two-argument overload, in a different
        ' order. Apart from the two day-count members, which use General aliases and take the
        ' count, each member maps to the same alias in both overloads.
        Select Case predeterminedDate
            Case Enums.PredeterminedDate.TodayMinDays
                ' days.ToString formats with the current culture, so the number uses that
                ' culture's minus sign. The label receives it as a plain argument string.
                stringValue = Label.GetLabel("@General_TodayMinusXDays", provider, days.ToString)
            Case Enums.PredeterminedDate.TodayPlusDays
                stringValue = Label.GetLabel("@General_TodayPlusXDays", provider, days.ToString)
            Case Enums.PredeterminedDate.Tomorrow
                stringValue = Label.GetLabel("@General_Tomorrow", provider)
            Case Enums.PredeterminedDate.Yesterday
                stringValue = Label.GetLabel("@Search_Yesterday", provider)
            Case Enums.PredeterminedDate.Today
                stringValue = Label.GetLabel("@Search_Today", provider)
            Case Enums.PredeterminedDate.CurrentWeekFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfCurrentWeek", provider)
            Case Enums.PredeterminedDate.NextWeekFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfNextWeek", provider)
            Case Enums.PredeterminedDate.QuarterFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfQuarter", provider)
            Case Enums.PredeterminedDate.YearFirstDay
                stringValue = Label.GetLabel("@General_FirstDayOfYear", provider)
            Case Enums.PredeterminedDate.CurrentWeekLastDay
                stringValue = Label.GetLabel("@General_LastDayOfCurrentWeek", provider)
            Case Enums.PredeterminedDate.NextWeekLastDay
                stringValue = Label.GetLabel("@General_LastDayOfNextWeek", provider)
            Case Enums.PredeterminedDate.QuarterLastDay
                stringValue = Label.GetLabel("@General_LastDayOfQuarter", provider)
            Case Enums.PredeterminedDate.YearLastDay
                stringValue = Label.GetLabel("@General_LastDayOfYear", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' AND and OR are translated through the provider. Any other row operator keeps the empty text
    ''' set at the start and returns it.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal operation As Enums.RowOperators) As String
        Dim stringValue As String = String.Empty
        Select Case operation
            Case RowOperators.AND
                stringValue = Label.GetLabel("@General_And", provider)
            Case RowOperators.OR
                stringValue = Label.GetLabel("@General_Or", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' Only Unchecked and Checked have cases; any other state keeps the empty starting text. The
    ''' aliases are the same ones the Setting items Unchecked and Checked return in
    ''' EnumValueToStringNew.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal state As CheckStates) As String
        Dim stringValue As String = String.Empty
        Select Case state
            Case CheckStates.Unchecked
                stringValue = Label.GetLabel("@General_Unchecked", provider)
            Case CheckStates.Checked
                stringValue = Label.GetLabel("@General_Checked", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' Both branches assign the text, so the empty starting value is always overwritten. The result
    ''' is the translation of either the true alias or the false alias.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal state As Boolean) As String
        Dim stringValue As String = String.Empty
        If state Then
            stringValue = Label.GetLabel("@General_True", provider)
        Else
            stringValue = Label.GetLabel("@General_FALSE", provider)
        End If

        Return stringValue
    End Function
    ''' <summary>
    ''' Translated without a provider. A field with no case returns its member name.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal [property] As Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As String
        ' Only four fields have cases here. isLocked, which the provider overload below
        ' translates, falls to Case Else in this overload and comes back as its member name
        ' "isLocked".
        Select Case [property]
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.caseTitle
                Return Label.GetLabel("@GartaNiaControl_FormTitle")
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.department
                Return Label.GetLabel("@General_Department")
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.conversationTopic
                Return Label.GetLabel("@General_Conversation")
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.taskassignedTo
                Return Label.GetLabel("@Task_AssignedTo")

            Case Else
                Return [property].ToString
        End Select
    End Function
    ''' <summary>
    ''' Translated through the provider. A field with no case returns its member name.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal [property] As Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As String
        ' Matches the overload above case for case, passes the provider to every lookup, and adds
        ' isLocked. Any other field returns its member name.
        Select Case [property]
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.caseTitle
                Return Label.GetLabel("@GartaNiaControl_FormTitle", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.department
                Return Label.GetLabel("@General_Department", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.conversationTopic
                Return Label.GetLabel("@General_Conversation", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.taskassignedTo
                Return Label.GetLabel("@Task_AssignedTo", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.isLocked
                Return Label.GetLabel("@filestatus_locked", provider)
            Case Else
                Return [property].ToString
        End Select
    End Function
    ''' <summary>
    ''' Texts for built-in fields as offered in the HTML editor. caseTitle maps to the document
    ''' title label here, not the form title label used by the other two overloads. Unlisted fields
    ''' return their member name.
    ''' </summary>
    Public Shared Function EnumValueToStringForHTMLEditor(ByVal provider As Model.Provider, ByVal gartaniaBuiltInField As Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As String
        ' Covers a different set of fields from the two overloads above. caseTitle is the one
        ' field all three share. Here department, conversationTopic, taskassignedTo and isLocked
        ' all fall to Case Else and return their names.
        Select Case gartaniaBuiltInField
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.recipientUserName
                Return Label.GetLabel("@DNWE_RecipientUserName", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.caseTitle
                Return Label.GetLabel("@Document_DocumentTitle", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.hasAttachment
                Return Label.GetLabel("@Property_HasAttachment", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.caseNumber
                Return Label.GetLabel("@Document_Number", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CaseURL
                Return Label.GetLabel("@DNWE_DocumentURL", provider)

            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.fileTitle
                Return Label.GetLabel("@File_FileTitle", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.fileNumber
                Return Label.GetLabel("@File_Number", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.fileLeader
                Return Label.GetLabel("@DNWE_FileResponsible", provider)

            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PortalTitle
                Return Label.GetLabel("@DNWE_PortalTitle", provider)
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PortalURL
                Return Label.GetLabel("@DNWE_PortalURL", provider)

            ' DocumentURL takes a different alias from CaseURL above, so the two fields can show
            ' different texts.
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentURL
                Return Label.GetLabel("@General_DNWEurl", provider)

            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.PortalDocumentURL
                Return Label.GetLabel("@DNWE_DocPathInPortal", provider)

            ' DocumentIsLockedName takes its own alias, separate from the isLocked alias used by
            ' the provider overload above.
            Case Model.MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentIsLockedName
                Return Label.GetLabel("@DNWE_DocumentEditedByName", provider)

            Case Else
                Return gartaniaBuiltInField.ToString
        End Select

    End Function
    ''' <summary>
    ''' A LabelAttribute on the table member takes precedence and is translated through the
    ''' provider. Without one, None gives "", and any other value is logged as a client exception
    ''' and also gives "".
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal tableId As Enums.TableId) As String
        ' TryGetAttribute fills labelAttribute through its first argument when it returns True.
        ' Starting it as Nothing means the variable is never read in the other branch.
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, tableId) Then
            Return Label.GetLabel(labelAttribute.LabelAlias, provider)
        Else
            ' Adding a LabelAttribute to a table member is enough to make it translate here. The
            ' Select below handles only members without one.
            Select Case tableId

                Case Enums.TableId.None
                    Return ""
                Case Else
                    ' The message carries both the member name and its number, so an undefined
                    ' value still shows which number was passed.
                    Dim message As String = String.Format("TableId {0}({1}) is not implemented LabelAttribute in EnumValueToString (tableId)", tableId.ToString, CInt(tableId).ToString)
                    ' The value is logged but not thrown, so the caller still gets "" and carries
                    ' on. For an undefined number such as 9999, ToString gives the digits, so the
                    ' message begins "TableId 9999(9999)".
                    LogException.MultipleLog(provider, "EnumValueToString", message, ExceptionType.Client, False, 3)
                    Return ""
            End Select
        End If
    End Function
    ''' <summary>
    ''' Same attribute lookup, translated by language id. Here there is no logging: unattributed
    ''' members other than None return their member name.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal tableId As Enums.TableId, ByVal languageId As Integer) As String
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, tableId) Then
            ' The language id goes straight to Label.GetLabel in place of a provider. The
            ' attribute lookup is the same as in the provider overload.
            Return Label.GetLabel(labelAttribute.LabelAlias, languageId)
        Else
            Select Case tableId
                Case Enums.TableId.None
                    Return ""
                Case Else
                    ' For a number with no named member, ToString gives the digits, so 9999
                    ' returns "9999" rather than an empty text.
                    Return tableId.ToString
            End Select
        End If
    End Function
    ''' <summary>
    ''' Returns full .NET type names, such as "System.Int32". An unlisted data type gives an empty
    ''' text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal propertyDataType As Enums.WorkflowPropertyDataTypes) As String
        ' The texts are fixed and independent of language. They are full names of core types, the
        ' form that Type.GetType accepts.
        Select Case propertyDataType
            Case Enums.WorkflowPropertyDataTypes.System_Boolean
                Return "System.Boolean"
            Case Enums.WorkflowPropertyDataTypes.System_DateTime
                Return "System.DateTime"
            Case Enums.WorkflowPropertyDataTypes.System_Double
                Return "System.Double"
            Case Enums.WorkflowPropertyDataTypes.System_Int32
                Return "System.Int32"
            Case Enums.WorkflowPropertyDataTypes.System_String
                Return "System.String"
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' Private helper that gives the source name for GetSyncSourceText. TelleRaCRM uses a
    ''' person-specific label only when tableId is Person, and the company label for every other
    ''' table. Several sources return fixed names that are never translated. Sources with no case
    ''' get the "other system" label, so the result is never empty.
    ''' </summary>
    Private Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal synchronizeSource As Enums.SynchronizeSource, ByVal tableId As Enums.TableId) As String
        Select Case synchronizeSource
            Case Enums.SynchronizeSource.AD
                Return Label.GetLabel("@CompanyDesign_ActiveDirectory", provider)
            ' This source is the one whose name depends on tableId. For Company, File, Group and
            ' User tables it gives the company label, so a file synchronized from this source
            ' shows the same source name as a company.
            Case Enums.SynchronizeSource.TelleRaCRM
                Select Case tableId
                    Case Enums.TableId.Person
                        Return Label.GetLabel("@PersonFormDesign_TelleraCrm", provider)
                    Case Else
                        Return Label.GetLabel("@CompanyDesign_TelleRaCRM", provider)
                End Select
            Case Enums.SynchronizeSource.Navision
                Return Label.GetLabel("@CompanyFormDesign_Navision", provider)
            Case Enums.SynchronizeSource.MSCrm
                Return Label.GetLabel("@companyformdesign_microsoftcrm", provider)
            Case Enums.SynchronizeSource.Access
                Return Label.GetLabel("@CompanyForm_Access", provider)
            Case Enums.SynchronizeSource.Maconomy
                Return Label.GetLabel("@Company_Maconomy", provider)
            Case Enums.SynchronizeSource.MSExchange
                Return Label.GetLabel("@Company_MSExchange", provider)
            Case Enums.SynchronizeSource.KMD_FAS
                Return Label.GetLabel("@Company_KMD-FAS", provider)
            Case Enums.SynchronizeSource.OIS
                ' The fixed names from here on are returned as they stand and stay the same in
                ' every language. GetSyncSourceText inserts them into a translated sentence, so
                ' only the sentence around them changes with the language.
                Return "OIS Data"
            Case Enums.SynchronizeSource.SonWin
                Return "SonWin"
            Case Enums.SynchronizeSource.Siteloom
                Return "Siteloom"
            Case Enums.SynchronizeSource.DocuLive
                Return "DocuLive"
            Case Enums.SynchronizeSource.Galop
                Return "Galop"
            ' Each numbered custom source has its own alias, so each can be given a different
            ' display name in the label table.
            Case Enums.SynchronizeSource.Custom1
                Return Label.GetLabel("@General_AnotherSystem", provider)
            Case Enums.SynchronizeSource.Custom2
                Return Label.GetLabel("@General_AnotherSystem2", provider)
            Case Enums.SynchronizeSource.Custom3
                Return Label.GetLabel("@General_AnotherSystem3", provider)
            Case Enums.SynchronizeSource.ScanNote
                Return "ScanNote"
            Case Enums.SynchronizeSource.Acadre
                Return "Acadre"
            Case Enums.SynchronizeSource.Xellent
                Return "Xellent"
            Case Enums.SynchronizeSource.GartaNiaWorkflow
                Return "GartaNia Workflow"
            Case Enums.SynchronizeSource.Axapta
                Return "Axapta"
            Case Enums.SynchronizeSource.SAP
                Return "SAP"
            Case Enums.SynchronizeSource.CVRDataBase
                Return "CVR"
            Case Enums.SynchronizeSource.CPRDataBase
                Return "CPR database"
            Case Enums.SynchronizeSource.OptagelseDK
                Return "Optagelse.dk"
            Case Enums.SynchronizeSource.Lectio
                Return "Lectio"
            Case Enums.SynchronizeSource.MapCentia
                Return "MapCentia"
            Case Enums.SynchronizeSource.EntraId
                Return "Entra ID"
            Case Else
                Return Label.GetLabel("@CompanyDesign_OtherSystem", provider)
        End Select
    End Function
    Public Shared Function GetSyncSourceText(ByVal provider As Model.Provider, ByVal synchronizeSource As Enums.SynchronizeSource, ByVal tableId As Enums.TableId) As String
        ' Holds the result for the path above None. The None path returns String.Empty directly
        ' without touching it.
        Dim synchronizeSourceText As String = String.Empty
        ' The test compares underlying numbers, so None and any value below it, such as a negative
        ' number, return the empty text at once without any label lookup.
        If synchronizeSource <= Enums.SynchronizeSource.None Then
            Return String.Empty
        Else
            ' tableId goes into the name lookup as well as into the Select below, so a Person
            ' record gets both the person-specific source name and the person sentence.
            Dim sourcName = EnumValueToString(provider, synchronizeSource, tableId)
            Select Case tableId
                Case TableId.File
                    synchronizeSourceText = Label.GetLabel("@File_SynchronizedFrom", provider, sourcName)
                Case TableId.Person
                    synchronizeSourceText = Label.GetLabel("@PersonFormDesign_PersonIsSyncronizedFrom", provider, sourcName)
                Case TableId.Company
                    synchronizeSourceText = Label.GetLabel("@CompanyDesign_CompanyIsSyncronizedFrom", provider, sourcName)
                Case TableId.Group
                    synchronizeSourceText = Label.GetLabel("@General_GroupSyncedFrom", provider, sourcName)
                Case TableId.User
                    synchronizeSourceText = Label.GetLabel("@General_UserSyncedFrom", provider, sourcName)
                ' Any other table, including None, reuses the file sentence rather than returning
                ' an empty text.
                Case Else
                    synchronizeSourceText = Label.GetLabel("@File_SynchronizedFrom", provider, sourcName)
            End Select

        End If
        Return synchronizeSourceText
    End Function
    ''' <summary>
    ''' An unlisted priority gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal addressPriority As Enums.AddressPriority) As String
        ' CompanyContact and ContactCompany use separate aliases, so the order of the two words
        ' comes from each label's text, not from this code.
        Select Case addressPriority
            Case AddressPriority.Company
                Return Label.GetLabel("@AddressBook_Company", provider)
            Case AddressPriority.CompanyContact
                Return Label.GetLabel("@General_CompanyAndContact", provider)
            Case AddressPriority.ContactCompany
                Return Label.GetLabel("@General_ContactAndCompany", provider)
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted address type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal addressType As Enums.AddressType) As String
        Select Case addressType
            Case AddressType.CompanyAddress
                ' CompanyAddress reuses @AddressBook_Company, the same alias as
                ' AddressPriority.Company above, so both show the same word.
                Return Label.GetLabel("@AddressBook_Company", provider)
            Case AddressType.ParentCompanyAddress
                Return Label.GetLabel("@AddressBook_ParentCompany", provider)
            Case AddressType.PersonAddress
                Return Label.GetLabel("@General_Person", provider)
            Case AddressType.PrimaryPersonAddress
                Return Label.GetLabel("@General_PrimaryPerson", provider)
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted text type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal type As Enums.Designer.FieldTextType) As String
        ' Each of the three text types has its own alias, translated through the provider.
        Select Case type
            Case Enums.Designer.FieldTextType.AliasBeforeName
                Return Label.GetLabel("@General_AliasBeforeName", provider)
            Case Enums.Designer.FieldTextType.NameBeforeAlias
                Return Label.GetLabel("@General_NameBeforeAlias", provider)
            Case Enums.Designer.FieldTextType.NoAlias_Only
                Return Label.GetLabel("@General_NoAliasInText", provider)
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' Translated through the provider. An unlisted entry type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal type As Enums.PermissionLogEntryType) As String
        Dim stringValue As String = String.Empty
        Select Case type
            Case Enums.PermissionLogEntryType.User
                stringValue = Label.GetLabel("@General_User", provider)
            Case Enums.PermissionLogEntryType.Group
                stringValue = Label.GetLabel("@General_Group", provider)
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' Translated without a provider. An unlisted query type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.RoleForItemSearchQueryType) As String
        ' Uses the same @General_User and @General_Group aliases as the permission log entry
        ' overload above, but translates without a provider.
        Dim stringValue As String = String.Empty
        Select Case type
            Case Enums.RoleForItemSearchQueryType.User
                stringValue = Label.GetLabel("@General_User")
            Case Enums.RoleForItemSearchQueryType.Group
                stringValue = Label.GetLabel("@General_Group")
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' An unlisted action gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.PermissionLogEntryActionType) As String
        ' Created uses @General_Created, the same alias as the agenda history Created action and
        ' the envelope Created status further down, so all three show the same word.
        Dim stringValue As String = String.Empty
        Select Case type
            Case Enums.PermissionLogEntryActionType.Allowed
                stringValue = Label.GetLabel("@General_Allowed")
            Case Enums.PermissionLogEntryActionType.Disallowed
                stringValue = Label.GetLabel("@General_Disallowed")
            Case Enums.PermissionLogEntryActionType.Deleted
                stringValue = Label.GetLabel("@general_Deleted")
            Case Enums.PermissionLogEntryActionType.Created
                stringValue = Label.GetLabel("@General_Created")
            Case Enums.PermissionLogEntryActionType.InheritanceActivated
                stringValue = Label.GetLabel("@InheritanceActivated")
            Case Enums.PermissionLogEntryActionType.InheritanceDeactivated
                stringValue = Label.GetLabel("@InheritanceDeactiveted")
        End Select
        Return stringValue
    End Function

    ''' <summary>
    ''' An unlisted handling type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.HandleContactsWithoutAddressType) As String
        ' Each of the three handling types translates its own alias without a provider. There is
        ' no Case Else, so the empty starting text covers every other value.
        Dim stringValue As String = String.Empty
        Select Case type
            Case Enums.HandleContactsWithoutAddressType.WarnOnInput
                stringValue = Label.GetLabel("@General_WarnOnInput")
            Case Enums.HandleContactsWithoutAddressType.AlwaysAllow
                stringValue = Label.GetLabel("@General_AlwaysAllow")
            Case Enums.HandleContactsWithoutAddressType.AlwaysDecline
                stringValue = Label.GetLabel("@General_AlwaysDecline")
        End Select
        Return stringValue
    End Function
    ''' <summary>
    ''' Display text for a field type, translated without a provider. Types with no branch return
    ''' their member name. StringToBaseFieldType reads these texts back as keys, so changing a label
    ''' alias here also changes which text finds the type.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.Designer.BaseFieldType) As String
        ' Uses an If chain rather than Select Case, with the same effect: the first equal branch
        ' returns and the rest are not tested. GroupSelector, Int64, UserGroupPicker and Span have
        ' no branch, so each would give its member name, but StringToBaseFieldType skips all four
        ' anyway.
        If type = Enums.Designer.BaseFieldType.CheckBox Then
            Return Label.GetLabel("@designer_checkbox")
        ElseIf type = Enums.Designer.BaseFieldType.ComboBox Then
            Return Label.GetLabel("@designer_combobox")
        ElseIf type = Enums.Designer.BaseFieldType.Date Then
            Return Label.GetLabel("@designer_date")
        ElseIf type = Enums.Designer.BaseFieldType.Double Then
            Return Label.GetLabel("@designer_double")
        ElseIf type = Enums.Designer.BaseFieldType.Integer Then
            Return Label.GetLabel("@designer_integer")
        ElseIf type = Enums.Designer.BaseFieldType.MultilineTextBox Then
            Return Label.GetLabel("@designer_multilinetextbox")
        ElseIf type = Enums.Designer.BaseFieldType.BuildInField Then
            Return Label.GetLabel("@Fieldtype_BuildInField")
        ElseIf type = Enums.Designer.BaseFieldType.PartPicker Then
            Return Label.GetLabel("@Partpicker_Partpicker")
        ElseIf type = Enums.Designer.BaseFieldType.RadioButton Then
            Return Label.GetLabel("@designer_radiobutton")
        ElseIf type = Enums.Designer.BaseFieldType.TextBox Then
            Return Label.GetLabel("@designer_textbox")
        ElseIf type = Enums.Designer.BaseFieldType.GroupPicker Then
            Return Label.GetLabel("@General_GroupPicker")
        ElseIf type = Enums.Designer.BaseFieldType.UserPicker Then
            Return Label.GetLabel("@designer_userpicker")
        ElseIf type = Enums.Designer.BaseFieldType.Link Then
            Return Label.GetLabel("@General_Link")
        ElseIf type = Enums.Designer.BaseFieldType.ContactList Then
            Return Label.GetLabel("@ContactList_ContactList")
        ElseIf type = Enums.Designer.BaseFieldType.ItemSelector Then
            Return Label.GetLabel("@ItemSelector_ItemSelector")
        ElseIf type = Enums.Designer.BaseFieldType.Grid Then
            Return Label.GetLabel("@Grid_Grid")
        ElseIf type = Enums.Designer.BaseFieldType.Calculation Then
            Return Label.GetLabel("@Designer_Formula")
        ElseIf type = Enums.Designer.BaseFieldType.ExternalLookUp Then
            Return Label.GetLabel("@General_ExternalLookup")
        ElseIf type = Enums.Designer.BaseFieldType.SuperGrid Then
            Return Label.GetLabel("@MF_SuperGrid")
        ElseIf type = Enums.Designer.BaseFieldType.NotSet Then
            ' @general_notsetvalue is also the alias that DocumentFlowResponseType.Unknown
            ' translates further down, so both show the same text.
            Return Label.GetLabel("@general_notsetvalue")
        ElseIf type = Enums.Designer.BaseFieldType.AirTicket Then
            Return Label.GetLabel("@General_AirOriginAndDestination")
        Else

            Return type.ToString
        End If
    End Function
    ''' <summary>
    ''' Returns the field type whose display text equals the given text. It returns Nothing when the
    ''' text is empty or unknown, or when it belongs to a type that is skipped below. This is the
    ''' reverse of EnumValueToString(BaseFieldType), so each key is whatever that method returned
    ''' when the table was filled. A type with no label case, such as RecurringDate, is found under
    ''' its member name "RecurringDate".
    ''' </summary>
    Public Shared Function StringToBaseFieldType(ByVal nameOfBaseFieldType As String) As Enums.Designer.BaseFieldType?
        ' The table is filled on the first call and refilled only when it is Nothing or empty.
        ' After that, texts are not re-read from Label.GetLabel, so a lookup matches the texts
        ' from the time of filling.
        If BaseFieldTypeNameEnumItemDict Is Nothing OrElse BaseFieldTypeNameEnumItemDict.Count = 0 Then
            ' A new dictionary replaces the old reference before filling begins. A later call
            ' refills only when the table is Nothing or empty, so the first completed fill decides
            ' every key from then on.
            BaseFieldTypeNameEnumItemDict = New Dictionary(Of String, Enums.Designer.BaseFieldType)
            ' Enum.GetValues returns an untyped Array. Assigning it to a typed array relies on an
            ' implicit narrowing conversion, which Visual Basic allows only with Option Strict
            ' Off.
            Dim arrayOfBaseFieldType As Enums.Designer.BaseFieldType() = System.Enum.GetValues(GetType(Enums.Designer.BaseFieldType))
            If arrayOfBaseFieldType IsNot Nothing OrElse arrayOfBaseFieldType.Count > 0 Then
                ' Each member passes the NotSet test and the skip list before it is turned into
                ' text, so Label.GetLabel is never called for a skipped member while the table is
                ' filled.
                For Each baseFieldType As Enums.Designer.BaseFieldType In arrayOfBaseFieldType
                    ' NotSet is never a lookup target, so its text maps back to no type.
                    If baseFieldType = Enums.Designer.BaseFieldType.NotSet Then
                        Continue For
                    End If
                    ' Visual Basic Case blocks never fall through. An empty Case does nothing, and
                    ' the loop goes on to add that type below. Only GroupSelector, Int64,
                    ' UserGroupPicker and Span reach Continue For and stay out of the table. Every
                    ' empty Case line and Case Else leads to the add.
                    Select Case baseFieldType
                        Case Enums.Designer.BaseFieldType.Calculation
                        Case Enums.Designer.BaseFieldType.CheckBox
                        Case Enums.Designer.BaseFieldType.ComboBox
                        Case Enums.Designer.BaseFieldType.ContactList
                        Case Enums.Designer.BaseFieldType.Date
                        Case Enums.Designer.BaseFieldType.Double
                        Case Enums.Designer.BaseFieldType.ExternalLookUp
                        Case Enums.Designer.BaseFieldType.Grid
                        Case Enums.Designer.BaseFieldType.GroupPicker
                        Case Enums.Designer.BaseFieldType.GroupSelector
                            Continue For
                        Case Enums.Designer.BaseFieldType.Int64
                            Continue For
                        Case Enums.Designer.BaseFieldType.Integer
                        Case Enums.Designer.BaseFieldType.ItemSelector
                        Case Enums.Designer.BaseFieldType.Link
                        Case Enums.Designer.BaseFieldType.MultilineTextBox
                        Case Enums.Designer.BaseFieldType.PartPicker
                        Case Enums.Designer.BaseFieldType.UserGroupPicker
                            Continue For
                        Case Enums.Designer.BaseFieldType.BuildInField
                        Case Enums.Designer.BaseFieldType.RadioButton
                        Case Enums.Designer.BaseFieldType.TextBox
                        Case Enums.Designer.BaseFieldType.UserPicker
                        Case Enums.Designer.BaseFieldType.SuperGrid
                        Case Enums.Designer.BaseFieldType.Span
                            Continue For
                        Case Enums.Designer.BaseFieldType.RecurringDate
                        Case Enums.Designer.BaseFieldType.AirTicket
                        Case Else
                    End Select
                    ' This calls the provider-less BaseFieldType overload. The keys are therefore
                    ' in whatever language Label.GetLabel gives without a provider at the moment
                    ' the table is filled.
                    Dim nameBaseFieldType As String = EnumValueToString(baseFieldType)
                    ' Empty texts are not added. When two types give the same text, the first one
                    ' in enum order keeps the key, and the later type cannot be found by text.
                    If String.IsNullOrEmpty(nameBaseFieldType) = False AndAlso BaseFieldTypeNameEnumItemDict.ContainsKey(nameBaseFieldType) = False Then
                        BaseFieldTypeNameEnumItemDict.Add(nameBaseFieldType, baseFieldType)
                    End If

                Next
            End If
        End If
        ' Nothing and "" both return Nothing without touching the table.
        If String.IsNullOrEmpty(nameOfBaseFieldType) Then
            Return Nothing
        Else
            ' Leading and trailing white space is removed first, so a text padded with spaces
            ' finds the same entry as the bare text. After that the match is exact and
            ' case-sensitive, because the dictionary uses the default string comparer.
            If nameOfBaseFieldType <> nameOfBaseFieldType.Trim Then
                nameOfBaseFieldType = nameOfBaseFieldType.Trim
            End If
            ' Example: if the table holds "Text box" for TextBox, then "  Text box " is trimmed
            ' and found, while "text box" misses and Nothing is returned.
            If BaseFieldTypeNameEnumItemDict.ContainsKey(nameOfBaseFieldType) Then
                Return BaseFieldTypeNameEnumItemDict(nameOfBaseFieldType)
            Else
                Return Nothing
            End If

        End If
    End Function
    ''' <summary>
    ''' isDefined is set to True on entry and to False only when no case matches. In that case the
    ''' member name is returned instead of an alias. Callers that omit the argument get no such
    ''' signal.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.HotKeys.HotKey.HotKeyAction, Optional ByRef isDefined As Boolean = True) As String
        ' The ByRef flag is reset at the start of every call, so a caller reusing one variable
        ' sees the result of the latest call only.
        isDefined = True
        Select Case enumValue
            Case Model.HotKeys.HotKey.HotKeyAction.Unknown
                ' Unknown is a listed case and returns the none alias, so isDefined stays True for
                ' it. Only values with no case at all set it to False.
                Return "@custom_none"

            Case Model.HotKeys.HotKey.HotKeyAction.CloseCurrentWindow
                Return "@General_CloseCurrentWindow"
            Case Model.HotKeys.HotKey.HotKeyAction.ShowHideRibbonBar
                Return "@General_ShowHideRibbonBar"
            Case Model.HotKeys.HotKey.HotKeyAction.ReloadCurrentWindow
                Return "@General_ReloadCurrentWindow"

            Case Model.HotKeys.HotKey.HotKeyAction.QuickSearch
                Return "@Search_QuickSearch"
            Case Model.HotKeys.HotKey.HotKeyAction.SearchFromHere
                Return "@Search_FromHere"
            Case Model.HotKeys.HotKey.HotKeyAction.QuickSearchFromHere
                Return "@Search_QuickFromHere"
            Case Model.HotKeys.HotKey.HotKeyAction.Copy
                Return "@General_Copy"
            Case Model.HotKeys.HotKey.HotKeyAction.Paste
                Return "@General_Paste"
            Case Model.HotKeys.HotKey.HotKeyAction.Cut
                Return "@General_Cut"
            Case Model.HotKeys.HotKey.HotKeyAction.Rename
                Return "@General_Rename"
            ' ShowProperties, and OpenDocumentInReadOnlyMode below, return the same aliases as the
            ' Setting items Properties and ShowDocument in EnumValueToStringNew. A shortcut and a
            ' setting for the same action therefore read alike.
            Case Model.HotKeys.HotKey.HotKeyAction.ShowProperties
                Return "@General_Properties"
            Case Model.HotKeys.HotKey.HotKeyAction.OpenDocumentInReadOnlyMode
                Return "@Document_ShowDocument"

            Case Model.HotKeys.HotKey.HotKeyAction.PrintDocument
                Return "@General_PrintDocument"

            Case Model.HotKeys.HotKey.HotKeyAction.ViewLog
                Return "@Log_ViewLog"

            Case Model.HotKeys.HotKey.HotKeyAction.AddNewItem
                Return "@General_AddNewItem"
            Case Model.HotKeys.HotKey.HotKeyAction.EditSelectedItem
                Return "@General_EditSelectedItem"
            Case Model.HotKeys.HotKey.HotKeyAction.Delete
                Return "@General_DeleteSelectedItem"

            Case Model.HotKeys.HotKey.HotKeyAction.MoveSelectedItemUp
                Return "@General_MoveSelectedItemUp"
            Case Model.HotKeys.HotKey.HotKeyAction.MoveSelectedItemDown
                Return "@General_MoveSelectedItemDown"
            Case Model.HotKeys.HotKey.HotKeyAction.AddNewProjectView
                Return "@General_AddNewFileView"
            Case Model.HotKeys.HotKey.HotKeyAction.AddNewDocumentView
                Return "@General_AddNewDocView"
            Case Model.HotKeys.HotKey.HotKeyAction.ReloadSelectedSQLView
                Return "@General_ReloadSelectedSQLView"
            Case Model.HotKeys.HotKey.HotKeyAction.AddSelectedItemToClipborard
                Return "@General_AddSelectedItemToClipboard"
            Case Model.HotKeys.HotKey.HotKeyAction.GoToClipboard
                Return "@General_GoToClipboard"

            Case Model.HotKeys.HotKey.HotKeyAction.CreateDocumentFromTemplate
                Return "@Document_CreateFromTemplate"

            Case Model.HotKeys.HotKey.HotKeyAction.UploadDocument
                Return "@Document_UploadDocument"

            Case Model.HotKeys.HotKey.HotKeyAction.CreateLetterMergeDocument
                Return "@General_LetterMergeDocument"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateDocumentShortcut
                Return "@Document_NewShortCut"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateShortcutToExternalDocument
                Return "@ContextMenu_ExternalDocumentLink"

            Case Model.HotKeys.HotKey.HotKeyAction.CreateFile
                Return "@File_New"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateFileShortcut
                Return "@File_NewShortCut"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateFolder
                Return "@File_NewFolder"
            ' Some cases write HotKeys without the Model prefix. With Model imported at the top,
            ' both forms name the same enum.
            Case HotKeys.HotKey.HotKeyAction.CreateEmailFolder
                Return "@emailfolder_new"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateFormFolder
                Return "@General_NewFormFolder"

            Case Model.HotKeys.HotKey.HotKeyAction.ShowHelp
                Return "@General_ShowHelp"
            Case Model.HotKeys.HotKey.HotKeyAction.GoToStartUpPage
                Return "@General_GoToStartupPage"

            Case Model.HotKeys.HotKey.HotKeyAction.CreateNewInstanceGartaNia
                Return "@General_OpenNewInstance"

            ' Both members of each pair share one alias, so the shown text does not tell them
            ' apart.
            Case Model.HotKeys.HotKey.HotKeyAction.CreateNewNote, Model.HotKeys.HotKey.HotKeyAction.CreateNewNote1
                Return "@Note_CreateNote"

            Case Model.HotKeys.HotKey.HotKeyAction.ShowNotes, Model.HotKeys.HotKey.HotKeyAction.ShowNotes1
                Return "@Notes_ListOfNotes"

            Case Model.HotKeys.HotKey.HotKeyAction.CreateNewTaskForObject
                Return "@General_CreateNewTaskForFileOrDocument"
            Case Model.HotKeys.HotKey.HotKeyAction.AddSelectedItemToFavouriteFolder
                Return "@General_AddItemToFavFolder"
            Case Model.HotKeys.HotKey.HotKeyAction.CreateDocumentRegistration
                Return "@General_CreateDocumentRegistration"
            Case Model.HotKeys.HotKey.HotKeyAction.CollapseFolders
                Return "@General_CollapseAllToRoot"
            Case Model.HotKeys.HotKey.HotKeyAction.EmailUsingTemplate
                Return "@General_EmailUsingEmailTemplate"
            Case Model.HotKeys.HotKey.HotKeyAction.OpenDocumentDraftVersionInReadOnlyMode
                ' Returns the same alias as the Setting item ShowDocument_DraftVersion in
                ' EnumValueToStringNew.
                Return "@General_ShowDraftVersion"

            Case Model.HotKeys.HotKey.HotKeyAction.CopyToWindowsClipboard
                Return "@General_WindowsClipboard"

            Case Model.HotKeys.HotKey.HotKeyAction.EditWebSpace
                Return "@DNWE_ManageWebSpace"
            Case HotKeys.HotKey.HotKeyAction.CreateMedia
                Return "@General_Importmedia"
            Case HotKeys.HotKey.HotKeyAction.CreateMediaFolder
                Return "@General_NewMediaFolder"
            Case HotKeys.HotKey.HotKeyAction.CreateEmail
                Return "@General_NewEmail"
            Case HotKeys.HotKey.HotKeyAction.RemoveDocumentFromClipboard
                Return "@General_RemoveFromClipboard"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToFile
                Return "@SendShortcutPC"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToDesktop
                Return "@General_SendShortcutToDesktop"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToEMail
                Return "@General_SendShortcutToEmail"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToEmail_Template
                Return "@General_SendshortcutToEmailTemplate"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToWindowsClipboard
                Return "@General_SendShortcutToClipboard"
            Case HotKeys.HotKey.HotKeyAction.SendShortcutToCopyURLToClipboard
                Return "@General_SendShortcutCopyClipbpard"
            Case HotKeys.HotKey.HotKeyAction.SendDocumentToFile
                Return "@SendDocumentPC"
            Case HotKeys.HotKey.HotKeyAction.SendDocumentToDesktop
                Return "@General_SendDocumentToDesktop"
            Case HotKeys.HotKey.HotKeyAction.SendDocumentToEMail
                Return "@General_SendDocumentToEmail"
            Case HotKeys.HotKey.HotKeyAction.SendDocumentCreateLinkToDocument
                Return "@Document_CreateLink"
            ' Returns the same alias as EmailUsingTemplate above, so the two actions show
            ' identical text.
            Case HotKeys.HotKey.HotKeyAction.SendDocumentEmailUsingTemplate
                Return "@General_EmailUsingEmailTemplate"
            Case HotKeys.HotKey.HotKeyAction.SendDocumentToContactByEMail
                Return "@General_SendDocumentToContact"
            Case HotKeys.HotKey.HotKeyAction.SendAsPDFToFile
                Return "@SendAsPDFPC"
            Case HotKeys.HotKey.HotKeyAction.SendAsPDFToDesktop
                Return "@General_SendAsPDFToDesktop"
            Case HotKeys.HotKey.HotKeyAction.SendAsPDFToEMail
                Return "@General_SendAsPDFToEmail"
            Case HotKeys.HotKey.HotKeyAction.SendAsPDFToWindowsClipboard
                Return "@General_SendAsPDFToWinClipboard"
            Case HotKeys.HotKey.HotKeyAction.SendAsPDFToContactByEMail
                Return "@General_SendAsPDFToContact"
            Case HotKeys.HotKey.HotKeyAction.ExternalPublishSitePublishDocument
                Return "@Document_Publish"
            Case HotKeys.HotKey.HotKeyAction.ExternalPublishSiteRePublishDocument
                Return "@ExternalPublish_RepublishDocument"
            Case HotKeys.HotKey.HotKeyAction.ExternalPublishSiteUnPublishDocument
                Return "@General_UnpublishDocument"

            Case HotKeys.HotKey.HotKeyAction.CreateAgendaFolder
                Return "@Agenda_CreateFolder"
            Case HotKeys.HotKey.HotKeyAction.CreateAgendaItem
                Return "@Agenda_CreateItem"
            Case HotKeys.HotKey.HotKeyAction.RestoreDeleted
                Return "@General_RestoreDeleted"
            Case HotKeys.HotKey.HotKeyAction.CopyItemNumberToClipboard
                Return "@EnumValueToLabel_CopyActiveItemToClipboard"
            Case Else
                ' The flag is set before the Return, so it is already False when the caller reads
                ' it. The member name returned is plain text, not an alias, and will not
                ' translate.
                isDefined = False
                Return enumValue.ToString
        End Select
    End Function
    ''' <summary>
    ''' Returns translated text. Any other directory type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.HomeDirectoryType) As String
        ' Translates directly with no provider. The third case reuses the company design alias
        ' that the sync source overload translates for its first listed source, so both show the
        ' same name.
        Select Case type
            Case homeDirectoryType.GlobalSetting
                Return Label.GetLabel("@General_GlobalSetting")
            Case homeDirectoryType.Fixed
                Return Label.GetLabel("@General_Fixed")
            Case homeDirectoryType.ActiveDirectory
                Return Label.GetLabel("@CompanyDesign_ActiveDirectory")
        End Select
    End Function
    ''' <summary>
    ''' Returns aliases. An unlisted operand type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Model.MetaForms.Condition.OperandType) As String
        ' Returns aliases for the caller to translate. The Operations overload, by contrast,
        ' translates its word operators straight away.
        Select Case type
            Case Model.MetaForms.Condition.OperandType.Equal
                Return "@metaforms_equal"
            Case Model.MetaForms.Condition.OperandType.Less
                Return "@metaforms_lessthan"
            Case Model.MetaForms.Condition.OperandType.LessEqual
                Return "@metaforms_lessthanorequal"
            Case Model.MetaForms.Condition.OperandType.More
                Return "@metaforms_morethan"
            Case Model.MetaForms.Condition.OperandType.MoreEqaul
                Return "@metaforms_morethanorequal"
            Case Model.MetaForms.Condition.OperandType.NotEqual
                Return "@metaforms_notequal"
        End Select
    End Function


    ''' <summary>
    ''' An unlisted value type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As Enums.WorkFlow.ValueType) As String
        ' Each value type translates its own workflow alias without a provider. The manager
        ' variants have aliases separate from the plain ones.
        Select Case type
            Case Enums.WorkFlow.ValueType.HardcodeUserFromDB
                Return Label.GetLabel("@Workflow_HardcodedUserFromDB")

            Case Enums.WorkFlow.ValueType.HardCodeUserManager
                Return Label.GetLabel("@Workflow_HardcodedUserManager")
            Case Enums.WorkFlow.ValueType.MetaFormUserPickerValue
                Return Label.GetLabel("@Workflow_MetaformUserPickerValue")
            Case Enums.WorkFlow.ValueType.MetaFormUserPickerManager
                Return Label.GetLabel("@Workflow_MataformUserPickerValueManager")
            Case Enums.WorkFlow.ValueType.Property
                Return Label.GetLabel("@Workflow_Property")
            Case Enums.WorkFlow.ValueType.PropertyManager
                Return Label.GetLabel("@Workflow_PropertyManager")
        End Select
    End Function
    ''' <summary>
    ''' Translates an error code through the LabelAttribute on its member. A ParamArray called with
    ''' no extra arguments receives an empty array, not Nothing. So the first branch below is taken
    ''' only when Nothing is passed explicitly.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal type As ErrorCode, ByVal ParamArray args() As String) As String
        Dim labelAttribute As LabelAttribute = Nothing
        ' The attribute lookup is the same for every code. Only whether args was given as an array
        ' or as Nothing changes which GetLabel call runs.
        If AttributeMethods.TryGetAttribute(labelAttribute, type) Then
            If args Is Nothing Then
                Return Label.GetLabel(labelAttribute.LabelAlias)
            Else
                ' With no extra arguments this branch still runs with an empty array, and the
                ' alias and array go to Label.GetLabel together.
                Return Label.GetLabel(labelAttribute.LabelAlias, args)
            End If
        Else
            ' A code with no attribute yields this fixed English text, not an alias and not an
            ' exception.
            Return "No label assigned"
        End If
    End Function
    ''' <summary>
    ''' A member with no LabelAttribute throws NotImplementedException, unlike the ErrorCode
    ''' overload, which returns a fixed text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal attachmentType As Enums.AttachmentType) As String
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, attachmentType) Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            ' ToString gives the member name, or the digits for an undefined number, so the
            ' message shows which value lacks an attribute.
            Throw New NotImplementedException(String.Format("Missing Label attribute for AttachmentType {0}", attachmentType.ToString))
        End If
    End Function
    ''' <summary>
    ''' An unlisted archiving action gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal action As Enums.ArchivingActions) As String
        If action = ArchivingActions.DoNotArchive Then
            Return Label.GetLabel("@General_DoNotArchive")
        ElseIf action = ArchivingActions.InheritFromParent Then
            Return Label.GetLabel("@General_InheritedFromParent")
        ElseIf action = ArchivingActions.Archive Then
            Return Label.GetLabel("@General_Archive")
        Else
            Return String.Empty

        End If
    End Function
    ''' <summary>
    ''' Any value other than the two directions gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal action As System.ComponentModel.ListSortDirection) As String
        ' ListSortDirection has just Ascending and Descending, so the Else branch runs only for a
        ' number cast to the enum that matches neither.
        If action = ComponentModel.ListSortDirection.Ascending Then
            Return Label.GetLabel("@EnumValueToLabel_Ascending")
        ElseIf action = ComponentModel.ListSortDirection.Descending Then
            Return Label.GetLabel("@EnumValueToLabel_Descending")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' An unlisted delivery type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal deliveryType As Enums.DeliveryType) As String
        Select Case deliveryType
            Case DeliveryType.NotRelevant
                Return Label.GetLabel("@General_NotRelevant")
            Case DeliveryType.Paper
                Return Label.GetLabel("@General_PaperDocument")
            Case DeliveryType.PartiallyDigital
                Return Label.GetLabel("@General_PartiallyDigitalDocument")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' An unlisted period status yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal periodStatus As Model.Archiving.PeriodStatus) As String
        ' Sent translates @General_Sent, the same alias as the signer status Sent further down, so
        ' both show the same word.
        Select Case periodStatus
            Case model.Archiving.PeriodStatus.New
                Return Label.GetLabel("@general_new")
            Case model.Archiving.PeriodStatus.Activated
                Return Label.GetLabel("@General_Activated")
            Case model.Archiving.PeriodStatus.Queued
                Return Label.GetLabel("@General_Queued")
            Case model.Archiving.PeriodStatus.Sent
                Return Label.GetLabel("@General_Sent")
            Case model.Archiving.PeriodStatus.Validated
                Return Label.GetLabel("@scan_labelvalidated")
            Case model.Archiving.PeriodStatus.Approved
                Return Label.GetLabel("@General_Approved")
        End Select
    End Function
    ''' <summary>
    ''' An unlisted retention period yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal saveLogForDays As Model.Setting.SaveLogForDays) As String
        ' Always translates @General_Always. The Setting item Always returns the same alias and
        ' the note modification overload translates it, so all three show the same word.
        Select Case saveLogForDays
            Case model.Setting.SaveLogForDays.OneMonth
                Return Label.GetLabel("@General_OneMonth")
            Case model.Setting.SaveLogForDays.ThreeMonths
                Return Label.GetLabel("@General_ThreeMonths")
            Case model.Setting.SaveLogForDays.SixMonths
                Return Label.GetLabel("@General_SixMonths")
            Case model.Setting.SaveLogForDays.OneYear
                Return Label.GetLabel("@General_OneYear")
            Case model.Setting.SaveLogForDays.TwoYears
                Return Label.GetLabel("@General_TwoYears")
            Case model.Setting.SaveLogForDays.ThreeYears
                Return Label.GetLabel("@General_ThreeYears")
            Case model.Setting.SaveLogForDays.FourYears
                Return Label.GetLabel("@General_FourYears")
            Case model.Setting.SaveLogForDays.FiveYears
                Return Label.GetLabel("@General_FiveYears")
            Case model.Setting.SaveLogForDays.Always
                Return Label.GetLabel("@General_Always")
        End Select
    End Function

    ''' <summary>
    ''' An unlisted part type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal partType As Model.MicrosoftOfficeProperty.PartType) As String
        Select Case partType
            Case model.MicrosoftOfficeProperty.PartType.All
                Return Label.GetLabel("@general_all")
            Case model.MicrosoftOfficeProperty.PartType.Contacts
                Return Label.GetLabel("@addressbook_contacts")
            Case model.MicrosoftOfficeProperty.PartType.Groups
                Return Label.GetLabel("@general_groups")
            Case model.MicrosoftOfficeProperty.PartType.Users
                Return Label.GetLabel("@users_users")
        End Select
    End Function

    ''' <summary>
    ''' An unlisted criterion yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal criteria As Model.DocumentBox.CaseArchiveMapping.CriteriaEnum) As String
        Select Case criteria
            Case model.DocumentBox.CaseArchiveMapping.CriteriaEnum.Identity
                Return Label.GetLabel("@Property_CaseAndContactIdentityEqual")
            Case model.DocumentBox.CaseArchiveMapping.CriteriaEnum.Number
                Return Label.GetLabel("@Property_CaseNumberEqualCPROrCVR")
        End Select
    End Function
    ''' <summary>
    ''' Get label from Label.LabelAlias of MemberInfo (enumValue).ToString
    ''' </summary>
    <System.Obsolete("This method is obsolete. Avoide use GopaProvider. Please use version with provider arg")>
    Public Shared Function EnumValueToString(ByVal enumValue) As String
        ' enumValue has no declared type, so any object can be passed. A value whose type is not
        ' an enum makes Enum.GetName throw ArgumentException, and Nothing fails earlier at
        ' GetType.
        Dim labelAlias1 As String = System.Enum.GetName(enumValue.GetType, enumValue)
        ' Attribute.GetCustomAttribute returns Nothing when the member carries no LabelAttribute.
        ' The member name is then returned instead of a translated text.
        Dim labelAttribute As LabelAttribute = Attribute.GetCustomAttribute(enumValue.GetType.GetField(labelAlias1), GetType(Global.GartaNia.LabelAttribute))
        If labelAttribute IsNot Nothing Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            ' The Abstract node type gives an empty text rather than its member name.
            If TypeOf enumValue Is NodeType AndAlso CType(enumValue, NodeType) = NodeType.Abstract Then
                Return String.Empty
            Else
                Return labelAlias1
            End If

        End If
    End Function
    ''' <summary>
    ''' Get label from Label.LabelAlias of MemberInfo (enumValue).ToString
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal enumValue As Object) As String
        ' Follows the same rules as the overload above. A value with no named member makes GetName
        ' return Nothing, and GetField then throws. A member with no LabelAttribute gives its
        ' name, except NodeType.Abstract, which gives an empty text.
        Dim labelAlias As String = System.Enum.GetName(enumValue.GetType, enumValue)
        Dim labelAttribute As LabelAttribute = Attribute.GetCustomAttribute(enumValue.GetType.GetField(labelAlias), GetType(Global.GartaNia.LabelAttribute))
        If labelAttribute IsNot Nothing Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            If TypeOf enumValue Is NodeType AndAlso CType(enumValue, NodeType) = NodeType.Abstract Then
                Return String.Empty
            Else
                Return labelAlias
            End If

        End If
    End Function
    ''' <summary>
    ''' An unlisted notification type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal emailNotification As Enums.AgendaMemberEmailNotification) As String
        Select Case emailNotification
            Case AgendaMemberEmailNotification.None
                Return Label.GetLabel("@custom_none")
            Case AgendaMemberEmailNotification.AgendaItem
                Return Label.GetLabel("@Agenda_Label")
            Case AgendaMemberEmailNotification.AgendaItemAndMinutes
                ' Joins the two translated texts with "+" and no spaces. If the labels read
                ' "Agenda" and "Minutes", the result is "Agenda+Minutes".
                Return String.Format("{0}{1}{2}", Label.GetLabel("@Agenda_Label"), "+", Label.GetLabel("@agenda_minutes"))
        End Select
    End Function
    ''' <summary>
    ''' Any sign method other than None and Password yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal signMethod As Enums.DocumentFlowSignMethod) As String
        ' None translates @custom_none, the same alias used by the None members of the file
        ' status, document status and document direction overloads.
        Select Case signMethod
            Case Enums.DocumentFlowSignMethod.None
                Return Label.GetLabel("@custom_none")
            Case Enums.DocumentFlowSignMethod.Password
                Return Label.GetLabel("@AD_Password")
        End Select
    End Function
    ''' <summary>
    ''' An unlisted response type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal responseType As Enums.DocumentFlowResponseType) As String
        ' PositiveStopFlow and NegativeStopFlow have their own workflow aliases rather than
        ' combining the positive or negative word with a second label.
        Select Case responseType
            Case Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType.Unknown
                Return Label.GetLabel("@general_notsetvalue")
            Case Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType.Positive
                Return Label.GetLabel("@General_Positive")
            Case Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType.PositiveStopFlow
                Return Label.GetLabel("@Workflow_PositiveAndStopWorkflow")
            Case Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType.Negative
                Return Label.GetLabel("@General_Negative")
            Case Global.GartaNia.Fundamentals.Enums.DocumentFlowResponseType.NegativeStopFlow
                Return Label.GetLabel("@Workflow_NegativeAndStopWorkflow")
        End Select
    End Function
    ''' <summary>
    ''' Any mode other than Grid and Sheet yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal mode As Enums.Designer.SuperGrid.Mode) As String
        ' Grid translates @Grid_Grid, which BaseFieldType.Grid also uses, so a grid field type and
        ' the grid mode show the same word.
        Select Case mode
            Case Fundamentals.Enums.Designer.SuperGrid.Mode.Grid
                Return Label.GetLabel("@Grid_Grid")
            Case Fundamentals.Enums.Designer.SuperGrid.Mode.Sheet
                Return Label.GetLabel("@MF_Sheet")
        End Select
    End Function
    ''' <summary>
    ''' An unlisted file status yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal fileStatusNativeStatus As Enums.FileStatusNativeStatus) As String
        ' The four listed statuses translate without a provider. Closed here uses @general_closed,
        ' while PublicAccess.Closed further down uses @General_Closed.
        Select Case fileStatusNativeStatus
            Case FileStatusNativeStatus.None
                Return Label.GetLabel("@custom_none")
            Case FileStatusNativeStatus.Active
                Return Label.GetLabel("@general_active")
            Case FileStatusNativeStatus.Passive
                Return Label.GetLabel("@General_Passive")
            Case FileStatusNativeStatus.Closed
                Return Label.GetLabel("@general_closed")
        End Select
    End Function
    ''' <summary>
    ''' Any status other than the two listed yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal documentStatusNativeStatus As Enums.DocumentStatusNativeStatus) As String
        Select Case documentStatusNativeStatus
            Case DocumentStatusNativeStatus.None
                Return Label.GetLabel("@custom_none")
            Case DocumentStatusNativeStatus.Locked_Journalized
                Return Label.GetLabel("@General_LockedJournalized")
        End Select
    End Function

    ''' <summary>
    ''' Any location other than the two listed yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal createLocation As Enums.AppointmentCreateLocation) As String
        Select Case createLocation
            Case Fundamentals.Enums.AppointmentCreateLocation.LocalCalendar
                Return Label.GetLabel("@General_Local")
            Case Fundamentals.Enums.AppointmentCreateLocation.ExchangeServer
                Return Label.GetLabel("@General_ExchangeServer")
        End Select
    End Function


    ''' <summary>
    ''' An unlisted button position yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal buttonPosition As Enums.Designer.DateTimePicker.ButtonPosition) As String
        Select Case buttonPosition
            Case Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition.UnderLine
                Return Label.GetLabel("@General_UnderLine")
            Case Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition.AboveLine
                Return Label.GetLabel("@General_AboveLine")
            Case Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition.InLine
                Return Label.GetLabel("@General_InLine")
        End Select
    End Function


    ''' <summary>
    ''' Uses the LabelAttribute alias when present, and the member name otherwise.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.Designer.Localization.LocalizationTypes) As String
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            Return enumValue.ToString
        End If
    End Function
    ''' <summary>
    ''' Same attribute-or-name rule as the localization type overload: a member with a
    ''' LabelAttribute is translated without a provider, and any other member gives its name. A new
    ''' member without an attribute therefore shows its raw name.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.Designer.MirrorExistingField.SourceParentField) As String
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            Return enumValue.ToString
        End If
    End Function

    ''' <summary>
    ''' GeometryTypes follows the same rule; a missing attribute gives the member name rather than
    ''' an exception or an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.Designer.Localization.GeometryTypes) As String
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) Then
            Return Label.GetLabel(labelAttribute.LabelAlias)
        Else
            Return enumValue.ToString
        End If
    End Function
    ''' <summary>
    ''' Unlisted directions fall back to the none label, so None and unknown values look the same.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.DocumentDirection) As String
        ' Working_document uses the same alias as the Setting item Working_document in
        ' EnumValueToStringNew. The other directions use General aliases.
        Select Case enumValue
            Case Enums.DocumentDirection.None
                Return Label.GetLabel("@custom_none")
            Case Enums.DocumentDirection.Ingoing
                Return Label.GetLabel("@General_Ingoing")
            Case Enums.DocumentDirection.Outgoing
                Return Label.GetLabel("@General_Outgoing")
            Case Enums.DocumentDirection.Internal
                Return Label.GetLabel("@General_Internal")
            Case Enums.DocumentDirection.Working_document
                Return Label.GetLabel("@EnumValueToLabel_WorkingDocument")
            Case Else
                Return Label.GetLabel("@custom_none")
        End Select
    End Function

    ''' <summary>
    ''' An unlisted lock suggestion gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.DocumentDirectionLockSuggestion) As String
        Select Case enumValue
            Case DocumentDirectionLockSuggestion.NoLock
                Return Label.GetLabel("@EnumValueToLabel_LockCheckboxNotShown")
            Case DocumentDirectionLockSuggestion.NotRecommendedLock
                Return Label.GetLabel("@EnumValueToLabel_LockUnmarkedByDefault")
            Case DocumentDirectionLockSuggestion.RecommendedLock
                Return Label.GetLabel("@EnumValueToLabel_LockMarkedByDefault")
            Case DocumentDirectionLockSuggestion.ForcedLock
                Return Label.GetLabel("@EnumValueToLabel_ForcedDocLock")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' An unlisted check-in suggestion gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.DocumentDirectionCheckinSuggestion) As String
        Select Case enumValue
            Case DocumentDirectionCheckinSuggestion.RecommendedDraft
                Return Label.GetLabel("@EnumValueToLabel_DraftDocCheckIn")
            Case DocumentDirectionCheckinSuggestion.RecommendedPublish
                Return Label.GetLabel("@EnumValueToLabel_PublishedDocCheckIn")
            Case DocumentDirectionCheckinSuggestion.ForcedDraft
                Return Label.GetLabel("@EnumValueToLabel_ForcedDraftCheckIn")
            Case DocumentDirectionCheckinSuggestion.ForcedPublish
                Return Label.GetLabel("@EnumValueToLabel_ForcedPublishDocCheckIn")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Any public access value other than the four listed gives an empty text. AgendaLockedType
    ''' further down has members with the same names, IsOpen and Closed, but translates Agenda
    ''' aliases instead of these General ones.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.PublicAccess) As String
        Select Case enumValue
            Case PublicAccess.AsParentObject
                Return Label.GetLabel("@General_AsParentObject")
            Case PublicAccess.IsOpen
                Return Label.GetLabel("@General_IsOpen")
            Case PublicAccess.Closed
                Return Label.GetLabel("@General_Closed")
            Case PublicAccess.Partly
                Return Label.GetLabel("@General_Partly")
            Case Else
                Return String.Empty
        End Select
    End Function

    Public Shared Function EnumValueToString(ByVal enumValue As Enums.NoteTypeModifications) As String
        Select Case enumValue
            Case NoteTypeModifications.Always
                Return Label.GetLabel("@General_Always")
            Case NoteTypeModifications.Never
                Return Label.GetLabel("@General_Never")
            Case NoteTypeModifications.NextHour
                Return Label.GetLabel("@General_1Hour")
            Case NoteTypeModifications.Next2Hour
                Return Label.GetLabel("@General_2Hours")
            Case NoteTypeModifications.Next4Hour
                Return Label.GetLabel("@General_4Hours")
            Case NoteTypeModifications.Today
                Return Label.GetLabel("@Search_Today")
            Case NoteTypeModifications.Next24Hour
                Return Label.GetLabel("@General_24Hours")
            Case NoteTypeModifications.Next48Hour
                Return Label.GetLabel("@General_48Hours")
            Case NoteTypeModifications.Next72Hour
                Return Label.GetLabel("@General_72Hours")
            Case Else
                Return String.Empty

        End Select
    End Function

    ''' <summary>
    ''' Undefined and AllItems give an empty text, the same as an unknown value.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.AgendaItemType) As String
        Select Case enumValue
            Case AgendaItemType.Undefined
                Return String.Empty
            Case AgendaItemType.Content
                Return Label.GetLabel("@Agenda_Content")
            Case AgendaItemType.Appendix
                Return Label.GetLabel("@Agenda_Appendix")
            Case AgendaItemType.AdHoc
                Return Label.GetLabel("@Agenda_AdHoc")
            Case AgendaItemType.AllItems
                Return String.Empty
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' None gives an empty text, the same as an unknown action.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.AgendaItemHistoryAction) As String
        Select Case enumValue
            Case AgendaItemHistoryAction.None
                Return String.Empty
            Case AgendaItemHistoryAction.Created
                Return Label.GetLabel("@General_Created")
            Case AgendaItemHistoryAction.CreatedFromFixedItem
                Return Label.GetLabel("@AgendaLog_CreatedFromFixedItem")
            Case AgendaItemHistoryAction.CreatedByCopying
                Return Label.GetLabel("@AgendaLog_CreatedByCopying")
            Case AgendaItemHistoryAction.TransferredFromCase
                Return Label.GetLabel("@AgendaLog_TransferredFromCase")
            Case AgendaItemHistoryAction.ReturnedToCase
                Return Label.GetLabel("@AgendaLog_ReturnedToCase")
            Case AgendaItemHistoryAction.MovedToCommitteeDraft
                Return Label.GetLabel("@AgendaLog_MovedToCommitteeDraft")
            Case AgendaItemHistoryAction.MovedToCommittee
                Return Label.GetLabel("@AgendaLog_MovedToCommittee")
            Case AgendaItemHistoryAction.CopiedToCommitteeQueue
                Return Label.GetLabel("@AgendaLog_CopiedToCommitteeQueue")
            Case AgendaItemHistoryAction.MovedToDraft
                Return Label.GetLabel("@AgendaLog_MovedToDraft")
            Case AgendaItemHistoryAction.MovedToQueue
                Return Label.GetLabel("@AgendaLog_MovedToQueue")
            Case AgendaItemHistoryAction.MovedToMeeting
                Return Label.GetLabel("@AgendaLog_MovedToMeeting")
            Case AgendaItemHistoryAction.CopiedToOutbox
                Return Label.GetLabel("@AgendaLog_CopiedToOutbox")
            Case AgendaItemHistoryAction.MeetingStatusChanged
                Return Label.GetLabel("@AgendaLog_MeetingStatusChanged")
            Case AgendaItemHistoryAction.TransferredToMeeting
                Return Label.GetLabel("@AgendaLog_TransferredToMeeting")
            Case AgendaItemHistoryAction.DecisionCreated
                Return Label.GetLabel("@AgendaLog_DecisionCreated")
            Case AgendaItemHistoryAction.DecisionEdited
                Return Label.GetLabel("@AgendaLog_DecisionEdited")
            Case AgendaItemHistoryAction.DeleteDecision
                Return Label.GetLabel("@AgendaLog_DecisionDeleted")
            Case AgendaItemHistoryAction.JournalizeDocument
                Return Label.GetLabel("@AgendaLog_DecisionJournalized")
            Case AgendaItemHistoryAction.ItemCopiedAndEdited
                Return Label.GetLabel("@CopiedAndEdited")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Any lock state other than the three listed gives an empty text. The Agenda aliases used here
    ''' are separate from the General ones PublicAccess uses for its IsOpen and Closed members.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.AgendaLockedType) As String
        Select Case enumValue
            Case AgendaLockedType.IsOpen
                Return Label.GetLabel("@Agenda_IsOpen")
            Case AgendaLockedType.Closed
                Return Label.GetLabel("@Agenda_Closed")
            Case AgendaLockedType.DoubleClosed
                Return Label.GetLabel("@Agenda_DoubleClosed")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' An unlisted actor type yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal actorType As Enums.DocumentFlowPredefinedActorType) As String
        ' UserPicker shares @designer_userpicker with BaseFieldType.UserPicker, so the actor type
        ' and the field type read alike.
        Select Case actorType
            Case DocumentFlowPredefinedActorType.User
                Return Label.GetLabel("@general_user")
            Case DocumentFlowPredefinedActorType.Group
                Return Label.GetLabel("@general_group")
            Case DocumentFlowPredefinedActorType.UserPicker
                Return Label.GetLabel("@designer_userpicker")
            Case DocumentFlowPredefinedActorType.GroupPicker
                Return Label.GetLabel("@general_grouppicker")
        End Select
    End Function

    ''' <summary>
    ''' Any period other than the seven listed gives an empty text. Today and Yesterday use the
    ''' Search aliases of the date overloads, while the week and month periods reuse RecycleBin
    ''' aliases.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.AlertListDatePeriod) As String
        Select Case enumValue
            Case AlertListDatePeriod.Today
                Return Label.GetLabel("@Search_Today")
            Case AlertListDatePeriod.Yesterday
                Return Label.GetLabel("@Search_Yesterday")
            Case AlertListDatePeriod.ThisWeek
                Return Label.GetLabel("@RecycleBin_ThisWeek")
            Case AlertListDatePeriod.LastWeek
                Return Label.GetLabel("@RecycleBin_LastWeek")
            Case AlertListDatePeriod.ThisMonth
                Return Label.GetLabel("@RecycleBin_ThisMonth")
            Case AlertListDatePeriod.LastMonth
                Return Label.GetLabel("@RecycleBin_LastMonth")
            Case AlertListDatePeriod.Earlier
                Return Label.GetLabel("@General_Earlier")
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' The explicit -1 case and Case Else both give an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.SignerRole) As String
        Select Case enumValue
            Case SigningEnums.SignerRole.Signer
                Return Label.GetLabel("@sign_asigner")
            Case SigningEnums.SignerRole.Approver
                Return Label.GetLabel("@invoice_approver")
            Case SigningEnums.SignerRole.FinalCopy
                Return Label.GetLabel("@SignPrepareForSignForm_FinalCopy")
            Case SigningEnums.SignerRole.DistributionList
                Return Label.GetLabel("@SelectSignerForm_DistributionList")
            Case SigningEnums.SignerRole.Undefined
                Return ""
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' Any level other than the four listed gives an empty text. Each level translates its own
    ''' alias without a provider.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.SecurityLevelType) As String
        Select Case enumValue
            Case SigningEnums.SecurityLevelType.EmailLinkOnly
                Return Label.GetLabel("@SignPrepareForSigningForm_EmailLinkOnly")
            Case SigningEnums.SecurityLevelType.TwoFactor
                Return Label.GetLabel("@SigningPrepareForSigning_TwoFactor")
            Case SigningEnums.SecurityLevelType.CPR
                Return Label.GetLabel("@EnumValueToLabel_CPR")
            Case SigningEnums.SecurityLevelType.Nemid
                Return Label.GetLabel("@EnumValueToLabel_BankId")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted accessibility value yields Nothing.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Enums.DocumentTypeAccessibility) As String
        ' All translates @enumvaluetolabel_both rather than a separate all alias. Apart from
        ' letter case, this is the alias the signing-type Setting item Both returns.
        Select Case enumValue
            Case DocumentTypeAccessibility.RegularDocuments
                Return Label.GetLabel("@general_document")
            Case DocumentTypeAccessibility.DocumentRegistrations
                Return Label.GetLabel("@general_documentregistration")
            Case DocumentTypeAccessibility.All
                Return Label.GetLabel("@enumvaluetolabel_both")
        End Select
    End Function

    ''' <summary>
    ''' Event names are returned untranslated, in lowerCamelCase. Only None is translated, and an
    ''' unknown event gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.WebHook.WebHookEventType) As String
        Select Case enumValue
            Case Model.WebHook.WebHookEventType.None
                Return Label.GetLabel("@custom_none")
            ' Event names are fixed strings and stay the same in every language. Renaming an enum
            ' member does not change them, because the text is written out here rather than taken
            ' from ToString.
            Case Model.WebHook.WebHookEventType.OnCaseCreated
                Return "onCaseCreated"
            Case Model.WebHook.WebHookEventType.OnCaseUpdated
                Return "onCaseUpdated"
            Case Model.WebHook.WebHookEventType.OnCaseDiscarded
                Return "onCaseDiscarded"
            Case Model.WebHook.WebHookEventType.OnDocumentPropertiesCreated
                Return "onDocumentPropertiesCreated"
            Case Model.WebHook.WebHookEventType.OnDocumentPropertiesUpdated
                Return "onDocumentPropertiesUpdated"
            Case Model.WebHook.WebHookEventType.OnDocumentDraftVersionCreated
                Return "onDocumentDraftVersionCreated"
            Case Model.WebHook.WebHookEventType.OnDocumentPublishedVersionCreated
                Return "onDocumentPublishedVersionCreated"
            Case Model.WebHook.WebHookEventType.OnDocumentCreated
                Return "onDocumentCreated"
            Case Model.WebHook.WebHookEventType.OnDocumentDiscarded
                Return "onDocumentDiscarded"
            Case Model.WebHook.WebHookEventType.OnDocumentTrashed
                Return "onDocumentTrashed"
            Case Model.WebHook.WebHookEventType.OnFormSigned
                Return "onFormSigned"
            Case Model.WebHook.WebHookEventType.OnPersonCreated
                Return "onPersonCreated"
            Case Model.WebHook.WebHookEventType.OnPersonUpdated
                Return "onPersonUpdated"
            Case Model.WebHook.WebHookEventType.OnCompanyCreated
                Return "onCompanyCreated"
            Case Model.WebHook.WebHookEventType.OnCompanyUpdated
                Return "onCompanyUpdated"
            Case Model.WebHook.WebHookEventType.OnCaseConversationCreated
                Return "onCaseConversationCreated"
            Case Model.WebHook.WebHookEventType.OnCaseConversationUpdated
                Return "onCaseConversationUpdated"
            Case Model.WebHook.WebHookEventType.OnCaseConversationDeleted
                Return "onCaseConversationDeleted"
            Case Model.WebHook.WebHookEventType.OnCaseArchived
                Return "onCaseArchived"
            Case Model.WebHook.WebHookEventType.OnCaseUnarchived
                Return "onCaseUnarchived"
            Case Model.WebHook.WebHookEventType.OnDocumentArchived
                Return "onDocumentArchived"
            Case Model.WebHook.WebHookEventType.OnDocumentUnarchived
                Return "onDocumentUnarchived"
            Case Model.WebHook.WebHookEventType.OnDocumentVersionCreated
                Return "onDocumentVersionCreated"
            Case Model.WebHook.WebHookEventType.OnDocumentVersionModified
                Return "onDocumentVersionModified"
            Case Model.WebHook.WebHookEventType.OnDocumentCheckedOut
                Return "onDocumentCheckedOut"
            Case Model.WebHook.WebHookEventType.OnDocumentCheckedIn
                Return "onDocumentCheckedIn"
            Case Else
                Return String.Empty
        End Select
    End Function
    Public Shared Function EnumValueToString(ByVal enumValue As Model.WebHook.WebHookEventStatus) As String
        Select Case enumValue
            Case GartaNia.Fundamentals.Model.WebHook.WebHookEventStatus.NotStarted
                Return Label.GetLabel("@general_queued")
            Case GartaNia.Fundamentals.Model.WebHook.WebHookEventStatus.Running
                Return Label.GetLabel("@general_running")
            Case GartaNia.Fundamentals.Model.WebHook.WebHookEventStatus.Succeeded
                Return Label.GetLabel("@agenda_succeeded")
            Case GartaNia.Fundamentals.Model.WebHook.WebHookEventStatus.Failed
                Return Label.GetLabel("@general_failed")
            Case GartaNia.Fundamentals.Model.WebHook.WebHookEventStatus.Aborted
                Return Label.GetLabel("@sign_voided")
            Case Else
                Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' Uses the LabelAttribute alias, translated through the provider, and the member name
    ''' otherwise.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal provider As Model.Provider, ByVal enumValue As Model.Integration.AutomaticFileCreation.ArchiveStructureType) As String
        ' The provider is passed to the lookup, unlike the attribute-based overloads above, which
        ' translate without one.
        Dim labelAttribute As LabelAttribute = Nothing
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) Then
            Return Label.GetLabel(labelAttribute.LabelAlias, provider)
        Else
            Return enumValue.ToString
        End If
    End Function

    ''' <summary>
    ''' Returns the untranslated label alias for a function. A number with no member gives "Not
    ''' defined N", e.g. 9999 gives "Not defined 9999". A member marked Obsolete gives "Item
    ''' &lt;name&gt; (&lt;number&gt;) is obsolete". An alias of just "@" counts as no alias. None
    ''' and members without an alias both give an empty text.
    ''' </summary>
    Public Shared Function EnumValueToNameAlias(ByVal enumValue As Enums.Function) As String
        ' IsDefined is tested first, so an undefined number never reaches either attribute lookup.
        If System.Enum.IsDefined(GetType(Enums.Function), enumValue) Then
            Dim obsoleteAttribute As System.ObsoleteAttribute = Nothing
            ' The obsolete test comes before the label test, so an obsolete member reports itself
            ' as obsolete even when it also carries a LabelAttribute. A member named X with value
            ' 12 gives "Item X (12) is obsolete".
            If AttributeMethods.TryGetAttribute(obsoleteAttribute, enumValue) Then
                Return String.Format("Item {0} ({1}) is obsolete", enumValue.ToString, CInt(enumValue))
            Else
                Dim labelAttribute As LabelAttribute = Nothing
                ' AndAlso evaluates left to right and stops at the first False, so LabelAlias is
                ' read only when an attribute was found and is not Nothing.
                If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) AndAlso labelAttribute IsNot Nothing AndAlso labelAttribute.LabelAlias <> "@" Then
                    Return labelAttribute.LabelAlias
                Else
                    If enumValue = Enums.Function.None Then
                        Return String.Empty
                    Else

                        Return String.Empty
                    End If
                End If
            End If
        Else
            Return String.Format("Not defined {0}", CInt(enumValue))
        End If
    End Function
    ''' <summary>
    ''' Description alias for a function. A missing attribute, or an alias of just "@", gives an
    ''' empty text. Unlike EnumValueToNameAlias, there is no check for undefined or obsolete members
    ''' here.
    ''' </summary>
    Public Shared Function EnumValueToDescriptionAlias(ByVal enumValue As Enums.Function) As String
        Dim labelAttribute As DescriptionItemAttribute = Nothing
        ' Same AndAlso chain as EnumValueToNameAlias: DescriptionAlias is read only after an
        ' attribute was found. Every other path returns the empty text, for None and for all other
        ' members alike.
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) AndAlso labelAttribute IsNot Nothing AndAlso labelAttribute.DescriptionAlias <> "@" Then
            Return labelAttribute.DescriptionAlias
        Else
            If enumValue = Enums.Function.None Then
                Return String.Empty
            Else

                Return String.Empty
            End If
        End If
    End Function
    ''' <summary>
    ''' Group alias for a function, following the same rules as the description alias: missing or
    ''' "@" gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToGroupAlias(ByVal enumValue As Enums.Function) As String
        Dim labelAttribute As FunctionGroupAttribute = Nothing
        ' GroupAlias is read only after TryGetAttribute succeeds and the attribute is not Nothing.
        ' Both Else branches return the empty text.
        If AttributeMethods.TryGetAttribute(labelAttribute, enumValue) AndAlso labelAttribute IsNot Nothing AndAlso labelAttribute.GroupAlias <> "@" Then
            Return labelAttribute.GroupAlias
        Else
            If enumValue = Enums.Function.None Then
                Return String.Empty
            Else

                Return String.Empty
            End If
        End If
    End Function


    ''' <summary>
    ''' Any order other than Serial and Parallel gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.SigningOrder) As String
        ' Serial translates a signing alias and Parallel a workflow alias; both are translated
        ' without a provider.
        Select Case enumValue
            Case SigningEnums.SigningOrder.Serial
                Return Label.GetLabel("@Sign_Serial")
            Case SigningEnums.SigningOrder.Parallel
                Return Label.GetLabel("@Workflow_ParallelActivity")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted signer type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As Model.Signing.SignerType) As String
        Select Case enumValue
            Case model.Signing.SignerType.Undefined
                Return Label.GetLabel("@Sign_UndefinedSigner")
            Case model.Signing.SignerType.Internal
                Return Label.GetLabel("@Sign_SignRoleInternalSigner")
            Case model.Signing.SignerType.External
                Return Label.GetLabel("@Sign_SignRoleExternalSigner")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted signer status gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.SignerStatus) As String
        ' Declined translates @General_Rejected, the same alias as the envelope sub-status
        ' Rejected. Completed translates @Sign_Signed, which the envelope sub-status Completed
        ' also uses. Each pair therefore shows the same words.
        Select Case enumValue
            Case SigningEnums.SignerStatus.Created
                Return Label.GetLabel("@EnumValueToLabel_WaitingOtherSigner")
            Case SigningEnums.SignerStatus.Delivered
                Return Label.GetLabel("@General_Delivered")
            Case SigningEnums.SignerStatus.Disclosure
                Return Label.GetLabel("@General_Disclosure")
            Case SigningEnums.SignerStatus.Pending
                Return Label.GetLabel("@EmailQueued")
            Case SigningEnums.SignerStatus.Declined
                Return Label.GetLabel("@General_Rejected")
            Case SigningEnums.SignerStatus.Sent
                Return Label.GetLabel("@General_Sent")
            Case SigningEnums.SignerStatus.Completed
                Return Label.GetLabel("@Sign_Signed")
            Case SigningEnums.SignerStatus.InProgress
                Return Label.GetLabel("@Sign_Signing")
            Case SigningEnums.SignerStatus.AssignedToAnother
                Return Label.GetLabel("@EnumValueToLabel_AssignedToAnother")
            Case SigningEnums.SignerStatus.WrongEmailAddress
                Return Label.GetLabel("@EnumValueToLabel_WrongEmailAddress")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted envelope status gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.EnvelopeStatus) As String
        ' Processing translates @General_Running, which differs only in letter case from the alias
        ' the webhook Running status uses.
        Select Case enumValue
            Case SigningEnums.EnvelopeStatus.Completed
                Return Label.GetLabel("@General_TaskCompleted")
            Case SigningEnums.EnvelopeStatus.Created
                Return Label.GetLabel("@General_Created")
            Case SigningEnums.EnvelopeStatus.Processing
                Return Label.GetLabel("@General_Running")
            Case SigningEnums.EnvelopeStatus.Stop
                Return Label.GetLabel("@General_Stop")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted sub-status gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.EnvelopeSubStatus) As String
        ' Delivered translates @General_Delivered, the alias of the signer status Delivered, so
        ' both show the same word.
        Select Case enumValue
            Case SigningEnums.EnvelopeSubStatus.Upload
                Return Label.GetLabel("@General_Upload")
            Case SigningEnums.EnvelopeSubStatus.Preparing
                Return Label.GetLabel("@General_Preparing")
            Case SigningEnums.EnvelopeSubStatus.ReadyToRun
                Return Label.GetLabel("@ReadyToRun")
            Case SigningEnums.EnvelopeSubStatus.Started
                Return Label.GetLabel("@General_Started")
            Case SigningEnums.EnvelopeSubStatus.Delivered
                Return Label.GetLabel("@General_Delivered")
            Case SigningEnums.EnvelopeSubStatus.Completed
                Return Label.GetLabel("@Sign_Signed")
            Case SigningEnums.EnvelopeSubStatus.Completing
                Return Label.GetLabel("@Completing")
            Case SigningEnums.EnvelopeSubStatus.Active
                Return Label.GetLabel("@General_Active")
            Case SigningEnums.EnvelopeSubStatus.Retired
                Return Label.GetLabel("@General_Retired")
            Case SigningEnums.EnvelopeSubStatus.Rejected
                Return Label.GetLabel("@General_Rejected")
            Case SigningEnums.EnvelopeSubStatus.Voided
                Return Label.GetLabel("@Sign_Voided")
            Case SigningEnums.EnvelopeSubStatus.Expired
                Return Label.GetLabel("@General_Expired")
            Case SigningEnums.EnvelopeSubStatus.Error
                Return Label.GetLabel("@General_Error")
            Case Else
                Return String.Empty
        End Select
    End Function
    ''' <summary>
    ''' An unlisted signature type gives an empty text.
    ''' </summary>
    Public Shared Function EnumValueToString(ByVal enumValue As SigningEnums.SignatureType) As String
        ' Initials borrows a property-field alias, and the three line signature types borrow
        ' editor aliases. Each type has its own alias.
        Select Case enumValue
            Case SigningEnums.SignatureType.Signature
                Return Label.GetLabel("@Sign_Signature")
            Case SigningEnums.SignatureType.SignatureWithDate
                Return Label.GetLabel("@Sign_SignatureWithDate")
            Case SigningEnums.SignatureType.Initials
                Return Label.GetLabel("@PropertField_Initials")
            Case SigningEnums.SignatureType.LineSignature
                Return Label.GetLabel("@editorbodyprops_linesignature")
            Case SigningEnums.SignatureType.LineSignatureWithDate
                Return Label.GetLabel("@editorbodyprops_signaturewithdateline")
            Case SigningEnums.SignatureType.LineSignatureWithDateAndUserMame
                Return Label.GetLabel("@editorbodyprops_signaturewithdatelineusername")
            Case Else
                Return String.Empty
        End Select
    End Function
#Region "None"

    ''' <summary>
    ''' Texts that count as meaning "none": the alias, the fixed English text, other fixed words,
    ''' and the same words in angle brackets. The list is built on first read and then kept for the
    ''' life of the process.
    ''' </summary>
    Private Shared ReadOnly Property None_ListTextesForNoneAlias As List(Of String)
        Get
            ' The order of the Add calls does not matter to the Contains test that reads the list;
            ' only membership does. To treat another word as none, add it here.
            If _None_ListTextesForNoneAlias Is Nothing Then
                _None_ListTextesForNoneAlias = New List(Of String)
                _None_ListTextesForNoneAlias.Add("@General_None")
                _None_ListTextesForNoneAlias.Add("Ingen")
                ' NONE_ENGLISH_TEXT is "None", so both "None" and "<None>" are in the list. The
                ' bracketed forms are separate entries, and no brackets are trimmed on lookup.
                _None_ListTextesForNoneAlias.Add(NONE_ENGLISH_TEXT)
                _None_ListTextesForNoneAlias.Add("Keine")
                _None_ListTextesForNoneAlias.Add("<Ingen>")
                _None_ListTextesForNoneAlias.Add("<None>")
            End If
            Return _None_ListTextesForNoneAlias
        End Get
    End Property

    ''' <summary>
    ''' True only for an exact, case-sensitive match with one of the listed texts. "none", "NONE",
    ''' Nothing and "" all give False.
    ''' </summary>
    Public Shared Function None_IsTextRelatedToAliasNone(ByVal text As String) As Boolean
        ' Nothing and "" return False before the list is read, so checking such a text does not
        ' build the list.
        If String.IsNullOrEmpty(text) Then
            Return False
        Else
            If None_ListTextesForNoneAlias.Contains(text) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Shared Function None_TextReplaceToAlias(ByVal text As String) As String
        If None_IsTextRelatedToAliasNone(text) AndAlso text.ToLower <> "@General_None".ToLower Then
            Return "@General_None"
        Else
            Return text
        End If
    End Function

    Public Shared Function None_ReplaceToCurrentLanguageText(ByVal text As String, ByVal languageId As Integer) As String
        If None_IsTextRelatedToAliasNone(text) Then
            ' The fixed alias is translated, not the input text, so every none word maps to the
            ' same word for a given language id. "Ingen" and "<None>" give the same result.
            Dim returnText As String = Label.GetLabelIfIsLabel("@General_None", languageId)
            ' When the lookup hands back the alias itself, the fixed English text is used, so no
            ' raw alias reaches the screen.
            If returnText = "@General_None" Then
                returnText = NONE_ENGLISH_TEXT
            End If
            Return returnText
        Else
            Return text
        End If
    End Function

#End Region
End Class
