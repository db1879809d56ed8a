Option Strict On

''' <summary>
''' Shared helpers that turn database nulls, empty strings, unparsable text and out-of-range dates
''' into defaults.
''' </summary>
Public Class General
    Public Const XML_NVARCHAR_IF_EMPTY As String = "ʘʘ"
    ''' <summary>
    ''' Whole-day distance below which IsDateNearExtremDate treats a date as near MIN_DATE or
    ''' MAX_DATE.
    ''' </summary>
    Private Const MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM As Integer = 3
    Private Shared ReadOnly _random As New System.Random()

    Public Shared Function Null2Bool(Value As Object, Optional NullDefault As Boolean = False) As Boolean
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        ' bool
        Dim b As Boolean
        If Boolean.TryParse(s, b) Then
            ' A parsed False gives NullDefault, not False: with NullDefault True, "false" returns
            ' True.
            Return If(b, True, NullDefault)
        End If

        ' einfache Zahlenbehandlung => non-zero -> True
        Dim d As Double
        ' Numbers use invariant culture: "0" gives NullDefault, "2.5" gives True; other non-blank
        ' text such as "abc" gives True.
        If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
            Return If(d <> 0, True, NullDefault)
        End If

        ' sonst truthy
        Return True

    End Function


    Public Shared Function Null2Dcml(Value As Object, Optional NullDefault As Decimal = 0) As Decimal
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim d As Double
        ' Parsed via Double, so only about 15 significant digits survive, and values above the
        ' Decimal range make System.Convert.ToDecimal throw OverflowException. NumberStyles.Any accepts
        ' thousands separators: "1,5" parses as 15.
        If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
            If d = 0 Then
                Return NullDefault
            Else
                Return System.Convert.ToDecimal(d, Globalization.CultureInfo.InvariantCulture)
            End If
        Else
            Return NullDefault
        End If

    End Function


    Public Shared Function Null2Dbl(Value As Object, Optional NullDefault As Double = 0) As Double
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim d As Double
        If Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
            ' Zero maps to NullDefault, so a stored 0 cannot be told from a null.
            Return If(d = 0, NullDefault, d)
        Else
            Return NullDefault
        End If

    End Function


    Public Shared Function Null2Lng(Value As Object, Optional NullDefault As Long = 0) As Long
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim l As Long
        ' With NumberStyles.Any, "12.0" parses to 12, but "12.5" and values beyond the Long range
        ' fail and give NullDefault.
        If Long.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, l) Then
            Return If(l = 0, NullDefault, l)
        Else
            Return NullDefault
        End If

    End Function


    ''' <summary>
    ''' It returns Value as Integer or NullDefault. 
    ''' Attention: If Value is Zero, NullDefault will be returned!
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <param name="NullDefault"></param>
    ''' <returns></returns>
    Public Shared Function Null2Int(Value As Object, Optional NullDefault As Integer = 0) As Integer
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim i As Integer
        ' Same parsing as Null2Lng: "(5)" gives -5, "12.0" gives 12, "12.5" or a value beyond
        ' Int32 gives NullDefault.
        If Integer.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, i) Then
            Return If(i = 0, NullDefault, i)
        Else
            Return NullDefault
        End If

    End Function


    ''' <summary>
    ''' It returns Value as Integer or NullDefault. 
    ''' Attention: In opposite to Null2Int(), zero will not considered as null object!
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <param name="NullDefault"></param>
    ''' <returns></returns>
    Public Shared Function Null2IntButZeroNotConsiderAsNull(Value As Object, NullDefault As Integer) As Integer
        ' Same parsing as Null2Int, but a parsed 0 is returned as 0; only null, blank or
        ' unparsable text gives NullDefault.
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim i As Integer
        If Integer.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, i) Then
            Return i
        Else
            Return NullDefault
        End If

    End Function


    Public Shared Function Null2Short(Value As Object, Optional NullDefault As Short = 0) As Short
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        Dim s = Value.ToString().Trim()
        If s = "" Then
            Return NullDefault
        End If

        Dim v As Short
        ' Range is -32768 to 32767; "40000" fails to parse and gives NullDefault.
        If Short.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, v) Then
            Return If(v = 0, NullDefault, v)
        Else
            Return NullDefault
        End If

    End Function


    Public Shared Function Null2Str(Value As Object, Optional NullDefault As String = "") As String
        If Value Is Nothing Then
            Return NullDefault
        End If

        If TypeOf Value Is DBNull Then
            Return NullDefault
        End If

        ' Unlike the numeric helpers, text is not trimmed: "  " is returned as is.
        Dim s = Value.ToString()
        If s = "" Then
            Return NullDefault
        End If

        Return s

    End Function


    Public Shared Function Null2Guid(Value As Object) As Guid
        ' ADO.NET null handling: return Guid.Empty for database NULLs or empty strings
        If Value Is Nothing Then
            Return Guid.Empty
        End If

        If TypeOf Value Is DBNull Then
            Return Guid.Empty
        End If

        If TypeOf Value Is Guid Then
            Return DirectCast(Value, Guid)
        End If

        Dim s = Value.ToString().Trim()
        If s.Length = 0 Then
            Return Guid.Empty
        End If

        Dim g As Guid
        ' Unparsable text also gives Guid.Empty, so it cannot be told apart from a null.
        If Guid.TryParse(s, g) Then
            Return g
        Else
            Return Guid.Empty
        End If

    End Function


    Public Shared Function Empty2Bool(Value As String, Optional NullDefault As Boolean = False) As Boolean
        ' Only Nothing or exactly "" gives NullDefault, since VB = treats Nothing as empty;
        ' whitespace is not trimmed, and text CBool cannot convert throws InvalidCastException.
        If Value = "" Then Return NullDefault
        Return CBool(Value)

    End Function


    Public Shared Function Empty2Int(Value As String, Optional NullDefault As Integer = 0) As Integer
        If Value = "" Then Return NullDefault
        ' CInt parses with the current culture and rounds half to even: "2.5" gives 2, "3.5" gives
        ' 4; invalid text throws.
        Return CInt(Value)

    End Function


    Public Shared Function Empty2Lng(Value As String, Optional NullDefault As Long = 0) As Long
        If Value = "" Then Return NullDefault
        Return CLng(Value)

    End Function


    Public Shared Function Empty2Dbl(Value As String, Optional NullDefault As Double = 0) As Double
        If Value = "" Then Return NullDefault
        ' CDbl uses the current culture, unlike Null2Dbl, which parses with invariant culture.
        Return CDbl(Value)

    End Function


    Public Shared Function Empty2Str(Value As String, Optional NullDefault As String = "") As String
        If Value = "" Then Return NullDefault
        Return Value.ToString()

    End Function


    ''' <summary>
    ''' Both bounds are inclusive: (1, 6) gives range 6 and a result from 1 to 6.
    ''' </summary>
    Public Shared Function RndRange(lowerbound As Long, upperbound As Long) As Long
        If upperbound < lowerbound Then
            Throw New ArgumentOutOfRangeException(NameOf(upperbound), "upperbound must be >= lowerbound.")
        End If

        Dim range As ULong = CULng(upperbound - lowerbound) + 1UL
        ' Use int overload if safe
        If range <= CULng(Integer.MaxValue) Then
            Return lowerbound + _random.Next(CInt(range))
        Else
            ' Rejection sampling to avoid modulo bias for large ranges
            Dim result As ULong
            Dim maxAcceptable As ULong
            ' Draws 64 random bits and redraws any value at or above maxAcceptable, so each
            ' remainder modulo range is equally likely.
            Do
                Dim buffer(7) As Byte
                _random.NextBytes(buffer)
                result = BitConverter.ToUInt64(buffer, 0)
                ' maxAcceptable is the largest multiple of range <= UInt64.MaxValue
                maxAcceptable = (ULong.MaxValue \ range) * range
            Loop While result >= maxAcceptable

            Return lowerbound + CLng(result Mod range)
        End If

    End Function


    ''' <summary>
    ''' It returns Null object (DBNull.Value) if the Value is Empty OR returns the value as Double.
    ''' </summary>
    ''' <param name="Value">Any string is considered as Double</param>
    ''' <returns>DBNull.Value or the value as double</returns>
    Public Shared Function Empty2DblOrDbNull(Value As String) As Object
        ' Only Nothing or exactly "" maps to DBNull; other text goes through Empty2Dbl and its
        ' current-culture CDbl.
        If Value = "" Then Return DBNull.Value
        Return Empty2Dbl(Value)
    End Function


    ''' <summary>
    ''' It returns Null object (DBNull.Value) if the Value is Empty OR returns the value as Integer.
    ''' </summary>
    ''' <param name="Value">Any string is considered as integer</param>
    ''' <returns>DBNull.Value or the value as integer</returns>
    Public Shared Function Empty2IntOrDbNull(Value As String) As Object
        If Value = "" Then Return DBNull.Value
        Return Empty2Int(Value)
    End Function


    Public Shared Function Null2ByteArray(Value As Object) As Byte()
        ' ADO.NET null handling: return Empty for database NULLs or empty strings
        If Value Is Nothing OrElse TypeOf Value Is DBNull Then
            Return Array.Empty(Of Byte)()
        End If

        ' If the value is already a byte array
        If TypeOf Value Is Byte() Then
            ' Returned as the same array instance, so changes by the caller also change the
            ' source.
            Return DirectCast(Value, Byte())
        End If

        Dim s = Value.ToString().Trim()
        If s.Length = 0 Then
            Return Array.Empty(Of Byte)()
        End If

        ' Try Base64 decode
        Try
            ' Base64 is tried first, so text valid in both forms is read as Base64: "ABCD" yields
            ' three bytes, not two.
            Return System.Convert.FromBase64String(s)
        Catch
        End Try

        ' Try hex representation (e.g. "0x1A2B", "1A2B" or with separators like "1A-2B" / "1A 2B")
        Dim hex As String = System.Text.RegularExpressions.Regex.Replace(s, "[\s-]", "")
        ' After removing whitespace and hyphens, only an even-length run of hex digits is read as
        ' hex; otherwise UTF-8 is used.
        If hex.Length Mod 2 = 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(hex, "^[0-9a-fA-F]+$") Then
            Try
                Dim result(hex.Length \ 2 - 1) As Byte
                For i As Integer = 0 To result.Length - 1
                    ' Each two characters become one byte: "1A-2B" gives 0x1A, 0x2B.
                    result(i) = System.Convert.ToByte(hex.Substring(i * 2, 2), 16)
                Next
                Return result
            Catch
            End Try
        End If

        ' Fallback: treat as UTF8 text
        Return System.Text.Encoding.UTF8.GetBytes(s)

    End Function

    '''<summary>
    '''Checks if a value is a correct database date (between MIN_DATE and MAX_DATE) or not
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    Public Shared Function IsCorrectDBDate(Value As Date) As Boolean
        ' Both bounds are inclusive: MIN_DATE and MAX_DATE themselves count as correct.
        Dim ts As TimeSpan
        ts = New TimeSpan()
        ts = Value.Subtract(MIN_DATE)
        If ts.TotalMilliseconds < 0 Then Return False

        ts = MAX_DATE.Subtract(Value)
        If ts.TotalMilliseconds < 0 Then Return False

        Return True

    End Function

    '''<summary>
    '''Returns a correct dabase date value if not
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns></returns>
    Public Shared Function CorrectDateToDBDate(Value As Date) As Date
        ' Clamps into the range: a date in 1899 becomes MIN_DATE, one in 9999 becomes MAX_DATE;
        ' dates inside are returned unchanged.
        Dim ts As TimeSpan
        ts = New TimeSpan()
        ts = Value.Subtract(MIN_DATE)
        If ts.TotalMilliseconds < 0 Then
            Return MIN_DATE
        End If

        ts = MAX_DATE.Subtract(Value)
        If ts.TotalMilliseconds < 0 Then
            Return MAX_DATE
        End If

        Return Value

    End Function


    ''' <summary>
    ''' Checks which date is near the date of begin or the date of end of database.
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    Public Shared Function IsDateNearExtremDate(dt As Date) As Boolean
        ' The "extdatumstouchiness" should be an absolutely number of days
        If Math.Abs(dt.Subtract(MIN_DATE).Days) < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then
            ' TimeSpan.Days is truncated, so 2 days 23 hours away still counts as near and exactly
            ' 3 days does not; dates outside the range count too.
            Return True
        End If

        If Math.Abs(dt.Subtract(MAX_DATE).Days) < MAX_COUNT_DAYS_FOR_DATE_LIKE_EXTREM Then
            Return True
        End If

        Return False

    End Function


    Public Shared ReadOnly MIN_DATE As DateTime = New DateTime(1900, 1, 2, 0, 0, 0)
    ''' <summary>
    ''' IsDateRealDate excludes this bound and MAX_REAL_DATE, while IsDateAsIntRealDate includes
    ''' both.
    ''' </summary>
    Public Shared ReadOnly MIN_DATE_2DIGIT_YEAR As DateTime = New DateTime(2000, 1, 2, 0, 0, 0)
    Public Shared ReadOnly MAX_DATE As DateTime = New DateTime(9998, 12, 30, 23, 59, 59)
    Public Shared ReadOnly MAX_REAL_DATE As DateTime = New DateTime(2100, 1, 2, 0, 0, 0)

    ''' <summary>
    ''' Returns True, if the date is greater then 02.01.2000 and smaller then 02.01.2100
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    Public Shared Function IsDateRealDate(dt As DateTime) As Boolean
        ' Both ends are exclusive: 2000-01-02 00:00 itself returns False, one second later returns
        ' True.
        If dt > MIN_DATE_2DIGIT_YEAR And dt < MAX_REAL_DATE Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared ReadOnly INTEGER_MINVALUE As Integer = Integer.MinValue
    Public Shared ReadOnly INTEGER_MAXVALUE As Integer = Integer.MaxValue

    Public Shared ReadOnly DOUBLE_MINVALUE As Double = Double.MinValue
    Public Shared ReadOnly DOUBLE_MAXVALUE As Double = Double.MaxValue

    ''' <summary>
    ''' Checks, if an date in integer format is correct 2-digit 
    ''' </summary>
    ''' <param name="dtInt"></param>
    ''' <returns>Returns True, if the date lies between 02.01.2000 and 02.01.2100</returns>
    Public Shared Function IsDateAsIntRealDate(dtInt As Integer) As Boolean
        Dim rc As Boolean = False

        ' OLE Automation day numbers: 2000-01-02 is 36527 and 2100-01-02 is 73052; both ends are
        ' inclusive.
        Dim min2 As Integer = CInt(MIN_DATE_2DIGIT_YEAR.ToOADate())
        Dim max As Integer = CInt(MAX_REAL_DATE.ToOADate())

        If dtInt >= min2 AndAlso dtInt <= max Then
            rc = True
        End If

        Return rc

    End Function

End Class
