' Lists the modes in which the administration logon dialog can run.
Namespace Forms
    Public Enum AdministrationLogonDlgModes
        RunAtFirstTime
        InputPassword
        ChangePassword
    End Enum
End Namespace
