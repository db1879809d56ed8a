Namespace Fundamentals.Enums
    ''' <summary>
    ''' Memeber = 0 is the default for an unset value.
    ''' </summary>
    Public Enum AgendaMemberType
        Memeber = 0
        Stakeholder_user = 1
        Stakeholder_group = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        Active = 3
        User = 4
        User_Proxy = 5
        Stakeholder = 6
        StakeholderGroup = 7
    End Enum
End Namespace
