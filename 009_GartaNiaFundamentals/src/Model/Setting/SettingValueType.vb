Namespace Model.Setting
    ''' <summary>
    ''' Unknown is -1. 7 has no member, so Enum.IsDefined returns False for it.
    ''' </summary>
    Public Enum SettingValueType As Integer
        Unknown = -1

        'Simple types
        DateValue = 0
        IntegerValue = 1
        UrlValue = 2
        PasswordValue = 3
        DoubleValue = 4
        StringValue = 5
        EmailValue = 6

        GartaniaObjectListValue = 8

        BooleanValue = 9

        'Enum type, that keeps related Enum type items
        DropDownValueNew = 10
        TimeSpanValue = 11

        'Value holds the Id of User using
        UserValue = 12

        ColourValue = 13
    End Enum
End Namespace
