' Represents a date either as a relative rule (today, X days ago, the start or end of this week,
' quarter or year, and so on) or as an exact numeric date, and turns it into a concrete day with
' GetDate. The rule kind is persisted as an integer and exposed as the PredeterminedDate enum.
' Value carries the day count for the X-days rules or the number for ExactDate. Instances
' round-trip through XML text, compare for equality on their stored fields, and sort by the day
' GetDate computes. Shared helpers sample the local UTC offset and apply a summer or winter offset
' according to daylight saving time. The whole file compiles only when KADENCE is not defined.
#If Not KADENCE Then
Imports GartaNia.Fundamentals.Enums
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Globalization
Imports System.Threading

Namespace Workflow.ActivitiesV1.UITypeEditors.Common
    ''' <summary>
    ''' Contains attributes and functions related to Predetermined System Date
    ''' In DBQuery functionality Value is used to define hour(if requied) for date
    ''' Value stored in Date Format or in Relative format( eq 'Today'+2 hours)
    ''' </summary>
    <Serializable(), DataContractAttribute, XmlRoot("GartaNiaDate")> _
    Public Class GartaNiaDate
        Implements IComparable

        Public Const LOCAL_OFFSET_HOURS_SUMMER As String = "localOffsetHoursSummer"
        Public Const LOCAL_OFFSET_HOURS_WINTER As String = "localOffsetHoursWinter"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The type is taken as a raw integer, so a number with no matching PredeterminedDate
        ''' member is accepted; GetDate then reaches its Case Else and uses today.
        ''' </summary>
        Public Sub New(ByVal type As Integer, ByVal value As String)
            Me.New()
            Me.DateTypeInteger = type
            Me.Value = value
        End Sub


        ''' <summary>
        ''' Only this integer is serialized. DateType is XmlIgnore'd and reads and writes this same
        ''' integer, so the two never disagree.
        ''' </summary>
        <XmlElement("DateType"), DataMember()> _
        Property DateTypeInteger As Integer

        <XmlElement("Value"), DataMember()> _
        Property Value As String
        <XmlIgnore()> _
        Property DateType As PredeterminedDate
            Get
                Return CType(Me.DateTypeInteger, PredeterminedDate)
            End Get
            Set(ByVal Value As PredeterminedDate)
                Me.DateTypeInteger = CInt(Value)
            End Set
        End Property

        Public Function ToXMLString() As String
            Dim sw As StringWriter
            Dim xMLBuilder As New StringBuilder()

            Dim xs As XmlSerializer
            sw = New StringWriter(xMLBuilder)
            xs = New XmlSerializer(Me.GetType())
            xs.Serialize(sw, Me)
            sw.Close()

            Return xMLBuilder.ToString()

        End Function
        ''' <summary>
        ''' Null or empty text yields a new instance with DateTypeInteger 0 and Value Nothing;
        ''' malformed XML makes Deserialize throw InvalidOperationException.
        ''' </summary>
        Public Shared Function FromXMLString(ByVal gartaNiaDateString As String) As GartaNiaDate
            If String.IsNullOrEmpty(gartaNiaDateString) Then
                Return New GartaNiaDate
            Else
                Dim xs As XmlSerializer
                Dim sr As StringReader
                xs = New XmlSerializer(GetType(GartaNiaDate))
                sr = New StringReader(gartaNiaDateString)

                Return CType(xs.Deserialize(sr), GartaNiaDate)
            End If
        End Function

        ''' <summary>
        ''' Routes through a temporary instance so the shared form and the instance form share one
        ''' computation. The day count is stored as its string form and parsed back with CInt.
        ''' </summary>
        Public Shared Function GetDate(predeterminedDate As PredeterminedDate, value As Integer) As Date
            Dim ret As New GartaNiaDate
            ret.DateType = predeterminedDate
            ret.Value = value.ToString()
            Return ret.GetDate()
        End Function

        ' stored dates include UTC time. For today for instance, execution can be done in Fiji, but today for Hanoi is starting and ending some hours before
        ' current UTC date.
        Public Function GetDate() As Date
            Dim dRet As Date
            Select Case DateType
                Case PredeterminedDate.Today
                    dRet = Date.Today
                Case PredeterminedDate.Tomorrow
                    dRet = Date.Today.AddDays(1)
                Case PredeterminedDate.Yesterday
                    dRet = Date.Today.AddDays(-1)
                Case PredeterminedDate.XDaysAgo
                    ' Value must hold a number here; text that CInt cannot convert throws
                    ' InvalidCastException.
                    dRet = Date.Today.AddDays(-CInt(Me.Value))

                Case PredeterminedDate.XDaysFromNow
                    dRet = Date.Today.AddDays(CInt(Me.Value))
                ' Date.Today has a zero time of day, so adding it leaves 1 January of the current
                ' year.
                Case PredeterminedDate.ThisYear
                    Dim dYear As Date
                    dYear = New Date(Date.Today.Year, 1, 1)
                    Dim tsElapsed As TimeSpan = Date.Today.TimeOfDay
                    dRet = dYear.Add(tsElapsed)
                Case PredeterminedDate.ThisQuarter
                    Dim dQuarter As Date
                    dQuarter = New Date(Date.Today.Year, 1, 1)
                    Dim monthsInQuarter As Double = 3
                    ' Finds the months back to the quarter start. In August, Floor((8 - 1) / 3) =
                    ' 2, and 2 times 3 gives 6, so the result is 1 July.
                    dRet = dQuarter.AddMonths(CInt(Math.Floor(monthsInQuarter * Math.Floor((Date.Today.Month - 1) / 3))))
                Case PredeterminedDate.ThisWeek
                    ' Days back from today to FirstDayOfWeek, both counted from Sunday = 0, kept in
                    ' 0..6. With Monday first and today a Thursday, (4 - 1 + 7) Mod 7 = 3 days back,
                    ' which is the Monday of this week.
                    dRet = Date.Today.AddDays(-((Date.Today.DayOfWeek - Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7))
                Case PredeterminedDate.ThisWorkWeek
                    ' Takes the same days-back count as ThisWeek away from 7. With Monday first
                    ' and today a Thursday, 7 - 3 = 4 days ahead, which is the first day of next
                    ' week.
                    dRet = Date.Today.AddDays(7 - ((Date.Today.DayOfWeek - Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7))
                Case PredeterminedDate.YearEnd
                    dRet = New Date(Date.Today.Year, 12, 31)
                Case PredeterminedDate.QuarterEnd
                    dRet = New Date(Date.Today.Year, 1, 1)
                    ' Moves one quarter past the start of the current quarter, then one day back.
                    ' In August, 6 + 3 = 9 months gives 1 October, and the next step makes it 30
                    ' September.
                    dRet = dRet.AddMonths(CInt(Math.Floor(3 * Math.Floor((Date.Today.Month - 1) / 3) + 3)))
                    dRet = dRet.AddDays(-1)
                Case PredeterminedDate.WeekEnd
                    ' 6 minus the days-back count lands on the last day of this week. On a
                    ' Thursday with Monday first, 6 - 3 = 3 days ahead gives Sunday.
                    dRet = Date.Today.AddDays(6 - ((Date.Today.DayOfWeek - Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7))
                Case PredeterminedDate.WorkweekEnd
                    ' 13 minus the days-back count lands on the last day of next week. On a
                    ' Thursday with Monday first, that is 10 days ahead.
                    dRet = Date.Today.AddDays(13 - ((Date.Today.DayOfWeek - Thread.CurrentThread.CurrentCulture.DateTimeFormat.FirstDayOfWeek + 7) Mod 7))
                Case PredeterminedDate.ExactDate
                    Dim dateString As String
                    ' Both '.' and ',' become the current culture's decimal separator, so CDbl
                    ' parses the stored number the same way under any culture.
                    dateString = Me.Value.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    dateString = dateString.Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    Dim eventTimeInMilliseconds As Double = CDbl(dateString)

                    Dim tmpDateTime As Date

                    ' FromOADate reads the number as an OLE Automation date, counted in days with
                    ' the fraction as the time of day. Its result has no DateTimeKind, so
                    ' ToLocalTime treats it as UTC.
                    tmpDateTime = Date.FromOADate(eventTimeInMilliseconds)

                    dRet = tmpDateTime.ToLocalTime()
                Case Else
                    dRet = Date.Today
            End Select
            ' Every case gets the current time of day added and is then converted to UTC before
            ' the time is dropped. At 08:00 local in UTC+10, Today becomes 22:00 UTC of the
            ' previous day, and that previous day is returned.
            dRet = dRet.Add(Date.Now.TimeOfDay)
            dRet = dRet.ToUniversalTime()
            Return dRet.Date
        End Function

        ''' <summary>
        ''' Parses the XML text first, so an empty or null string compares as a default instance
        ''' with type 0 and no value.
        ''' </summary>
        Public Overridable Shadows Function Equals(ByVal obj As String) As Boolean
            Dim otherDate = GartaNiaDate.FromXMLString(obj)

            Return Me.Equals(otherDate)
        End Function
        ''' <summary>
        ''' Compares the stored type number and the raw Value text, not the computed day, so Today
        ''' and XDaysAgo with "0" differ here even though CompareTo treats them as equal. These
        ''' overloads shadow rather than override, so a call made through an Object reference still
        ''' uses Object's reference comparison.
        ''' </summary>
        Public Overridable Shadows Function Equals(ByVal obj As GartaNiaDate) As Boolean

            If Not obj Is Nothing Then
                Return (Me.Value = obj.Value AndAlso Me.DateTypeInteger = obj.DateTypeInteger)
            End If
            Return False
        End Function

        Public Overridable Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If TypeOf obj Is GartaNiaDate Then
                ' Compares the computed UTC days, so two different types that resolve to the same
                ' day compare as equal. Anything that is not a GartaNiaDate, including Nothing,
                ' sorts after this one.
                Return Me.GetDate.CompareTo(DirectCast(obj, GartaNiaDate).GetDate)
            End If

            Return -1
        End Function

        ''' <summary>
        ''' Reads the offset on a fixed day in the middle of the year and returns only its
        ''' whole-hour part, so a +5:30 zone yields 5.
        ''' </summary>
        Public Shared Function GetLocalOffsetHoursSummer() As Integer

            Dim dtmOffsetHoursSummer As New Date(2024, 6, 1)
            Return System.TimeZone.CurrentTimeZone.GetUtcOffset(dtmOffsetHoursSummer).Hours

        End Function

        ''' <summary>
        ''' Reads the offset on a fixed day at the start of the year, keeping only whole hours as
        ''' the summer helper does.
        ''' </summary>
        Public Shared Function GetLocalOffsetHoursWinter() As Integer

            Dim dtmOffsetHoursWinter As New Date(2024, 1, 1)
            Return System.TimeZone.CurrentTimeZone.GetUtcOffset(dtmOffsetHoursWinter).Hours

        End Function

        ''' <summary>
        ''' Dates within the first 24 hours after Date.MinValue are returned unchanged, which keeps
        ''' a negative offset from moving the value below MinValue and throwing. Otherwise the
        ''' summer or winter hours are added according to the local time zone's daylight saving rule
        ''' for that date.
        ''' </summary>
        Public Shared Function AddLocalOffsetHours(dateTime As Date, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Date

            If dateTime >= Date.MinValue.AddHours(24) Then
                If dateTime.IsDaylightSavingTime() Then
                    Return dateTime.AddHours(localOffsetHoursSummer)
                Else
                    Return dateTime.AddHours(localOffsetHoursWinter)
                End If
            Else
                Return dateTime
            End If

        End Function
    End Class
End Namespace
#End If
