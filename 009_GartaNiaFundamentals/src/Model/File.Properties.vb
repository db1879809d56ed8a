Namespace Model
    ''' <summary>
    ''' Properties over fields that File declares and its callers read, which its other pieces
    ''' leave out.
    ''' </summary>
    Partial Public Class File

        Public Property FileId As Integer
            Get
                Return _FileId
            End Get
            Set(value As Integer)
                _FileId = value
            End Set
        End Property
    End Class
End Namespace
