Namespace Fundamentals.Enums
    ''' <summary>
    ''' All is 0, so an IncludeUsersType that is never set means all users.
    ''' </summary>
    Public Enum IncludeUsersType
        All = 0
        InternalOnly = 1
        ExternalOnly = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        Internal = InternalOnly
        External = ExternalOnly
    End Enum
End Namespace
