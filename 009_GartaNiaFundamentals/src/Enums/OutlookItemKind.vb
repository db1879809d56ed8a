Namespace Enums
    ''' <summary>
    ''' Kind of Outlook item or folder an archived mail came from; written from the members its callers name.
    ''' </summary>
    Public Enum OutlookItemKind
        Unknown = 0
        None = 1
        Appointment = 2
        Calendar = 3
        Contact = 4
        Contacts = 5
        Deletedobject = 6
        E_Mail = 7
        EmailResponseButton = 8
        Inbox = 9
        ' The kind of a mail item: the add-in names it Mail where it finds one and E_Mail where it sends or reads one.
        Mail = E_Mail
        Meeting = 11
        MeetingRequest = 12
        MeetingResponseNegative = 13
        MeetingResponsePositive = 14
        MeetingResponseTentative = 15
        Out = 16
        Outbox = 17
        Post = 18
        Report = 19
        SentEmail = 20
        Sharing = 21
        Task = 22
    End Enum
End Namespace
