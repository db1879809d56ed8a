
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
