Namespace Fundamentals.Enums
    ''' <summary>
    ''' Values 1 to 5 match the thousands blocks of AgendaMergeField; All = 0 has no block.
    ''' </summary>
    Public Enum AgendaMergeTemplateType
        All = 0
        Agenda_Total = 1
        Agenda_Item
        Agenda_Item_Decision
        Agenda_Item_Outbox
        Agenda_External
        ' Further members that callers use, numbered after the last value in order of first use.
        Agenda = 6
        None = 7
        AgendaItems = 8
        AgendaDecisionMakingTable = 9
        AgendaDecisionMakingFollowUPCommitteeTable = 10
        AgendaExternalMeeting = 11
    End Enum
End Namespace
