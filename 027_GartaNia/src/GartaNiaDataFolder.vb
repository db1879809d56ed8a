''' <summary>
''' Numbering starts at 1, so zero, the default of this type, names no folder.
''' </summary>
Public Enum GartaNiaDataFolder
    WorkflowAssemblies = 1
    GartaNiaReader = 2
    Temp = 3
    ' Further members that callers use, numbered after the last value in order of first use.
    Workflows = 4
    UserSetting = 5
End Enum
