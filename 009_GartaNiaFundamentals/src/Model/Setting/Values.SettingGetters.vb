' Reads individual settings out of the shared Settings.AllSettings table and returns them as typed
' values. Each getter keeps its result in a Shared nullable or reference field, so later calls
' skip the lookup. Most getters call ClearResultOfLazyLoading_CheckIsTimeToRun before testing that
' field, fill it from the user-level or admin-level part of the stored value, and then cache a
' hard-coded default when nothing usable came back, so a missing setting is also looked up only
' once. The preview-mode and DirEditing getters prefer a permitted user choice and fall back to
' the admin one, and the DirEditing getters first reload settings when the caller's user differs
' from the one they were loaded for. The tree-view indentation helpers read without caching and
' reset out-of-range indents to 7.
Imports GartaNia.Fundamentals.Model.Licenser
Imports GartaNia.Fundamentals.Model.License


Namespace Model.Setting
    Partial Public Class Values

        ''' <summary>
        ''' Used by the DirEditing getters: a user-level value equal to this number makes them take
        ''' the admin-level value instead.
        ''' </summary>
        Public Const SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE As Integer = 10000

#Region "Old Import Export Settings"

        ''' <summary>
        ''' Only the user-level part of the stored dropdown value is read here; the admin part is
        ''' never consulted. When no item comes back, SecurityPasswordHistoryMaxAge_90 is cached, so
        ''' a missing setting does not trigger a second lookup on the next call.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyHistoryOrder_MaximumAge() As SettingDropDownItemNew
            ' Runs before the cache test on every call, so anything it does to the cached fields
            ' takes effect before this getter decides whether to reuse its value.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            ' The cache field is Nothing only until the first resolution; after that, the stored
            ' item or the fallback is returned directly.
            If (Not _GetSettingPasswordPolicyHistoryOrder_MaximumAge.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.SecurityPasswordHistoryMaxAge_PasswordHistoryOrder_NumberPasswordsRemembered).Value
                _GetSettingPasswordPolicyHistoryOrder_MaximumAge = allValue(TypeSetting.UserSetting)
            End If

            ' This second test adds the default only when the lookup produced nothing; a found
            ' item is kept as it is.
            If (Not _GetSettingPasswordPolicyHistoryOrder_MaximumAge.HasValue) Then
                _GetSettingPasswordPolicyHistoryOrder_MaximumAge = SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90
            End If

            Return _GetSettingPasswordPolicyHistoryOrder_MaximumAge
        End Function
        ''' <summary>
        ''' Nothing means not yet resolved; once filled, including with the fallback, it is reused
        ''' by every later call.
        ''' </summary>
        Private Shared _GetSettingPasswordPolicyHistoryOrder_MaximumAge As SettingDropDownItemNew?

#End Region

