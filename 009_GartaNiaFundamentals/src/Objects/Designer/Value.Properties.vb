Namespace Objects.Designer
    ''' <summary>
    ''' Properties over fields that Value declares and its callers read, which its other pieces
    ''' leave out.
    ''' </summary>
    Partial Public Class Value

        Public Property Value As Integer
            Get
                Return _Value
            End Get
            Set(value As Integer)
                _Value = value
            End Set
        End Property
    End Class
End Namespace
