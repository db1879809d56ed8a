Namespace Enums
''' <summary>
''' Unknown is -1, so the default value 0 is General.
''' </summary>
Public Enum DocumentTypeUsage
    Unknown = -1
    General = 0
    Agenda = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    FileSign = 2
    Normal = General
    Regular = General
End Enum
End Namespace
