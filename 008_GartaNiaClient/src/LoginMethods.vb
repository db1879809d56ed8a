' The login methods of the administrator (the setting AdministratorLoginMethod), as the main
' window compares them (GartaNiaExplorer.SetLabels.vb). The model lists no drop-down items for this
' setting, so the numbers are this client's; an unset setting (0) matches none of them.

''' <summary>How the administrator logs in.</summary>
Public Enum PlatformLoginMethodTypes
    Windows_login = 1
    GartaNia_login = 2
End Enum
