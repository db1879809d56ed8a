Namespace Fundamentals.Enums
    ''' <summary>
    ''' A date given relative to today, stored as its number (GartaNiaDate.DateTypeInteger and the
    ''' "PredeterminedDate(type,period)" condition text). The numbers follow the order in which both
    ''' evaluators list the cases. The search texts name the same dates differently; those names
    ''' are other names of the same values, matched by what each evaluator computes.
    ''' Within one value the names stand in the order that makes ToString (under Mono) give the main name,
    ''' the one without the "another name of" remark; adding members can change that, so check it again.
    ''' </summary>
    Public Enum PredeterminedDate
        Today = 0
        Tomorrow = 1
        Tommorow = 1 ' another name of Tomorrow
        Yesterday = 2
        DaysAgo = 3 ' another name of XDaysAgo
        XDaysAgo = 3
        TodayMinDays = 3 ' another name of XDaysAgo
        XDaysFromNow = 4
        InDays = 4 ' another name of XDaysFromNow
        TodayPlusDays = 4 ' another name of XDaysFromNow
        YearFirstDay = 5 ' another name of ThisYear
        ThisYear = 5
        QuarterFirstDay = 6 ' another name of ThisQuarter
        ThisQuarter = 6
        CurrentWeekFirstDay = 7 ' another name of ThisWeek
        ThisWeek = 7
        NextWeek = 8 ' another name of ThisWorkWeek
        ThisWorkWeek = 8
        NextWeekFirstDay = 8 ' another name of ThisWorkWeek
        YearEnd = 9
        LastYear = 9 ' another name of YearEnd
        YearLastDay = 9 ' another name of YearEnd
        LastQuarter = 10 ' another name of QuarterEnd
        QuarterEnd = 10
        QuarterLastDay = 10 ' another name of QuarterEnd
        ThisMonth = 11 ' another name of WeekEnd
        CurrentWeekLastDay = 11 ' another name of WeekEnd
        WeekEnd = 11
        NextMonth = 12 ' another name of WorkweekEnd
        WorkweekEnd = 12
        NextWeekLastDay = 12 ' another name of WorkweekEnd
        ExactDate = 13
    End Enum
End Namespace
