Namespace Model.Log
    ''' <summary>
    ''' Names the program or service a logged exception came from. Numbers start at 1, so an unset
    ''' field's default of 0 names no source.
    ''' </summary>
    Public Enum ExceptionType
        Client = 1
        Outlook = 2
        Server = 3
        ADSyncronizationService = 4
        DocumentImportService = 5
        WorkflowEmailService = 6
        WorkflowEventManager = 7
        DtSearchIndexingService = 8
        TextExtractionService = 9
        ImageTextExtractionService = 10
        NotificationService = 11
        PermissionChangeTrackingService = 12
        ReplyService = 13
        ThumbnailPreviewCreationService = 14
        DataBase = 15
        PropertyMonitorService = 16
        BaseService = 17
        AutomaticDiscardingService = 18
        VideoConvertorService = 19
        MailRoomImportService = 20
        ' Numbered after the last value, as 20 stays with MailRoomImportService.
        WFHost = 51
        WFStudio = 21
        DocumentStore = 22
        TIFFCreation = 23
        Mobile = 24
        CVRImportingService = 25
        GartaNiaWebEdition = 26
        DNWENotificationService = 27
        MobileAlertsService = 28
        WordAddIn = 29
        SigningService = 30
        DNWebApi = 31
        GartaNiaSearchService = 32
        WebHookService = 33
        EmailDispatcherService = 34
        GartaniaCVRService = 35
        CVRAPI = 36
        CUS = 37
        GartaNiaVacationService = 38
        ngDPService = 39
        EntraIdSyncService = 40
        OWA = 41
        ' Further member that callers use (030 ShortLifeObjectCache, 008), numbered after the last value.
        Exception = 42
        ' Further members that the Office add-in (014/015) logs with.
        Information = 43
        OtherHandledException = 44
        ' Further members that callers use, numbered after the last value in order of first use.
        core = 45
        MsgBox_ExpandedException = 46
        [Error] = 47
        ExceptionWithoutMSG = 48
        CodeProject = 49
        All_Internal = 50
    End Enum
End Namespace
