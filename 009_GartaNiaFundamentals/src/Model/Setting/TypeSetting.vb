Namespace Model.Setting
    ''' <summary>
    ''' UserSetting is 0, so it is the default of a new variable.
    ''' </summary>
    Public Enum TypeSetting As Integer
        UserSetting = 0
        AdminSetting = 1
    End Enum
End Namespace
