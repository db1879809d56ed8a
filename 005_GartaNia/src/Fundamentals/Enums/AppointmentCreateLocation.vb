Namespace Fundamentals.Enums
    Public Enum AppointmentCreateLocation
        Local = 0
        ''' <summary>
        ''' ExchangeServer keeps value 1, and code that names it gets an obsolete warning.
        ''' </summary>
        <Obsolete("This item is no longer used")> ExchangeServer
    End Enum

End Namespace
