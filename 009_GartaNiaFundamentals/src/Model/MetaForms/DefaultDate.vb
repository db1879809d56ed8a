' Lists twenty default-date choices for a form field, numbered consecutively from 1 to 20.
Namespace Model.MetaForms
    Public Enum DefaultDate
        ''' <summary>
        ''' NotSet is 1, not 0, so a zero-initialised DefaultDate variable holds no named member.
        ''' </summary>
        NotSet = 1
        Today = 2
        Yesterday = 3
        Tomorrow = 4
        CurrentWeekFirstDay = 5
        CurrentWeekLastDay = 6
        CurrentMonthFirstDay = 7
        CurrentMonthLastDay = 8
        NextMonthFirstDay = 9
        NextMonthLastDay = 10
        CurrentQuarterFirstDay = 11
        CurrentQuarterLastDay = 12
        NextQuarterFirstDay = 13
        NextQuarterLastDay = 14
        CurrentYearFirstDay = 15
        CurrentYearLatDay = 16
        NextYearFirstDay = 17
        NextYearLastDay = 18
        TodayPlusMinuse = 19
        TodayPlusMinuseWorkingDays = 20
    End Enum
End Namespace
