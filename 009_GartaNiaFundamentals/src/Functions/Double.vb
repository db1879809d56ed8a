Namespace Functions

    Public Class [Double]

        ''' <summary>
        ''' Converts string containing a decimal value to double. 
        ''' </summary>
        ''' <param name="doubleString">The string value containing a decimal value.</param>
        ''' <param name="defaultValue">The value returned if the doubleString param cannot be parsed.</param>
        ''' <returns>
        ''' The double value of the string. If the string value is unable parsed, the defaultValue is returned.
        ''' </returns>
        Public Shared Function ParseString(doubleString As String, Optional defaultValue As Double = 0.0) As Double
            Dim returnValue As Double = defaultValue

            Try
                Dim nfi As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
                doubleString = doubleString.Replace(".", nfi.NumberDecimalSeparator)
                doubleString = doubleString.Replace(",", nfi.NumberDecimalSeparator)
                returnValue = Double.Parse(doubleString, nfi)
            Catch ex As Exception

            End Try

            Return returnValue
        End Function

        Public Shared Function ConvertBytesToGB(sizeInBytes As Long) As Double
            Return (sizeInBytes / 1073741824.0)
        End Function

    End Class

End Namespace
