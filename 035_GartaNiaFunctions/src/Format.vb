' Recognises predefined numeric format names and caches the current culture's digit-group and
' decimal separators. IsPredefinedNumericFormat matches case-sensitively against one built-in list
' and also accepts a single-letter specifier followed by one or two digits.
Imports System.Text.RegularExpressions
Imports System.Globalization

Public Class Format
    Private Const NumericPredefinedFormatsString = "General Number, G, g; Currency, C, c;Fixed, F, f;Standard, N, n; Percent; P, p; Scientific; E, e; D, d; X, x; Yes/No; True/False; On/Off"
    Private Const DoublePredefinedFormatsString = "General Number, G, g; Currency, C, c;Fixed, F, f;Standard, N, n; Percent; P, p; Scientific; E, e; Yes/No; True/False; On/Off"
    Public Const CURRENCY_SIGN As String = "$$$"
    Public Const CURRENCY_EXAMPLE As String = "USD"

    Public Shared Function IsPredefinedNumericFormat(ByVal format As String) As Boolean
        ' Splitting on both commas and semicolons makes every name its own entry. This list has no
        ' D or X, so "D2" is rejected.
        Dim formats() = DoublePredefinedFormatsString.Split(New Char() {","c, ";"c})

        For Each f In formats
            f = f.Trim()
            If format = f Then Return True

            Dim singleCharFormat = f.Length = 1

            If singleCharFormat Then
                ' For example, "N2" and "n10" match, but "N123" does not.
                If New Regex("^" + f + "[0-9]{1,2}$").IsMatch(format) Then Return True
            End If
        Next

        Return False
    End Function

    Private Shared _NumberGroupSeparator As String = String.Empty
    Private Shared _NumberDecimalSeparator As String = String.Empty

    Public Shared ReadOnly Property NumberGroupSeparator As String
        Get
            ' Read once on first use and kept in a shared field, so later culture changes are not
            ' picked up.
            If String.IsNullOrEmpty(_NumberGroupSeparator) Then
                _NumberGroupSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
            End If

            Return _NumberGroupSeparator
        End Get
    End Property

    Public Shared ReadOnly Property NumberDecimalSeparator As String
        Get
            If String.IsNullOrEmpty(_NumberDecimalSeparator) Then
                _NumberDecimalSeparator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            End If

            Return _NumberDecimalSeparator
        End Get
    End Property
End Class
