' Parses free-form date text and offers helpers for checking, formatting and comparing dates. The
' shared constructor builds three lists of regular expressions (day first, month first, year
' first). It picks one list for the default set by the first letter of the current culture's short
' date pattern, and compiles all thirty for the broad set. TryParseDate handles shortcut codes
' first, then tries each regex in order and finally the culture's exact short date format; the
' overloads with a ByRef result wrap it. ConvertStringToDate separately reads a day, month name
' and year for Danish or British cultures.
Imports System.Data.Common
Imports System.Data.SqlTypes
Imports System.Globalization
Imports System.Text.RegularExpressions
Public Class DateTimeHelper

    ''' <summary>
    ''' Compiled regexes used when TryParseDate runs without useAllPatterns; chosen from the culture
    ''' in the shared constructor and replaceable by the dayComesFirst overload.
    ''' </summary>
    Private Shared DayMonthYearRegexes As Regex()
    ''' <summary>
    ''' All thirty patterns in the order day-first, month-first, year-first, so on ambiguous text
    ''' the day-first reading wins.
    ''' </summary>
    Private Shared AllDateRegexes As Regex()
    ''' <summary>
    ''' Kept as strings at class level so the dayComesFirst overload can rebuild the default regex
    ''' set from them later.
    ''' </summary>
    Private Shared DayComesFirstExpressions As List(Of String)

    Shared Sub New()
        ' Separator class that accepts a space, dot, hyphen, backslash or slash between parts.
        Dim Del As String = "[ \.\-\\/]"

        Dim DayMonthYearExpressions As New List(Of String)
        DayComesFirstExpressions = New List(Of String)
        Dim MonthDayYearExpressions As New List(Of String)
        Dim YearMonthTextExpressions As New List(Of String)
        Dim AllExpressions As New List(Of String)

        ' Day - Month - Year

        DayComesFirstExpressions.Add("^(?<Day>\d{1,2})" & Del & "(?<Month>\d{1,2})" & Del & "(?<Year>\d{1,4})$")
        DayComesFirstExpressions.Add("^(?<Day>\d{1,2})" & Del & "(?<Month>\d{1,2})$")
        ' A lone day number: month and year then fall back to today's month and year in GetMonth
        ' and GetYear.
        DayComesFirstExpressions.Add("^(?<Day>\d{1,2})$")
        DayComesFirstExpressions.Add("^(?<Day>\d)(?<Month>\d)$")
        DayComesFirstExpressions.Add("^(?<Day>\d{2})(?<Month>\d)$")
        DayComesFirstExpressions.Add("^(?<Day>\d)(?<Month>\d{2})$")
        DayComesFirstExpressions.Add("^(?<Day>\d)(?<Month>\d)(?<Year>\d)$")
        ' Four digits such as 1503 read as day 15, month 3 of the current year.
        DayComesFirstExpressions.Add("^(?<Day>\d{2})(?<Month>\d{2})$")
        DayComesFirstExpressions.Add("^(?<Day>\d{2})(?<Month>\d{2})(?<Year>\d{2})$")
        DayComesFirstExpressions.Add("^(?<Day>\d{2})(?<Month>\d{2})(?<Year>\d{4})$")

        ' Month - Day - Year

        MonthDayYearExpressions.Add("^(?<Month>\d{1,2})" & Del & "(?<Day>\d{1,2})" & Del & "(?<Year>\d{1,4})$")
        MonthDayYearExpressions.Add("^(?<Month>\d{1,2})" & Del & "(?<Day>\d{1,2})$")
        ' The month-first list also accepts a lone day number.
        MonthDayYearExpressions.Add("^(?<Day>\d{1,2})$")
        MonthDayYearExpressions.Add("^(?<Month>\d)(?<Day>\d)$")
        MonthDayYearExpressions.Add("^(?<Month>\d)(?<Day>\d{2})$")
        MonthDayYearExpressions.Add("^(?<Month>\d{2})(?<Day>\d)$")
        MonthDayYearExpressions.Add("^(?<Month>\d)(?<Day>\d)(?<Year>\d)$")
        MonthDayYearExpressions.Add("^(?<Month>\d{2})(?<Day>\d{2})$")
        MonthDayYearExpressions.Add("^(?<Month>\d{2})(?<Day>\d{2})(?<Year>\d{2})$")
        MonthDayYearExpressions.Add("^(?<Month>\d{2})(?<Day>\d{2})(?<Year>\d{4})$")

        ' Year - Month - Day

        YearMonthTextExpressions.Add("^(?<Year>\d{1,4})" & Del & "(?<Month>\d{1,2})" & Del & "(?<Day>\d{1,2})$")
        YearMonthTextExpressions.Add("^(?<Month>\d{1,2})" & Del & "(?<Day>\d{1,2})$")
        YearMonthTextExpressions.Add("^(?<Day>\d{1,2})$")
        YearMonthTextExpressions.Add("^(?<Month>\d)(?<Day>\d)$")
        YearMonthTextExpressions.Add("^(?<Month>\d)(?<Day>\d{2})$")
        YearMonthTextExpressions.Add("^(?<Month>\d{2})(?<Day>\d)$")
        ' Three single digits are read as year, month and day here, so 536 becomes year 2005,
        ' month 3, day 6.
        YearMonthTextExpressions.Add("^(?<Year>\d)(?<Month>\d)(?<Day>\d)$")
        YearMonthTextExpressions.Add("^(?<Month>\d{2})(?<Day>\d{2})$")
        YearMonthTextExpressions.Add("^(?<Year>\d{2})(?<Month>\d{2})(?<Day>\d{2})$")
        YearMonthTextExpressions.Add("^(?<Year>\d{4})(?<Month>\d{2})(?<Day>\d{2})$")

        ' A first letter other than d, M or y leaves DayMonthYearExpressions as the empty list, so
        ' the default set has no regexes and only the exact-format fallback can succeed.
        Select Case System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.Chars(0)
            Case "d"c
                DayMonthYearExpressions = DayComesFirstExpressions
            Case "M"c
                DayMonthYearExpressions = MonthDayYearExpressions
            Case "y"c
                DayMonthYearExpressions = YearMonthTextExpressions
        End Select

        AllExpressions.AddRange(DayComesFirstExpressions)
        AllExpressions.AddRange(MonthDayYearExpressions)
        AllExpressions.AddRange(YearMonthTextExpressions)

        DayMonthYearRegexes = (From exp In DayMonthYearExpressions
                               Select New Regex(exp, RegexOptions.Compiled)).ToArray

        AllDateRegexes = (From exp In AllExpressions
                          Select New Regex(exp, RegexOptions.Compiled)).ToArray
    End Sub

    ''' <summary>
    ''' Parses the date.
    ''' </summary>
    ''' <param name="text">The text.</param>
    ''' <returns>Date</returns>
    Public Shared Function TryParseDate(ByVal text As String, useAllPatterns As Boolean) As Date?

        ' Trimming and upper-casing make the shortcut codes case-insensitive; text must not be
        ' Nothing, or Trim throws.
        text = text.Trim.ToUpper

        ' Handle speical cases
        If text = "D" Then
            ' "D" means today, "Y" yesterday and "T" tomorrow, all at midnight.
            Return Date.Today
        End If

        If text = "Y" Then
            Return Date.Today.AddDays(-1)
        End If

        If text = "T" Then
            Return Date.Today.AddDays(1)
        End If

        ' M1 to M12 give the first day of that month in the current year.
        Dim MonthMatch As Match = Regex.Match(text, "^M(?<Number>[1-9]|1[0-2])$")
        If MonthMatch.Success Then
            Return New Date(Date.Today.Year, Integer.Parse(MonthMatch.Groups("Number").Value), 1)
        End If

        Dim QuarterMatch As Match = Regex.Match(text, "^Q(?<Number>[1-4])$")
        If QuarterMatch.Success Then
            ' Q1 to Q4 give the first day of the quarter: Q3 maps to month (3 - 1) * 3 + 1 = 7, so
            ' July 1.
            Return New Date(Date.Today.Year, (Integer.Parse(QuarterMatch.Groups("Number").Value) - 1) * 3 + 1, 1)
        End If

        ' Find appropriate pattern
        Dim patterns As Regex()
        If useAllPatterns Then
            patterns = AllDateRegexes
        Else
            patterns = DayMonthYearRegexes
        End If

        ' The first pattern that both matches and forms a real date wins, so list order decides
        ' ambiguous input.
        For Each re As Regex In patterns
            Dim Match As Match = re.Match(text)

            If Match.Success Then
                Try

                    ' Absent Year or Month groups give empty values, which GetYear and GetMonth
                    ' replace with today's year or month; with the day-first list, 310299 reads as
                    ' day 31, month 2, year 2099, which throws, so the loop moves on.
                    Return New Date(GetYear(Match.Groups("Year").Value), _
                                    GetMonth(Match.Groups("Month").Value), _
                                    Integer.Parse(Match.Groups("Day").Value))
                Catch ' The parsed date components might not result in a valid date
                    ' Leap years, different month lengths etc.
                End Try
            End If
        Next

        ' No match was found with our Regex patterns
        ' We try parsing with .NET's DateTime.TryParseExact

        Dim ParsedDate As DateTime
        ' The pattern comes from the current culture but the provider is invariant, so a "/" in
        ' the pattern matches a literal slash rather than the culture's own separator.
        If DateTime.TryParseExact(text, _
                                  CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern,
                                  Globalization.CultureInfo.InvariantCulture, _
                                  DateTimeStyles.AssumeLocal, _
                                  ParsedDate) Then
            Return ParsedDate
        End If

        ' Nothing here is a null Date?, which callers see as HasValue False.
        Return Nothing
    End Function
    Public Shared Function TryParseDate(ByVal text As String) As Date?
        Return TryParseDate(text, False)
    End Function

    ''' <summary>
    ''' When dayComesFirst is True, this rebuilds the shared default set from the day-first list,
    ''' and that set stays in place for every later call in the process; False leaves the current
    ''' set unchanged.
    ''' </summary>
    Public Shared Function TryParseDate(text As String, ByRef result As Date, dayComesFirst As Boolean) As Boolean

        If dayComesFirst Then
            DayMonthYearRegexes = (From exp In DayComesFirstExpressions
                                   Select New Regex(exp, RegexOptions.Compiled)).ToArray
        End If

        ' Always uses the default set, never the full set.
        Return TryParseDate(text, False, result)

    End Function

    ''' <summary>
    ''' result is written only on success, so it keeps its prior value when parsing fails.
    ''' </summary>
    Public Shared Function TryParseDate(ByVal text As String, useAllPatterns As Boolean, ByRef result As Date) As Boolean
        Dim date1 As Date? = TryParseDate(text, useAllPatterns)

        If date1.HasValue Then
            result = date1.Value
        End If

        Return date1.HasValue
    End Function

    Private Shared Function GetYear(ByVal yearString As String) As Integer
        If yearString <> "" Then ' Found
            Return FixYear(Integer.Parse(yearString))
        Else
            Return Date.Today.Year
        End If
    End Function

    Private Shared Function GetMonth(ByVal monthString As String) As Integer
        If monthString <> "" Then ' Found
            Return Integer.Parse(monthString)
        Else
            Return Date.Today.Month
        End If
    End Function

    ''' <summary>
    ''' Years below 100 are taken as 2000 onward: 7 becomes 2007 and 99 becomes 2099; 100 and above
    ''' pass through unchanged.
    ''' </summary>
    Private Shared Function FixYear(ByVal year As Integer) As Integer
        If year < 0 Then
            Throw New ArgumentOutOfRangeException("year")
        ElseIf year < 100 Then
            Return year + 2000
        Else
            Return year
        End If
    End Function

    Public Shared Function IsEmptyDate(ByVal sourceDate As Date) As Boolean
        ' True for dates within two days of Date.MinValue, or earlier than the culture-dependent
        ' MinDate.
        Return sourceDate < Date.MinValue.AddDays(2) OrElse sourceDate < MinDate()
    End Function

    Public Shared Function MinDate() As Date
        ' The four-digit pattern is checked before the two-digit one, since any pattern containing
        ' yyyy also contains yy.
        Dim dateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

        If dateFormat.Contains("yyyy") Then
            Return Fundamentals.General.MIN_DATE
        ElseIf dateFormat.Contains("yy") Then
            Return Fundamentals.General.MIN_DATE_2DIGIT_YEAR
        End If

        Return Fundamentals.General.MIN_DATE
    End Function


    Public Shared Function IsMaxDate(ByVal sourceDate As Date) As Boolean
        ' Otherwise the function ends without a Return and yields the default False.
        If sourceDate > Date.MaxValue.AddDays(-2) Then
            Return True
        End If
    End Function

    Public Shared Function GetLocalTimeOffset(localDate As Date) As Integer
        ' Ticks are reinterpreted as local time whatever the input's Kind, and only the whole-hour
        ' part of the offset is returned, so an offset of 5:30 yields 5.
        Return TimeZone.CurrentTimeZone.GetUtcOffset(New Date(localDate.Ticks, DateTimeKind.Local)).Hours
    End Function

    ''' <summary>
    ''' Accepts "day-Mon-yy" with a three-letter month and two-digit year, or "day. monthname year"
    ''' with a full year; any other shape, a non-numeric day or year, or an impossible day returns
    ''' DateTime.MinValue.
    ''' </summary>
    Public Shared Function ConvertStringToDate(inputString As String, language As Fundamentals.Enums.Languages) As DateTime
        If String.IsNullOrEmpty(inputString) Then
            Return DateTime.MinValue
        End If
        Dim parts() As String
        Dim day As Integer
        Dim monthName As String
        Dim year As Integer
        Dim month As Integer = 0
        Dim tmpValue As Integer
        Dim culture As CultureInfo

        If inputString.Contains("-") Then
            parts = inputString.Split("-".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length <> 3 Then : Return DateTime.MinValue : End If
            If Not Integer.TryParse(parts(0), tmpValue) OrElse Not Integer.TryParse(parts(2), tmpValue) Then : Return DateTime.MinValue : End If
            If parts(1).Length <> 3 Then : Return DateTime.MinValue : End If
            day = parts(0)
            monthName = parts(1)
            ' The year is always offset by 2000, so "10-jan-31" gives year 2031.
            year = 2000 + CInt(parts(2))
        ElseIf inputString.Contains(". ") Then
            ' Splits on both dots and spaces with empty entries dropped, so "3. marts 2099" gives
            ' the parts 3, marts and 2099.
            parts = inputString.Split(New Char() {"."c, " "c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length <> 3 Then : Return DateTime.MinValue : End If
            If Not Integer.TryParse(parts(0), tmpValue) OrElse Not Integer.TryParse(parts(2), tmpValue) Then : Return DateTime.MinValue : End If
            day = parts(0)
            monthName = parts(1)
            year = parts(2)
        Else
            Return DateTime.MinValue
        End If


        ' Only Danish and British cultures are supported; any other language throws.
        Select Case language
            Case Fundamentals.Enums.Languages.da_DK
                culture = System.Globalization.CultureInfo.GetCultureInfo("da-DK")
            Case Fundamentals.Enums.Languages.en_GB
                culture = System.Globalization.CultureInfo.GetCultureInfo("en-GB")
            Case Else
                Throw New Exception("Not implemented")
        End Select

        month = GetMonthNumber(monthName, culture)

        ' A month of 0 means the name was not found, and DaysInMonth rejects days such as 30 in
        ' February.
        If month <> 0 AndAlso day >= 1 AndAlso day <= Date.DaysInMonth(year, month) Then
            Return New Date(year, month, day)
        End If

        Return DateTime.MinValue
    End Function

    Private Shared Function GetMonthNumber(monthName As String, culture As CultureInfo) As Integer

        ' Names are compared in lower case on both sides, so input case does not matter.
        monthName = monthName.ToLower
        Dim result As Integer = 0
        Dim monthDictionary As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

        FillMonthDictionary(monthDictionary, culture, True)

        ' FirstOrDefault yields 0 when no name matches, which serves as the not-found value
        ' because months are numbered 1 to 12.
        result = monthDictionary.Where(Function(MonthItem) MonthItem.Value = monthName).Select(Function(MonthItem) MonthItem.Key).FirstOrDefault

        ' Abbreviated names are tried first and full names only if those fail.
        If result = 0 Then
            FillMonthDictionary(monthDictionary, culture, False)
            result = monthDictionary.Where(Function(MonthItem) MonthItem.Value = monthName).Select(Function(MonthItem) MonthItem.Key).FirstOrDefault
        End If

        Return result

    End Function

    ''' <summary>
    ''' ByRef lets the freshly created dictionary replace the caller's, so after each call the
    ''' caller holds only the twelve names of the requested kind.
    ''' </summary>
    Private Shared Sub FillMonthDictionary(ByRef monthDictionary As Dictionary(Of Integer, String), ByVal culture As CultureInfo, ByVal fillWithAbbreviatedNames As Boolean)
        monthDictionary = New Dictionary(Of Integer, String)
        For i = 1 To 12
            If fillWithAbbreviatedNames Then
                monthDictionary.Add(i, culture.DateTimeFormat.GetAbbreviatedMonthName(i).ToLower)
            Else
                monthDictionary.Add(i, culture.DateTimeFormat.GetMonthName(i).ToLower)
            End If
        Next
    End Sub

    Public Shared Function DaysBetween(d1 As DateTime, d2 As DateTime) As Integer
        ' Flooring happens before the absolute value, so +1.5 days gives 1 but -1.5 days gives 2.
        Return Math.Abs(CInt(Math.Floor(d2.Subtract(d1).TotalDays)))
    End Function

    Public Shared Function GetShortDateTimeString(dateTime As Date?) As String
        ' Null dates and dates at or below the minimum thresholds format as an empty string.
        If Not IsDateFilled(dateTime) Then
            Return String.Empty
        End If

        Return dateTime.Value.ToString(GetShortDateTimeFormat)
    End Function

    Public Shared Function GetShortDateString(dateTime As Date?) As String
        If Not IsDateFilled(dateTime) Then
            Return String.Empty
        End If

        Return dateTime.Value.ToString(GetShortDateFormat)
    End Function

    ''' <summary>
    ''' A date counts as filled only if it is present and lies above MIN_DATE, outside the
    ''' IsEmptyDate bounds and above the SqlDateTime minimum.
    ''' </summary>
    Public Shared Function IsDateFilled(dateTime As DateTime?) As Boolean
        If Not dateTime.HasValue Then
            Return False
        End If

        If dateTime.Value <= Fundamentals.General.MIN_DATE Then
            Return False
        End If

        If DateTimeHelper.IsEmptyDate(dateTime.Value) Then
            Return False
        End If

        ' Validation only true if the date is inside the range of valid dates for a SQl Server. The min. value for SQL Server datatype datetime is January 1, 1753.
        If dateTime.Value <= SqlDateTime.MinValue.Value Then
            Return False
        End If

        Return True
    End Function

    Public Shared Function GetShortDateTimeFormat() As String
        ' The culture's date and time patterns are joined by a single space.
        Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
    End Function

    Public Shared Function GetShortDateFormat() As String
        Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    End Function

End Class
