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
        ' Further members that callers use, numbered after the last value in order of first use.
        GartaniaDriveMissingFilesAlert = GartaniaDrive
        WatchFolderNotEmpty = GartaniaDrive
        Notification = AlertNotification
        SigningAlert = Signing
        SystemAlert = System
        SigningNeed = Signing
        NewTask = 13
    End Enum
End Namespace
