Namespace Fundamentals.Enums
    Public Enum AppointmentCreateLocation
        Local = 0
        ''' <summary>
        ''' ExchangeServer keeps value 1, and code that names it gets an obsolete warning.
        ''' </summary>
        <Obsolete("This item is no longer used")> ExchangeServer
        ' Further members that callers use, numbered after the last value in order of first use.
        LocalCalendar = Local
        Unknown = -1
    End Enum

End Namespace
