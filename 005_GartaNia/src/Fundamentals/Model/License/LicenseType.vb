' Numbers the license types with explicit Integer values, so a member's value does not depend on
' its position in the list. The members up to TNO carry attributes declared alongside them:
' SortWeight supplies an ordering key that is separate from the value, and the markers
' HideLicenseType, IsHiddenInCloudMode, CanBeEnabledFromLMOnly and SpecialModule flag individual
' members. Members from GoldLicense onward carry no attributes and continue the numbering.
' NotDefined is the one name that reuses an earlier value.
Namespace Fundamentals.Model.License
  ''' <summary>
  ''' Ordering by SortWeight is not the same as ordering by value. CloudSolution (value 25, weight
  ''' 4) comes before WorkflowUnlimited (27, weight 5), which comes before Workflow (4, weight 6).
  ''' LogModule, listed between LetterMerging and ExternalPublish, has weight 33, so it sorts after
  ''' AutomaticDiscarding (32). No two weighted members share a weight, and the weights 10, 17 and
  ''' 19 are not used.
  ''' </summary>
  Public Enum LicenseType
    ''' <summary>
    ''' Undefined.
    ''' </summary>
    <SortWeight(0)>
    Undefined = 0

    ''' <summary>
    ''' Concurrent Users.
    ''' </summary>
    <SortWeight(1)>
    <CanBeEnabledFromLMOnly>
    ConcurrentUsers = 1

    ''' <summary>
    ''' Created Users.
    ''' </summary>
    <SortWeight(2)>
    <CanBeEnabledFromLMOnly>
    CreatedUsers = 2

    ''' <summary>
    ''' SQL Express.
    ''' </summary>
    <SortWeight(3)>
    <CanBeEnabledFromLMOnly>
    SQLExpress = 30

    ''' <summary>
    ''' Cloud Solution.
    ''' </summary>
    <SortWeight(4)>
    <CanBeEnabledFromLMOnly>
    CloudSolution = 25

    ''' <summary>
    ''' Workflow.
    ''' </summary>
    <SortWeight(6)>
    Workflow = 4

    ''' <summary>
    ''' WorkflowAdmin.
    ''' </summary>
    <SortWeight(7)>
    <HideLicenseType>
    WorkflowAdmin = 19

    ''' <summary>
    ''' Workflow Unlimited.
    ''' </summary>
    <SortWeight(5)>
    WorkflowUnlimited = 27

    ''' <summary>
    ''' ScanNote Invoice Flow.
    ''' </summary>
    <SortWeight(9)>
    ScanNoteInvoiceFlow = 28

    ''' <summary>
    ''' ScanNote Invoice Recognition.
    ''' </summary>
    <SortWeight(8)>
    ScanNoteInvoiceRecognition = 29

    ''' <summary>
    ''' PdfCreator.
    ''' </summary>
    <SortWeight(11)>
    PdfCreator = 5

    ''' <summary>
    ''' Encryption.
    ''' </summary>
    <SortWeight(13)>
    Encryption = 6

    ''' <summary>
    ''' Client PdfConversion.
    ''' </summary>
    <SortWeight(12)>
    ClientPdfConversion = 41

    ''' <summary>
    ''' SQLView. 
    ''' </summary>
    <SortWeight(14)>
    SQLView = 7

    ''' <summary>
    ''' ProcessorSearch. 
    ''' </summary>
    <SortWeight(15)>
    ProcessorSearch = 9

    ''' <summary>
    ''' ImageIndexing.
    ''' </summary>
    <SortWeight(16)>
    ImageIndexing = 12

    ''' <summary>
    ''' VideoConversionServer.
    ''' </summary>
    <SortWeight(18)>
    VideoConversionServer = 31

    ''' <summary>
    ''' Outlook Integration.
    ''' </summary>
    <HideLicenseType>
    <SortWeight(21)>
    OutlookIntegration = 10

    ''' <summary>
    ''' Mail List.
    ''' </summary>
    <SortWeight(22)>
    MailList = 11

    ''' <summary>
    ''' LetterMerging.
    ''' </summary>
    <IsHiddenInCloudMode>
    <SortWeight(23)>
    LetterMerging = 18

    ''' <summary>
    ''' Log Module.
    ''' </summary>
    <SortWeight(33)>
    LogModule = 13

    ''' <summary>
    ''' External Publish.
    ''' </summary>
    <SortWeight(24)>
    ExternalPublish = 14

    ''' <summary>
    ''' SharePoint.
    ''' </summary>
    <SortWeight(25)>
    SharePoint = 15

    ''' <summary>
    ''' SoftPhone Integration.
    ''' </summary>
    <SortWeight(26)>
    SoftPhoneIntegration = 16

    ''' <summary>
    ''' ConvertToOffice2007
    ''' </summary>
    <SortWeight(20)>
    ConvertToOffice2007 = 17

    ''' <summary>
    ''' Subscription.
    ''' </summary>
    <SortWeight(27)>
    Subscription = 21

    ''' <summary>
    ''' Archiving.
    ''' </summary>
    <SortWeight(28)>
    Archiving = 22

    ''' <summary>
    ''' IPhoneIntegration.
    ''' </summary>
    <SortWeight(29)>
    iPhoneAPI = 23

    ''' <summary>
    ''' ExcelReference.
    ''' </summary>
    <SortWeight(30)>
    <CanBeEnabledFromLMOnly>
    ExcelReference = 20

    ''' <summary>
    ''' WebEditionBasic.
    ''' </summary>
    <SortWeight(31)>
    WebEditionBasic = 24

    ''' <summary>
    ''' Automatic Discarding.
    ''' </summary>
    <SortWeight(32)>
    AutomaticDiscarding = 26

    ''' <summary>
    ''' DailyMail.
    ''' </summary>
    <SortWeight(34)>
    DailyMail = 32

    '''CVR_integration      
    <SortWeight(35)>
    <CanBeEnabledFromLMOnly>
    CVR_integration = 33

    '''CPR_integration      
    <SortWeight(36)>
    CPR_integration = 34

    '''FTP      
    <SortWeight(37)>
    Ftp = 35

    ''' XmlCreator

    <SortWeight(38)>
    XmlCreator = 36


    ''' EBoksIntegration

    <SortWeight(39)>
    EBoksIntegration = 37


    ''' Agenda

    <SortWeight(40)>
    Agenda = 38

    ''' Agenda Publish To Homepage

    <SortWeight(41)>
    <IsHiddenInCloudMode>
    AgendaPublishToHomepage = 39


    ''' PublishToFirstAgenda
    <SortWeight(42)>
    <CanBeEnabledFromLMOnly>
    AgendaPublishToFirstAgenda = 49


    ''' MapIntegration

    <SortWeight(43)>
    MapIntegration = 42

    ''' PublicAccess

    <SortWeight(44)>
    PublicAccess = 43

    ''' UseXLSXAsSource
    <SortWeight(45)>
    <IsHiddenInCloudMode>
    UseXLSXAsSource = 44

    ''' <summary>
    ''' KontraktInLabels.
    ''' </summary>
    <SortWeight(46)>
    <CanBeEnabledFromLMOnly>
    KontraktInLabels = 45

    ''' <summary>
    ''' UnsecureConnection.
    ''' </summary>
    <SortWeight(47)>
    <CanBeEnabledFromLMOnly>
    UnsecureConnection = 46

    ''' <summary>
    ''' CurrencyManager.
    ''' </summary>
    <SortWeight(48)>
    CurrencyManager = 47

    ''' <summary>
    ''' OneDrive.
    ''' </summary>
    <SortWeight(50)>
    <CanBeEnabledFromLMOnly>
    OneDrive = 50

    ''' <summary>
    ''' PDFUA.
    ''' </summary>
    <SortWeight(49)>
    <SpecialModule>
    PDFUA = 52

    ''' <summary>
    ''' TNO.
    ''' </summary>
    <SortWeight(51)>
    <SpecialModule>
    TNO = 53

    ' Further members that callers use, numbered after the last value in order of first use.
    GoldLicense = 54
    ''' <summary>
    ''' Neither GoldLicense nor any later member carries SortWeight or a marker attribute. A
    ''' reflection lookup of SortWeight on them returns Nothing, and none of them is flagged by
    ''' HideLicenseType, IsHiddenInCloudMode, CanBeEnabledFromLMOnly or SpecialModule.
    ''' </summary>
    OnlineArchiveLicense = 55
    OfflineArchiveLicense = 56
    GartaNiaLegalArchiveServer = 57
    GartaNiaLegalDMSServer = 58
    GartaNiaLegalQMS = 59
    GartaNiaLegalDMS = 60
    WarrantyCardsModule = 61
    TransfersModule = 62
    ProjectManagement = 63
    GartaNiaMeetingRoom = 64
    GartaNiaAPI = 65
    CallCenter = 66
    GartaNiaLitigationCardsModule = 67
    GartaNiaRecordsManagementModule = 68
    ISO = 69
    ComposePDF = 70
    WorkflowEssential = 71
    Mobile = 72
    ''' <summary>
    ''' Currencies (73) is a separate member from CurrencyManager (47), so a check against one does
    ''' not match the other.
    ''' </summary>
    Currencies = 73
    GARTANIA_AUTOMATIC_FILE_CREATION = 74
    GartaNiaCvrLink = 75
    PublishAgendasExternal = 76
    ''' <summary>
    ''' Value 77 is skipped here, as are 84 before FileEmbedder and 92 before
    ''' Module_DocumentRouting. Below 54, the values 3, 8, 40, 48 and 51 are also unassigned.
    ''' </summary>
    MeetingPrepare = 78
    AgendaModule = 79
    DigitalPost = 80
    OptimizePDF = 81
    CloudEnabledGartaNia = 82
    SelfService = 83
    FileEmbedder = 85
    ReportEmbedder = 86
    HasPdfModule = 87
    SQLReporting = 88
    SecuritySyntheticYear = 89
    ''' <summary>
    ''' Digital_Post (90) and DigitalPost (80) are distinct members with different values, so
    ''' parsing either name never yields the other. The same holds for PdfUaSupport (111) and PDFUA
    ''' (52), and for ProcessorSearchModule (104) and ProcessorSearch (9).
    ''' </summary>
    Digital_Post = 90
    Module_CommunicationPortal = 91
    Module_DocumentRouting = 93
    PdfToolsModule = 94
    XRead_ESIB_Addon = 95
    MCMUsingAgenda = 96
    SpeedImportCVR = 97
    ''' <summary>
    ''' CVR (98), modCvr (99) and CVR_integration (33) are three different values, and only
    ''' CVR_integration carries CanBeEnabledFromLMOnly.
    ''' </summary>
    CVR = 98
    modCvr = 99
    Archive = 100
    MailRoom = 101
    Send_Files = 102
    ExcelAddin = 103
    ProcessorSearchModule = 104
    SharePointPublishing = 105
    StateArchiving = 106
    MobileUsers = 107
    ScanNoteInvoicesFlow = 108
    DeliveryScheduler = 109
    IsUseXLSXtoContact = 110
    PdfUaSupport = 111
    TheNewOutlook = 112
    CostBenefitAccounting = 113
    CostBenefitSharing = 114
    Ignore = 115
    NumberUsers = 116
    DebugMode = 117
    Cabinet = 118
    CostBenefitAnalysis = 119
    CloudLicense = 120
    DiscardingDocuments = 121
    Invoice = 122
    OneDriveOnPremise = 123
    ''' <summary>
    ''' None is 124, not 0, so a LicenseType field left at its default holds Undefined rather than
    ''' None. Ignore (115) and Empty (153) are likewise ordinary nonzero members.
    ''' </summary>
    None = 124
    CloudLight = 125
    CloudFull = 126
    Request_Contract_Manager = 127
    LocalDB_Customer = 128
    ScannerTrennblätter = 129
    Bankarchiv = 130
    CPR = 131
    CultureSettings = 132
    ExcelDocumentReferences = 133
    Multilingual = 134
    Calendar = 135
    Widgets = 136
    MOBILE_DEVICE = 137
    COMPANY = 138
    DEPARTMENT_USER = 139
    Alert = 140
    DocumentEditor = 141
    GartaNiaFileSign = 142
    GartaNiaDesigner = 143
    ApplicationBuilder2 = 144
    AdvancedWordIn = 145
    AdvancedWebAccess = 146
    PerfomanceTestAddressBook = 147
    AdministrationLicence = 148
    AllowFreeOfCharge = 149
    TCReady0ExternalInvestigationsSigning = 150
    TCReady0InternalInvestigationsSigning = 151
    ESigning = 152
    Empty = 153
    eShareAPI = 154
    eShareUserManagement = 155
    AgendaServer = 156
    AgendaClient = 157
    AgendaExternalUsers = 158
    DocumentsArchive = 159
    ConversionServer = 160
    DistributedDelivery = 161
    BasicAdministrators = 162
    MyGartaNiaFeatures = 163
    ''' <summary>
    ''' NotDefined is an alias of 0, not a new value, so it compares equal to Undefined and
    ''' Enum.GetNames lists both names. ToString on 0 may return either name, because .NET does not
    ''' specify which of several names sharing a value it picks. Numbering after this line resumes
    ''' at 164, one past MyGartaNiaFeatures.
    ''' </summary>
    NotDefined = Undefined
    InitialNotesTimeEntry = 164
    MobileScanInbox = 165
    MyOfficeNow = 166
    Concordance = 167
    Endorsement = 168
    LoginStation = 169
    LoginStationSitepack = 170
    NotesLimit = 171
    Profiling = 172
    Redaction = 173
    SitepackAddRemove = 174
    CaseLink = 175
    CaseLinkDetails = 176
    CasePoint = 177
    Laserfiche = 178
    WebTimeEntries = 179
    MinimunBase = 180
    OCR = 181
    Advolution = 182
    Export = 183
    AutoMail = 184
    MobileExhibits4like = 185
    PhoenixFD = 186
    FoldersAutoImport = 187
    FoldersMetadataAutoImport = 188
    CashTimeEntries = 189
    CashAccountingPostfinance = 190
    UploadCustDB = 191
    OutlookClient = 192
    VersionControl = 193
    DMS = 194
    RelativityRip = 195
    ''' <summary>
    ''' The last member holds 196, the highest value in the enum. Because every value is written
    ''' out, a new member keeps whatever number it is given, wherever it is placed in the list.
    ''' </summary>
    Bexio = 196
  End Enum
End Namespace
