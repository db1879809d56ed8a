''' <summary>
''' Numbering starts at 1, so zero, the default of this type, names no folder.
''' </summary>
Public Enum GartaNiaDataFolder
    WorkflowAssemblies = 1
    GartaNiaReader = 2
    Temp = 3
End Enum
