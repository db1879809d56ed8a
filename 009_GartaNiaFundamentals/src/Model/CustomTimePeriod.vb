' Models a named date range whose start and end are each either a fixed date or a
' TimePeriodConstant resolved against a reference day, then moved by a whole-day shift. DateFrom
' and DateTo pass each side's fixed date, constant and shift to CalculateDate, which anchors on
' the current date unless a starting date is supplied. The shared DateMinValue and DateMaxValue
' stand for an open start or end and are never shifted. The SQL bounds, display text and range
' checks are all derived from those two results. The shared load, save and delete methods hand the
' work to the provider's CustomTimePeriod member, while ToXml and the FromXml overloads round-trip
' each instance field as an XML attribute.
Imports System.Text
Namespace Model
Public Class CustomTimePeriod
    Inherits GartaNiaObject
    ''' <summary>
    ''' IsDateNotMinAndValid compares against this value. It is shared but only assigned in the
    ''' instance constructor, so it keeps the default Date until the first instance is built.
    ''' </summary>
    Private Shared MinSqlDate As Date
    Private _CustomTimePeriodId As Integer
    ''' <summary>
    ''' Marks an open start. The FixedDateFrom setter and Clear put missing starts here,
    ''' FromSelected treats it as unselected, and CalculateDate leaves it unshifted.
    ''' </summary>
    Public Shared DateMinValue As Date = GartaNia.Fundamentals.General.MIN_DATE
    ''' <summary>
    ''' Marks an open end. FixedDateTo maps empty input here, while ToSelected and CalculateDate
    ''' compare only its date part.
    ''' </summary>
    Public Shared DateMaxValue As Date = GartaNia.Fundamentals.General.MAX_DATE
    Public Const CONST_NAME_MAX_LENGTH As Integer = 100

    Private _Name As String
    ''' <summary>
    ''' Number of whole days CalculateDate adds to the resolved start. A Today constant with
    ''' ShiftFrom -1 yields yesterday.
    ''' </summary>
    Private _ShiftFrom As Integer
    Private _ShiftTo As Integer
    Private _FixedDateFrom As Date
    Private _FixedDateTo As Date
    ''' <summary>
    ''' Unknown means the start comes from _FixedDateFrom; any other value makes the start relative
    ''' to the reference day.
    ''' </summary>
    Private _TimePeriodConstantFrom As TimePeriodConstant
    Private _TimePeriodConstantTo As TimePeriodConstant
    Private _Enabled As Boolean
    Private _IsPredefined As Boolean
    Private _Position As Integer
    ''' <summary>
    ''' Only stored, copied and serialized here; none of the date calculations in this class read
    ''' it.
    ''' </summary>
    Private _ClientUtcOffset As Integer

    ''' <summary>
    ''' Unknown selects the fixed date, and every other member is resolved in CalculateDate. ToXml
    ''' writes these as integers, so changing a number changes the meaning of stored data.
    ''' </summary>
    Public Enum TimePeriodConstant
        Unknown = -1
        Today = 0
        Yestersday = 1
        ThisWeekFirstDay = 2
        ThisWeekLastDay = 3
        ThisMonthFirstDay = 4
        ThisMonthLastDay = 5
        ThisYearFirstDay = 6
        ThisYearLastDay = 7
        LastWeekFirstDay = 8
        LastWeekLastDay = 9
        LastMonthFirstDay = 10
        LastMonthLastDay = 11
        LastYearFirstDay = 12
        LastYearLastDay = 13
        Tomorrow = 14
        Last7DaysFirstDay = 15
        Last7DaysLastDay = 16
        Next7DaysFirstDay = 17
        Next7DaysLastDay = 18
        Last14DaysFirstDay = 19
        Last14DaysLastDay = 20
        Next14DaysFirstDay = 21
        Next14DaysLastDay = 22
        Last30DaysFirstDay = 23
        Last30DaysLastDay = 24
        Next30DaysFirstDay = 25
        Next30DaysLastDay = 26
        Last365DaysFirstDay = 27
        Last365DaysLastDay = 28
        Next365DaysFirstDay = 29
        Next365DaysLastDay = 30
    End Enum

    ''' <summary>
    ''' Builds an open range: both fixed ends sit at the sentinels, no constants, an empty name,
    ''' enabled and not predefined. The fixed dates are assigned through the setters so their
    ''' mapping rules apply.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        MinSqlDate = Date.FromOADate(3)
        FixedDateFrom = DateMinValue
        FixedDateTo = DateMaxValue
        _Name = String.Empty
        _TimePeriodConstantFrom = TimePeriodConstant.Unknown
        _TimePeriodConstantTo = TimePeriodConstant.Unknown
        _Enabled = True
        _IsPredefined = False
    End Sub

    ''' <summary>
    ''' Both dates go through the setters. A default Date becomes a sentinel, and a fixedDateTo
    ''' equal to DateMinValue becomes DateMaxValue.
    ''' </summary>
    Public Sub New(ByVal provider As Provider, ByVal fixedDateFrom As Date, ByVal fixedDateTo As Date)
        Me.New(provider)
        Me.FixedDateFrom = fixedDateFrom
        Me.FixedDateTo = fixedDateTo
    End Sub

    Public Sub New(ByVal provider As Provider, ByVal fixedDateFrom As Date, ByVal fixedDateTo As Date, ByVal isEmptyFrom As Boolean, ByVal isEmptyTo As Boolean)
        ' Each flag replaces its date with the open-end sentinel, whatever value was passed.
        Me.New(provider, If(isEmptyFrom, DateMinValue, fixedDateFrom), If(isEmptyTo, DateMaxValue, fixedDateTo))
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As CustomTimePeriod
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New CustomTimePeriod(provider)
    End Function

    Public Property CustomTimePeriodId() As Integer
        Get
            Return _CustomTimePeriodId
        End Get
        Set(ByVal value As Integer)
            _CustomTimePeriodId = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property ShiftFrom() As Integer
        Get
            Return _ShiftFrom
        End Get
        Set(ByVal value As Integer)
            _ShiftFrom = value
        End Set
    End Property

    Public Property ShiftTo() As Integer
        Get
            Return _ShiftTo
        End Get
        Set(ByVal value As Integer)
            _ShiftTo = value
        End Set
    End Property

    Public Property FixedDateFrom() As Date
        Get
            Return _FixedDateFrom
        End Get
        Set(ByVal value As Date)
            ' For a Date, Nothing is the default value (midnight, first day of year 1), so an
            ' unset start is stored as the open-start sentinel instead.
            If value = Nothing Then
                _FixedDateFrom = DateMinValue
            Else
                _FixedDateFrom = value
            End If
        End Set
    End Property

    Public Property FixedDateTo() As Date
        Get
            Return _FixedDateTo
        End Get
        Set(ByVal value As Date)
            ' The end can never hold the min sentinel or the default Date; both turn into an open
            ' end.
            If value = DateMinValue OrElse value = Nothing Then
                _FixedDateTo = DateMaxValue
            Else
                _FixedDateTo = value
            End If
        End Set
    End Property

    Public Property TimePeriodConstantFrom() As TimePeriodConstant
        Get
            Return _TimePeriodConstantFrom
        End Get
        Set(ByVal value As TimePeriodConstant)
            _TimePeriodConstantFrom = value
        End Set
    End Property

    Public Property TimePeriodConstantTo() As TimePeriodConstant
        Get
             Return _TimePeriodConstantTo
        End Get
        Set(ByVal value As TimePeriodConstant)
            _TimePeriodConstantTo = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    Public Property IsPredefined() As Boolean
        Get
            Return _IsPredefined
        End Get
        Set(ByVal value As Boolean)
            _IsPredefined = value
        End Set
    End Property

    Public Property Position() As Integer
        Get
            Return _Position
        End Get
        Set(ByVal value As Integer)
            _Position = value
        End Set
    End Property

    Public Property ClientUtcOffset() As Integer
        Get
            Return _ClientUtcOffset
        End Get
        Set(ByVal value As Integer)
            _ClientUtcOffset = value
        End Set
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            If Not String.IsNullOrEmpty(_Name) Then
                ' The name is passed through Label.GetLabelIfIsLabel with the provider's current
                ' user, or Nothing when there is no provider or no user.
                Return Label.GetLabelIfIsLabel(_Name, If(Provider IsNot Nothing AndAlso Provider.CurrentUser IsNot Nothing, Provider.CurrentUser, Nothing))
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public ReadOnly Property DateFrom() As Date
        Get
            ' Recomputed on every read, so a relative constant follows the clock and two reads
            ' across midnight can differ.
            Return CalculateDate(FixedDateFrom, TimePeriodConstantFrom, ShiftFrom)
        End Get
    End Property

    Public ReadOnly Property DateTo() As Date
        Get
            Return CalculateDate(FixedDateTo, TimePeriodConstantTo, ShiftTo)
        End Get
    End Property

    Public ReadOnly Property SQLServerAdoptedDateFrom() As Date
        Get
            ' Clamps a start computed or stored below the sentinel, for example a large negative
            ' shift, up to DateMinValue.
            If DateFrom < DateMinValue Then
                Return DateMinValue
            Else
                Return DateFrom
            End If
        End Get
    End Property

    Public ReadOnly Property SQLServerAdoptedDateTo() As Date
        Get
            ' Only an end strictly beyond the sentinel is clamped; an end equal to it takes the
            ' other branch.
            If DateTo > DateMaxValue Then
                Return DateMaxValue
            Else
                ' Widens the end to the last second of its day. A DateTo at midnight becomes
                ' 23:59:59 the same day, so rows stamped during that day fall inside the range.
                Return DateTo.AddDays(1).AddSeconds(-1)
            End If
        End Get
    End Property

    Public ReadOnly Property PeriodTestString() As String
        Get
            ' Each side appears only when selected, with a lowercased localized prefix and the
            ' short date. An open range gives an empty string, and one side alone gives just that
            ' part.
            Dim fromString As String = If(FromSelected, Label.GetLabel("@general_from").ToLower() & " " & DateFrom.ToShortDateString, String.Empty)
            Dim toString As String = If(ToSelected, Label.GetLabel("@general_to").ToLower() & " " & DateTo.ToShortDateString, String.Empty)
            If String.IsNullOrEmpty(fromString) Then
                Return toString
            ElseIf String.IsNullOrEmpty(toString) Then
                Return fromString
            Else
                Return fromString & " " & toString
            End If
        End Get
    End Property

    Public ReadOnly Property IsFuturePeriod As Boolean
        Get
            ' The Next* constants start on today, so DateFrom > today would be false for them;
            ' they are listed here so they still count as future. Only the start side is examined.
            Select Case TimePeriodConstantFrom
                Case TimePeriodConstant.Next7DaysFirstDay,
                  TimePeriodConstant.Next14DaysFirstDay,
                  TimePeriodConstant.Next30DaysFirstDay,
                  TimePeriodConstant.Next365DaysFirstDay
                    Return True
                Case Else
                    Dim today As Date = Date.Now.Date
                    ' Compares with the current date, including any ShiftFrom. A Today start with
                    ' shift 1 counts as future.
                    Return (DateFrom > today)
            End Select
        End Get
    End Property

    Public ReadOnly Property IsFromLessOrEqualTo As Boolean
        Get
            ' Both ends are recomputed here. With both ends open this compares DateMinValue with
            ' DateMaxValue.
            Return (DateFrom <= DateTo)
        End Get
    End Property

    Public Shared ReadOnly Property IsDateNotMinAndValid(ByVal dateTime As Date) As Boolean
        Get
            ' A date counts as valid only if it differs from the open-start sentinel and lies
            ' strictly after MinSqlDate, which is set from Date.FromOADate(3) once an instance
            ' exists.
            Return ((dateTime <> DateMinValue) AndAlso (dateTime > MinSqlDate))
        End Get
    End Property

    Public Shared ReadOnly Property IsDateNotMax(ByVal dateTime As Date) As Boolean
        Get
            Return (dateTime <> DateMaxValue)
        End Get
    End Property

    Public Overrides ReadOnly Property IsNewObject() As Boolean
        Get
            ' An id of 0 means the period has not been given a stored id; Clear resets the id to
            ' 0.
            Return (CustomTimePeriodId = 0)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether from has been selected or not.
    ''' </summary>
    Public ReadOnly Property FromSelected As Boolean
        Get
            ' Compares the full date and time, unlike ToSelected, which compares date parts only.
            Return (FixedDateFrom <> DateMinValue OrElse TimePeriodConstantFrom <> TimePeriodConstant.Unknown)
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether to has been selected or not.
    ''' </summary>
    Public ReadOnly Property ToSelected As Boolean
        Get
            ' Date parts are compared, so an end sentinel carrying a time still counts as
            ' unselected. A fixed end two days before Date.MaxValue forces false even when a
            ' constant is set.
            Return (FixedDateTo.Date <> DateMaxValue.Date OrElse TimePeriodConstantTo <> TimePeriodConstant.Unknown) AndAlso
                FixedDateTo.Date <> Date.MaxValue.Date.AddDays(-2)
        End Get
    End Property

    Public Overrides Sub Reload()
    End Sub

    Public Shadows Function Clone() As CustomTimePeriod
        ' Relies on the base Clone returning an instance of this runtime type; the DirectCast
        ' throws otherwise.
        Return DirectCast(MyBase.Clone(), CustomTimePeriod)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of CustomTimePeriod)
        ' Passes False for loadOnlyEnabledItems.
        Return LoadAll(provider, False)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider, ByVal loadOnlyEnabledItems As Boolean) As GartaNiaObjectList(Of CustomTimePeriod)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim tmpProvider As Provider = Nothing
        ' A web-service provider is cloned so the load runs on its own instance. Any other
        ' provider is used as given.
        If TypeOf provider Is Providers.WebService.Provider Then
            tmpProvider = DirectCast(provider, Providers.WebService.Provider).Clone()
        Else
            tmpProvider = provider
        End If
        Dim returnObject As GartaNiaObjectList(Of CustomTimePeriod) = Nothing
        Try
            If (tmpProvider IsNot Nothing) Then returnObject = tmpProvider.CustomTimePeriod.LoadAll(loadOnlyEnabledItems)
        Finally
            ' Disposes only the clone, even when the load throws. The caller's provider is never
            ' disposed here, and the reference check keeps it that way.
            If (tmpProvider IsNot Nothing) AndAlso (tmpProvider IsNot provider) Then tmpProvider.Dispose()
            tmpProvider = Nothing
        End Try
        Return returnObject
    End Function

    Public Shared Function Save(ByVal provider As Provider, ByVal customTimePeriod As CustomTimePeriod) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' Like Delete, LoadByName, LoadById and CheckName below, this only checks the provider and
        ' returns whatever the provider's CustomTimePeriod member returns.
        Return provider.CustomTimePeriod.Save(customTimePeriod)
    End Function

    Public Shared Function Delete(ByVal provider As Provider, ByVal customTimePeriodId As Integer) As Integer
        If provider Is Nothing Then Throw New ArgumentException("provider")
        Return provider.CustomTimePeriod.Delete(customTimePeriodId)
    End Function

    Public Shared Function LoadByName(ByVal provider As Provider, ByVal name As String) As CustomTimePeriod
        If provider Is Nothing Then Throw New ArgumentException("provider")
        Return provider.CustomTimePeriod.LoadByName(name)
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal id As Integer) As CustomTimePeriod
        If provider Is Nothing Then Throw New ArgumentException("provider")
        Return provider.CustomTimePeriod.LoadById(id)
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal name As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentException("provider")
        Return provider.CustomTimePeriod.CheckName(name)
    End Function

    Public Sub Clear()
        ' Resets the identity, name and both sides to an open, unshifted range through the
        ' setters. Enabled, Position and ClientUtcOffset keep their values.
        Me.CustomTimePeriodId = 0
        Me.Name = String.Empty
        Me.IsPredefined = False
        Me.FixedDateFrom = DateMinValue
        Me.FixedDateTo = DateMaxValue
        Me.TimePeriodConstantFrom = TimePeriodConstant.Unknown
        Me.TimePeriodConstantTo = TimePeriodConstant.Unknown
        Me.ShiftFrom = 0
        Me.ShiftTo = 0
    End Sub

    Public Sub SetTimePeriodConstant(ByVal dateConstants As SearchFilter.DateConstants)
        Dim periodName As String = String.Empty
        ' Maps a search constant to the label-key name of a stored period. Unknown clears only the
        ' two constants, and any value not listed leaves periodName empty so nothing changes.
        Select Case dateConstants
            Case SearchFilter.DateConstants.Unknown
                TimePeriodConstantFrom = TimePeriodConstant.Unknown
                TimePeriodConstantTo = TimePeriodConstant.Unknown
            Case SearchFilter.DateConstants.Today
                periodName = "@Search_Today"
            Case SearchFilter.DateConstants.Yestersday
                periodName = "@Search_Yesterday"
            Case SearchFilter.DateConstants.ThisWeek
                periodName = "@Search_ThisWeek"
            Case SearchFilter.DateConstants.ThisMonth
                periodName = "@Search_ThisMonth"
            Case SearchFilter.DateConstants.ThisYear
                periodName = "@Search_ThisYear"
            Case SearchFilter.DateConstants.LastWeek
                periodName = "@Search_LastWeek"
            Case SearchFilter.DateConstants.LastMonth
                periodName = "@Search_LastMonth"
            Case SearchFilter.DateConstants.LastYear
                periodName = "@Search_LastYear"
            Case SearchFilter.DateConstants.Tomorrow
                periodName = "@General_Tomorrow"
            Case SearchFilter.DateConstants.Last7Days
                periodName = "@Search_Last7Days"
            Case SearchFilter.DateConstants.Next7Days
                periodName = "@Search_Next7Days"
            Case SearchFilter.DateConstants.Last14Days
                periodName = "@Search_Last14days"
            Case SearchFilter.DateConstants.Next14Days
                periodName = "@Search_Next14days"
            Case SearchFilter.DateConstants.Last30days
                periodName = "@Search_Last30Days"
            Case SearchFilter.DateConstants.Next30days
                periodName = "@Search_Next30days"
            Case SearchFilter.DateConstants.Last365days
                periodName = "@Search_Last365days"
            Case SearchFilter.DateConstants.Next365days
                periodName = "@Search_Next365days"
        End Select

        If periodName <> String.Empty Then
            ' Uses this instance's Provider, so an instance without one cannot be filled here.
            Dim period As CustomTimePeriod = CustomTimePeriod.LoadByName(Provider, periodName)
            ' When no period has that name nothing is copied. Otherwise only identity, name,
            ' constants, Enabled, IsPredefined and Position are taken; fixed dates and shifts keep
            ' their current values.
            If period IsNot Nothing Then
                Me.CustomTimePeriodId = period.CustomTimePeriodId
                Me.Name = period.Name
                Me.TimePeriodConstantFrom = period.TimePeriodConstantFrom
                Me.TimePeriodConstantTo = period.TimePeriodConstantTo
                Me.Enabled = period.Enabled
                Me.IsPredefined = period.IsPredefined
                Me.Position = period.Position
            End If
        End If
    End Sub

    ''' <summary>
    ''' Calculates fixed date value towards time period constant and shift properites.
    ''' If fixedDateProperty or StartingDate is 'DateMinValue' then the calculation is from today, so can't use static calculations.
    ''' </summary>
    Public Shared Function CalculateDateForAutomaticDiscarding(startingDate As Date, timePeriodConstant As TimePeriodConstant) As Date
        ' Passes Date.MinValue as the fixed date and no shift, so only the constant and
        ' startingDate matter. An Unknown constant returns Date.MinValue, and a startingDate equal
        ' to DateMinValue falls back to the current date.
        Return CalculateDate(Date.MinValue, timePeriodConstant, 0, startingDate)
    End Function

    Private Shared Function CalculateDate(fixedDate As Date, periodConstant As TimePeriodConstant, shift As Integer, automaticDiscardingStartingData As Date) As Date
        Dim resultDate As Date
        ' Unknown returns the fixed date as stored. The shift is still applied further down unless
        ' that date is a sentinel.
        If periodConstant = TimePeriodConstant.Unknown Then
            resultDate = fixedDate
        Else
            Dim today As Date
            ' The reference day is the date part of the supplied start, or the current date when
            ' the caller passes the DateMinValue sentinel, as the three-argument overload always
            ' does.
            If automaticDiscardingStartingData = DateMinValue Then
                today = Date.Now.Date
            Else
                today = automaticDiscardingStartingData.Date
            End If
            Select Case periodConstant
                Case TimePeriodConstant.Today
                    resultDate = today
                Case TimePeriodConstant.Yestersday
                    resultDate = today.AddDays(-1)
                Case TimePeriodConstant.ThisWeekFirstDay
                    ' Weeks run Monday to Sunday, and DayOfWeek counts Sunday as 0. For a
                    ' Wednesday (3) this goes back (3 + 6) Mod 7 = 2 days, giving Monday.
                    resultDate = today.AddDays(0 - ((CInt(today.DayOfWeek) + 6) Mod 7))
                Case TimePeriodConstant.ThisWeekLastDay
                    ' Monday of the current week plus 6 days is its Sunday. On a Sunday, (0 + 6)
                    ' Mod 7 = 6 steps back to Monday, and adding 6 returns the same Sunday.
                    resultDate = today.AddDays(0 - ((CInt(today.DayOfWeek) + 6) Mod 7)).AddDays(6)
                Case TimePeriodConstant.ThisMonthFirstDay
                    ' Steps back to day 1 of the month. On day 17 this adds -16.
                    resultDate = today.AddDays((0 - today.Day) + 1)
                Case TimePeriodConstant.ThisMonthLastDay
                    ' Going to the first of the next month and back one day handles months of any
                    ' length. From day 15 of a 28-day month it gives day 28.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths(1).AddDays(-1)
                Case TimePeriodConstant.ThisYearFirstDay
                    ' After moving to day 1, the month offset 1 - Month lands on 1 January. From
                    ' 17 March: 1 March, then -2 months gives 1 January.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths((0 - today.Month) + 1)
                Case TimePeriodConstant.ThisYearLastDay
                    ' 1 January plus 12 months minus one day gives 31 December of the same year.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths((0 - today.Month) + 1).AddMonths(12).AddDays(-1)
                Case TimePeriodConstant.LastWeekFirstDay
                    ' This gives Monday of the previous week. For a Wednesday that is -2 - 7 = -9
                    ' days.
                    resultDate = today.AddDays((0 - ((CInt(today.DayOfWeek) + 6) Mod 7)) - 7)
                Case TimePeriodConstant.LastWeekLastDay
                    ' One day before this week's Monday lands on the Sunday before the current
                    ' week. For a Wednesday that is 3 days back.
                    resultDate = today.AddDays((0 - ((CInt(today.DayOfWeek) + 6) Mod 7)) - 1)
                Case TimePeriodConstant.LastMonthFirstDay
                    ' Stepping to day 1 before subtracting a month means short months cannot clamp
                    ' the day.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths(-1)
                Case TimePeriodConstant.LastMonthLastDay
                    ' The day before this month's first day is the last day of the previous month,
                    ' whatever its length.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddDays(-1)
                Case TimePeriodConstant.LastYearFirstDay
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths((0 - today.Month) + 1).AddYears(-1)
                Case TimePeriodConstant.LastYearLastDay
                    ' From 1 January of last year, adding 12 months and subtracting a day gives 31
                    ' December of last year.
                    resultDate = today.AddDays((0 - today.Day) + 1).AddMonths((0 - today.Month) + 1).AddYears(-1).AddMonths(12).AddDays(-1)
                Case TimePeriodConstant.Tomorrow
                    resultDate = today.AddDays(1)
                Case TimePeriodConstant.Last7DaysFirstDay
                    ' The seven days include today, so the start is 6 days back; the 14-, 30- and
                    ' 365-day ranges follow the same rule with 13, 29 and 364.
                    resultDate = today.AddDays(-6)
                Case TimePeriodConstant.Last7DaysLastDay
                    resultDate = today
                Case TimePeriodConstant.Next7DaysFirstDay
                    resultDate = today
                Case TimePeriodConstant.Next7DaysLastDay
                    resultDate = today.AddDays(6)
                Case TimePeriodConstant.Last14DaysFirstDay
                    resultDate = today.AddDays(-13)
                Case TimePeriodConstant.Last14DaysLastDay
                    resultDate = today
                Case TimePeriodConstant.Next14DaysFirstDay
                    resultDate = today
                Case TimePeriodConstant.Next14DaysLastDay
                    resultDate = today.AddDays(13)
                Case TimePeriodConstant.Last30DaysFirstDay
                    ' On the last day of a month the start becomes that month's day 1 rather than
                    ' 29 days back. On day 28 of a 28-day month the start is day 1, 27 days back;
                    ' on day 31 it is 30 days back.
                    If today.Day = Date.DaysInMonth(today.Year, today.Month) Then
                        resultDate = today.AddDays((0 - today.Day) + 1)
                    Else
                        resultDate = today.AddDays(-29)
                    End If
                Case TimePeriodConstant.Last30DaysLastDay
                    resultDate = today
                Case TimePeriodConstant.Next30DaysFirstDay
                    resultDate = today
                Case TimePeriodConstant.Next30DaysLastDay
                    ' On day 1 the end becomes the last day of this month; on any other day it is
                    ' 29 days ahead. From day 1 of a 28-day month that is day 28, 27 days ahead.
                    If today.Day = 1 Then
                        resultDate = today.AddMonths(1).AddDays(-1)
                    Else
                        resultDate = today.AddDays(29)
                    End If
                Case TimePeriodConstant.Last365DaysFirstDay
                    resultDate = today.AddDays(-364)
                Case TimePeriodConstant.Last365DaysLastDay
                    resultDate = today
                Case TimePeriodConstant.Next365DaysFirstDay
                    resultDate = today
                Case TimePeriodConstant.Next365DaysLastDay
                    resultDate = today.AddDays(364)
            End Select
        End If
        ' Sentinel results are never shifted, so an open end stays open. DateMaxValue is matched
        ' by date only, while DateMinValue must match exactly.
        If resultDate <> DateMinValue AndAlso DateMaxValue.Date <> resultDate.Date Then
            resultDate = resultDate.AddDays(shift)
        End If
        Return resultDate
    End Function
    Private Shared Function CalculateDate(fixedDate As Date, periodConstant As TimePeriodConstant, shift As Integer) As Date
        ' Passing the DateMinValue sentinel as the starting date makes CalculateDate anchor on the
        ' current date.
        Return CalculateDate(fixedDate, periodConstant, shift, DateMinValue)
    End Function


    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' The base element is created first, and this class's values are added to it as
        ' attributes.
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(currentElement, "customTimePeriodId", Me.CustomTimePeriodId)
        SetAttribute(currentElement, "name", Me.Name)
        SetAttribute(currentElement, "shiftFrom", Me.ShiftFrom)
        SetAttribute(currentElement, "shiftTo", Me.ShiftTo)
        SetAttribute(currentElement, "fixedDateFrom", Me.FixedDateFrom)
        SetAttribute(currentElement, "fixedDateTo", Me.FixedDateTo)
        ' Constants are written as integers, and FromXml casts them back without checking that the
        ' value is defined.
        SetAttribute(currentElement, "timePeriodConstantFrom", CInt(Me.TimePeriodConstantFrom))
        SetAttribute(currentElement, "timePeriodConstantTo", CInt(Me.TimePeriodConstantTo))
        SetAttribute(currentElement, "enabled", Me.Enabled)
        SetAttribute(currentElement, "isPredefined", Me.IsPredefined)
        SetAttribute(currentElement, "position", Me.Position)
        SetAttribute(currentElement, "clientUtcOffset", Me.ClientUtcOffset)
        Return currentElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As CustomTimePeriod
        ' The element must be named after this class, otherwise an ArgumentException reports both
        ' names.
        If currentElement.Name <> GetType(CustomTimePeriod).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomTimePeriod).Name, currentElement.Name))
        End If
        Dim returnObject As New CustomTimePeriod(provider)
        With returnObject
            .CustomTimePeriodId = GetInteger(currentElement, "customTimePeriodId")
            .Name = GetString(currentElement, "name")
            .ShiftFrom = GetInteger(currentElement, "shiftFrom")
            .ShiftTo = GetInteger(currentElement, "shiftTo")
            ' The dates go through the setters, so an empty or default date read here becomes the
            ' matching sentinel.
            .FixedDateFrom = GetDate(currentElement, "fixedDateFrom")
            .FixedDateTo = GetDate(currentElement, "fixedDateTo")
            .TimePeriodConstantFrom = CType(GetInteger(currentElement, "timePeriodConstantFrom"), TimePeriodConstant)
            .TimePeriodConstantTo = CType(GetInteger(currentElement, "timePeriodConstantTo"), TimePeriodConstant)
            .Enabled = GetBoolean(currentElement, "enabled")
            .IsPredefined = GetBoolean(currentElement, "isPredefined")
            .Position = GetInteger(currentElement, "position")
            ' This attribute may be absent, in which case ClientUtcOffset keeps its default of 0.
            If currentElement.HasAttribute("clientUtcOffset") Then
                .ClientUtcOffset = GetInteger(currentElement, "clientUtcOffset")
            End If
        End With
        Return returnObject
    End Function
    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal nodeName As String) As CustomTimePeriod
        Dim nodelist As System.Xml.XmlNodeList = parentElement.GetElementsByTagName(nodeName)
        Dim returnObject As CustomTimePeriod
        ' If no element has that tag, a new default instance is returned instead of throwing.
        If nodelist.Count = 0 OrElse nodelist(0).Name <> nodeName Then
            returnObject = New CustomTimePeriod(provider)
        Else
            ' The named element is treated as a wrapper: its first child must be the
            ' CustomTimePeriod element. The DirectCast throws if that child is not an element.
            Dim currentElement As System.Xml.XmlElement = DirectCast(nodelist(0).FirstChild, System.Xml.XmlElement)
            returnObject = CustomTimePeriod.FromXml(provider, currentElement)
        End If
        Return returnObject
    End Function
    Public Shared Shadows Function FromXmlString(ByVal provider As Provider, ByVal xmlString As String) As CustomTimePeriod
        'setup xml dokument
        Dim xmlDocument As New System.Xml.XmlDocument
        ' With no resolver, LoadXml does not fetch external DTDs or entities referenced by the
        ' string.
        xmlDocument.XmlResolver = Nothing
        xmlDocument.LoadXml(xmlString)
        ' Expects a root named object and takes its first child element. If there is none, Nothing
        ' is passed on.
        Dim currentElement As System.Xml.XmlElement = TryCast(xmlDocument.SelectSingleNode("/object/*"), System.Xml.XmlElement)
        Return CustomTimePeriod.FromXml(provider, currentElement)
    End Function

    ''' <summary>
    ''' Checks the given object for equality. Equality is id and values based.
    ''' </summary>
    ''' <param name="obj">The object to compare</param>
    ''' <returns>True, if the given object is equal to this. Otherwise false.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then
            Return False
        Else
            Dim tmp As CustomTimePeriod = DirectCast(obj, CustomTimePeriod)
            ' Only id and name are compared; dates, constants and shifts are ignored here.
            Return CustomTimePeriodId = tmp.CustomTimePeriodId AndAlso Name = tmp.Name
        End If
    End Function

    ''' <summary>
    ''' Checks the given object for equality. Equality is date-parameter-based.
    ''' </summary>
    ''' <param name="obj">The object to compare</param>
    ''' <returns>True, if the given object is equal to this. Otherwise false.</returns>
    Public Function EqualsByDateParameters(obj As Object) As Boolean
        If obj Is Nothing OrElse Not Me.GetType() Is obj.GetType() Then
            Return False
        Else
            ' Builds on Equals, so id and name must match before the dates are compared.
            If Not Me.Equals(obj) Then
                Return False
            End If
            Dim tmp As CustomTimePeriod = TryCast(obj, CustomTimePeriod)
            If tmp Is Nothing Then
                Return False
            End If
            ' Only the fixed dates are compared; the constants and shifts are not.
            If FixedDateFrom <> tmp.FixedDateFrom Then
                Return False
            End If
            If FixedDateTo <> tmp.FixedDateTo Then
                Return False
            End If
            Return True
        End If
    End Function

    Public Shared Function DebugGetString(argCustomTimePeriod As CustomTimePeriod, level As Integer) As String
        Dim returnString As New StringBuilder
        Try
            ' Indents by four spaces per level. A negative level makes the String constructor
            ' throw, and the Catch below then yields an empty string.
            Dim tabString As String = New String(" "c, level * 4)
            If argCustomTimePeriod IsNot Nothing Then
                returnString.AppendLine(tabString & String.Format("CustomTimePeriodId: {0}", argCustomTimePeriod.CustomTimePeriodId.ToString()))
                returnString.AppendLine(tabString & String.Format("Name: {0}", argCustomTimePeriod.Name))
                returnString.AppendLine(tabString & String.Format("FixedDateFrom: {0}", argCustomTimePeriod.FixedDateFrom.ToLongDateString()))
                returnString.AppendLine(tabString & String.Format("FixedDateTo: {0}", argCustomTimePeriod.FixedDateTo.ToLongDateString()))
                returnString.AppendLine(tabString & String.Format("TimePeriodConstantFrom: {0}({1})", argCustomTimePeriod.TimePeriodConstantFrom.ToString(), CInt(argCustomTimePeriod.TimePeriodConstantFrom).ToString()))
                returnString.AppendLine(tabString & String.Format("TimePeriodConstantTo: {0}({1})", argCustomTimePeriod.TimePeriodConstantTo.ToString(), CInt(argCustomTimePeriod.TimePeriodConstantTo).ToString()))
                returnString.AppendLine(tabString & String.Format("IsPredefined: {0}", argCustomTimePeriod.IsPredefined.ToString()))
                returnString.AppendLine(tabString & String.Format("ClientUtcOffset: {0}", argCustomTimePeriod.ClientUtcOffset.ToString()))
                returnString.AppendLine(tabString & String.Format("ShiftFrom: {0}", argCustomTimePeriod.ShiftFrom.ToString()))
                returnString.AppendLine(tabString & String.Format("ShiftTo: {0}", argCustomTimePeriod.ShiftTo.ToString()))
            Else
                returnString.AppendLine(tabString & "argCustomTimePeriod is null")
            End If
        Catch ex As Exception

        End Try
        ' Any exception is swallowed, so the text produced up to that point is returned.
        Return returnString.ToString()
    End Function
End Class
End Namespace
