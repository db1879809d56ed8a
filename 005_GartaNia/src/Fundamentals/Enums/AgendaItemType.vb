Namespace Fundamentals.Enums
    ''' <summary>
    ''' Unknown = -1, so an unset value is MainAgenda = 0, not Unknown.
    ''' </summary>
    Public Enum AgendaItemType
        Unknown = -1
        MainAgenda = 0
        Appendix = 1
        AdHoc = 2
        All = 3
        MobileAll = 4
        MobileMainAgenda = 5
        MobileAppendix = 6
        MobileAdHoc = 7
    End Enum
End Namespace
