Namespace Enums
''' <summary>
''' Values start at 1, so zero matches no member.
''' </summary>
Public Enum CallerSource
    General = 1
    WinService = 2
    WebService = 3
    UserInterface = 4
    ' Further members that callers use, numbered after the last value in order of first use.
    GUI = UserInterface
    User = UserInterface
End Enum
End Namespace
