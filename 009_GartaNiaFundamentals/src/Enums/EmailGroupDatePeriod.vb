' Date buckets for grouping e-mail, numbered implicitly from Undefined at 0 to Older at 15.
Namespace Enums
Public Enum EmailGroupDatePeriod
    Undefined
    Today
    Yesterday
    Monday
    Tuesday
    Wednesday
    Thursday
    Friday
    Saturday
    Sunday
    LastWeek
    TwoWeeksAgo
    ThreeWeeksAgo
    EarlierThisMonth
    LastMonth
    Older
End Enum
End Namespace
