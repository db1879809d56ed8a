''' <summary>
''' Lenient string parsing shared by the other methods, all through TryParseDouble. TryParseDouble
''' returns False for null or empty text. Otherwise it rewrites both ',' and '.' to the current
''' culture's decimal separator before Double.TryParse, so "1,5" and "1.5" both give 1.5 in any
''' culture. TryParseDate tries Date.TryParse first, then reads the text as a number and converts it
''' with Date.FromOADate. It returns False when that conversion throws ArgumentException for an
''' out-of-range number. TryParseInteger falls back to the number clamped to the Integer range, then
''' CInt with banker's rounding: "2.5" gives 2, "3.5" gives 4, "1e12" gives Integer.MaxValue.
''' TryParseBoolean accepts "True"/"False" or any number, where nonzero means True.
''' </summary>
Public Class Parsing


    Public Shared Function TryParseDouble(ByVal Value As String, ByRef doubleValue As Double) As Boolean
        If Not String.IsNullOrEmpty(Value) Then
            If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator <> "," Then
                Value = Value.Replace(",", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
            End If
            If System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator <> "." Then
                Value = Value.Replace(".", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
            End If
            If Double.TryParse(Value, doubleValue) Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Shared Function TryParseDate(ByVal Value As String, ByRef DateValue As Date) As Boolean
        If Date.TryParse(Value, DateValue) Then
            Return True
        Else
            Dim l As Double
            If TryParseDouble(Value, l) Then
                Try
                    DateValue = Date.FromOADate(l)
                Catch ex As ArgumentException
                    Return False
                End Try
                Return True
            End If
            Return False
        End If
    End Function

    Public Shared Function TryParseInteger(ByVal Value As String, ByRef integerValue As Integer) As Boolean
        If Not Integer.TryParse(Value, integerValue) Then
            Dim l As Double
            If TryParseDouble(Value, l) Then
                If l >= Integer.MaxValue Then
                    l = Integer.MaxValue
                ElseIf l <= Integer.MinValue Then
                    l = Integer.MinValue
                End If
                integerValue = CInt(l)
            Else
                Return False
            End If
        End If
        Return True
    End Function

    Public Shared Function TryParseBoolean(ByVal Value As String, ByRef booleanValue As Boolean) As Boolean
        If Not Boolean.TryParse(Value, booleanValue) Then
            Dim l As Double
            If TryParseDouble(Value, l) Then
                booleanValue = (l <> 0)
            Else
                Return False
            End If
        End If
        Return True
    End Function

End Class
