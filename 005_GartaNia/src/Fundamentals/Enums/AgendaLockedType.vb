Namespace Fundamentals.Enums
    ''' <summary>
    ''' Open = 0 is the default for an unset value.
    ''' </summary>
    Public Enum AgendaLockedType
        Open = 0
        Closed = 1
        DoubleClosed = 2
        ExternalOpen = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        IsOpen = Open
        NotLocked = Open
        External = ExternalOpen
        Canceled = 7
    End Enum
End Namespace
