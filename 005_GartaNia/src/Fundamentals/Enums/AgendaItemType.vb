' Agenda item and generated-output kinds. Unknown is -1, and the Mobile variants hold 4 to 7.
Namespace Fundamentals.Enums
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
        ' Further members that callers use, numbered after the last value in order of first use.
        Undefined = Unknown
        ''' <summary>
        ''' Content and Agenda both equal MainAgenda (0), and AllItems equals All (3), so ToString
        ''' on these values may return any sharing name.
        ''' </summary>
        Content = MainAgenda
        AllItems = All
        ''' <summary>
        ''' No member holds 8, 9, 10, 14 or 21.
        ''' </summary>
        Point = 11
        Decision = 12
        OtherSubject = 13
        Agenda = MainAgenda
        Minutes = 15
        MinutesDecisions = 16
        Complete = 17
        Invitation = 18
        InvitationSupplement = 19
        InvitationMergeDocument = 20
        AgendaAppendix = Appendix
        Journal = 22
        Normal = 23
        Final = 24
        Circulation = 25
    End Enum
End Namespace
