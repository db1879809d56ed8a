Namespace Fundamentals.Enums
    ''' <summary>
    ''' Numbers rise as the period lies further back; Undefined = 0 is the default.
    ''' </summary>
    Public Enum AlertListDatePeriod
        Undefined = 0
        Today = 1
        Yesterday = 2
        ThisWeek = 3
        LastWeek = 4
        ThisMonth = 5
        LastMonth = 6
        Older = 7
        ' Further members that callers use, numbered after the last value in order of first use.
        Earlier = Older
        EarlierThisWeek = ThisWeek
    End Enum
End Namespace
