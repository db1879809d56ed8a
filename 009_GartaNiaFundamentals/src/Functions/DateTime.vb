' Turns dates into display text and into relative period buckets, measured against the current
' local clock. FormatForStartPage yields a time, a localized today/yesterday/weekday word or a
' formatted date, and tells the caller through a ByRef flag whether a preposition should precede
' it. DateToEmailGroupDatePeriod and DateToAlertListDatePeriod sort a date into today, yesterday,
' week and month buckets that rest on Week.FirstDayOfWeek and therefore on the current thread
' culture. The email variant also returns each bucket's date range, and
' EmailGroupDatePeriodToString turns its result into a label. The remaining helpers test sentinel
' dates and prepare dates for SQL parameters.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Objects

Namespace Functions

    Public Class [DateTime]

        ''' <summary>Formats the datetime from the startpage.</summary>
        ''' <param name="dt">The datetime.</param>
        ''' <param name="language">The <see cref="Language">language</see> as the correct (user) language can be set.</param>
        ''' <param name="useLowercase">Flag indicating if lowercase spelling should be used.</param>
        ''' <param name="useShortDate">Flag indicating if date should be formatted as short date.</param>
        ''' <param name="useTimeForToday">Flag indicating if the time should be used as the formatted value if the date is today.</param>
        ''' <param name="usePrepositionWithDate">Out-parameter that is used to indicate if the formatted datetime should be preceded with a preposition.</param>
        ''' <param name="useAdvancedFormatting">Flag indicating that instead of formatted date, a relative value should be returned (e.g. Yesterday instead of oct. 26).</param>
        ''' <returns>The datetime formatted as a string. Can be a fully formatted date, relative value or short date.</returns>
        Public Shared Function FormatForStartPage(dt As Date,
                                                  language As Languages,
                                                  useLowercase As Boolean,
                                                  useShortDate As Boolean,
                                                  useTimeForToday As Boolean,
                                                  ByRef usePrepositionWithDate As Boolean,
                                                  Optional useAdvancedFormatting As Boolean = True) As String
            ' Any date at or before General.MIN_DATE counts as unset: the result is empty and the
            ' preposition flag is cleared, so the caller prints nothing.
            If dt <= General.MIN_DATE Then
                usePrepositionWithDate = False
                Return String.Empty
            End If

            ' With advanced formatting off, no relative words are produced; "d" follows the
            ' current culture's short date pattern, while "dd-MM-yyyy" is fixed regardless of
            ' culture.
            If Not useAdvancedFormatting Then
                usePrepositionWithDate = True
                If useShortDate Then
                    Return dt.ToString("dd-MM-yyyy")
                Else
                    Return dt.ToString("d")
                End If
            End If

            ' Date.Now is read once here, so every comparison in the block uses the same day even
            ' if the clock passes midnight during the call.
            With Date.Now
                ' For today the preposition is dropped; "t" gives the culture's short time,
                ' otherwise the localized today label is returned, lowercased on request.
                If .Date = dt.Date Then
                    usePrepositionWithDate = False
                    If useTimeForToday Then
                        Return dt.ToString("t")
                    Else
                        If useLowercase Then
                            Return Label.GetLabel("@Search_Today").ToLower
                        Else
                            Return Label.GetLabel("@Search_Today")
                        End If
                    End If
                End If


                If .Date.AddDays(-1) = dt.Date Then
                    usePrepositionWithDate = False
                    If useLowercase Then
                        Return Label.GetLabel("@Search_Yesterday").ToLower
                    Else
                        Return Label.GetLabel("@Search_Yesterday")
                    End If
                End If

                ' This range is two to six days back inclusive: with today Wednesday the 10th,
                ' Friday the 5th passes (8 >= 5 and 3 < 5) and shows as "Friday", while the 3rd
                ' fails the second test and falls through to a formatted date. Weekday labels are
                ' not lowercased even when useLowercase is set.
                If .Date.AddDays(-2) >= dt.Date AndAlso Date.Today.Date.AddDays(-7) < dt.Date Then
                    usePrepositionWithDate = True
                    Select Case dt.DayOfWeek
                        Case DayOfWeek.Monday
                            Return Label.GetLabel("@general_Monday")
                        Case DayOfWeek.Tuesday
                            Return Label.GetLabel("@general_Tuesday")
                        Case DayOfWeek.Wednesday
                            Return Label.GetLabel("@general_Wednesday")
                        Case DayOfWeek.Thursday
                            Return Label.GetLabel("@general_Thursday")
                        Case DayOfWeek.Friday
                            Return Label.GetLabel("@general_Friday")
                        Case DayOfWeek.Saturday
                            Return Label.GetLabel("@general_Saturday")
                        Case DayOfWeek.Sunday
                            Return Label.GetLabel("@general_Sunday")
                    End Select
                End If
            End With

            ' Older dates, and any date after today because none of the tests above match it, end
            ' here as a formatted date with the preposition flag set.
            usePrepositionWithDate = True
            If useShortDate Then
                Return dt.ToString("dd-MM-yyyy")
            Else
                Return dt.ToString("d")
            End If
        End Function
        ''' <summary>
        ''' Assigns a date to one email grouping bucket and, through the optional ByRef arguments,
        ''' reports that bucket's first and last day. Buckets are tested from newest to oldest and
        ''' the first match wins, so a date that fits both a week bucket and a month bucket takes
        ''' the week bucket. Dates at or before General.MIN_DATE give Undefined and leave both range
        ''' arguments untouched.
        ''' </summary>
        Public Shared Function DateToEmailGroupDatePeriod(dt As Date, Optional ByRef startDate As Date = Nothing, Optional ByRef endDate As Date = Nothing) As EmailGroupDatePeriod
            If dt <= General.MIN_DATE Then
                Return EmailGroupDatePeriod.Undefined
            End If

            ' Comparisons use today at midnight, so dt is reduced with .Date before each
            ' comparison.
            With Date.Now.Date
                If dt.Date = .Date Then
                    startDate = dt.Date
                    endDate = startDate
                    Return EmailGroupDatePeriod.Today
                End If
                If dt.Date = .AddDays(-1).Date Then
                    startDate = dt.Date
                    endDate = startDate
                    Return EmailGroupDatePeriod.Yesterday
                End If

                ' Covers this culture week from its first day up to the day before yesterday;
                ' GetDayOfWeekDate scans that same span, so the start date it finds is dt's own
                ' calendar day. When today is the first or second day of the week this span is
                ' empty and the tests below take over.
                If ([DateTime].Week.FirstDayOfWeek() <= dt.Date) And (dt.Date < .AddDays(-1).Date) Then
                    Select Case dt.DayOfWeek
                        Case DayOfWeek.Monday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Monday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Monday
                        Case DayOfWeek.Tuesday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Tuesday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Tuesday
                        Case DayOfWeek.Wednesday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Wednesday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Wednesday
                        Case DayOfWeek.Thursday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Thursday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Thursday
                        Case DayOfWeek.Friday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Friday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Friday
                        Case DayOfWeek.Saturday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Saturday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Saturday
                        Case DayOfWeek.Sunday
                            startDate = GetDayOfWeekDate([DateTime].Week.FirstDayOfWeek(), .AddDays(-2), DayOfWeek.Sunday)
                            endDate = startDate
                            Return EmailGroupDatePeriod.Sunday
                    End Select
                End If

                ' Last week, two weeks ago and three weeks ago are full culture weeks found from
                ' today minus 7, 14 and 21 days; each range runs from that week's first day for
                ' seven days.
                If [DateTime].Week.FirstDayOfWeek(.AddDays(-7)) <= dt.Date Then
                    If dt.Date <= [DateTime].Week.FirstDayOfWeek(.AddDays(-7)).AddDays(6) Then
                        startDate = [DateTime].Week.FirstDayOfWeek(.AddDays(-7))
                        endDate = startDate.AddDays(6)
                        Return EmailGroupDatePeriod.LastWeek
                    End If
                End If

                If [DateTime].Week.FirstDayOfWeek(.AddDays(-14)) <= dt.Date Then
                    If dt.Date <= [DateTime].Week.FirstDayOfWeek(.AddDays(-14)).AddDays(6) Then
                        startDate = [DateTime].Week.FirstDayOfWeek(.AddDays(-14))
                        endDate = startDate.AddDays(6)
                        Return EmailGroupDatePeriod.TwoWeeksAgo
                    End If
                End If

                If [DateTime].Week.FirstDayOfWeek(.AddDays(-21)) <= dt.Date Then
                    If dt.Date <= [DateTime].Week.FirstDayOfWeek(.AddDays(-21)).AddDays(6) Then
                        startDate = [DateTime].Week.FirstDayOfWeek(.AddDays(-21))
                        endDate = startDate.AddDays(6)
                        Return EmailGroupDatePeriod.ThreeWeeksAgo
                    End If
                End If
                ' EarlierThisMonth runs from the first of this month to the day before the
                ' three-weeks-ago week. Example with a Monday-start culture: today Wednesday 31
                ' January 2024 gives today-21 = Wednesday 10 January, week start Monday 8 January,
                ' so this bucket is 1 to 7 January. If that week starts on or before the first of
                ' the month, the range is empty and nothing matches here.
                If New Date(.Year, .Month, 1) <= dt.Date Then
                    If dt.Date <= [DateTime].Week.FirstDayOfWeek(.AddDays(-21)).AddDays(-1) Then
                        startDate = New Date(.Year, .Month, 1)
                        endDate = [DateTime].Week.FirstDayOfWeek(.AddDays(-21)).AddDays(-1)

                        Return EmailGroupDatePeriod.EarlierThisMonth
                    End If
                End If

                ' LastMonth is the whole previous calendar month, 1 to 31 December in the example
                ' above; the reported range keeps the full month even when some of its days were
                ' already claimed by the week buckets.
                If New Date(.Year, .Month, 1).AddMonths(-1) <= dt.Date Then
                    If dt.Date <= New Date(.Year, .Month, 1).AddDays(-1) Then
                        startDate = New Date(.Year, .Month, 1).AddMonths(-1)
                        endDate = New Date(.Year, .Month, 1).AddDays(-1)

                        Return EmailGroupDatePeriod.LastMonth
                    End If
                End If

                ' Everything else, including dates after today, which fail every test above, is
                ' Older; its range starts at 2 January 1900 and ends the day before the previous
                ' month, 30 November in the example.
                startDate = New Date(1900, 1, 2)
                endDate = New Date(.Year, .Month, 1).AddMonths(-1).AddDays(-1)

                Return EmailGroupDatePeriod.Older
            End With

        End Function
        ''' <summary>
        ''' Returns the first date from startInterval through endInterval inclusive whose weekday
        ''' matches; if endInterval precedes startInterval the loop never runs, and finding no match
        ''' gives Date.MinValue.
        ''' </summary>
        Private Shared Function GetDayOfWeekDate(startInterval As Date, endInterval As Date, dayOfWeek As DayOfWeek) As Date
            For i As Integer = 0 To endInterval.Subtract(startInterval).Days
                If startInterval.AddDays(i).DayOfWeek = dayOfWeek Then
                    Return startInterval.AddDays(i)
                End If
            Next
            Return Date.MinValue
        End Function
        ''' <summary>
        ''' Maps an email bucket to its label text for the given provider; Undefined gives an empty
        ''' string, and a value not listed gives Nothing.
        ''' </summary>
        Public Shared Function EmailGroupDatePeriodToString(datePeriod As EmailGroupDatePeriod, provider As Model.Provider) As String
            Select Case datePeriod
                Case EmailGroupDatePeriod.Undefined
                    Return String.Empty
                Case EmailGroupDatePeriod.Today
                    Return Label.GetLabel("@Search_Today", provider)
                Case EmailGroupDatePeriod.Yesterday
                    Return Label.GetLabel("@Search_Yesterday", provider)
                Case EmailGroupDatePeriod.Monday
                    Return Label.GetLabel("@general_Monday", provider)
                Case EmailGroupDatePeriod.Tuesday
                    Return Label.GetLabel("@general_Tuesday", provider)
                Case EmailGroupDatePeriod.Wednesday
                    Return Label.GetLabel("@general_Wednesday", provider)
                Case EmailGroupDatePeriod.Thursday
                    Return Label.GetLabel("@general_Thursday", provider)
                Case EmailGroupDatePeriod.Friday
                    Return Label.GetLabel("@general_Friday", provider)
                Case EmailGroupDatePeriod.Saturday
                    Return Label.GetLabel("@general_Saturday", provider)
                Case EmailGroupDatePeriod.Sunday
                    Return Label.GetLabel("@general_Sunday", provider)
                Case EmailGroupDatePeriod.LastWeek
                    Return Label.GetLabel("@Search_LastWeek", provider)
                Case EmailGroupDatePeriod.TwoWeeksAgo
                    Return Label.GetLabel("@Report_TwoWeeksAgo", provider)
                Case EmailGroupDatePeriod.ThreeWeeksAgo
                    Return Label.GetLabel("@Report_ThreeWekksAgo", provider)
                Case EmailGroupDatePeriod.EarlierThisMonth
                    Return Label.GetLabel("@Report_EarlierThisMonth", provider)
                Case EmailGroupDatePeriod.LastMonth
                    Return Label.GetLabel("@search_lastmonth", provider)
                Case EmailGroupDatePeriod.Older
                    Return Label.GetLabel("@Report_Older", provider)
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Sorts a date into the coarser alert list buckets, newest first. Unlike
        ''' DateToEmailGroupDatePeriod, earlier days of this week share one EarlierThisWeek bucket,
        ''' and each bucket ends just before the next newer bucket starts, so LastWeek is exactly
        ''' the culture week before the current one and ThisMonth stops before it.
        ''' </summary>
        Public Shared Function DateToAlertListDatePeriod(dt As Date) As AlertListDatePeriod
            If dt <= General.MIN_DATE Then
                Return AlertListDatePeriod.Undefined
            End If

            With Date.Now
                If .Date = dt.Date Then
                    Return AlertListDatePeriod.Today
                End If
                If .Date.AddDays(-1) = dt.Date Then
                    Return AlertListDatePeriod.Yesterday
                End If
                If ([DateTime].Week.FirstDayOfWeek() <= dt.Date) And (dt.Date < .Date.AddDays(-1)) Then
                    Return AlertListDatePeriod.EarlierThisWeek
                End If
                If ([DateTime].Week.FirstDayOfWeek(.Date.AddDays(-7)) <= dt.Date) AndAlso (dt.Date < [DateTime].Week.FirstDayOfWeek()) Then
                    Return AlertListDatePeriod.LastWeek
                End If
                ' ThisMonth is empty when last week begins on or before the first of the month.
                If (New Date(.Year, .Month, 1) <= dt.Date) AndAlso (dt.Date < [DateTime].Week.FirstDayOfWeek(.Date.AddDays(-7))) Then
                    Return AlertListDatePeriod.ThisMonth
                End If
                ' LastMonth covers the previous calendar month; dates after today fail every test
                ' and reach Older.
                If (New Date(.Year, .Month, 1).AddMonths(-1) <= dt.Date) AndAlso (dt.Date < New Date(.Year, .Month, 1)) Then
                    Return AlertListDatePeriod.LastMonth
                End If

                Return AlertListDatePeriod.Older
            End With
        End Function
        ''' <summary>
        ''' Treats Date.MinValue and any value up to exactly one day later (midnight, 2 January
        ''' 0001) as an empty date.
        ''' </summary>
        Public Shared Function IsEmptyDate(sourceDate As Date) As Boolean
            Return sourceDate <= (Date.MinValue).AddDays(1)
        End Function

        ''' <summary>
        ''' Compares date parts only, so 29, 30 and 31 December 9999 at any time of day count as the
        ''' maximum.
        ''' </summary>
        Public Shared Function IsMaxDate(sourceDate As Date) As Boolean
            Return sourceDate.Date >= (Date.MaxValue).AddDays(-2).Date
        End Function

        ''' <summary>
        ''' Returns the date boxed for use as a database parameter value, or DBNull.Value when
        ''' General.IsCorrectDBDate rejects it.
        ''' </summary>
        Public Shared Function GetSqlDateOrDBNull(inputDate As Date) As Object
            If General.IsCorrectDBDate(inputDate) Then
                Return inputDate
            Else
                Return DBNull.Value
            End If
        End Function

        ''' <summary>
        ''' Clamps the value into the SQL Server datetime range, 1 January 1753 to the end of 9999,
        ''' so it can be stored without an out-of-range error; values inside the range are returned
        ''' unchanged.
        ''' </summary>
        Public Shared Function CorrectDateForSql(dateTime As Date) As Date
            If dateTime < (Data.SqlTypes.SqlDateTime.MinValue.Value) Then
                Return Data.SqlTypes.SqlDateTime.MinValue.Value
            ElseIf dateTime > (Data.SqlTypes.SqlDateTime.MaxValue.Value) Then
                Return Data.SqlTypes.SqlDateTime.MaxValue.Value
            Else
                Return dateTime
            End If
        End Function

        ''' <summary>
        ''' Date and time functions in relation to a week.
        ''' </summary>
        Public Class Week

            ''' <summary>
            ''' Returns the first day of the current week using the
            ''' <seealso href="CultureInfo.CurrentCulture"/> first day of week property to 
            ''' determine the start of the week.
            ''' </summary>
            Public Shared Function FirstDayOfWeek() As Date
                ' Uses Date.Today, so the result falls at midnight.
                Return FirstDayOfWeek(Date.Today)
            End Function

            ''' <summary>
            ''' Returns the first day of the week that the specified
            ''' date is in using the <seealso href="CultureInfo.CurrentCulture"/> first day of week property to 
            ''' determine the start of the week.
            ''' </summary>
            Public Shared Function FirstDayOfWeek(day As Date) As Date
                ' The start day comes from the current thread culture, so the same date can give
                ' different week starts, and different bucket boundaries above, under different
                ' cultures.
                Return FirstDayOfWeek(day, Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek)
            End Function

            ''' <summary>
            ''' Returns the first day of the week that the specified
            ''' date is in. 
            ''' </summary>
            Public Shared Function FirstDayOfWeek(day As Date, weekStarts As DayOfWeek) As Date
                ' Steps back one day at a time until the weekday matches, at most six steps; for
                ' example, a Thursday with weekStarts Monday steps back three days. The input's
                ' time of day is kept, so callers pass a midnight date when comparing against
                ' .Date values.
                Dim temp As Date = day
                While temp.DayOfWeek <> weekStarts
                    temp = temp.AddDays(-1)
                End While
                Return temp
            End Function

            ''' <summary>Returns the first working day (Monday) of the week that the specified date is in.</summary>
            ''' <param name="day">The day.</param>
            ''' <returns>The Monday of the week that the specified date is in.</returns>
            Public Shared Function FirstWorkingDayOfWeek(day As Date) As Date
                ' Fixes the start to Monday whatever the culture says.
                Return FirstDayOfWeek(day, DayOfWeek.Monday)
            End Function
        End Class
    End Class

End Namespace
