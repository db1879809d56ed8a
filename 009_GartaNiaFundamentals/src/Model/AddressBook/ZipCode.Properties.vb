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

        ''' <summary>The zip code itself (ZipCode), under the name the offline store reads.</summary>
        Public ReadOnly Property Code As String
            Get
                Return _ZipCode
            End Get
        End Property
    End Class
End Namespace
