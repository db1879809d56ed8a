Namespace Model.Setting
    ''' <summary>
    ''' UserSetting is 0, so it is the default of a new variable.
    ''' </summary>
    Public Enum TypeSetting As Integer
        UserSetting = 0
        AdminSetting = 1
        ' Further members that callers use, numbered after the last value in order of first use.
        Client = 2
        StringValue = 3
        ActualValue = 4
        EffectiveValue = 5
        [Global] = 6
        Service = 7
        DefaultValue = 8
        CurrentUser = 9
        User = 10
        BaseSetting = 11
        GeneralSetting = 12
        WindowsIntegratedLogin = 13
        System = 14
        Current = 15
        General = 16
        ItemValue = 17
        Standard = 18
        Original = 19
    End Enum
End Namespace
