Namespace Fundamentals.Enums
    ''' <summary>
    ''' None = 0 is the default, and Journalized is the only other value.
    ''' </summary>
    Public Enum DocumentStatusNativeStatus
        None = 0
        Journalized = 1
        ' Further members that callers use, numbered after the last value in order of first use.
        Locked_Journalized = Journalized
    End Enum
End Namespace
