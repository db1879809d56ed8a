' Splits a byte array into three consecutive 8-byte rationals for hours, minutes and seconds, then
' formats them as a degree-minute-second string or joined by a caller-chosen separator. Rational
' decodes each slice as a numerator and a denominator.
Namespace Model.ImageMetadata.Util

    Friend NotInheritable Class GPSRational
        Public Sub New(ByVal bytes() As Byte)
            ' Upper bound 8 gives nine bytes; only the first eight are filled, and Rational reads
            ' just those.
            Dim hours As Byte() = New Byte(8) {}
            Dim minutes As Byte() = New Byte(8) {}
            Dim seconds As Byte() = New Byte(8) {}
            ' With fewer than 24 input bytes, a copy throws and is ignored, so the slices not yet
            ' filled stay zero and their Rational yields 0.
            Try
                System.Array.Copy(bytes, 0, hours, 0, 8)
                System.Array.Copy(bytes, 8, minutes, 0, 8)
                System.Array.Copy(bytes, 16, seconds, 0, 8)
            Catch
            End Try
            _Hours = New Rational(hours)
            _Minutes = New Rational(minutes)
            _Seconds = New Rational(seconds)
        End Sub

        Private _Hours As Rational
        Public Property Hours() As Rational
            Get
                Return _Hours
            End Get
            Set(ByVal value As Rational)
                _Hours = value
            End Set
        End Property
        Private _Minutes As Rational
        Public Property Minutes() As Rational
            Get
                Return _Minutes
            End Get
            Set(ByVal value As Rational)
                _Minutes = value
            End Set
        End Property
        Private _Seconds As Rational
        Public Property Seconds() As Rational
            Get
                Return _Seconds
            End Get
            Set(ByVal value As Rational)
                _Seconds = value
            End Set
        End Property


        ''' <summary>
        ''' Example: hours 51/1, minutes 30/1 and seconds 1234/100 give 51° 30' 12.34".
        ''' </summary>
        Public Overloads Overrides Function ToString() As String
            Return _Hours.ToDouble.ToString + "° " + _Minutes.ToDouble.ToString + "' " + _Seconds.ToDouble.ToString + """"
        End Function
        Public Overloads Function ToString(ByVal separator As String) As String
            Return _Hours.ToDouble.ToString & separator & _Minutes.ToDouble.ToString & separator & _Seconds.ToDouble.ToString
        End Function
    End Class
End Namespace
