' Holds a number split into integer and fraction parts, with sign, double and not-a-number flags.
Namespace Model.SearchFilter
    Public Structure ValueInfo
        Public IntegerPart As Integer
        Public FractionPart As Double
        Public IsDouble As Boolean
        Public IsNegative As Boolean
        Public NotANumber As Boolean
    End Structure
End Namespace
