' File states: None at 0, then Active, Passive and Closed at 1 to 3.
Namespace Fundamentals.Enums
    Public Enum FileStatusNativeStatus
        None = 0
        Active = 1
        Passive = 2
        Closed = 3
    End Enum
End Namespace
