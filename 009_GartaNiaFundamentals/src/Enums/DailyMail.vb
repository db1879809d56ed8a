Namespace Enums

    ''' <summary>
    ''' The fixed record id that stands for the daily mail where a log needs one (the daily mail has
    ''' no record of its own): the id of the daily mail folder, 84, as Nodes.Document names it.
    ''' </summary>
    Public Enum DailyMail
        DailyMail = 84
    End Enum

End Namespace
