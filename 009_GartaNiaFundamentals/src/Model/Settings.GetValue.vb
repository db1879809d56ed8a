' The value of a drop-down setting as the client's quick search (008) reads it.

Namespace Model
    Partial Public Class Settings

        ''' <summary>
        ''' The chosen item of the drop-down setting (the user's value, as the Values getters read
        ''' it); NotDefined when the setting is no drop-down setting.
        ''' </summary>
        Public Shared Function GetValue(settingId As Setting.SettingEnum) As Setting.SettingDropDownItemNew
            Dim dropDown As Setting.DropDownValueNew = TryCast(AllSettings(settingId).Value, Setting.DropDownValueNew)
            If dropDown Is Nothing Then Return Setting.SettingDropDownItemNew.NotDefined
            Return dropDown(Setting.TypeSetting.UserSetting)
        End Function
    End Class
End Namespace
