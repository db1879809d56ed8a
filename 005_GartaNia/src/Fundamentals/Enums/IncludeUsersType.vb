Namespace Fundamentals.Enums
    ''' <summary>
    ''' All is 0, so an IncludeUsersType that is never set means all users.
    ''' </summary>
    Public Enum IncludeUsersType
        All = 0
        InternalOnly = 1
        ExternalOnly = 2
    End Enum
End Namespace
