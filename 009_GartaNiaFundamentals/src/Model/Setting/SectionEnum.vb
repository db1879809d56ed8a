' Numbers the sections of the settings tree with integer codes grouped in ranges: General sections
' from 501 to 671, then blocks from 1005 up to Security at 6001, each block sitting in its own
' thousand or half-thousand.
Namespace Model.Setting
    Public Enum SectionEnum As Integer
        Unknown = 0

        ''' <summary>
        ''' Unvisible at 100 is the only member outside the grouped ranges apart from Unknown at
        ''' zero.
        ''' </summary>
        Unvisible = 100
        ''' <summary>
        ''' After SearchResult at 501, General sections run 505 to 590 in steps of 5, then 600, 620
        ''' and 630 to 670 in steps of 10, with EntraId one above CVR at 671.
        ''' </summary>
        GeneralFolder_SearchResult = 501
        GeneralFolder_General = 505
        GeneralFolder_Projects = 510
        GeneralFolder_Document = 515
        GeneralFolder_Email = 520
        GeneralFolder_Image = 525
        GeneralFolder_Diagnostics = 530
        GeneralFolder_AddressBook = 535
        GeneralFolder_FuzzinessSearch = 540
        GeneralFolder_Offline = 545
        GeneralFolder_LogModule = 550
        GeneralFolder_Notes = 555
        GeneralFolder_ExternalPublish = 560
        GeneralFolder_ConversionServer = 565
        GeneralFolder_Moving = 570
        GeneralFolder_Explorers = 575
        GeneralFolder_ScanNote = 580
        GeneralFolder_Hotkeys = 585
        GeneralFolder_AutomaticDiscarding = 590
        GeneralFolder_EBooksIntegration = 600
        GeneralFolder_MapIntegrartion = 620
        GeneralFolder_PublicAccess = 630
        GeneralFolder_OfficeIntegration = 640
        GeneralFolder_UpdateInfo = 650
        GeneralFolder_ElectronicSigning = 660
        GeneralFolder_CVR = 670
        GeneralFolder_EntraId = 671

        ' Task folder 1000
        TaskFolder_SMTP = 1005
        TaskFolder_POP3 = 1010
        TaskFolder_Email = 1015

        ' SystemInfo folder 1100
        SystemInfo_SystemInfo = 1101
        ''' <summary>
        ''' Notification_OAuth takes 1102 in the SystemInfo block despite its different prefix.
        ''' </summary>
        Notification_OAuth = 1102

        ' WorkFlow folder 1500
        WorkFlowFolder_General = 1501

        ' Outlook folder 2000
        OutlookFolder_General = 2001

        ' Mobile folder 2500
        MobileFolder_General = 2501

        DNWEFolder_General = 3001
        DNWEFolder_NotificationService = 3002
        DNWEFolder_Security = 3003

        Invoice_General = 4001
        ''' <summary>
        ''' Invoice sections step by 100 (4001, 4101, 4201, 4301), unlike the other blocks.
        ''' </summary>
        Invoice_Approvers = 4101
        Invoice_Dimension = 4201
        Invoice_Finacial = 4301

        Agenda_Template = 5001
        Agenda_Internal = 5010
        Agenda_External = 5020

        Security_General = 6001

    End Enum
End Namespace
