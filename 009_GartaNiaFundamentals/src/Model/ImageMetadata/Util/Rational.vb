Namespace Model.ImageMetadata.Util
    ''' <summary>
    ''' Signed Rational (signed numerator and denominator)
    ''' </summary>
    ''' <remarks></remarks>
    Friend NotInheritable Class Rational
        ''' <summary>
        ''' Initializes a new instance of the Rational class.
        ''' </summary>
        ''' <param name="bytes"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal bytes() As Byte)
            ' The numerator is taken from bytes 0 to 3 and the denominator from bytes 4 to 7, in
            ' the byte order of the running machine. For example, 01 00 00 00 02 00 00 00 on a
            ' little-endian machine gives 1/2. Input that is Nothing or shorter than 8 bytes gives
            ' 0/0.
            Try
                Dim nu As Byte() = New Byte(4) {}
                Dim de As Byte() = New Byte(4) {}
                System.Array.Copy(bytes, 0, nu, 0, 4)
                System.Array.Copy(bytes, 4, de, 0, 4)
                _Num = BitConverter.ToInt32(nu, 0)
                _Denom = BitConverter.ToInt32(de, 0)
            Catch ex As Exception
                _Num = 0
                _Denom = 0
            End Try
        End Sub
        ''' <summary>
        ''' Convert the Rational to Double with maximum two decimal place.
        ''' </summary>
        ''' <returns>Return the variable in double.</returns>
        ''' <remarks></remarks>
        Public Function ToDouble() As Double
            ' A zero denominator, including a failed read, gives 0.0. Math.Round rounds halves to
            ' even by default. For example, 1/3 gives 0.33.
            ToDouble = 0.0
            If _Denom <> 0 Then
                Return Math.Round(System.Convert.ToDouble(_Num) / System.Convert.ToDouble(_Denom), 2)
            End If
        End Function
        ''' <summary>
        ''' Convert the Rational to String (Numerator, denominator).
        ''' </summary>
        ''' <returns>A String that contains both Numerator and denominator values.</returns>
        ''' <remarks></remarks>
        Public Overloads Function ToString(ByVal separator As String) As String
            ' The raw values are shown without reducing the fraction, so 2/4 stays "2/4".
            Return _Num.ToString & separator & _Denom.ToString
        End Function
        ''' <summary>
        ''' Convert the Rational to String (Numerator, denominator).
        ''' </summary>
        ''' <returns>A String that contains both Numerator and denominator values separated by /.</returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function ToString() As String
            Return ToString("/")
        End Function

        Private _Num As Integer
        Private _Denom As Integer

    End Class
End Namespace
