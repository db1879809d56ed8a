' Maps a designer field type to the .NET type that holds its values. Check boxes become Boolean,
' whole numbers and document barcodes Integer, decimal numbers Double, and date-time fields Date.
Imports GartaNia.Fundamentals.Enums.Designer

Public Class Converters
    Public Shared Function GetSystemFiledType(ByVal BaseFieldType As BaseFieldType) As Type
        Select Case BaseFieldType
            Case BaseFieldType.CheckBox
                Return GetType(Boolean)
            Case BaseFieldType.WholeNumber, BaseFieldType.DocumentBarcode
                Return GetType(Integer)
            Case BaseFieldType.DecimalNumber
                Return GetType(Double)
            Case BaseFieldType.DateTime
                Return GetType(Date)
            ' Any other field type, including members added to BaseFieldType later, falls back to
            ' String.
            Case Else
                Return GetType(String)
        End Select
    End Function
End Class