#Region "Dropdown Items"


        ''' <summary>
        ''' Turns the cached maximum-age item into a day count. Example: a stored
        ''' SecurityPasswordHistoryMaxAge_180 gives 180, and SecurityPasswordHistoryMaxAge_0 gives
        ''' 0.
        ''' </summary>
        Public Shared Function GetSettingPasswordPolicyHistoryOrder_MaximumAgeInteger(provider As Provider) As Integer

            ' Goes through the cached getter, so the same resolution and default apply here.
            Dim a As SettingDropDownItemNew = GetSettingPasswordPolicyHistoryOrder_MaximumAge()
            Dim b As Integer = 0
            Select Case a
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_0
                    b = 0
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_30
                    b = 30
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_60
                    b = 60
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_90
                    b = 90
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_120
                    b = 120
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_180
                    b = 180
                Case SettingDropDownItemNew.SecurityPasswordHistoryMaxAge_365
                    b = 365
                ' Any item outside the seven listed gives 90, which matches the getter's own
                ' default, so an unexpected item still yields a usable day count.
                Case Else
                    b = 90
            End Select
            Return b

        End Function
        ''' <summary>
        ''' Cache for GetSettingDocument_DefaultPreviewMode; empty until resolved, and then holding
        ''' the user item, the admin item or the vertical default.
        ''' </summary>
        Private Shared _GetSettingDocument_DefaultPreviewMode As SettingDropDownItemNew?
        ''' <summary>
        ''' returns the value of setting Preview Style
        ''' </summary>
        ''' <returns>SettingDropDownItemNew.PreviewStyle_Vertical, if setting is undefined</returns>
        Public Shared Function GetSettingDocument_DefaultPreviewMode() As SettingDropDownItemNew
            ' A user-level item wins only when the value is flagged as a user setting, user
            ' settings are allowed, the stored integer is a defined SettingDropDownItemNew, and
            ' that item is not UseSystemSetting. Every other case takes the admin-level item.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            ' The whole lookup is inside a Try with an empty Catch. Any exception leaves the field
            ' empty, and the PreviewStyle_Vertical default is then cached.
            If (Not _GetSettingDocument_DefaultPreviewMode.HasValue) Then
                Try
                    Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Document_DefaultPreviewMode).Value
                    If (allValue IsNot Nothing) Then
                        Dim isSetByGetAllSettingsMethod As Boolean = False
                        ' Example: IsUserSetting and AllowUserSetting are both True and the user
                        ' integer is PreviewStyle_Vertical, so that item is cached and the admin
                        ' part is never read. If AllowUserSetting is False, this block is skipped
                        ' and the field stays empty, which makes the check below pick the admin
                        ' part.
                        If (allValue.IsUserSetting AndAlso allValue.AllowUserSetting) Then
                            'setting ma user setting
                            Dim usr As Integer = allValue(TypeSetting.UserSetting)
                            ' An integer that names no member of the enum is treated like an unset
                            ' choice and sends resolution to the admin part instead of being cast.
                            If (Not System.Enum.IsDefined(GetType(SettingDropDownItemNew), usr)) Then
                                isSetByGetAllSettingsMethod = True
                            Else
                                Dim value2 As SettingDropDownItemNew = CType(usr, SettingDropDownItemNew)
                                ' UseSystemSetting defers to the admin value, so it is never
                                ' cached itself.
                                If (value2 = SettingDropDownItemNew.UseSystemSetting) Then
                                    'ak je user setting "Use System setting" v tomto pripade, kvoli tomu ze sa poziva metoda asi v async 
                                    'pripade potom user setting nefunguje ako sa ma a potrebujem pouzit system setting
                                    isSetByGetAllSettingsMethod = True
                                Else
                                    'Setting mame vyhovuje poziadavkam
                                    _GetSettingDocument_DefaultPreviewMode = value2
                                End If
                            End If

                        End If
                        ' Either condition is enough to use the admin part: an explicit redirect
                        ' from the checks above, or a skipped user branch that left nothing
                        ' cached.
                        Dim a1 As Boolean = isSetByGetAllSettingsMethod Or (Not _GetSettingDocument_DefaultPreviewMode.HasValue)
                        If (a1) Then
                            'user setting je vynulovany sa vezme setting administratorskeho nastavenia
                            _GetSettingDocument_DefaultPreviewMode = allValue(TypeSetting.AdminSetting)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            ' Reached after a swallowed exception, a Nothing value, or an admin part that produced
            ' nothing.
            If (Not _GetSettingDocument_DefaultPreviewMode.HasValue) Then
                _GetSettingDocument_DefaultPreviewMode = SettingDropDownItemNew.PreviewStyle_Vertical
            End If

            Return _GetSettingDocument_DefaultPreviewMode

        End Function

        ''' <summary>
        ''' Same user-level-only pattern as the password-age getter, with No as the cached default.
        ''' </summary>
        Public Shared Function GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (Not _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook.HasValue) Then
                ' There is no Try here, so an exception from AllSettings reaches the caller and
                ' nothing is cached.
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Extarct_Attahcments_When_DragDrop_From_Outlook).Value
                _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook.HasValue) Then
                _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook = SettingDropDownItemNew.No
            End If

            Return _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook
        End Function
        Private Shared _GetSettingExtarct_Attahcments_When_DragDrop_From_Outlook As SettingDropDownItemNew?

        ''' <summary>
        ''' User-level dropdown item, defaulting to No when the lookup yields nothing.
        ''' </summary>
        Public Shared Function OfficeIntegration_OutlookArchiveSelectLastUsedFolder() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (Not _OfficeIntegration_OutlookArchiveSelectLastUsedFolder.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.OfficeIntegration_OutlookArchiveSelectLastUsedFolder).Value
                _OfficeIntegration_OutlookArchiveSelectLastUsedFolder = allValue(TypeSetting.UserSetting)
            End If

            If (Not _OfficeIntegration_OutlookArchiveSelectLastUsedFolder.HasValue) Then
                _OfficeIntegration_OutlookArchiveSelectLastUsedFolder = SettingDropDownItemNew.No
            End If

            Return _OfficeIntegration_OutlookArchiveSelectLastUsedFolder
        End Function
        Private Shared _OfficeIntegration_OutlookArchiveSelectLastUsedFolder As SettingDropDownItemNew?


        ''' <summary>
        ''' Only the admin-level integer is consulted, and only a value above zero is taken. Zero, a
        ''' negative number, a missing value or a failed lookup all end with 600 cached. Example:
        ''' admin value 0 gives 600; admin value 1200 gives 1200.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingTimeout_HeavySqlCommand As Integer
            Get
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If (Not _GetSettingTimeout_HeavySqlCommand.HasValue) Then
                    Dim intaerVal As IntegerValue = Nothing
                    ' A failing lookup is caught and leaves intaerVal as Nothing, which leads to
                    ' the default instead of propagating the exception.
                    Try
                        intaerVal = Settings.AllSettings(SettingEnum.Settings_General_GetSettingTimeout_HeavySqlCommand).Value
                    Catch ex As Exception
                        'Setting nezni - jedna se o globalni setting (Jedno pro celou aplikaci a nery napojeno na Firm a Uziv
                        'je to podobne jako GetSettingPasswordPolicyHistoryOrder_NumberPasswordsRemembered 
                    End Try

                    ' AndAlso tests for Nothing first, so the indexer is never read after a failed
                    ' lookup.
                    If (intaerVal IsNot Nothing AndAlso intaerVal(TypeSetting.AdminSetting) > 0) Then
                        _GetSettingTimeout_HeavySqlCommand = intaerVal(TypeSetting.AdminSetting)
                    End If

                End If

                If (Not _GetSettingTimeout_HeavySqlCommand.HasValue) Then
                    _GetSettingTimeout_HeavySqlCommand = 600
                End If

                Return _GetSettingTimeout_HeavySqlCommand
            End Get
        End Property
        Private Shared _GetSettingTimeout_HeavySqlCommand As Integer?


        ''' <summary>
        ''' Same positive-admin-value rule as the heavy SQL timeout, with 10 as the default. A
        ''' stored 3 returns 3; a stored 0 or -5 returns 10.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingAlertSystem_ShowDesktopAlertsSleep As Integer
            Get
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If (Not _GetSettingAlertSystem_ShowDesktopAlertsSleep.HasValue) Then
                    Dim intaerVal As IntegerValue = Nothing
                    Try
                        intaerVal = Settings.AllSettings(SettingEnum.AlertSystem_ShowDesktopAlertsSleep).Value
                    Catch ex As Exception
                        'Setting nezni - jedna se o globalni setting (Jedno pro celou aplikaci a nery napojeno na Firm a Uziv
                        'je to podobne jako GetSettingPasswordPolicyHistoryOrder_NumberPasswordsRemembered 
                    End Try

                    If (intaerVal IsNot Nothing AndAlso intaerVal(TypeSetting.AdminSetting) > 0) Then
                        _GetSettingAlertSystem_ShowDesktopAlertsSleep = intaerVal(TypeSetting.AdminSetting)
                    End If

                End If

                If (Not _GetSettingAlertSystem_ShowDesktopAlertsSleep.HasValue) Then
                    _GetSettingAlertSystem_ShowDesktopAlertsSleep = 10
                End If

                Return _GetSettingAlertSystem_ShowDesktopAlertsSleep
            End Get
        End Property
        Private Shared _GetSettingAlertSystem_ShowDesktopAlertsSleep As Integer?

        ''' <summary>
        ''' Same rule and the same default of 10 as the desktop-alerts value, applied to its own
        ''' setting and field.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingAlertSystem_RelaodAlertsInfoSleep As Integer
            Get
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If (Not _GetSettingAlertSystem_RelaodAlertsInfoSleep.HasValue) Then
                    Dim intaerVal As IntegerValue = Nothing
                    Try
                        intaerVal = Settings.AllSettings(SettingEnum.AlertSystem_RelaodAlertsInfoSleep).Value
                    Catch ex As Exception
                        'Setting nezni - jedna se o globalni setting (Jedno pro celou aplikaci a nery napojeno na Firm a Uziv
                        'je to podobne jako GetSettingPasswordPolicyHistoryOrder_NumberPasswordsRemembered 
                    End Try

                    If (intaerVal IsNot Nothing AndAlso intaerVal(TypeSetting.AdminSetting) > 0) Then
                        _GetSettingAlertSystem_RelaodAlertsInfoSleep = intaerVal(TypeSetting.AdminSetting)
                    End If

                End If

                If (Not _GetSettingAlertSystem_RelaodAlertsInfoSleep.HasValue) Then
                    _GetSettingAlertSystem_RelaodAlertsInfoSleep = 10
                End If

                Return _GetSettingAlertSystem_RelaodAlertsInfoSleep
            End Get
        End Property
        Private Shared _GetSettingAlertSystem_RelaodAlertsInfoSleep As Integer?


        ''' <summary>
        ''' Id instalace programu pouzivama pro identifikaci instalace produktu napriklad v ({locka }SQL)
        ''' </summary>
        Public Shared Function GetInstallationId(ByVal provider As Provider) As Integer
            ' Unlike the other integer getters, there is no positive check: any admin-level
            ' integer, including 0 or a negative one, is cached as found. The lookup is not
            ' wrapped in Try, so an exception from AllSettings reaches the caller.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (Not _GetInstallationId.HasValue) Then
                Dim intaerVal As IntegerValue = Settings.AllSettings(SettingEnum.InstaldID).Value
                ' Only a Nothing IntegerValue leaves the field empty.
                If (intaerVal IsNot Nothing) Then
                    _GetInstallationId = intaerVal(TypeSetting.AdminSetting)
                End If
            End If
            If (Not _GetInstallationId.HasValue) Then
                ' The report uses the caller's provider. If this call returns, 0 is cached, and
                ' later calls return 0 without reporting again.
                Log.LogException.ThrowDebugExceptionFromClient(provider, "DEV Say: there is debug exception: not implemented setting in GetInstallationId()", True)
                _GetInstallationId = 0
            End If

            Return _GetInstallationId
        End Function
        Private Shared _GetInstallationId As Integer?

        Public Shared ReadOnly Property SystemMonitoring_LastDateTimeCheck() As Date
            Get
                ' The admin-level date is taken only when it is strictly later than
                ' General.MIN_DATE. An equal or earlier date, a missing value or a failed lookup
                ' caches MIN_DATE itself, so callers get MIN_DATE for all of these cases and the
                ' lookup is not repeated.
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If (Not _SystemMonitoring_LastDateTimeCheck.HasValue) Then
                    Dim dateVal As DateValue = Nothing
                    Try
                        dateVal = Settings.AllSettings(SettingEnum.SystemMonitoring_LastDateTimeCheck).Value
                    Catch ex As Exception
                    End Try

                    ' AndAlso keeps Item from being read when the lookup failed and dateVal is
                    ' Nothing.
                    If (dateVal IsNot Nothing AndAlso dateVal.Item(TypeSetting.AdminSetting) > GartaNia.Fundamentals.General.MIN_DATE) Then
                        _SystemMonitoring_LastDateTimeCheck = dateVal.Item(TypeSetting.AdminSetting)
                    End If
                End If

                If (Not _SystemMonitoring_LastDateTimeCheck.HasValue) Then
                    _SystemMonitoring_LastDateTimeCheck = GartaNia.Fundamentals.General.MIN_DATE
                End If

                Return _SystemMonitoring_LastDateTimeCheck
            End Get
        End Property
        Private Shared _SystemMonitoring_LastDateTimeCheck As Date?

        Public Shared ReadOnly Property SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore() As Date
            Get
                ' Same date rule as SystemMonitoring_LastDateTimeCheck: a later-than-MIN_DATE
                ' admin value or MIN_DATE, cached in its own field.
                ClearResultOfLazyLoading_CheckIsTimeToRun()

                If (Not _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore.HasValue) Then
                    Dim dateVal As DateValue = Nothing
                    Try
                        dateVal = Settings.AllSettings(SettingEnum.SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore).Value
                    Catch ex As Exception
                    End Try

                    If (dateVal IsNot Nothing AndAlso dateVal.Item(TypeSetting.AdminSetting) > GartaNia.Fundamentals.General.MIN_DATE) Then
                        _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore = dateVal.Item(TypeSetting.AdminSetting)
                    End If
                End If

                If (Not _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore.HasValue) Then
                    _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore = GartaNia.Fundamentals.General.MIN_DATE
                End If

                Return _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore
            End Get
        End Property
        Private Shared _SystemMonitoring_LastDateTimeCheckOfFreeDiskSpaceOnDocumentStore As Date?

        Public Shared Function GetColumnViewForMailListValue(ByVal provider As Provider) As Value
            ' The cache is tested by reference. The provider matters only for the first
            ' resolution: with one, the value comes from Value.LoadById; without one, it comes
            ' from Settings.AllSettings. Later calls return the cached object whichever provider
            ' they pass.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (_GetColumnViewForMailListValue Is Nothing) Then
                If (provider IsNot Nothing) Then
                    _GetColumnViewForMailListValue = Value.LoadById(provider, SettingEnum.Document_ColumnViewForMailList)
                Else
                    _GetColumnViewForMailListValue = Settings.AllSettings(SettingEnum.Document_ColumnViewForMailList).Value
                End If
            End If

            ' If neither source produced a value, a new GartaNiaObjectListValue of ExplorerView is
            ' built for this setting with the text "0" and an empty string. That object is cached
            ' and returned, so this method never returns Nothing.
            If (_GetColumnViewForMailListValue Is Nothing) Then
                _GetColumnViewForMailListValue = New GartaNiaObjectListValue(Of Explorers.ExplorerView)(provider, SettingEnum.Document_ColumnViewForMailList, 0.ToString, String.Empty)
            End If

            Return _GetColumnViewForMailListValue
        End Function
        ''' <summary>
        ''' Holds whichever Value subclass the first resolution produced, so callers may need to
        ''' cast it.
        ''' </summary>
        Private Shared _GetColumnViewForMailListValue As Value

        ''' <summary>
        ''' User-level dropdown item with Authentication_Basic as the fallback; a lookup exception
        ''' is not caught.
        ''' </summary>
        Public Shared Function GetSetting_Notification_Smtp_Auth_Method() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()
            If (Not _GetSetting_Notification_Smtp_Auth_Method.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Notofications_Smtp_Auth_Method_EnabledAuthentication).Value
                _GetSetting_Notification_Smtp_Auth_Method = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetSetting_Notification_Smtp_Auth_Method.HasValue) Then
                _GetSetting_Notification_Smtp_Auth_Method = SettingDropDownItemNew.Authentication_Basic
            End If

            Return _GetSetting_Notification_Smtp_Auth_Method
        End Function
        Private Shared _GetSetting_Notification_Smtp_Auth_Method As SettingDropDownItemNew?

        ''' <summary>
        ''' User-level dropdown item with Notification_SMTP_SecirityMode_Auto as the fallback,
        ''' cached like the others.
        ''' </summary>
        Public Shared Function GetSetting_Notification_Smtp_SecurityMode() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()
            If (Not _GetSetting_Notification_Smtp_SecurityMode.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Notification_Smtp_SecurityMode).Value
                _GetSetting_Notification_Smtp_SecurityMode = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetSetting_Notification_Smtp_SecurityMode.HasValue) Then
                _GetSetting_Notification_Smtp_SecurityMode = SettingDropDownItemNew.Notification_SMTP_SecirityMode_Auto
            End If

            Return _GetSetting_Notification_Smtp_SecurityMode
        End Function
        Private Shared _GetSetting_Notification_Smtp_SecurityMode As SettingDropDownItemNew?


        ''' <summary>
        ''' User-level dropdown item that defaults to No when nothing comes back.
        ''' </summary>
        Public Shared Function GetAllow_Old_Workflows() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()
            If (Not _GetAllow_Old_Workflows.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Allow_Old_Workflows).Value
                _GetAllow_Old_Workflows = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetAllow_Old_Workflows.HasValue) Then
                _GetAllow_Old_Workflows = SettingDropDownItemNew.No
            End If

            Return _GetAllow_Old_Workflows
        End Function
        Private Shared _GetAllow_Old_Workflows As SettingDropDownItemNew?

        ''' <summary>
        ''' This is the one cached getter that does not call
        ''' ClearResultOfLazyLoading_CheckIsTimeToRun first. Its cached value is returned without
        ''' that step. Only a positive admin-level integer is taken; otherwise 5 is cached.
        ''' </summary>
        Public Shared ReadOnly Property GetSettingTConversation_PagingCountOfItemsByOneLoading As Integer
            Get
                If (Not _GetSettingTConversation_PagingCountOfItemsByOneLoading.HasValue) Then
                    Dim intaerVal As IntegerValue = Nothing
                    Try
                        intaerVal = Settings.AllSettings(SettingEnum.Conversation_PagingCountOfItemsByOneLoading).Value
                    Catch ex As Exception
                        'Setting nezni - jedna se o globalni setting (Jedno pro celou aplikaci a nery napojeno na Firm a Uziv
                        'je to podobne jako GetSettingPasswordPolicyHistoryOrder_NumberPasswordsRemembered 
                    End Try

                    If (intaerVal IsNot Nothing AndAlso intaerVal(TypeSetting.AdminSetting) > 0) Then
                        _GetSettingTConversation_PagingCountOfItemsByOneLoading = intaerVal(TypeSetting.AdminSetting)
                    End If

                End If

                If (Not _GetSettingTConversation_PagingCountOfItemsByOneLoading.HasValue) Then
                    _GetSettingTConversation_PagingCountOfItemsByOneLoading = 5
                End If

                Return _GetSettingTConversation_PagingCountOfItemsByOneLoading
            End Get
        End Property
        Private Shared _GetSettingTConversation_PagingCountOfItemsByOneLoading As Integer?

        Public Shared Function GetAdobe_API_ClientId() As String
            ' The cache is tested by Nothing rather than by emptiness, so an empty string from
            ' storage or the String.Empty fallback stays cached and the lookup is not retried.
            ' Only the admin-level text is read.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (_GetAdobe_API_ClientId Is Nothing) Then
                Dim dateVal As StringValue = Settings.AllSettings(SettingEnum.Adobe_API_ClientId).Value
                If (dateVal IsNot Nothing) Then _GetAdobe_API_ClientId = dateVal.Item(TypeSetting.AdminSetting)
            End If

            ' Guarantees a non-Nothing String to callers, so they can test for emptiness without a
            ' Nothing check.
            If (_GetAdobe_API_ClientId Is Nothing) Then _GetAdobe_API_ClientId = String.Empty

            Return _GetAdobe_API_ClientId
        End Function
        Private Shared _GetAdobe_API_ClientId As String

        Public Shared Function GetAdobe_API_ClientSecret() As String
            ' Same caching and admin-level-only rule as the client id getter above, kept in its
            ' own field.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            If (_GetAdobe_API_ClientSecret Is Nothing) Then
                Dim dateVal As StringValue = Settings.AllSettings(SettingEnum.Adobe_API_ClientSecret).Value
                If (dateVal IsNot Nothing) Then _GetAdobe_API_ClientSecret = dateVal.Item(TypeSetting.AdminSetting)
            End If

            If (_GetAdobe_API_ClientSecret Is Nothing) Then _GetAdobe_API_ClientSecret = String.Empty

            Return _GetAdobe_API_ClientSecret
        End Function
        Private Shared _GetAdobe_API_ClientSecret As String

        ''' <summary>
        ''' User-level dropdown item with No as the fallback, following the simple dropdown pattern.
        ''' </summary>
        Public Shared Function GetAdobe_API_DefaultCompression() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()
            If (Not _GetAdobe_API_DefaultCompression.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.Adobe_API_DefaultCompression).Value
                _GetAdobe_API_DefaultCompression = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetAdobe_API_DefaultCompression.HasValue) Then
                _GetAdobe_API_DefaultCompression = SettingDropDownItemNew.No
            End If

            Return _GetAdobe_API_DefaultCompression
        End Function
        Private Shared _GetAdobe_API_DefaultCompression As SettingDropDownItemNew?

        'DirectoryEditingSettings

#Region "DropDown -SettingDropDownItemNew"

        Private Shared Function GetSetting_DirEditing_StandartUserUsed_OfficeDocs(ByVal provider As Provider) As SettingDropDownItemNew
            ' The DirEditing getters first make sure the settings in use belong to the caller's
            ' user. They then resolve the item with the user part preferred and the admin part as
            ' fallback, and finally default to DirEditing_AppDataLocal.
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            Dim isUserSetted As Boolean = False
            Dim pUserId As Integer = 0
            Dim sUserId As Integer = 0
            Dim UserDropDoweValue As DropDownValueNew = Settings.AllSettings(SettingEnum.DirEditing_StandartUserUsed_OfficeDocs).Value
            ' sUserId is the user of the provider attached to the stored value. It stays 0 when
            ' the value, its provider or that provider's current user is Nothing.
            If (UserDropDoweValue IsNot Nothing) Then
                If (UserDropDoweValue.Provider IsNot Nothing) Then
                    If (UserDropDoweValue.Provider.CurrentUser IsNot Nothing) Then
                        sUserId = UserDropDoweValue.Provider.CurrentUser.UserId
                    End If
                End If
            End If
            ' pUserId comes from the caller's provider, and the two ids count as matching only
            ' when sUserId is positive and equal to it. Example: settings held for user 5 and
            ' caller user 5 match; caller user 7 does not.
            If (provider IsNot Nothing) Then
                If (provider.CurrentUser IsNot Nothing) Then
                    pUserId = provider.CurrentUser.UserId
                    If ((sUserId > 0) And sUserId = pUserId) Then
                        isUserSetted = True
                    End If
                End If
            End If
            ' On a mismatch with a caller user above 0, Value.LoadNew(provider, Nothing) runs,
            ' then ClearResultOfLazyLoading, both before this getter's own cache test. With a
            ' Nothing provider or a user id of 0, pUserId stays 0 and nothing is reloaded.
            If ((Not isUserSetted) And (pUserId > 0)) Then
                Value.LoadNew(provider, Nothing)
                ClearResultOfLazyLoading()
            End If

            If (Not _GetSetting_DirEditing_StandartUserUsed_OfficeDocs.HasValue) Then
                ' The value is fetched again instead of reusing the one read above, so whatever
                ' the reload left in AllSettings is what gets resolved.
                UserDropDoweValue = Settings.AllSettings(SettingEnum.DirEditing_StandartUserUsed_OfficeDocs).Value
                If (UserDropDoweValue IsNot Nothing) Then
                    Dim isSetByGetAllSettingsMethod As Boolean = False
                    If (UserDropDoweValue.IsUserSetting AndAlso UserDropDoweValue.AllowUserSetting) Then
                        Dim usr As Integer = UserDropDoweValue(TypeSetting.UserSetting)
                        ' Only the three listed integers are accepted as a user choice.
                        ' SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE and every other number redirect to
                        ' the admin part. Example: a user value of 10359 is cached as is; 10000 or
                        ' 10361 gives the admin value.
                        Select Case usr
                            Case SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE
                                isSetByGetAllSettingsMethod = True
                            Case 10358, 10359, 10360
                                _GetSetting_DirEditing_StandartUserUsed_OfficeDocs = usr
                            Case Else
                                isSetByGetAllSettingsMethod = True
                        End Select
                    End If
                    ' Also true when the user branch was skipped because the value is not a
                    ' permitted user setting, since the field is still empty then.
                    Dim needToTakeTheSettingGlobal As Boolean = isSetByGetAllSettingsMethod Or (Not _GetSetting_DirEditing_StandartUserUsed_OfficeDocs.HasValue)
                    If (needToTakeTheSettingGlobal) Then
                        'user setting je vynulovany sa vezme setting administratorskeho nastavenia
                        _GetSetting_DirEditing_StandartUserUsed_OfficeDocs = UserDropDoweValue(TypeSetting.AdminSetting)
                    End If
                End If
            End If

            ' Reached when the stored value is Nothing or its admin part produced nothing.
            If (Not _GetSetting_DirEditing_StandartUserUsed_OfficeDocs.HasValue) Then
                _GetSetting_DirEditing_StandartUserUsed_OfficeDocs = SettingDropDownItemNew.DirEditing_AppDataLocal
            End If

            Return _GetSetting_DirEditing_StandartUserUsed_OfficeDocs
        End Function
        Private Shared _GetSetting_DirEditing_StandartUserUsed_OfficeDocs As SettingDropDownItemNew?
        ''' <summary>
        ''' Same flow as GetSetting_DirEditing_StandartUserUsed_OfficeDocs, bound to the OtherDocs
        ''' setting and its own field. A change to the resolution rules has to be repeated in all
        ''' four DirEditing getters.
        ''' </summary>
        Private Shared Function GetSetting_DirEditing_StandartUserUsed_OtherDocs(ByVal provider As Provider) As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            Dim isUserSetted As Boolean = False
            Dim pUserId As Integer = 0
            Dim sUserId As Integer = 0
            Dim UserDropDoweValue As DropDownValueNew = Settings.AllSettings(SettingEnum.DirEditing_StandartUserUsed_OtherDocs).Value
            If (UserDropDoweValue IsNot Nothing) Then
                If (UserDropDoweValue.Provider IsNot Nothing) Then
                    If (UserDropDoweValue.Provider.CurrentUser IsNot Nothing) Then
                        sUserId = UserDropDoweValue.Provider.CurrentUser.UserId
                    End If
                End If
            End If
            If (provider IsNot Nothing) Then
                If (provider.CurrentUser IsNot Nothing) Then
                    pUserId = provider.CurrentUser.UserId
                    If ((sUserId > 0) And sUserId = pUserId) Then
                        isUserSetted = True
                    End If
                End If
            End If
            ' The reload and clearing happen on every call with a mismatched user, even when this
            ' getter's field already holds a value.
            If ((Not isUserSetted) And (pUserId > 0)) Then
                Value.LoadNew(provider, Nothing)
                ClearResultOfLazyLoading()
            End If

            If (Not _GetSetting_DirEditing_StandartUserUsed_OtherDocs.HasValue) Then
                UserDropDoweValue = Settings.AllSettings(SettingEnum.DirEditing_StandartUserUsed_OtherDocs).Value
                If (UserDropDoweValue IsNot Nothing) Then
                    Dim isSetByGetAllSettingsMethod As Boolean = False
                    If (UserDropDoweValue.IsUserSetting AndAlso UserDropDoweValue.AllowUserSetting) Then
                        Dim usr As Integer = UserDropDoweValue(TypeSetting.UserSetting)
                        Select Case usr
                            Case SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE
                                isSetByGetAllSettingsMethod = True
                            Case 10358, 10359, 10360
                                _GetSetting_DirEditing_StandartUserUsed_OtherDocs = usr
                            Case Else
                                isSetByGetAllSettingsMethod = True
                        End Select
                    End If
                    Dim needToTakeTheSettingGlobal As Boolean = isSetByGetAllSettingsMethod Or (Not _GetSetting_DirEditing_StandartUserUsed_OtherDocs.HasValue)
                    If (needToTakeTheSettingGlobal) Then
                        'user setting je vynulovany sa vezme setting administratorskeho nastavenia
                        _GetSetting_DirEditing_StandartUserUsed_OtherDocs = UserDropDoweValue(TypeSetting.AdminSetting)
                    End If
                End If
            End If

            If (Not _GetSetting_DirEditing_StandartUserUsed_OtherDocs.HasValue) Then
                _GetSetting_DirEditing_StandartUserUsed_OtherDocs = SettingDropDownItemNew.DirEditing_AppDataLocal
            End If

            Return _GetSetting_DirEditing_StandartUserUsed_OtherDocs
        End Function
        Private Shared _GetSetting_DirEditing_StandartUserUsed_OtherDocs As SettingDropDownItemNew?

        ''' <summary>
        ''' Same user check, reload and user-then-admin resolution as the other DirEditing getters,
        ''' for the LoggedUserUsed_OfficeDocs setting.
        ''' </summary>
        Private Shared Function GetSetting_DirEditing_LoggedUserUsed_OfficeDocs(ByVal provider As Provider) As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            Dim isUserSetted As Boolean = False
            Dim pUserId As Integer = 0
            Dim sUserId As Integer = 0
            Dim UserDropDoweValue As DropDownValueNew = Settings.AllSettings(SettingEnum.DirEditing_LoggedUserUsed_OfficeDocs).Value
            If (UserDropDoweValue IsNot Nothing) Then
                If (UserDropDoweValue.Provider IsNot Nothing) Then
                    If (UserDropDoweValue.Provider.CurrentUser IsNot Nothing) Then
                        sUserId = UserDropDoweValue.Provider.CurrentUser.UserId
                    End If
                End If
            End If
            If (provider IsNot Nothing) Then
                If (provider.CurrentUser IsNot Nothing) Then
                    pUserId = provider.CurrentUser.UserId
                    If ((sUserId > 0) And sUserId = pUserId) Then
                        isUserSetted = True
                    End If
                End If
            End If
            If ((Not isUserSetted) And (pUserId > 0)) Then
                Value.LoadNew(provider, Nothing)
                ClearResultOfLazyLoading()
            End If

            If (Not _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs.HasValue) Then
                UserDropDoweValue = Settings.AllSettings(SettingEnum.DirEditing_LoggedUserUsed_OfficeDocs).Value
                If (UserDropDoweValue IsNot Nothing) Then
                    Dim isSetByGetAllSettingsMethod As Boolean = False
                    If (UserDropDoweValue.IsUserSetting AndAlso UserDropDoweValue.AllowUserSetting) Then
                        Dim usr As Integer = UserDropDoweValue(TypeSetting.UserSetting)
                        Select Case usr
                            Case SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE
                                isSetByGetAllSettingsMethod = True
                            Case 10358, 10359, 10360
                                _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs = usr
                            Case Else
                                isSetByGetAllSettingsMethod = True
                        End Select
                    End If
                    Dim needToTakeTheSettingGlobal As Boolean = isSetByGetAllSettingsMethod Or (Not _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs.HasValue)
                    If (needToTakeTheSettingGlobal) Then
                        'user setting je vynulovany sa vezme setting administratorskeho nastavenia
                        _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs = UserDropDoweValue(TypeSetting.AdminSetting)
                    End If
                End If
            End If

            If (Not _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs.HasValue) Then
                _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs = SettingDropDownItemNew.DirEditing_AppDataLocal
            End If

            Return _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs
        End Function
        Private Shared _GetSetting_DirEditing_LoggedUserUsed_OfficeDocs As SettingDropDownItemNew?
        ''' <summary>
        ''' Fourth copy of the DirEditing resolution, for LoggedUserUsed_OtherDocs, with
        ''' DirEditing_AppDataLocal as its default too.
        ''' </summary>
        Private Shared Function GetSetting_DirEditing_LoggedUserUsed_OtherDocs(ByVal provider As Provider) As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()

            Dim isUserSetted As Boolean = False
            Dim pUserId As Integer = 0
            Dim sUserId As Integer = 0
            Dim UserDropDoweValue As DropDownValueNew = Settings.AllSettings(SettingEnum.DirEditing_LoggedUserUsed_OtherDocs).Value
            If (UserDropDoweValue IsNot Nothing) Then
                If (UserDropDoweValue.Provider IsNot Nothing) Then
                    If (UserDropDoweValue.Provider.CurrentUser IsNot Nothing) Then
                        sUserId = UserDropDoweValue.Provider.CurrentUser.UserId
                    End If
                End If
            End If
            If (provider IsNot Nothing) Then
                If (provider.CurrentUser IsNot Nothing) Then
                    pUserId = provider.CurrentUser.UserId
                    If ((sUserId > 0) And sUserId = pUserId) Then
                        isUserSetted = True
                    End If
                End If
            End If
            If ((Not isUserSetted) And (pUserId > 0)) Then
                Value.LoadNew(provider, Nothing)
                ClearResultOfLazyLoading()
            End If

            If (Not _GetSetting_DirEditing_LoggedUserUsed_OtherDocs.HasValue) Then
                UserDropDoweValue = Settings.AllSettings(SettingEnum.DirEditing_LoggedUserUsed_OtherDocs).Value
                If (UserDropDoweValue IsNot Nothing) Then
                    Dim isSetByGetAllSettingsMethod As Boolean = False
                    If (UserDropDoweValue.IsUserSetting AndAlso UserDropDoweValue.AllowUserSetting) Then
                        Dim usr As Integer = UserDropDoweValue(TypeSetting.UserSetting)
                        Select Case usr
                            Case SETTING_DROPDOWN_ITEM_NEW_MIN_VALUE
                                isSetByGetAllSettingsMethod = True
                            Case 10358, 10359, 10360
                                _GetSetting_DirEditing_LoggedUserUsed_OtherDocs = usr
                            Case Else
                                isSetByGetAllSettingsMethod = True
                        End Select
                    End If
                    Dim needToTakeTheSettingGlobal As Boolean = isSetByGetAllSettingsMethod Or (Not _GetSetting_DirEditing_LoggedUserUsed_OtherDocs.HasValue)
                    If (needToTakeTheSettingGlobal) Then
                        'user setting je vynulovany sa vezme setting administratorskeho nastavenia
                        _GetSetting_DirEditing_LoggedUserUsed_OtherDocs = UserDropDoweValue(TypeSetting.AdminSetting)
                    End If
                End If
            End If

            If (Not _GetSetting_DirEditing_LoggedUserUsed_OtherDocs.HasValue) Then
                _GetSetting_DirEditing_LoggedUserUsed_OtherDocs = SettingDropDownItemNew.DirEditing_AppDataLocal
            End If

            Return _GetSetting_DirEditing_LoggedUserUsed_OtherDocs
        End Function
        Private Shared _GetSetting_DirEditing_LoggedUserUsed_OtherDocs As SettingDropDownItemNew?


