Namespace Fundamentals.Enums
    ''' <summary>
    ''' None = 0 is the default, and the other values are explicit.
    ''' </summary>
    Public Enum EmailModel
        None = 0
        Immediately = 1
        Daily = 2
        Weekly = 3
    End Enum
End Namespace
