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
        Agenda = Agenda_Total
        None = 7
        AgendaItems = Agenda_Item
        AgendaDecisionMakingTable = Agenda_Item_Decision
        AgendaDecisionMakingFollowUPCommitteeTable = Agenda_Item_Outbox
        AgendaExternalMeeting = Agenda_External
    End Enum
End Namespace
