' Models a date field in the form designer: it holds the picker's settings, round-trips them
' through an XML element, and supplies shared helpers that turn those settings into concrete
' dates. FromXml rebuilds a control from the attributes ToXml writes. It also converts older
' minDate, maxDate and day-count attributes into the MinimumDateString and MaximumDateString text
' that the ParseDateString overloads later read back. GetDateTime resolves a DefaultValueType plus
' DefaultValue into a date relative to the current clock, while ParseDateFormula shifts a
' reference date by a formula such as -3D. The RelatedTo and FixedUser lists keep a display string
' in step through their property accessors, and the nested RelatedToValue type supplies the
' delimited text format for one list.
Imports System.Globalization
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums

Namespace Model.Designer
    ''' <summary>
    ''' Also implements the super grid cell binding, so the same picker can sit in a grid cell; it
    ''' reports full support and stores the grid name, column and row it is bound to.
    ''' </summary>
    Public Class DateTimePicker
        Inherits XamlControl
        Implements Interfaces.Designer.ISuperGridCellBinding

        Public MinSqlDate As DateTime
        ''' <summary>
        ''' Accepts a signed whole number followed by an uppercase D, M or Y and nothing else, for
        ''' example 5D, -2M or 1Y; ParseDateFormula handles the same shapes but also takes lowercase
        ''' unit letters.
        ''' </summary>
        Public Const DATE_FORMULA_VALIDATION_EXPRESSION As String = "(^-?\d+D$)|(^-?\d+M$)|(^-?\d+Y$)"

        Private _Pattern As String = String.Empty
        Private _AllowedEmptyDate As Boolean = True
        ''' <summary>
        ''' With NotSet, GetDateTime falls through to its Case Else and returns the caller's
        ''' notSetValue.
        ''' </summary>
        Private _DefaultValueType As MetaForms.DefaultDate = MetaForms.DefaultDate.NotSet
        ''' <summary>
        ''' Only read by the TodayPlusMinuse and TodayPlusMinuseWorkingDays cases of GetDateTime,
        ''' where it is a signed day count.
        ''' </summary>
        Private _DefaultValue As Integer
        ''' <summary>
        ''' Free text read back by ParseDateString: either a fixed date or a Today offset such as
        ''' Today - 5; an empty string parses to DateTime.MinValue.
        ''' </summary>
        Private _MaximumDateString As String = String.Empty
        Private _MinimumDateString As String = String.Empty

        ''' <summary>
        ''' These constants hold property names; the ButtonAddAsAppointmentVisible and
        ''' AppointmentTitleTemplate ones are also the XML attribute names used by ToXml and
        ''' FromXml, so renaming them changes the stored format.
        ''' </summary>
        Public Const PROPERTYNAME_BUTTON_ADDASAPPOINTMENT_VISIBLE As String = "ButtonAddAsAppointmentVisible"
        Private _ButtonAddAsAppointmentVisible As Boolean = False
        Public Const PROPERTYNAME_BUTTON_ADDASAPPOINTMENT_VISIBLESTRING As String = "ButtonAddAsAppointmentVisibleString"

        Public Const PROPERTYNAME_APPOINTMENT_TITLE_STRING As String = "AppointmentTitleTemplate"
        Private _AppointmentTitleTemplate As String = "{T} {N}"

        Private _AppointmentCreateLocation As GartaNia.Fundamentals.Enums.AppointmentCreateLocation = 0
        Public Const PROPERTYNAME_APPOINTMENTCREATELOCATION_STRING As String = "AppointmentCreateLocationString"

        ''' <summary>
        ''' Like the other constants above, RelatedTo and FixedUser double as XML attribute names in
        ''' ToXml and FromXml.
        ''' </summary>
        Public Const PROPERTYNAME_RELATEDTO As String = "RelatedTo"
        ''' <summary>
        ''' Starts empty; the RelatedTo getter inserts a NotSet placeholder on first read, so
        ''' callers never see an empty list through the property.
        ''' </summary>
        Private _RelatedTo As GartaNiaObjectList(Of RelatedToValue) = New GartaNiaObjectList(Of RelatedToValue)()
        Public Const PROPERTYNAME_RELATEDTOSTRING As String = "RelatedToString"
        ''' <summary>
        ''' Semicolon-joined names of _RelatedTo, rebuilt by the list setter and by the getter's
        ''' placeholder insertion, but not when items are added to the returned list directly.
        ''' </summary>
        Private _RelatedToString As String = String.Empty

        Public Const PROPERTYNAME_FIXEDUSER As String = "FixedUser"
        ''' <summary>
        ''' Same lazy placeholder scheme as _RelatedTo, holding PickerDefaultValue items;
        ''' _FixedUserString is its display text.
        ''' </summary>
        Private _FixedUser As GartaNiaObjectList(Of PickerDefaultValue) = New GartaNiaObjectList(Of PickerDefaultValue)()
        Public Const PROPERTYNAME_FIXEDUSERSTRING As String = "FixedUserString"
        Private _FixedUserString As String = String.Empty

        Private _ButtonPosition As GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition = 0
        Public Const PROPERTYNAME_BUTTONPOSITIONSTRING As String = "ButtonPositionString"

        Private _SendOnUpdateDelete As Boolean = True
        Public Const PROPERTYNAME_SENDONUPDATEDETETESTRING As String = "SendOnUpdateDeleteString"

        Public Const PROPERTYNAME_USEDYNAMICFORMULA As String = "UseDynamicFormula"
        Private _UseDynamicFormula As Boolean

        Public Const PROPERTYNAME_SHIFT As String = "Shift"
        Private _Shift As String = ""

        Public Const PROPERTYNAME_SHOWCONFIRMATION As String = "ShowConfirmation"
        Private _ShowConfirmation As Boolean

        Public Const PROPERTYNAME_REFERENCEDFIELD As String = "ReferencedField"
        Private _ReferencedField As String

        ''' <summary>
        ''' Grid binding location for ISuperGridCellBinding; defaults are empty names and row 0.
        ''' </summary>
        Private _SuperGridName As String = ""
        Private _ColumnName As String = ""
        Private _RowIndex As Integer

        Public Sub New(provider As Provider)
            MyBase.new(provider)
        End Sub

        ''' <summary>
        ''' Writes the picker settings as attributes onto the element produced by the base class;
        ''' the attribute names here are the ones FromXml looks up, so both must change together.
        ''' Only the string forms of the date limits are written, never the older minDate, maxDate
        ''' or day-count attributes that FromXml still reads.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            Me.BaseToXml(currentElement)

            SetAttribute(currentElement, "pattern", Pattern)

            SetAttribute(currentElement, "defaultValueType", DefaultValueType)
            SetAttribute(currentElement, "defaultValue", DefaultValue)

            SetAttribute(currentElement, "maxDateString", Me.MaximumDateString)
            SetAttribute(currentElement, "minDateString", Me.MinimumDateString)

            SetAttribute(currentElement, PROPERTYNAME_BUTTON_ADDASAPPOINTMENT_VISIBLE, Me.ButtonAddAsAppointmentVisible)
            SetAttribute(currentElement, PROPERTYNAME_APPOINTMENT_TITLE_STRING, Me.AppointmentTitleTemplate)
            SetAttribute(currentElement, "appointmentCreateLocation", 0)
            SetAttribute(currentElement, PROPERTYNAME_RELATEDTO, RelatedToValue.ConvertRelatedToValueListToString(New GartaNiaObjectList(Of RelatedToValue)()))
            SetAttribute(currentElement, PROPERTYNAME_FIXEDUSER, PickerDefaultValue.ConvertPickerDefaultValueListToString(New GartaNiaObjectList(Of PickerDefaultValue)()))

            SetAttribute(currentElement, "buttonPosition", ButtonPosition)
            SetAttribute(currentElement, "sendOnUpdateDelete", False)
            SetAttribute(currentElement, "useDynamicFormula", Me.UseDynamicFormula)
            SetAttribute(currentElement, "shift", Me.Shift)
            SetAttribute(currentElement, "referencedField", Me.ReferencedField)
            SetAttribute(currentElement, "showConfirmation", Me.ShowConfirmation)

            Return currentElement
        End Function

        ''' <summary>
        ''' Rebuilds a picker from an element whose name must equal the class name DateTimePicker,
        ''' not the TagName value Date; any other name raises an ArgumentException. Limit attributes
        ''' are applied in a fixed order so newer forms win: legacy fixed minDate and maxDate first,
        ''' then the legacy day-count formulas, and finally minDateString and maxDateString, which
        ''' overwrite anything set before. Absent optional attributes leave the constructor defaults
        ''' in place.
        ''' </summary>
        Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DateTimePicker
            ' Lower bound for limit dates: fixed limits earlier than this are dropped, so the
            ' matching limit string stays empty.
            Dim minDateTime As DateTime = DateTime.FromOADate(3)
            If (Not currentElement.Name = GetType(DateTimePicker).Name) Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DateTimePicker).Name, currentElement.Name))
            End If
            Dim control As DateTimePicker = New DateTimePicker(provider)
            BaseFromXml(provider, currentElement, control)

            ' Pattern, defaultValueType and defaultValue are read without a HasAttribute check,
            ' unlike the optional attributes further down.
            control.Pattern = SerializableObject.GetString(currentElement, "pattern")

            control.DefaultValueType = SerializableObject.GetInteger(currentElement, "defaultValueType")
            control.DefaultValue = SerializableObject.GetInteger(currentElement, "defaultValue")

            Dim maxDateDayCount As Integer
            Dim minDateDayCount As Integer
            ' Legacy fixed limits are stored as text in the invariant short date pattern,
            ' MM/dd/yyyy, so the text does not depend on the culture active when it was loaded.
            If currentElement.HasAttribute("minDate") Then
                Dim minDate As DateTime = SerializableObject.GetDate(currentElement, "minDate")
                If (minDate >= minDateTime) Then
                    control.MinimumDateString = minDate.ToString(CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern)
                End If
            End If
            If currentElement.HasAttribute("maxDate") Then
                Dim maxDate As DateTime = SerializableObject.GetDate(currentElement, "maxDate")
                If (maxDate >= minDateTime) Then
                    control.MaximumDateString = maxDate.ToString(CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern)
                End If
            End If
            ' Day counts stay 0 when their attribute is missing and are used only when the
            ' matching useFormula flag is true.
            If currentElement.HasAttribute("minDateDayCount") Then
                minDateDayCount = SerializableObject.GetInteger(currentElement, "minDateDayCount")
            End If
            If currentElement.HasAttribute("maxDateDayCount") Then
                maxDateDayCount = SerializableObject.GetInteger(currentElement, "maxDateDayCount")
            End If
            If currentElement.HasAttribute("useFormulaForMinimumDate") Then
                If SerializableObject.GetBoolean(currentElement, "useFormulaForMinimumDate") Then
                    ' Turns a day count into the Today formula text that ParseDateString
                    ' understands: 3 becomes Today + 3 and -5 becomes Today - 5. Zero takes the
                    ' second branch and gives Today - 0, which still parses to today.
                    If minDateDayCount > 0 Then
                        control.MinimumDateString = "Today + " & minDateDayCount.ToString
                    Else
                        control.MinimumDateString = "Today - " & Math.Abs(minDateDayCount).ToString
                    End If
                End If
            End If
            If currentElement.HasAttribute("useFormulaForMaximumDate") Then
                If SerializableObject.GetBoolean(currentElement, "useFormulaForMaximumDate") Then
                    If maxDateDayCount > 0 Then
                        control.MaximumDateString = "Today + " & maxDateDayCount.ToString
                    Else
                        control.MaximumDateString = "Today - " & Math.Abs(maxDateDayCount).ToString
                    End If
                End If
            End If
            ' A maxDateString that parses as a date earlier than the lower bound is cleared; text
            ' that does not parse as a date, such as a Today formula, is kept unchanged.
            If currentElement.HasAttribute("maxDateString") Then
                control.MaximumDateString = SerializableObject.GetString(currentElement, "maxDateString")
                Dim parseTemp As DateTime
                If DateTime.TryParse(control.MaximumDateString, parseTemp) Then
                    If (parseTemp < minDateTime) Then control.MaximumDateString = String.Empty
                End If
            End If
            ' Same rule as for the maximum: parsable dates below the bound are cleared and
            ' formulas are kept.
            If currentElement.HasAttribute("minDateString") Then
                control.MinimumDateString = SerializableObject.GetString(currentElement, "minDateString")
                Dim parseTemp As DateTime
                If DateTime.TryParse(control.MinimumDateString, parseTemp) Then
                    If (parseTemp < minDateTime) Then control.MinimumDateString = String.Empty
                End If
            End If

            If currentElement.HasAttribute(PROPERTYNAME_BUTTON_ADDASAPPOINTMENT_VISIBLE) Then
                control.ButtonAddAsAppointmentVisible = SerializableObject.GetBoolean(currentElement, PROPERTYNAME_BUTTON_ADDASAPPOINTMENT_VISIBLE)
            End If

            If currentElement.HasAttribute(PROPERTYNAME_APPOINTMENT_TITLE_STRING) Then
                control.AppointmentTitleTemplate = SerializableObject.GetString(currentElement, PROPERTYNAME_APPOINTMENT_TITLE_STRING)
            End If

            If currentElement.HasAttribute("appointmentCreateLocation") Then
                control.AppointmentCreateLocation = 0
            End If

            If currentElement.HasAttribute(PROPERTYNAME_RELATEDTO) Then
                control.RelatedTo = New GartaNiaObjectList(Of RelatedToValue)
            End If

            If currentElement.HasAttribute(PROPERTYNAME_FIXEDUSER) Then
                control.FixedUser = New GartaNiaObjectList(Of PickerDefaultValue)
            End If

            ' Stored as an integer and assigned to the enum; without the attribute the field keeps
            ' its initial value 0.
            If currentElement.HasAttribute("buttonPosition") Then
                control.ButtonPosition = SerializableObject.GetInteger(currentElement, "buttonPosition")
            End If

            If currentElement.HasAttribute("sendOnUpdateDelete") Then
                control.SendOnUpdateDelete = False
            End If

            If currentElement.HasAttribute("useDynamicFormula") Then
                control.UseDynamicFormula = SerializableObject.GetBoolean(currentElement, "useDynamicFormula")
            End If
            If currentElement.HasAttribute("shift") Then
                control.Shift = SerializableObject.GetString(currentElement, "shift")
            End If
            If currentElement.HasAttribute("referencedField") Then
                control.ReferencedField = SerializableObject.GetString(currentElement, "referencedField")
            End If

            If currentElement.HasAttribute("showConfirmation") Then
                control.ShowConfirmation = SerializableObject.GetBoolean(currentElement, "showConfirmation")
            End If

            Return control
        End Function

        Public Overrides Sub Reload()

        End Sub

        ''' <summary>
        ''' Resolves a default-date choice into a concrete date based on DateTime.Now, so results
        ''' follow the local clock and time zone. Any choice not listed, including NotSet, returns
        ''' notSetValue unchanged. Most cases return a date at midnight, but the working-days case
        ''' keeps the current time of day.
        ''' </summary>
        Public Shared Function GetDateTime(defaultDate As MetaForms.DefaultDate, defaultValue As Integer, notSetValue As DateTime) As DateTime
            Select Case defaultDate
                Case MetaForms.DefaultDate.CurrentMonthFirstDay
                    Return New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1)
                Case MetaForms.DefaultDate.CurrentMonthLastDay
                    ' The last day of the month is found by stepping to the first of the next
                    ' month and back one day, which handles 28, 29, 30 and 31 day months alike.
                    Return New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1).AddMonths(1).AddDays(-1)
                Case MetaForms.DefaultDate.CurrentQuarterFirstDay
                    ' Quarter number from the month: August gives (8 - 1) \ 3 + 1 = 3, and that
                    ' quarter's first month is (3 - 1) * 3 + 1 = 7, so July 1.
                    Dim currentQuarter As Integer = ((DateTime.Now.Month - 1) \ 3) + 1
                    Return New DateTime(DateTime.Now.Year, ((currentQuarter - 1) * 3) + 1, 1)
                Case MetaForms.DefaultDate.CurrentQuarterLastDay
                    Dim currentQuarter As Integer = ((DateTime.Now.Month - 1) \ 3) + 1
                    Return New DateTime(DateTime.Now.Year, ((currentQuarter - 1) * 3) + 1, 1).AddMonths(3).AddDays(-1)
                Case MetaForms.DefaultDate.CurrentWeekFirstDay
                    ' Counts the days back to the culture's first weekday; adding 7 keeps the
                    ' value non-negative before Mod. With Monday first and today a Wednesday, (7 +
                    ' 3 - 1) Mod 7 = 2, so the week started two days ago.
                    Dim firstDayOfWeek As DayOfWeek = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
                    Dim sunday As Integer = 7
                    Dim dayDiff As Integer = ((sunday + DateTime.Now.Date.DayOfWeek) - firstDayOfWeek) Mod 7
                    Return DateTime.Now.Date.AddDays(-dayDiff)
                Case MetaForms.DefaultDate.CurrentWeekLastDay
                    Dim firstDayOfWeek As DayOfWeek = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
                    Dim sunday As Integer = 7
                    Dim dayDiff As Integer = ((sunday + DateTime.Now.Date.DayOfWeek) - firstDayOfWeek) Mod 7
                    ' The same offset places the week's last day six days after its start: a
                    ' Wednesday with a Monday start returns today plus 4, the Sunday.
                    Return DateTime.Now.Date.AddDays(6 - dayDiff)
                Case MetaForms.DefaultDate.CurrentYearFirstDay
                    Return New DateTime(DateTime.Now.Year, 1, 1)
                Case MetaForms.DefaultDate.CurrentYearLatDay
                    Return New DateTime(DateTime.Now.Year, 12, 31)
                Case MetaForms.DefaultDate.NextMonthFirstDay
                    Return New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1).AddMonths(1)
                Case MetaForms.DefaultDate.NextMonthLastDay
                    Return New DateTime(DateTime.Now.Year, DateTime.Now.Month, 1).AddMonths(2).AddDays(-1)
                Case MetaForms.DefaultDate.NextQuarterFirstDay
                    Dim currentQuarter As Integer = ((DateTime.Now.Month - 1) \ 3) + 1
                    ' The next quarter wraps from 4 to 1 through Mod, and the year is raised only
                    ' in that case: in November, quarter 4 gives next quarter 1 of the following
                    ' year, starting January 1.
                    Dim nextQuarter As Integer = (currentQuarter Mod 4) + 1
                    Dim nextQuarterYear As Integer = DateTime.Now.Year
                    If currentQuarter = 4 Then nextQuarterYear += 1
                    Return New DateTime(nextQuarterYear, ((nextQuarter - 1) * 3) + 1, 1)
                Case MetaForms.DefaultDate.NextQuarterLastDay
                    Dim currentQuarter As Integer = ((DateTime.Now.Month - 1) \ 3) + 1
                    Dim nextQuarter As Integer = (currentQuarter Mod 4) + 1
                    Dim nextQuarterYear As Integer = DateTime.Now.Year
                    If currentQuarter = 4 Then nextQuarterYear += 1
                    Return New DateTime(nextQuarterYear, ((nextQuarter - 1) * 3) + 1, 1).AddMonths(3).AddDays(-1)
                Case MetaForms.DefaultDate.NextYearFirstDay
                    Return New DateTime(DateTime.Now.Year + 1, 1, 1)
                Case MetaForms.DefaultDate.NextYearLastDay
                    Return New DateTime(DateTime.Now.Year + 1, 12, 31)
                Case MetaForms.DefaultDate.Today
                    Return DateTime.Now.Date
                Case MetaForms.DefaultDate.TodayPlusMinuse
                    ' DefaultValue is a signed calendar-day offset here; -7 gives the same weekday
                    ' one week earlier.
                    Return DateTime.Now.Date.AddDays(defaultValue)
                Case MetaForms.DefaultDate.TodayPlusMinuseWorkingDays
                    ' Steps one calendar day at a time in the direction of DefaultValue's sign and
                    ' counts only days that are not Saturday or Sunday. Each loop therefore ends
                    ' on a weekday, while a DefaultValue of 0 returns the current moment
                    ' unchanged. From a Friday with 1, Saturday and Sunday are passed and Monday
                    ' is returned; from a Monday with -1, the previous Friday.
                    Dim days As Integer = defaultValue
                    Dim resultDate As Date = DateTime.Now

                    ' calculate working days
                    While Math.Abs(days) > 0
                        If days > 0 Then
                            resultDate = resultDate.AddDays(1)
                            If resultDate.DayOfWeek <> DayOfWeek.Saturday AndAlso resultDate.DayOfWeek <> DayOfWeek.Sunday Then
                                days = days - 1
                            End If
                        ElseIf days < 0 Then
                            resultDate = resultDate.AddDays(-1)
                            If resultDate.DayOfWeek <> DayOfWeek.Saturday AndAlso resultDate.DayOfWeek <> DayOfWeek.Sunday Then
                                days = days + 1
                            End If
                        End If
                    End While

                    Return resultDate
                Case MetaForms.DefaultDate.Tomorrow
                    Return DateTime.Now.Date.AddDays(1)
                Case MetaForms.DefaultDate.Yesterday
                    Return DateTime.Now.Date.AddDays(-1)
                Case Else
                    Return notSetValue
            End Select
        End Function

        ''' <summary>
        ''' Reads a limit string into a date using the current culture and returns DateTime.MinValue
        ''' for null, empty or unreadable input, so callers test for that value. Any text containing
        ''' today is treated as an offset. After the word and plus signs are removed and a minus is
        ''' joined to its number, Today + 3 becomes two spaces and 3, and Today - 5 becomes a space
        ''' and -5. Integer.TryParse accepts both because surrounding whitespace is allowed.
        ''' </summary>
        Public Shared Function ParseDateString(dateString As String) As Date
            Dim result As DateTime = DateTime.MinValue
            If String.IsNullOrEmpty(dateString) Then Return result
            Dim alteredString As String = dateString.Trim.ToLower
            If alteredString.Contains("today") Then
                alteredString = alteredString.Replace("today", "").Replace("- ", "-").Replace("+", "")
                Dim days As Integer
                Dim tempResult As DateTime
                If Integer.TryParse(alteredString, days) Then
                    result = DateTime.Today.AddDays(days)
                ElseIf DateTime.TryParse(alteredString, tempResult) Then
                    result = tempResult
                End If
            ElseIf DateTime.TryParse(alteredString, result) Then
            Else
                ' Reached only when the TryParse into result above failed; MinValue is the
                ' not-a-date value shared by every return path.
                result = DateTime.MinValue
            End If
            Return result
        End Function

        ''' <summary>
        ''' Follows the same rules as the other overload, but today is the current date in
        ''' userTimeZone. Fixed dates must be day first: dashes, dots and spaces are turned into
        ''' slashes, then the text is read with dd/MM/yyyy in the invariant culture.
        ''' </summary>
        Public Shared Function ParseDateString(dateString As String, userTimeZone As TimeZoneInfo) As Date
            Dim result As DateTime = DateTime.MinValue
            If String.IsNullOrEmpty(dateString) Then Return result
            Dim alteredString As String = dateString.Trim.ToLower
            If alteredString.Contains("today") Then
                alteredString = alteredString.Replace("today", "").Replace("- ", "-").Replace("+", "")
                Dim days As Integer
                Dim tempResult As DateTime
                If Integer.TryParse(alteredString, days) Then
                    ' Converting UtcNow into the user's zone before taking the date means that
                    ' near midnight the user's today can differ from the server's.
                    result = TimeZoneInfo.ConvertTimeFromUtc(Date.UtcNow, userTimeZone).Date.AddDays(days)
                ElseIf DateTime.TryParseExact(alteredString.Replace("-", "/").Replace(".", "/").Replace(" ", "/"), "dd/MM/yyyy", (CultureInfo.InvariantCulture), DateTimeStyles.None, tempResult) Then
                    result = tempResult
                End If
            ElseIf DateTime.TryParseExact(alteredString.Replace("-", "/").Replace(".", "/").Replace(" ", "/"), "dd/MM/yyyy", (CultureInfo.InvariantCulture), DateTimeStyles.None, result) Then
            Else
                result = DateTime.MinValue
            End If
            Return result
        End Function

        ''' <summary>
        ''' Shifts referenceDate by a signed count and a unit letter: the leading integer is matched
        ''' and removed from the formula, and what is left must be d, m or y in either case. -2M
        ''' subtracts two months and 10d adds ten days. An unknown unit such as 3W, or a formula
        ''' with no leading number, returns referenceDate unchanged, and a count outside the Integer
        ''' range makes CInt throw.
        ''' </summary>
        Public Shared Function ParseDateFormula(referenceDate As DateTime, formula As String) As DateTime
            Dim result As DateTime = referenceDate
            Dim intPattern As String = "^-?\d+"
            Dim intRegex As Regex = New Regex(intPattern)
            Dim intMatch As Match = intRegex.Match(formula)
            ' Regex.Match does not return Nothing, so an empty Value is what signals that there is
            ' no leading number.
            If Not intMatch Is Nothing AndAlso Not String.IsNullOrEmpty(intMatch.Value) Then
                Dim amount As Integer = CInt(intMatch.Value)

                Select Case formula.Replace(intMatch.Value, "").ToLower
                    Case "d"
                        result = referenceDate.AddDays(amount)
                    Case "m"
                        result = referenceDate.AddMonths(amount)
                    Case "y"
                        result = referenceDate.AddYears(amount)
                End Select

            End If

            Return result
        End Function

        Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
            Get
                Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Date
            End Get
        End Property

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return GartaNia.Fundamentals.Label.GetLabel("@designer_date", New String() {})
            End Get
        End Property

        ''' <summary>
        ''' Differs from the element name FromXml requires, which is the class name DateTimePicker.
        ''' </summary>
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "Date"
            End Get
        End Property

        Public Property Pattern As String
            Get
                Return _Pattern
            End Get
            Set(value As String)
                _Pattern = value
            End Set
        End Property

        Public Property AllowedEmptyDate As Boolean
            Get
                Return _AllowedEmptyDate
            End Get
            Set(value As Boolean)
                _AllowedEmptyDate = value
            End Set
        End Property

        Public Property DefaultValueType As MetaForms.DefaultDate
            Get
                Return _DefaultValueType
            End Get
            Set(value As MetaForms.DefaultDate)
                _DefaultValueType = value
            End Set
        End Property

        Public Property DefaultValue As Integer
            Get
                Return _DefaultValue
            End Get
            Set(value As Integer)
                _DefaultValue = value
            End Set
        End Property

        Public Property MaximumDateString As String
            Get
                Return _MaximumDateString
            End Get
            Set(value As String)
                _MaximumDateString = value
            End Set
        End Property

        Public Property MinimumDateString As String
            Get
                Return _MinimumDateString
            End Get
            Set(value As String)
                _MinimumDateString = value
            End Set
        End Property

        Public Property ButtonAddAsAppointmentVisible As Boolean
            Get
                Return _ButtonAddAsAppointmentVisible
            End Get
            Set(value As Boolean)
                _ButtonAddAsAppointmentVisible = value
            End Set
        End Property

        ''' <summary>
        ''' Text view of ButtonAddAsAppointmentVisible for string-based editing; it has no storage
        ''' of its own and converts through StringFromBoolean and BooleanFromString.
        ''' </summary>
        Public Property ButtonAddAsAppointmentVisibleString As String
            Get
                Return StringFromBoolean(ButtonAddAsAppointmentVisible)
            End Get
            Set(value As String)
                ButtonAddAsAppointmentVisible = BooleanFromString(value)
            End Set
        End Property

        Public Property AppointmentTitleTemplate As String
            Get
                Return _AppointmentTitleTemplate
            End Get
            Set(value As String)
                _AppointmentTitleTemplate = value
            End Set
        End Property

        Public Property AppointmentCreateLocation As GartaNia.Fundamentals.Enums.AppointmentCreateLocation
            Get
                Return _AppointmentCreateLocation
            End Get
            Set(value As GartaNia.Fundamentals.Enums.AppointmentCreateLocation)
                _AppointmentCreateLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Compares the incoming text with the label of every enum value. When labels repeat, the
        ''' last match wins, and text that matches none leaves the current value in place.
        ''' </summary>
        Public Property AppointmentCreateLocationString As String
            Get
                Return EnumValueToLabel.EnumValueToString(AppointmentCreateLocation)
            End Get
            Set(value As String)
                For Each location As GartaNia.Fundamentals.Enums.AppointmentCreateLocation In [Enum].GetValues(GetType(GartaNia.Fundamentals.Enums.AppointmentCreateLocation))
                    If EnumValueToLabel.EnumValueToString(location) = value Then
                        AppointmentCreateLocation = location
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Never hands out an empty list: an empty backing list gets a NotSet placeholder with id
        ''' -101, and the display string is rebuilt. The setter also rebuilds the display string, so
        ''' assigning a whole list keeps RelatedToString in step; assigning Nothing throws while
        ''' that string is built.
        ''' </summary>
        Public Property RelatedTo As GartaNiaObjectList(Of RelatedToValue)
            Get
                If _RelatedTo.Count = 0 Then
                    _RelatedTo.Add(New RelatedToValue(-101))
                    _RelatedToString = RelatedToValue.ToRelatedToValueString(_RelatedTo)
                End If
                Return _RelatedTo
            End Get
            Set(value As GartaNiaObjectList(Of RelatedToValue))
                _RelatedTo = value
                _RelatedToString = RelatedToValue.ToRelatedToValueString(_RelatedTo)
            End Set
        End Property

        ''' <summary>
        ''' Setting this text leaves the RelatedTo list untouched; synchronization runs only from
        ''' the list side.
        ''' </summary>
        Public Property RelatedToString As String
            Get
                Return _RelatedToString
            End Get
            Set(value As String)
                _RelatedToString = value
            End Set
        End Property

        ''' <summary>
        ''' Same lazy placeholder and display-string rule as RelatedTo, using a PickerDefaultValue
        ''' with id -101.
        ''' </summary>
        Public Property FixedUser As GartaNiaObjectList(Of PickerDefaultValue)
            Get
                If _FixedUser.Count = 0 Then
                    _FixedUser.Add(New PickerDefaultValue(-101))
                    _FixedUserString = PickerDefaultValue.ToDefaultValueString(_FixedUser)
                End If
                Return _FixedUser
            End Get
            Set(value As GartaNiaObjectList(Of PickerDefaultValue))
                _FixedUser = value
                _FixedUserString = PickerDefaultValue.ToDefaultValueString(_FixedUser)
            End Set
        End Property

        Public Property FixedUserString As String
            Get
                Return _FixedUserString
            End Get
            Set(value As String)
                _FixedUserString = value
            End Set
        End Property

        Public Property ButtonPosition As GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition
            Get
                Return _ButtonPosition
            End Get
            Set(value As GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition)
                _ButtonPosition = value
            End Set
        End Property

        ''' <summary>
        ''' Same label matching as AppointmentCreateLocationString: the last enum value whose label
        ''' equals the text wins, and unmatched text changes nothing.
        ''' </summary>
        Public Property ButtonPositionString As String
            Get
                Return EnumValueToLabel.EnumValueToString(ButtonPosition)
            End Get
            Set(value As String)
                For Each position As GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition In [Enum].GetValues(GetType(GartaNia.Fundamentals.Enums.Designer.DateTimePicker.ButtonPosition))
                    If EnumValueToLabel.EnumValueToString(position) = value Then
                        ButtonPosition = position
                    End If
                Next
            End Set
        End Property

        Public Property SendOnUpdateDelete As Boolean
            Get
                Return _SendOnUpdateDelete
            End Get
            Set(value As Boolean)
                _SendOnUpdateDelete = value
            End Set
        End Property

        ''' <summary>
        ''' Text form of SendOnUpdateDelete with no storage of its own.
        ''' </summary>
        Public Property SendOnUpdateDeleteString As String
            Get
                Return StringFromBoolean(SendOnUpdateDelete)
            End Get
            Set(value As String)
                SendOnUpdateDelete = BooleanFromString(value)
            End Set
        End Property

        Public Property UseDynamicFormula As Boolean
            Get
                Return _UseDynamicFormula
            End Get
            Set(value As Boolean)
                _UseDynamicFormula = value
            End Set
        End Property

        Public Property Shift As String
            Get
                Return _Shift
            End Get
            Set(value As String)
                _Shift = value
            End Set
        End Property

        Public Property ShowConfirmation As Boolean
            Get
                Return _ShowConfirmation
            End Get
            Set(value As Boolean)
                _ShowConfirmation = value
            End Set
        End Property

        Public Property ReferencedField As String
            Get
                Return _ReferencedField
            End Get
            Set(value As String)
                _ReferencedField = value
            End Set
        End Property

        ''' <summary>
        ''' Tells grid hosts that this picker can serve as a cell editor; SuperGridName, ColumnName
        ''' and RowIndex record which cell it is bound to.
        ''' </summary>
        Public ReadOnly Property SuperGridModeSupport As GartaNia.Fundamentals.Enums.Designer.SuperGrid.Mode Implements Interfaces.Designer.ISuperGridCellBinding.SuperGridModeSupport
            Get
                Return GartaNia.Fundamentals.Enums.Designer.SuperGrid.Mode.Supported
            End Get
        End Property

        Public Property SuperGridName As String Implements Interfaces.Designer.ISuperGridCellBinding.SuperGridName
            Get
                Return _SuperGridName
            End Get
            Set(value As String)
                _SuperGridName = value
            End Set
        End Property

        Public Property ColumnName As String Implements Interfaces.Designer.ISuperGridCellBinding.ColumnName
            Get
                Return _ColumnName
            End Get
            Set(value As String)
                _ColumnName = value
            End Set
        End Property

        Public Property RowIndex As Integer Implements Interfaces.Designer.ISuperGridCellBinding.RowIndex
            Get
                Return _RowIndex
            End Get
            Set(value As Integer)
                _RowIndex = value
            End Set
        End Property

        ''' <summary>
        ''' An id and name pair whose text format is Id|||Name for each item and ~~~ between items,
        ''' so the items 5, A and 7, B serialize as 5|||A~~~7|||B.
        ''' </summary>
        Public Class RelatedToValue
            Public Property Id As Integer = 0
            Public Property Name As String = String.Empty

            Private Const PropertyDelimiter As String = "|||"
            Private Const ListDelimiter As String = "~~~"

            Public Sub New(id As Integer, name As String)
                Me.Id = id
                Me.Name = name
            End Sub

            ''' <summary>
            ''' Only the NotSet id gets a localized name; any other id leaves Name empty.
            ''' </summary>
            Public Sub New(id As Integer)
                Me.Id = id
                Select Case id
                    Case ValueType.NotSet
                        Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue", New String() {})
                End Select
            End Sub

            ''' <summary>
            ''' Parses one Id|||Name piece. Anything that does not split into exactly two parts,
            ''' including a name that itself contains |||, falls back to NotSet with the localized
            ''' label. A non-numeric id makes Convert.ToInt32 throw.
            ''' </summary>
            Public Sub New(serializedPropertyString As String)
                Dim parts As String() = serializedPropertyString.Split(New String() {PropertyDelimiter}, StringSplitOptions.None)
                Dim partCount As Integer = parts.Count
                If partCount = 2 Then
                    Me.Id = System.Convert.ToInt32(parts(0))
                    Me.Name = parts(1)
                    Return
                End If
                Me.Id = ValueType.NotSet
                Me.Name = GartaNia.Fundamentals.Label.GetLabel("@general_notsetvalue", New String() {})
            End Sub

            Public Overrides Function ToString() As String
                Return Id.ToString() & PropertyDelimiter & Name
            End Function

            ''' <summary>
            ''' Appends each item followed by ~~~ and then strips the final delimiter, so an empty
            ''' list gives an empty string.
            ''' </summary>
            Public Shared Function ConvertRelatedToValueListToString(value As GartaNiaObjectList(Of RelatedToValue)) As String
                Dim result As String = String.Empty
                For Each item As RelatedToValue In value
                    result = result & item.ToString() & ListDelimiter
                Next
                Return If(result.EndsWith(ListDelimiter, StringComparison.Ordinal), result.Substring(0, result.Length - ListDelimiter.Length), result)
            End Function

            ''' <summary>
            ''' Reverses ConvertRelatedToValueListToString; RemoveEmptyEntries makes an empty string
            ''' yield an empty list rather than a single NotSet item.
            ''' </summary>
            Public Shared Function ConvertStringToRelatedToValueList(value As String) As GartaNiaObjectList(Of RelatedToValue)
                Dim result As GartaNiaObjectList(Of RelatedToValue) = New GartaNiaObjectList(Of RelatedToValue)()
                With result
                    .AddRange(value.Split(New String() {ListDelimiter}, StringSplitOptions.RemoveEmptyEntries).Select(Function(item As String) New RelatedToValue(item)))
                End With
                Return result
            End Function

            ''' <summary>
            ''' Builds the readable form joined by a semicolon and a space. TrimEnd removes every
            ''' trailing semicolon and space, so A and B give A; B, and a last name ending in those
            ''' characters loses them too.
            ''' </summary>
            Public Shared Function ToRelatedToValueString(value As GartaNiaObjectList(Of RelatedToValue)) As String
                Dim result As String = String.Empty
                For Each item As RelatedToValue In value
                    result = result & item.Name & "; "
                Next
                result = result.TrimEnd("; ".ToCharArray())
                Return result
            End Function

            ''' <summary>
            ''' -101 is the shared not-set id, also used for the RelatedTo and FixedUser
            ''' placeholders.
            ''' </summary>
            Public Enum ValueType As Integer
                NotSet = -101
            End Enum
        End Class

    End Class
End Namespace
