Namespace Fundamentals.Enums
    ''' <summary>
    ''' Append new events after UserExpirePassword = 6, so existing numbers keep their meaning.
    ''' </summary>
    Public Enum AlertEventType
        Unknown = -1
        'must be synchronised with the SqlServer translations
        System = 0
        AgendaInternalPublishedDocumentUpdated = 1
        AgendaItemJournalized = 2
        Signing = 3
        GartaniaDrive = 4
        AlertNotification = 5
        UserExpirePassword = 6
    End Enum
End Namespace
