Namespace Enums
    ''' <summary>
    ''' Who may read a note or document; written from the members its callers name.
    ''' </summary>
    Public Enum PublicAccess
        None = 0
        Accessible = 1
        AllUsers = 2
        AsParentObject = 3
        Closed = 4
        IsOpen = 6
        Partly = 7
        [Private] = 8
        [Public] = 9
    End Enum
End Namespace
