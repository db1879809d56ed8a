Namespace Enums
''' <summary>
''' Values start at 1, so zero matches no member.
''' </summary>
Public Enum CallerSource
    General = 1
    WinService = 2
    WebService = 3
    UserInterface = 4
End Enum
End Namespace
