' Reads portal URLs from the signing API's settings endpoint and caches them in shared fields for
' the life of the process. The URL properties fetch through GetApiSetting only while their cache
' is empty. GetApiSetting can ask for a localized value by appending the language name that
' CurrentLanguage resolves once from the application's SigningLanguageId setting. Requests go
' through CommonMethods.ExecuteApiRequest_Settings, so the API address, installation id and API
' key come from CommonMethods.
Imports Newtonsoft.Json
Imports SigningEnums
Imports GartaNia.Fundamentals.Model.Signing
Imports SigningModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Public Class ApiSettings

    Private Const SETTINGS_ENTITY_NAME As String = "settings"
    Private Const SIGNING_PORTAL_URL As String = "SigningPortalUrl"
    Private Const WEB_SIGNING_MARKER_EDITOR_URL As String = "WebSigningMarkerEditorUrl"

    Private Shared CurrentLanguageId As Integer

    ''' <summary>
    ''' The localized flag only matters for the fetch that fills the cache; later reads return the
    ''' cached value whatever the flag. Assigning an empty string forces a fresh fetch on the next
    ''' read.
    ''' </summary>
    Shared Property SigningPortalUrl(Optional localized As Boolean = True) As String
        Get
            If String.IsNullOrEmpty(_SigningPortalUrl) Then
                _SigningPortalUrl = GetApiSetting(SIGNING_PORTAL_URL, localized)
            End If
            Return _SigningPortalUrl
        End Get
        Set(value As String)
            _SigningPortalUrl = value
        End Set
    End Property
    Private Shared _SigningPortalUrl As String

    Shared Property WebSigningMarkerEditorUrl(Optional Localized As Boolean = True) As String
        Get
            If String.IsNullOrEmpty(_WebSigningMarkerEditorUrl) Then
                _WebSigningMarkerEditorUrl = GetApiSetting(WEB_SIGNING_MARKER_EDITOR_URL, Localized)
            End If
            Return _WebSigningMarkerEditorUrl
        End Get
        Set(value As String)
            _WebSigningMarkerEditorUrl = value
        End Set
    End Property
    Private Shared _WebSigningMarkerEditorUrl As String

    Shared ReadOnly Property CurrentLanguage As String
        Get
            ' Null or empty counts as not resolved, so after an exception or an unmapped id the
            ' lookup runs again on every access.
            If String.IsNullOrEmpty(_CurrentLanguage) Then
                Try
                    'Try get language from Signing Portal
                    'Can cause issue if Signing Language does not matching with Web App or Desktop App Language 
                    Dim languageSetting As GartaNia.Fundamentals.Model.Setting.Setting
                    languageSetting = GartaNia.Fundamentals.Model.Settings.AllSettings(GartaNia.Fundamentals.Model.Setting.SettingEnum.SigningLanguageId)
                    If languageSetting IsNot Nothing AndAlso languageSetting.Value IsNot Nothing Then
                        ' The setting holds a language object list; its Value, read as an admin
                        ' setting, yields an integer id. Enum.GetName maps that id to the
                        ' Languages member name, or to Nothing if no member has that id.
                        Dim language_id As Integer = CType(languageSetting.Value, GartaNia.Fundamentals.Model.Setting.GartaNiaObjectListValue(Of GartaNia.Fundamentals.Model.Localization.Language)).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting, False)
                        Dim language_name As String = System.Enum.GetName(GetType(GartaNia.Fundamentals.Enums.Languages), language_id)
                        _CurrentLanguage = language_name
                    End If

                    ' [GartaNia Fundamentals.Model.Setting.Setting] does not contains a [Value] when parent rule or grand parent rule is not satisfied. 
                    ' Like parent Rule is [ShowApplyAtPageTab]=false.
                Catch ex As Exception
                    _CurrentLanguage = String.Empty
                End Try
            End If
            Return _CurrentLanguage
        End Get
    End Property
    Private Shared _CurrentLanguage As String

    ''' <summary>
    ''' With localized False, or when no language resolves, no language segment is added to the
    ''' settings request.
    ''' </summary>
    Private Shared Function GetApiSetting(ByVal settingName As String, Optional localized As Boolean = True) As String
        Dim language As String = String.Empty
        If localized Then
            language = CurrentLanguage
        End If
        Return CommonMethods.ExecuteApiRequest_Settings(SETTINGS_ENTITY_NAME, settingName, language)
    End Function

    Public Const SIGNERS_AND_ROLES_MAX_COUNT As Integer = 12
    ''' <summary>
    ''' 52428800 equals 50 × 1024 × 1024.
    ''' </summary>
    Public Const ENVELOPE_DOCS_MAX_SIZE As Long = 52428800

End Class
