
Namespace Model.Setting

    Partial Public Class Values

        ''' <summary>
        ''' The bit of GetAllowedAction's answer that lets a setting be loaded and kept: a setting
        ''' whose answer lacks Allow stays out of the settings.
        ''' </summary>
        <Flags>
        Public Enum ActionAllowedResult
            Allow = GartaNia.Fundamentals.Model.License.SettingLicenseDependence.ActionOfSetting.LoadFromDB
        End Enum

        ''' <summary>The settings (ids 425, 427 and 428) that say whether a document's contact, user and role parts are copied to its parent file.</summary>
        Private Const SETTINGID_COPY_PARTS_TO_PARENT As SettingEnum = SettingEnum.CopyDocumentContactsPartsToParent
        Private Const SETTINGID_COPY_PARTS_TO_PARENT_User As SettingEnum = SettingEnum.CopyDocumentUsersPartsToParent
        Private Const SETTINGID_COPY_PARTS_TO_PARENT_UserGroup As SettingEnum = SettingEnum.CopyDocumentGroupsPartsToParent

        ' The settings that Values.SharedHelpers reads under these names, matched by the getter each one serves:
        ' the TeamViewer start parameter, the three document title templates, the send-to text and
        ' the default template design.
        Private Const TEAMVIEWER_LINK As SettingEnum = SettingEnum.StartNetviewerCommandParameter
        Private Const TEMPLATE_HTML76803_DOCDEFTITLE As SettingEnum = SettingEnum.Document_Title_ViewDraft
        Private Const TEMPLATE_HTML76804_DOCDEFTITLEPUB As SettingEnum = SettingEnum.Document_Title_ViewPublished
        Private Const TEMPLATE_HTML76805_DOCDEFTITLEDRAFT As SettingEnum = SettingEnum.Document_Title_Edit
        Private Const DOCUMENTS_SEND_TO_DOCUMETNTS As SettingEnum = SettingEnum.Document_SendToDocumetnts
        Private Const SEARCH_TELLERA_MAXRECORDCOUNTDISPLAY As SettingEnum = SettingEnum.DefaultTemplateDesign

        ''' <summary>
        ''' The value of the setting from the loaded settings (Settings.AllSettings); Nothing when
        ''' the setting is obsolete.
        ''' </summary>
        Public Shared Function [Get](ByVal setting As SettingEnum) As Value
            Dim item As Setting = Settings.AllSettings(setting)
            If item Is Nothing Then Return Nothing
            Return item.Value
        End Function

    End Class

End Namespace
