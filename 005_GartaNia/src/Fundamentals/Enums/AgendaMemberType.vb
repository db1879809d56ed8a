Namespace Fundamentals.Enums
    ''' <summary>
    ''' Memeber = 0 is the default for an unset value.
    ''' </summary>
    Public Enum AgendaMemberType
        Memeber = 0
        Stakeholder_user = 1
        Stakeholder_group = 2
    End Enum
End Namespace
