Namespace Model.AddressBook
    ''' <summary>
    ''' Properties over fields that ZipCode declares and its callers read, which its other pieces
    ''' leave out.
    ''' </summary>
    Partial Public Class ZipCode

        Public Property ZipCode As String
            Get
                Return _ZipCode
            End Get
            Set(value As String)
                _ZipCode = value
            End Set
        End Property
    End Class
End Namespace
