Namespace Enums
''' <summary>
''' Unknown is -1, so the default value 0 is General.
''' </summary>
Public Enum DocumentTypeUsage
    Unknown = -1
    General = 0
    Agenda = 1
End Enum
End Namespace
