' Check-in choices, numbered implicitly from 0 (None) through 5 (UndoEdit).
Namespace Enums
Public Enum DocumentCheckInOption
    None
    MinorVersion
    MajorVersion
    Overwrite
    KeepChecked
    UndoEdit
End Enum
End Namespace
