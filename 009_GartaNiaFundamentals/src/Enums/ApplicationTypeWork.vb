Namespace Enums
''' <summary>
''' None is -1, so an unset value of 0 means OnLine, not None.
''' </summary>
Public Enum ApplicationTypeWork
    None = -1

    OnLine = 0
    OffLine = 1
End Enum
End Namespace
