' The drop-down choices the client's start (008 My/MyApplication.UpdateAndProviderEvents.vb) compares its named settings
' with: other names of existing choices.

Namespace Model.Setting
    Partial Public Class DropDownValueNew
        ''' <summary>OpenDnoInSameClient: a .dno file opens in the running client (the Yes choice).</summary>
        Public Const SameClient As SettingDropDownItemNew = SettingDropDownItemNew.Yes
        ''' <summary>ShowConfirmationMessageOnGartaniaExit: the confirmation is shown (the Yes choice).</summary>
        Public Const EnabledDropDown As SettingDropDownItemNew = SettingDropDownItemNew.Yes
    End Class
End Namespace
