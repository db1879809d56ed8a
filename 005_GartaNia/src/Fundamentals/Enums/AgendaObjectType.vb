Namespace Fundamentals.Enums
    ''' <summary>
    ''' Unknown = -1, so an unset value is AgendaFolder = 0.
    ''' </summary>
    Public Enum AgendaObjectType
        Unknown = -1
        AgendaFolder = 0
        AgendaCommittee = 1
        AgendaCommitteeChild = 2
        AgendaMeeting = 3
        AgendaMeetingWithItems = 4
        AgendaItem = 5
        ' Further members that callers use, numbered after the last value in order of first use.
        Folder = AgendaFolder
        Committee = AgendaCommittee
        Meeting = AgendaMeeting
        AgendaItemFile = 9
        Classification = 10
        Location = 11
        AgendaObjectCombinedField = 12
    End Enum
End Namespace
