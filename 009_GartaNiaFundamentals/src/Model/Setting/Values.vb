' Defines the shared constants and state of the Values settings class. The limits come as default,
' minimum and maximum groups that bound numeric setting values. One shared instance is created at
' type initialization, and the private constructor keeps other code from building more. Shared
' fields start as Nothing or a fixed date, so the whole process sees one copy of each. The
' conditional imports are included when the named compilation symbol is 0 or not defined, because
' an undefined symbol in #If counts as Nothing, which equals 0.
#If CLIENT = 0 Or CLIENTDD = 0 Or CLIENTS = 0 Then
Imports GartaNia.Fundamentals.Data
Imports GartaNia.Fundamentals.Model.Message
Imports GartaNia.Fundamentals.Model.Setting
#If DNWE = 0 Then
Imports GartaNia.WEB.Data
#End If
#End If

#If DNWE = 0 Then
Imports GartaNia.WEB.Entities
Imports GartaNia.WEB.Action
#End If
#If ClientVBA = 0 Then
#End If
Imports System.Configuration
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License

Imports GartaNia.Fundamentals.Model.User

Namespace Model.Setting
Partial Public Class Values


    ''' <summary>
    ''' Shared and with no initializer, so it holds Nothing until code assigns a list; callers must
    ''' allow for that.
    ''' </summary>
    Private Shared _LicenseTypesForCheckList As List(Of LicenseType)

    ''' <summary>
    ''' Also starts as Nothing and is shared across all callers, like the field above.
    ''' </summary>
    Private Shared _DebugShowInfoInGetAllowedAction As List(Of SettingEnum)

#Region "Constants"

    ''' <summary>
    ''' A Const of the enum type, so it is fixed at compile time and usable wherever a constant
    ''' SettingDropDownItemNew is required.
    ''' </summary>
    Public Const DEFAULT_INDEX_COMBOBOXNEW As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
    Public Const DIVIDER_FOR_ORDER_ON_SHOW_STRING As Char = ";"c
    Public Const DEFAULT_DOCUMENTTYPE_ID_FOR_DOCUMENT As Integer = 1
    Public Const DEFAULT_DOCUMENTTYPE_ID_FOR_DOCUMENT_REMEMBER_LAST_USED As Integer = -2
    Public Const DEFAULT_DESIGN_ID_FOR_TEMPLATE As Integer = 3
    Public Const DEFAULT_DOCUMENTTYPE_ID_FOR_E_MAIL As Integer = 2
    Public Const MIN_UPDOWN_VALUE_FOR_FUZZINESS As Integer = 0
    Public Const MAX_UPDOWN_VALUE_FOR_FUZZINESS As Integer = 10
    Public Const MIN_UPDOWN_VALUE_FOR_SECURITY_PWD_LENGTH As Integer = 8
    ''' <summary>
    ''' With the maximum below, the range runs from 30 to 1825 days, and 1825 is 5 times 365.
    ''' </summary>
    Public Const MIN_UPDOWN_VALUE_FOR_COUNTDAYS_OF_SAVE_LOG_MODULE As Integer = 30
    Public Const MAX_UPDOWN_VALUE_FOR_COUNTDAYS_OF_SAVE_LOG_MODULE As Integer = 1825
    ''' <summary>
    ''' The default of 180 lies inside the range of 0 to 999999 set by the matching minimum and
    ''' maximum further down.
    ''' </summary>
    Public Const DEFAULT_UPDOWN_VALUE_FOR_AUTOMATIC_DISCARDING_NUMBER_OF_DAYS As Integer = 180
    Public Const CORRUPTED_LICENSE_STRING As String = "License is corrupted"
    ''' <summary>
    ''' With the next two constants, the default of 500 sits inside the range of 50 to 2000.
    ''' </summary>
    Public Const MIN_UPDOWN_VALUE_FOR_AB_AMOUNT_SHOWN As Integer = 50
    Public Const MAX_UPDOWN_VALUE_FOR_AB_AMOUNT_SHOWN As Integer = 2000
    Public Const DEFAULT_UPDOWN_VALUE_FOR_AB_AMOUNT_SHOWN As Integer = 500
    ''' <summary>
    ''' The default equals the minimum of 8 declared above, so the default value is also the lowest
    ''' allowed.
    ''' </summary>
    Public Const DEFAULT_UPDOWN_VALUE_FOR_SECURITY_PWD_LENGTH As Integer = 8
    Public Const DEFAULT_MRU_ON_PAGE As Integer = 15
    Public Const DEFAULT_CUSTOM_VIEW_ID As Integer = 0
    Public Const DEFAULT_CLASSIC_VIEW_ID As Integer = 99999
    Public Const MIN_UPDOWN_VALUE_FOR_AUTOMATIC_DISCARDING_NUMBER_OF_DAYS As Integer = 0
    Public Const MAX_UPDOWN_VALUE_FOR_AUTOMATIC_DISCARDING_NUMBER_OF_DAYS As Integer = 999999
    Public Const MIN_INDENT_IN_TREEVIEW As Integer = 0
    Public Const DEFAULT_INDENT_IN_TREEVIEW As Integer = 7
    Public Const SETTING_DROPDOWN_ITEM_NEW_MAX_VALUE As Integer = 11000
    Public Const DNWE_LOGIN_MAX_ATTEMPTS_MIN As Integer = 1
    Public Const DNWE_LOGIN_MAX_ATTEMPTS_MAX As Integer = 1000
    ''' <summary>
    ''' The per-account default of 5 lies inside the range of 1 to 1000 given by the two constants
    ''' above.
    ''' </summary>
    Public Const DNWE_LOGIN_MAX_ATTEMPTS_BYACCOUNT_DEFAULT As Integer = 5
    ''' <summary>
    ''' The default of 10 lies inside the range of 1 to 30 set by the next two constants.
    ''' </summary>
    Public Const DNWE_Document_GARRETRA_Link_Lifetime_DEFAULT As Integer = 10
    Public Const DNWE_Document_GARRETRA_Link_Lifetime_MIN As Integer = 1
    Public Const DNWE_Document_GARRETRA_Link_Lifetime_MAX As Integer = 30
    Public Const WF_AMOUNTDAYSSTORETRACKINGINFO_DEFAULT As Integer = 180
    Public Const WF_AMOUNTDAYSSTORETRACKINGINFO_MIN As Integer = 0
    Public Const WF_AMOUNTDAYSSTORETRACKINGINFO_MAX As Integer = 2000
    ''' <summary>
    ''' Because this is a Const False, any branch tested only on it can be settled at compile time.
    ''' </summary>
    Public Const NEED_THROW_EXCEPTION As Boolean = False
    Public Const MAX_SETTING_ENUM_FOR_CLIENT_21 As Integer = 90
    Public Const TIMEOUT_WEBSERVICE_DEFAULT_VALUE As Integer = 60
    ''' <summary>
    ''' 600 is ten times the plain default of 60 above.
    ''' </summary>
    Public Const TIMEOUT_DECUPLE_WEBSERVICE_DEFAULT_VALUE As Integer = 600
    Public Const TIMEOUT_HEAVYSQLCOMMAND_DEFAULT_VALUE As Integer = 600
    Public Const TIMEOUT_DTSEARCHSP_DEFAULT_VALUE As Integer = 50
    Public Const MAX_LENGHT_OF_HEADERFORMAT As Integer = 100
    Public Const AMOUNT_OF_ITEMS_PER_LOAD_DEFAULT As Integer = 50
    Public Const AMOUNT_OF_ITEMS_PER_LOAD_MIN As Integer = 0
    Public Const AMOUNT_OF_ITEMS_PER_LOAD_MAX As Integer = 1000
    Public Const SLEEP_IN_MINUTES_DEFAULT_VALUE As Integer = 10
    ''' <summary>
    ''' The default equals the maximum of 10, so the default already uses the highest level allowed.
    ''' </summary>
    Public Const DEFAULT_DNWE_DownloadAsZip_MaxTreeLevels As Integer = 10
    Public Const MAX_DNWE_DownloadAsZip_MaxTreeLevels As Integer = 10
    Public Const MIN_DNWE_DownloadAsZip_MaxTreeLevels As Integer = 1
    Public Const DEFAULT_DNWE_DownloadAsZip_MaxDocumentsInArchive As Integer = 500
    ''' <summary>
    ''' 2147483647 is Int32.MaxValue, roughly 2 GiB. It is held as a Double so it can be compared
    ''' with the larger limits below without overflow.
    ''' </summary>
    Public Const DEFAULT_DNWE_DownloadAsZip_MaxTotalDocumentsSizeInBytes As Double = 2147483647.0
    ''' <summary>
    ''' The default of 10 lies inside the range of 2 to 30, and the file name size default of 3 lies
    ''' inside 2 to 10.
    ''' </summary>
    Public Const DNWE_DownloadAsZip_MaximumExtensionSize_DEFAULT As Integer = 10
    Public Const DNWE_DownloadAsZip_MaximumExtensionSize_MIN As Integer = 2
    Public Const DNWE_DownloadAsZip_MaximumExtensionSize_MAX As Integer = 30
    Public Const DNWE_DownloadAsZip_MinimumFileNameSize_DEFAULT As Integer = 3
    Public Const DNWE_DownloadAsZip_MinimumFileNameSize_MIN As Integer = 2
    Public Const DNWE_DownloadAsZip_MinimumFileNameSize_MAX As Integer = 10
    ''' <summary>
    ''' The default is the same as the minimum of 0.
    ''' </summary>
    Public Const RecycleBin_AutoCleanupInDays_DEFAULT As Integer = 0
    Public Const RecycleBin_AutoCleanupInDays_MIN As Integer = 0
    Public Const RecycleBin_AutoCleanupInDays_MAX As Integer = 9999
    Public Const DNWE_DeactivateInactiveUsersInXDays_DEFAULT As Integer = 0
    Public Const DNWE_DeactivateInactiveUsersInXDays_MIN As Integer = 0
    Public Const DNWE_DeactivateInactiveUsersInXDays_MAX As Integer = 9999
    ''' <summary>
    ''' 10737418240 is 10 × 1024³, so 10 GiB. Together with the 10 MiB minimum on the next line, it
    ''' brackets the 2 GiB default.
    ''' </summary>
    Public Const DNWE_DownloadAsZip_MaxTotalDocumentsSizeInBytes_MAXVALUE As Double = 10737418240.0
    ''' <summary>
    ''' 10485760 is 10 × 1024², so 10 MiB.
    ''' </summary>
    Public Const DNWE_DownloadAsZip_MaxTotalDocumentsSizeInBytes_MINVALUE As Double = 10485760.0
    Public Const ELECTRONIC_SIGNING_MIN_DAYS As Integer = 0
    Public Const ELECTRONIC_SIGNING_MAX_DAYS As Integer = 365
    ''' <summary>
    ''' The envelope retention range of 90 to 365 days sits inside the 0 to 365 signing range above.
    ''' </summary>
    Public Const IGNING_KEEPENVELOPESDAYS_MIN_DAYS As Integer = 90
    Public Const IGNING_KEEPENVELOPESDAYS_MAX_DAYS As Integer = 365
    ''' <summary>
    ''' With the next two constants, the default PIN length of 4 lies inside the range of 2 to 10.
    ''' </summary>
    Public Const TWO_FACTOR_AUTHENTICATION_PIN_LENGTH_MIN As Integer = 2
    Public Const TWO_FACTOR_AUTHENTICATION_PIN_LENGTH_MAX As Integer = 10
    Public Const TWO_FACTOR_AUTHENTICATION_PIN_LENGTH_DEFAULT As Integer = 4
    ''' <summary>
    ''' The default of 15 lies inside the range of 3 to 60 given here.
    ''' </summary>
    Public Const SUBSCRIPTION_SENDTIMEOUT_MIN As Integer = 3
    Public Const SUBSCRIPTION_SENDTIMEOUT_MAX As Integer = 60
    Public Const SUBSCRIPTION_SENDTIMEOUT_DEFAULT As Integer = 15
    Public Const DEFAULT_SINGNING_MESSAGE_ID As Integer = 1
    Public Const DEFAULT_CONTACT_NAME_PATTERN_IN_PICKER_SEARCH As String = "DISPLAYNAME CONTACTPOSITION (ZIPCODE CITY) (FIELDNAME)"
    Public Const DEFAULT_AB_DAWA_SEARCH_SERVICE_PATH As String = "https://api.dataforsyningen.dk/adresser/autocomplete"
    ''' <summary>
    ''' The default of 5 lies inside the range of 1 to 100.
    ''' </summary>
    Public Const Conversation_PagingCountOfItemsByOneLoading_DEFAULT As Integer = 5
    Public Const Conversation_PagingCountOfItemsByOneLoading_MIN As Integer = 1
    Public Const Conversation_PagingCountOfItemsByOneLoading_MAX As Integer = 100
    Public Const dtSearch_Threads_DEFAULT As Integer = 1
    Public Const dtSearch_Threads_MIN As Integer = 1
    Public Const dtSearch_Threads_MAX As Integer = 9
    ''' <summary>
    ''' The default equals the maximum of 30.
    ''' </summary>
    Public Const DNWE_AuthenticatorSilentDays_DEFAULT As Integer = 30
    Public Const DNWE_AuthenticatorSilentDays_MIN As Integer = 0
    Public Const DNWE_AuthenticatorSilentDays_MAX As Integer = 30

