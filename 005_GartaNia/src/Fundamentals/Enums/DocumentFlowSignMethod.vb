Namespace Fundamentals.Enums
    ''' <summary>
    ''' ADPassword takes 1 by position; None = 0 is the default.
    ''' </summary>
    Public Enum DocumentFlowSignMethod
        None = 0
        ADPassword

        ' Further members that callers use, numbered after the last value in order of first use.
        Password = ADPassword
    End Enum
End Namespace
