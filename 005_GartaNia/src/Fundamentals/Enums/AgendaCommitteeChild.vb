' Kinds of child node under an agenda committee, from folders such as Inbox and Outbox to
' meetings, points and galleries. Unknown is -1.
Namespace Fundamentals.Enums
    Public Enum AgendaCommitteeChild
        Unknown = -1
        CaseManagement = 0
        Inbox = 1
        AgendaManagement = 2
        Outbox = 3
        FixedItems = 4
        ' Further members that callers use, numbered after the last value in order of first use.
        Meeting = 5
        Meetings = 6
        [Public] = 7
        AgendaPublishedCommitee = 8
        AgendaCommittee = 9
        AgendaCommitteeGallery = 10
        AgendaMeeting = 11
        AgendaPoint = 12
        AgendaPointGallery = 13
        MeetingMaterial = 14
        Corrections = 15
        Agenda = 16
        ''' <summary>
        ''' MyCases and Draft both equal CaseManagement (0), and AgendaAllItems and QueueFolder both
        ''' equal Inbox (1).
        ''' </summary>
        MyCases = CaseManagement
        AgendaAllItems = Inbox
        AgendaFixedItems = FixedItems
        Draft = CaseManagement
        QueueFolder = Inbox
        ''' <summary>
        ''' No member holds 17 to 21.
        ''' </summary>
        SignedFolder = 22
    End Enum
End Namespace
