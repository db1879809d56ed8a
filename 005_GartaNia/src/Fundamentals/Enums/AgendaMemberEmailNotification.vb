Namespace Fundamentals.Enums
    ''' <summary>
    ''' Agenda_Minutes = 2 is its own value, not a flag combination.
    ''' </summary>
    Public Enum AgendaMemberEmailNotification
        None = 0
        Agenda = 1
        Agenda_Minutes = 2
        ' Further members that callers use, numbered after the last value in order of first use.
        AgendaItem = Agenda
        AgendaItemAndMinutes = Agenda_Minutes
        All = 5
        AllAgendas_NoAppendix_NoMinutes = 6
    End Enum
End Namespace
