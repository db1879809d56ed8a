Namespace Enums
Public Enum EmailGroupType
    ''' <summary>
    ''' The default value 0 is Subject, not Undefined.
    ''' </summary>
    Undefined = -1 ' Not defined
    Subject = 0
    Sender = 1
    Recipient = 2
    SentDate = 3
    SentDateConversations = 4
    ' Further members that callers use, numbered after the last value in order of first use.
    NotJounalizedDailyMail = 5
    EmailConversation = SentDateConversations
    None = Undefined
End Enum
End Namespace
