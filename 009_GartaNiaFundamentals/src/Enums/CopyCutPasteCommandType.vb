' Clipboard command kinds: None is 0, then Copy is 1 and Cut is 2.
Namespace Enums
Public Enum CopyCutPasteCommandType
    None
    Copy
    Cut
End Enum
End Namespace
