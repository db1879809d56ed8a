' The user's own setting values as the main window reads them (GartaNiaExplorer.Properties.vb:
' Settings.UserSettingsDictionary.GetSetting(SettingEnum.X)), from the user's preferences.

Partial Friend NotInheritable Class Settings

    ''' <summary>The setting values the user has set himself (from his application preferences).</summary>
    Friend Shared ReadOnly Property UserSettingsDictionary As UserSettingValues
        Get
            Return New UserSettingValues()
        End Get
    End Property

    Friend NotInheritable Class UserSettingValues
        ''' <summary>The user's own value of the setting, or Nothing when he has not set it.</summary>
        Public Function GetSetting(setting As Global.GartaNia.Fundamentals.Model.Setting.SettingEnum) As Global.GartaNia.Fundamentals.Model.Setting.Value
            Dim preferences As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences = Global.GartaNia.Client.Common.MyApplication.ApplicationUserPreferences
            If preferences Is Nothing OrElse preferences.UserSettings Is Nothing Then Return Nothing
            Dim result As Global.GartaNia.Fundamentals.Model.Setting.Value = Nothing
            If preferences.UserSettings.TryGetValue(setting, result) Then Return result
            Return Nothing
        End Function
    End Class

End Class
