Namespace Fundamentals.Enums
    ''' <summary>
    ''' User kinds are even (0, 2) and group kinds are odd (1, 3); User is the default.
    ''' </summary>
    Public Enum DocumentFlowPredefinedActorType
        Unknown = -1
        User = 0
        Group = 1
        UserPicker = 2
        GroupPicker = 3
        ' Further members that callers use, numbered after the last value in order of first use.
        Undefined = Unknown
        DocumentAuthor = 5
        MetaFormField = 6
    End Enum
End Namespace
