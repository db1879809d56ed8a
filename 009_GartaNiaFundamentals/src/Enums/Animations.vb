' Names animations; Updating, with value 0, is its single member.
Namespace Enums
Public Enum Animations As Integer
    Updating = 0
End Enum
End Namespace
