Namespace Enums
''' <summary>
''' None is -1, so an unset value of 0 means OnLine, not None.
''' </summary>
Public Enum ApplicationTypeWork
    None = -1

    OnLine = 0
    OffLine = 1
    ' Further members that callers use, numbered after the last value in order of first use.
    GartaniaClient = OnLine
    WebAddin = 3
    DesktopClient = OnLine
    WorkOffline = OffLine
    Portable = 6
End Enum
End Namespace