#End Region

        ''' <summary>
        ''' User-level dropdown item whose fallback is the OutlookExtensionMainMessage_EML item;
        ''' like the simple getters, it caches after the first call.
        ''' </summary>
        Public Shared Function GetOutlookExtensionMainMessage() As SettingDropDownItemNew
            ClearResultOfLazyLoading_CheckIsTimeToRun()
            If (Not _GetOutlookExtensionMainMessage.HasValue) Then
                Dim allValue As DropDownValueNew = Settings.AllSettings(SettingEnum.OutlookExtensionMainMessage).Value
                _GetOutlookExtensionMainMessage = allValue(TypeSetting.UserSetting)
            End If

            If (Not _GetOutlookExtensionMainMessage.HasValue) Then
                _GetOutlookExtensionMainMessage = SettingDropDownItemNew.OutlookExtensionMainMessage_EML
            End If

            Return _GetOutlookExtensionMainMessage
        End Function
        Private Shared _GetOutlookExtensionMainMessage As SettingDropDownItemNew?
#End Region
#Region "View Settings"
        ''' <summary>
        ''' Skontroluje ci odsadenie stromovej struktury nie je mensie ako 0 alebo vacsie ako maximalna povolena odsadenie.
        ''' Maximum indentation value during Value.Validate() value is not overided to 7
        ''' </summary>
        ''' <param name="indent">Indentation (Input/Output parameter) value of stucture </param>
        ''' <returns>True - validation was passed, False - indent was reseted</returns>
        ''' <remarks>Neviem do ktorej categorie by se hodila</remarks>
        Public Shared Function TreeViewIndentValidate(ByRef indent As Integer) As Boolean
            ' The bounds are inclusive, so 0 and MAX_INDENT_IN_TREEVIEW both pass. Anything
            ' outside is overwritten with 7 through the ByRef parameter and False is returned, so
            ' the caller's variable is already corrected even if the result is ignored. Example:
            ' -2 becomes 7 and the method returns False.
            If indent < 0 OrElse indent > MAX_INDENT_IN_TREEVIEW Then
                indent = 7
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Returns value od setting AdminSetting of Indentation of View settings
        ''' </summary>
        ''' <remarks>Neviem do ktorej categorie by se hodila</remarks>
        Public Shared Function TreeViewIndentGetValue() As Integer
            ' Read fresh on every call, with no cache and no
            ' ClearResultOfLazyLoading_CheckIsTimeToRun. TryCast yields Nothing when the stored
            ' value is not an IntegerValue, which leaves the starting 7 in place.
            Dim iValue As Fundamentals.Model.Setting.IntegerValue = TryCast(Settings.AllSettings(SettingEnum.View_TreeView_Indentation).Value, IntegerValue)
            Dim i As Integer = 7
            If iValue IsNot Nothing Then
                ' Only the admin-level part is read; a user-level indent is not consulted here.
                i = iValue.Item(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
            End If
            ' The Boolean result is not used; the ByRef parameter already puts the corrected
            ' indent in i. Example: a stored -4 comes back as 7.
            Fundamentals.Model.Setting.Values.TreeViewIndentValidate(i)
            Return i
        End Function

#End Region

    End Class

End Namespace
