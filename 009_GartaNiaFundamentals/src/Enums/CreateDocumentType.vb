Namespace Enums
''' <summary>
''' Unknown is -1, so the default value 0 is Draft.
''' </summary>
public enum CreateDocumentType
    Unknown = -1
    Draft = 0
    Publish = 1
    Custom = 2
    ' Further members that callers use, numbered after the last value in order of first use.
    NewVersion = 3
End Enum
End Namespace
