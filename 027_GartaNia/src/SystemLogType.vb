''' <summary>
''' No member has the value 9. Keep values explicit when adding entries so existing numbers stay the
''' same.
''' </summary>
Public Enum SystemLogType
    SystemDefault = 0 ' Default
    GartaNia = 1 'GartaNia application
    UserCache = 2 'User Cache services
    GartaNia_NET = 3 ' GartaNia.NET application

    WF_SERVICE = 4
    GartaNia_Registry_Installer = 5
    Database_installer = 6
    dtSearch_Index_Service = 7 'dtSearch Index Service
    Gartania_AddIn = 8
    Image_Text_Extraction_Service = 10
    GartaNia_Reply_Service = 11 'GartaNia Reply Service
    GartaNia_Workflow_Event_Manager_Service = 12


    GartaNia_Workflow_Runtime_Engine_Host = 13
    GartaNia_Workflow_EmailService = 14
    GartaNia_License_Service = 15
    GartaNia_Workflow_Studio = 16
    SigningMonitoringLicense = 17
    GartaniaSearchHost = 18
    ' Further members that callers use, numbered after the last value in order of first use.
    WorkflowStudio = GartaNia_Workflow_Studio
    [Error] = 20
End Enum
