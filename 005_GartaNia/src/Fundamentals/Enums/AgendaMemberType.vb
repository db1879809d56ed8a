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
        User = Memeber
        User_Proxy = 5
        Stakeholder = Stakeholder_user
        StakeholderGroup = Stakeholder_group
    End Enum
End Namespace
