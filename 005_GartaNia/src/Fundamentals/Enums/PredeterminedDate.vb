Namespace Fundamentals.Enums
    ''' <summary>
    ''' A date given relative to today, stored as its number (GartaNiaDate.DateTypeInteger and the
    ''' "PredeterminedDate(type,period)" condition text). The numbers follow the order in which both
    ''' evaluators list the cases. The search texts name the same dates differently; those names
    ''' are other names of the same values, matched by what each evaluator computes.
    ''' </summary>
    Public Enum PredeterminedDate
        Today = 0
        Tomorrow = 1
        Tommorow = Tomorrow
        Yesterday = 2
        XDaysAgo = 3
        DaysAgo = XDaysAgo
        TodayMinDays = XDaysAgo
        XDaysFromNow = 4
        InDays = XDaysFromNow
        TodayPlusDays = XDaysFromNow
        ThisYear = 5
        YearFirstDay = ThisYear
        ThisQuarter = 6
        QuarterFirstDay = ThisQuarter
        ThisWeek = 7
        CurrentWeekFirstDay = ThisWeek
        ThisWorkWeek = 8
        NextWeek = ThisWorkWeek
        NextWeekFirstDay = ThisWorkWeek
        YearEnd = 9
        LastYear = YearEnd
        YearLastDay = YearEnd
        QuarterEnd = 10
        LastQuarter = QuarterEnd
        QuarterLastDay = QuarterEnd
        WeekEnd = 11
        ThisMonth = WeekEnd
        CurrentWeekLastDay = WeekEnd
        WorkweekEnd = 12
        NextMonth = WorkweekEnd
        NextWeekLastDay = WorkweekEnd
        ExactDate = 13
    End Enum
End Namespace
