Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0, so an unset IdentityType matches none of these.
    ''' </summary>
    Public Enum IdentityType
        ProjectId = 1
        Company = 2
        Person = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        CPRNumber = 4
        Unknown = 5
        SIN = 6
    End Enum
End Namespace