#End Region 'Constants

    ''' <summary>
    ''' Created when the type first initializes. Since the constructor is private, only code inside
    ''' Values can make another instance. The field is not ReadOnly, so it can still be reassigned.
    ''' </summary>
    Public Shared Instanse As Values = New Values()

    ''' <summary>
    ''' Shared ReadOnly, so it is set once when the type initializes and cannot be assigned
    ''' afterwards.
    ''' </summary>
    Public Shared ReadOnly FORCE_AD_SYNCHRONIZATION As DateTime = New DateTime(2006, 1, 7)

    ''' <summary>
    ''' One shared timestamp for the process. It starts at the minimum date from General rather than
    ''' DateTime.MinValue.
    ''' </summary>
    Private Shared _ClearResultOfLazyLoading_LastRun As DateTime = Global.GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR

    ''' <summary>
    ''' These shared fields begin as Nothing. For a String, Nothing is a separate value from the
    ''' empty string, so a check for Nothing tells "never assigned" apart from an assigned empty
    ''' value.
    ''' </summary>
    Private Shared _GetDocument_Title_ViewDraft As String = Nothing
    Private Shared _GetDocument_Title_ViewPublished As String = Nothing
    Private Shared _GetDocument_Title_Edit As String = Nothing
    Private Shared _GetDocument_SendToDocumetnts As String = Nothing
    ''' <summary>
    ''' Nullable value types let Nothing stand apart from every real value, such as 0 or False, so
    ''' an unassigned field cannot be mistaken for a stored one.
    ''' </summary>
    Private Shared _GetDefaultTemplateDesign As Integer? = Nothing
    Private Shared _GetCurrentLanguage As Languages? = Nothing
    Private Shared _GetCurrentLanguage2 As Languages? = Nothing
    Private Shared _GetCurrentLanguageAllowUserSetting As Boolean? = Nothing
    Private Shared _GetPublicAccess_PublicAccessFileType As Integer? = Nothing
    Private Shared _GetContact_FreeTextPosition As Boolean? = Nothing
    Private Shared _GetSettingRelatedProjectsInABView As Integer? = Nothing
    Private Shared _GetSettingUseSelectedFileAsLocationForArchiving As Boolean? = Nothing
    Private Shared _GetSettingDocuments_ShowToolbarForDocumentPreview As Boolean? = Nothing
    Private Shared _GetUseTemplateRolePermissionsAction As Boolean? = Nothing
    Private Shared _GetSettingFileEditSynchronizedProjects As Boolean? = Nothing
    Private Shared _GetSettingContactAllowEditSynchronizedSetting As Boolean? = Nothing
    Private Shared _GetSettingMergeDebugInfoAllowed As Boolean? = Nothing
    Private Shared _GetSetting_GenerateAlertsForEventCreatorAllowed As Boolean? = Nothing
    Private Shared _GetSettingOutlook_AllowShortcutsWhenMultipleImport As Boolean? = Nothing
    Private Shared _GetSettingSearchHints_Enable_AutocompleteInTheSearchBox As Boolean? = Nothing
    ''' <summary>
    ''' For these nullable enum fields, Nothing is also separate from
    ''' SettingDropDownItemNew.NotDefined, the default dropdown value declared above.
    ''' </summary>
    Private Shared _GetSettingPublicAccess_CopyInternalDocuments As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingOfficeIntegration_WordPhrasesTreeExpandDefaultState As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingOfficeIntegration_OutlookArchiveSelectItemsByCTRL As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyComplexity_MixedLowercaseUppercase As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyComplexity_RequireNumbers As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyComplexity_RequireSimbols As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyComplexity_DomainNameConflicts As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyHistoryOrder_CheckHistoryTimes As SettingDropDownItemNew? = Nothing
    Private Shared _GetSettingPasswordPolicyHistoryOrder_MinimumAge As SettingDropDownItemNew? = Nothing

    ''' <summary>
    ''' Private and empty, so the shared Instanse field is the instance available to code outside
    ''' this class.
    ''' </summary>
    Private Sub New()
    End Sub

End Class
End Namespace
