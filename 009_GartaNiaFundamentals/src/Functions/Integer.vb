' Converts a zero integer to DBNull.Value for database parameters and passes any other value
' through boxed.
Namespace Functions

    Public Class [Integer]

        Public Shared Function GetIntegerOrDBNull(inputInteger As Integer) As Object
            If inputInteger <> 0 Then
                Return inputInteger
            Else
                Return DBNull.Value
            End If
        End Function
    End Class

End Namespace
