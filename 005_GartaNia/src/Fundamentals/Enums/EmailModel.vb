Namespace Fundamentals.Enums
    ''' <summary>
    ''' None = 0 is the default, and the other values are explicit.
    ''' </summary>
    Public Enum EmailModel
        None = 0
        Immediately = 1
        Daily = 2
        Weekly = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        EmailMessage = 4
        AllWithSubscription = 5
    End Enum
End Namespace
