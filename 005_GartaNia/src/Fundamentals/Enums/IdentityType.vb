Namespace Fundamentals.Enums
    ''' <summary>
    ''' No member is 0, so an unset IdentityType matches none of these.
    ''' </summary>
    Public Enum IdentityType
        ProjectId = 1
        Company = 2
        Person = 3
    End Enum
End Namespace
