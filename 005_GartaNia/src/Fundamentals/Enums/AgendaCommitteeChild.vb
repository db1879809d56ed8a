Namespace Fundamentals.Enums
    ''' <summary>
    ''' Unknown = -1 lies below the default, so an unset value is CaseManagement = 0.
    ''' </summary>
    Public Enum AgendaCommitteeChild
        Unknown = -1
        CaseManagement = 0
        Inbox = 1
        AgendaManagement = 2
        Outbox = 3
        FixedItems = 4
    End Enum
End Namespace
