Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.Formula
    ''' <summary>
    ''' Evaluates a formula field's expression: numbers, the operators + - * /, parentheses and
    ''' field references in the bracket form FormulaField.FieldExpression gives ("[Amount]").
    ''' Written from its callers (OfficeInteractionBase.GetFormulaValue, 035's ExifFieldsHelper).
    ''' A referenced field takes the value of the same-named entry in the numeric fields; a numeric
    ''' field of the form without a value counts as 0. When a target currency code is given, a field
    ''' value in another currency is converted with the rates list (currency id, code, rate against
    ''' the quote currency).
    ''' </summary>
    Public Class MathExpression

        Public Enum ExceptionType
            NoException = 0
            InvalidExpression = 1
            DivideByZero = 2
        End Enum

        ''' <summary>
        ''' Returns the result formatted with format (Double.ToString format; none gives the plain
        ''' value), or an empty string when the expression cannot be evaluated; exceptionType says why.
        ''' </summary>
        Public Shared Function Evaluate(expression As String, format As String, numericFields As GartaNiaObjectList(Of FormulaField), allNumericFields As List(Of String), allCurrenciesRatesList As List(Of PseudoTuple(Of Integer, String, Decimal)), currencyCode As String, ByRef exceptionType As ExceptionType) As String
            exceptionType = ExceptionType.NoException
            If String.IsNullOrWhiteSpace(expression) Then Return String.Empty

            Dim text As String = expression
            If numericFields IsNot Nothing Then
                For Each field As FormulaField In numericFields
                    Dim value As Double = ToDouble(field.FieldValue)
                    If Not String.IsNullOrEmpty(currencyCode) AndAlso Not String.IsNullOrEmpty(field.FieldCurrencyCode) AndAlso
                       Not String.Equals(currencyCode, field.FieldCurrencyCode, StringComparison.OrdinalIgnoreCase) Then
                        value = ConvertCurrency(value, field.FieldCurrencyCode, currencyCode, allCurrenciesRatesList)
                    End If
                    text = text.Replace(field.FieldExpression, "(" & value.ToString("R", Globalization.CultureInfo.InvariantCulture) & ")")
                Next
            End If
            If allNumericFields IsNot Nothing Then
                For Each fieldExpression As String In allNumericFields
                    text = text.Replace(fieldExpression, "0")
                Next
            End If

            Dim result As Double
            Try
                Dim position As Integer = 0
                result = ParseSum(text, position)
                SkipBlanks(text, position)
                If position < text.Length Then Throw New FormatException(text)
            Catch ex As DivideByZeroException
                exceptionType = ExceptionType.DivideByZero
                Return String.Empty
            Catch ex As FormatException
                exceptionType = ExceptionType.InvalidExpression
                Return String.Empty
            End Try

            If String.IsNullOrEmpty(format) Then Return result.ToString()
            Return result.ToString(format)
        End Function

        ''' <summary>
        ''' Gives a number text in the current culture's decimal form: either "," or "." is taken as
        ''' the decimal point; text that is no number gives "0".
        ''' </summary>
        Public Shared Function FixDouble(value As String) As String
            Return ToDouble(value).ToString()
        End Function

        Private Shared Function ToDouble(value As String) As Double
            If String.IsNullOrWhiteSpace(value) Then Return 0
            Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim normalized As String = value.Trim().Replace(",", separator).Replace(".", separator)
            Dim result As Double
            If Double.TryParse(normalized, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, result) Then Return result
            Return 0
        End Function

        Private Shared Function ConvertCurrency(value As Double, fromCode As String, toCode As String, rates As List(Of PseudoTuple(Of Integer, String, Decimal))) As Double
            If rates Is Nothing Then Return value
            Dim fromRate = rates.FirstOrDefault(Function(x) String.Equals(x.T2Prop, fromCode, StringComparison.OrdinalIgnoreCase))
            Dim toRate = rates.FirstOrDefault(Function(x) String.Equals(x.T2Prop, toCode, StringComparison.OrdinalIgnoreCase))
            If fromRate Is Nothing OrElse toRate Is Nothing OrElse fromRate.T3Prop = 0 Then Return value
            Return value / CDbl(fromRate.T3Prop) * CDbl(toRate.T3Prop)
        End Function

#Region "Parser"

        Private Shared Sub SkipBlanks(text As String, ByRef position As Integer)
            While position < text.Length AndAlso Char.IsWhiteSpace(text(position))
                position += 1
            End While
        End Sub

        Private Shared Function ParseSum(text As String, ByRef position As Integer) As Double
            Dim result As Double = ParseProduct(text, position)
            Do
                SkipBlanks(text, position)
                If position >= text.Length Then Return result
                Dim op As Char = text(position)
                If op <> "+"c AndAlso op <> "-"c Then Return result
                position += 1
                Dim right As Double = ParseProduct(text, position)
                If op = "+"c Then result += right Else result -= right
            Loop
        End Function

        Private Shared Function ParseProduct(text As String, ByRef position As Integer) As Double
            Dim result As Double = ParseFactor(text, position)
            Do
                SkipBlanks(text, position)
                If position >= text.Length Then Return result
                Dim op As Char = text(position)
                If op <> "*"c AndAlso op <> "/"c Then Return result
                position += 1
                Dim right As Double = ParseFactor(text, position)
                If op = "*"c Then
                    result *= right
                Else
                    If right = 0 Then Throw New DivideByZeroException()
                    result /= right
                End If
            Loop
        End Function

        Private Shared Function ParseFactor(text As String, ByRef position As Integer) As Double
            SkipBlanks(text, position)
            If position >= text.Length Then Throw New FormatException(text)
            Dim c As Char = text(position)
            If c = "-"c Then
                position += 1
                Return -ParseFactor(text, position)
            End If
            If c = "+"c Then
                position += 1
                Return ParseFactor(text, position)
            End If
            If c = "("c Then
                position += 1
                Dim inner As Double = ParseSum(text, position)
                SkipBlanks(text, position)
                If position >= text.Length OrElse text(position) <> ")"c Then Throw New FormatException(text)
                position += 1
                Return inner
            End If
            Dim start As Integer = position
            While position < text.Length AndAlso (Char.IsDigit(text(position)) OrElse text(position) = "."c OrElse text(position) = ","c OrElse
                                                  ((text(position) = "E"c OrElse text(position) = "e"c) AndAlso position > start) OrElse
                                                  ((text(position) = "-"c OrElse text(position) = "+"c) AndAlso position > start AndAlso (text(position - 1) = "E"c OrElse text(position - 1) = "e"c)))
                position += 1
            End While
            If position = start Then Throw New FormatException(text)
            Dim number As Double
            If Not Double.TryParse(text.Substring(start, position - start).Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Throw New FormatException(text)
            Return number
        End Function

#End Region

    End Class
End Namespace
