' Weekdays numbered Sunday 0 to Saturday 6, in the same order as System.DayOfWeek.
Namespace Fundamentals.Enums
    Public Enum Day
        Sunday = 0
        Monday = 1
        Tuesday = 2
        Wednesday = 3
        Thursday = 4
        Friday = 5
        Saturday = 6
    End Enum
End Namespace
