' The named system settings the client's start reads as Settings.X.Value.Value (My/MyApplication.UpdateAndProviderEvents.vb),
' written from those callers: a drop-down setting gives the user's choice, a text setting its text.
' The cloud update location (FTP_HTTPS_*) has no system setting; it is read from the client's
' configuration file (appSettings), empty when absent.

Partial Friend NotInheritable Class Settings

    ''' <summary>A named setting: Value.Value is its current value.</summary>
    Friend NotInheritable Class NamedSetting(Of T)
        Private ReadOnly _Read As Func(Of T)

        Friend Sub New(read As Func(Of T))
            _Read = read
        End Sub

        Public ReadOnly Property Value As NamedSettingValue(Of T)
            Get
                Return New NamedSettingValue(Of T)(_Read())
            End Get
        End Property
    End Class

    Friend NotInheritable Class NamedSettingValue(Of T)
        Friend Sub New(value As T)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As T
    End Class

    Private Shared Function DropDown(setting As Fundamentals.Model.Setting.SettingEnum) As NamedSetting(Of Fundamentals.Model.Setting.SettingDropDownItemNew)
        Return New NamedSetting(Of Fundamentals.Model.Setting.SettingDropDownItemNew)(
            Function()
                If Fundamentals.Model.Settings.IsAllSettingsEmpty Then Return Fundamentals.Model.Setting.SettingDropDownItemNew.NotDefined
                Return Fundamentals.Model.Settings.GetValue(setting)
            End Function)
    End Function

    Private Shared Function AppSetting(name As String) As NamedSetting(Of String)
        Return New NamedSetting(Of String)(Function() If(System.Configuration.ConfigurationManager.AppSettings(name), String.Empty))
    End Function

    Public Shared ReadOnly Property OpenDnoInSameClient As NamedSetting(Of Fundamentals.Model.Setting.SettingDropDownItemNew) = DropDown(Fundamentals.Model.Setting.SettingEnum.OpenDnoInSameClient)
    Public Shared ReadOnly Property ShowConfirmationMessageOnGartaniaExit As NamedSetting(Of Fundamentals.Model.Setting.SettingDropDownItemNew) = DropDown(Fundamentals.Model.Setting.SettingEnum.ShowConfirmationMessageOnGartaniaExit)
    Public Shared ReadOnly Property FTP_HTTPS_CloudPath As NamedSetting(Of String) = AppSetting("FTP_HTTPS_CloudPath")
    Public Shared ReadOnly Property FTP_HTTPS_CloudLogin As NamedSetting(Of String) = AppSetting("FTP_HTTPS_CloudLogin")
    Public Shared ReadOnly Property FTP_HTTPS_CloudPassword As NamedSetting(Of String) = AppSetting("FTP_HTTPS_CloudPassword")
End Class
