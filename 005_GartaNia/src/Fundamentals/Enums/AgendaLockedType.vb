Namespace Fundamentals.Enums
    ''' <summary>
    ''' Open = 0 is the default for an unset value.
    ''' </summary>
    Public Enum AgendaLockedType
        Open = 0
        Closed = 1
        DoubleClosed = 2
        ExternalOpen = 3
    End Enum
End Namespace
