Namespace Model.Setting
    ''' <summary>
    ''' Properties over fields that Setting declares and its callers read, which its other pieces
    ''' leave out.
    ''' </summary>
    Partial Public Class Setting

        Public Property Setting As SettingEnum
            Get
                Return _Setting
            End Get
            Set(value As SettingEnum)
                _Setting = value
            End Set
        End Property
    End Class
End Namespace
