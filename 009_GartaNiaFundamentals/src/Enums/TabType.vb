Namespace Enums
    ''' <summary>
    ''' Kind of tab a favourite content item opens in; stored as its number ("tabType"). No caller
    ''' names a member, so only the unset value is listed.
    ''' </summary>
    Public Enum TabType
        None = 0
    End Enum
End Namespace
