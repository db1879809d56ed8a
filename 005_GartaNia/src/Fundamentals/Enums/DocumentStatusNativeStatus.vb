Namespace Fundamentals.Enums
    ''' <summary>
    ''' None = 0 is the default, and Journalized is the only other value.
    ''' </summary>
    Public Enum DocumentStatusNativeStatus
        None = 0
        Journalized = 1
    End Enum
End Namespace
