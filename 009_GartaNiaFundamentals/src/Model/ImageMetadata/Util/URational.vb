' Decodes an unsigned rational from the first eight bytes of an array: numerator then denominator,
' each four bytes in machine byte order.
Namespace Model.ImageMetadata.Util
    ''' <summary>
    ''' Unsigned Rational
    ''' </summary>
    ''' <remarks></remarks>
    Friend NotInheritable Class URational

        Public Sub New(ByVal bytes() As Byte)
            ' A null or short array makes a copy throw, and both parts are then reset to 0.
            Try
                Dim nu As Byte() = New Byte(4) {}
                Dim de As Byte() = New Byte(4) {}
                System.Array.Copy(bytes, 0, nu, 0, 4)
                System.Array.Copy(bytes, 4, de, 0, 4)
                _num = BitConverter.ToUInt32(nu, 0)
                _denom = BitConverter.ToUInt32(de, 0)
            Catch
                _num = 0
                _denom = 0
            End Try
        End Sub

        Public Function ToDouble() As Double
            ToDouble = 0.0
            ' A zero denominator, including after a failed read, returns the preset 0.0 instead of
            ' dividing.
            If _denom <> 0 Then
                Return Math.Round(System.Convert.ToDouble(_num) / System.Convert.ToDouble(_denom), 2)
            End If
        End Function

        Public Overloads Function ToString(ByVal separator As String) As String
            Return _num.ToString & separator & _denom.ToString
        End Function
        Public Overloads Overrides Function ToString() As String
            Return ToString("/")
        End Function

        Private _num As UInt32
        Private _denom As UInt32
    End Class
End Namespace
