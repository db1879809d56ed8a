Namespace Fundamentals.Enums
    ''' <summary>
    ''' Agenda_Minutes = 2 is its own value, not a flag combination.
    ''' </summary>
    Public Enum AgendaMemberEmailNotification
        None = 0
        Agenda = 1
        Agenda_Minutes = 2
    End Enum
End Namespace
