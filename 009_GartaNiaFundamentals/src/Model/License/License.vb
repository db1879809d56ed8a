' Parses an XML licence key into a License object and answers which modules it grants, for how
' many users and until when, next to shared lookup tables that classify each LicenseType. An
' encrypted key is decrypted and then checked by CheckIsCorrectLicenseKey, which builds a
' throwaway License through the private constructor and gathers TypeCorrectLicenseKey flags plus
' readable error text. Only a key that IsPossibleCreateLicense accepts is parsed a second time
' into the instance callers receive. GetLicense keeps one instance in shared fields, taken first
' from the AcceptedLicense delegate and otherwise from the encrypted key in the settings, until
' ClearGetLicense drops it. SQL Server information is likewise cached in the shared
' CommonSQLServerSystemInfo and used to cap SQL Express installations, while static helpers turn
' end dates into StatusExpire bands, images and colours and read sort and visibility attributes
' from LicenseType members.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports System.Drawing
Imports System.Xml

Namespace Model.License
Partial Public Class License
#Region "Constants"

  'Получаем максимальное количество пользователей, которое можно завести, если это система на платформе SQL Express
  Public Const SQL_EXPRESS_MAX_COUNT_USERS As Integer = 30

  'Сделано временно: в этой инсталляции не ограничиваем SQL Express,
  'потому что тарифный план этой инсталляции ограничен ценой, а не количеством пользователей
  Public Const ALDEVIA_LICENSE_PART_NAME As String = "TelleRa a/s"

  ''' <summary>
  ''' Further ceilings for SQL Express installations, each a plain count: document versions,
  ''' contacts and days of log to keep.
  ''' </summary>
  Public Const SQL_EXPRESS_MAX_COUNT_DOCUMENT_VERSION As Integer = 500000
  Public Const SQL_EXPRESS_MAX_COUNT_CONTACT As Integer = 500000
  Public Const SQL_EXPRESS_COUNT_DAYS_TOSAVE_LOG As Integer = 30

  ''' <summary>
  ''' Same text that begins the English fallback names of several modules in GetLicenseTypeName,
  ''' such as "NOT IN USE - Workflow", so comparing the start of a name with this constant picks out
  ''' those fallback texts.
  ''' </summary>
  Public Const NOT_IN_USE_PREFIX As String = "NOT IN USE - "

#End Region

#Region "LICENSE TYPE MANAGER"

  ''' <summary>
  ''' Bands produced by GetStatusExpire from the days left until a date. NoExpireDate is -1, and the
  ''' dated bands run from 0 to 4, from already expired to 30 or more days away.
  ''' </summary>
  Public Enum StatusExpire
    NoExpireDate = -1
    IsExpired = 0
    LicenseFinishedToday = 1
    LicenseFinishedOnThisWeek = 2
    LicenseFinishedOnThisMonth = 3
    VeryLongLicense = 4
  End Enum

  ''' <summary>
  ''' Whether a module carries a count. HardcodedLicenseTypeInfo refuses IsMandatoryCount unless the
  ''' value is IsCountModule, and in the built-in table NotDefined is used only by the Undefined
  ''' row.
  ''' </summary>
  Public Enum TypeCountModule
    NotDefined = 0
    IsCountModule = 1
    NotIsCountModule = 2
  End Enum

  ''' <summary>
  ''' Bit flags, so one check can report several problems at once: CheckIsCorrectLicenseKey ORs them
  ''' together, e.g. an expired key with no languages gives 8 Or 64 = 72. Test a single problem with
  ''' And, as IsPossibleCreateLicense does, because a Select Case on a combined value matches no
  ''' single member.
  ''' </summary>
  <Flags()>
  Public Enum TypeCorrectLicenseKey
    Unknown = 0
    IsCorrect = 1
    LicenseKeyIsEmpty = 2
    LicenseKeyIsCorrupted = 4
    LicenseIsExpired = 8
    ErrorLanguages = 16
    NoModuleConcurentUsers = 32
    NoLanguages = 64
    UnableToLoadSQLServerSystemInfo = 256
    WrongSQLServerEdition = 512
    WrongAPIKeyOrInstallationId = 1024
      ' Further members that callers use, numbered after the last value in order of first use.
      InvalidKey = LicenseKeyIsCorrupted
      ''' <summary>
      ''' Each alias shares the value of the member it names, so Correct equals IsCorrect (1),
      ''' Missing equals LicenseKeyIsEmpty (2) and InvalidKey equals LicenseKeyIsCorrupted (4);
      ''' comparing or ORing an alias behaves exactly like its target.
      ''' </summary>
      Correct = IsCorrect
      Missing = LicenseKeyIsEmpty
      ''' <summary>
      ''' Equals Unknown, 0, which IsPossibleCreateLicense refuses and which
      ''' CheckIsCorrectLicenseKey turns into IsCorrect when no problem flag was raised.
      ''' </summary>
      SubType_NotPresenttype_NOTDEFINED = Unknown
  End Enum

  ''' <summary>
  ''' Fixed facts about one LicenseType, held as rows of HardcodedInfoDictionary: whether its
  ''' licence line carries a count and whether that count is mandatory.
  ''' </summary>
  Public Class HardcodedLicenseTypeInfo
    ''' <summary>
    ''' Rejects the one inconsistent combination: a mandatory count on a module that is NotDefined
    ''' or NotIsCountModule throws a plain Exception. Each row of the built-in table passes this
    ''' test, so a new row that breaks it makes the first read of HardcodedInfoDictionary throw.
    ''' </summary>
    Public Sub New(ByVal licenseType As LicenseType, ByVal countModuleType As TypeCountModule, ByVal isMandatoryCount As Boolean)
      If (countModuleType = TypeCountModule.NotDefined) Or
        (countModuleType = TypeCountModule.NotIsCountModule) Then
        If isMandatoryCount Then
          Throw New Exception("Constructor for HardcodedLicenseTypeInfo - arguments")
        End If
      End If

      Me.LicenseType = licenseType
      Me.CountModuleType = countModuleType
      Me.IsMandatoryCount = isMandatoryCount
    End Sub
#Region "Properties"

    Public Property LicenseType As LicenseType

    Public Property CountModuleType As TypeCountModule

    Public Property IsMandatoryCount As Boolean

#End Region
  End Class

  ''' <summary>
  ''' Backing field for HardcodedInfoDictionary, built on first read and shared by all instances.
  ''' </summary>
  Private Shared _HardcodedInfoDictionary As Dictionary(Of LicenseType, HardcodedLicenseTypeInfo)
  ''' <summary>
  ''' Casts a raw module id to LicenseType only when it lies from 1 up to the value
  ''' Enums.Convert.GetMaxEnumValue returns for LicenseType; 0, negatives and larger ids give
  ''' Undefined. An id inside that range that names no member is still cast, and the lookups below
  ''' then fall back to the Undefined row because the table has no key for it.
  ''' </summary>
  Public Shared Function GetLicenseTypeByModuleId(ByVal moduleId As Integer) As LicenseType
    If (moduleId > 0) And (moduleId <= Enums.Convert.GetMaxEnumValue(GetType(LicenseType))) Then
      Return CType(moduleId, LicenseType)
    Else
      Return LicenseType.Undefined
    End If
  End Function
  ''' <summary>
  ''' Public entry by module id; the id is narrowed to a LicenseType first, so an unknown id yields
  ''' the Undefined row rather than an exception.
  ''' </summary>
  Public Shared Function GetHardcodedLicenseTypeInfo(ByVal moduleId As Integer) As HardcodedLicenseTypeInfo
    Return GetHardcodedLicenseTypeInfo(GetLicenseTypeByModuleId(moduleId))
  End Function
  ''' <summary>
  ''' Every lookup helper here falls back to the Undefined row when a type has no row of its own, as
  ''' for WorkflowAdmin, LetterMerging and KontraktInLabels, which the table never adds; that row
  ''' reports NotDefined and no mandatory count.
  ''' </summary>
  Private Shared Function GetHardcodedLicenseTypeInfo(ByVal licenseType As LicenseType) As HardcodedLicenseTypeInfo
    If HardcodedInfoDictionary.ContainsKey(licenseType) Then
      Return HardcodedInfoDictionary(licenseType)
    Else
      Return HardcodedInfoDictionary(LicenseType.Undefined)
    End If
  End Function
  ''' <summary>
  ''' Count kind for a module id, going through GetLicenseTypeByModuleId and the table; NotDefined
  ''' for anything the table does not list.
  ''' </summary>
  Public Shared Function GetTypeCountModule(ByVal moduleId As Integer) As TypeCountModule
    Return GetTypeCountModule(GetLicenseTypeByModuleId(moduleId))
  End Function
  Private Shared Function GetTypeCountModule(ByVal licenseType As LicenseType) As TypeCountModule
    If HardcodedInfoDictionary.ContainsKey(licenseType) Then
      Return HardcodedInfoDictionary(licenseType).CountModuleType
    Else
      Return HardcodedInfoDictionary(LicenseType.Undefined).CountModuleType
    End If
  End Function
  ''' <summary>
  ''' True for module ids whose row marks the count as mandatory; in the built-in table these are
  ''' ConcurrentUsers, ProcessorSearchModule, ScanNoteInvoiceRecognition and Agenda.
  ''' </summary>
  Public Shared Function GetIsMandatoryCount(ByVal moduleId As Integer) As Boolean
    Return GetIsMandatoryCount(GetLicenseTypeByModuleId(moduleId))
  End Function
  ''' <summary>
  ''' Same lookup for a LicenseType already in hand; a type without a row answers False through the
  ''' Undefined row.
  ''' </summary>
  Public Shared Function GetIsMandatoryCount(ByVal licenseType As LicenseType) As Boolean
    If HardcodedInfoDictionary.ContainsKey(licenseType) Then
      Return HardcodedInfoDictionary(licenseType).IsMandatoryCount
    Else
      Return HardcodedInfoDictionary(LicenseType.Undefined).IsMandatoryCount
    End If
  End Function
  ''' <summary>
  ''' Lazily filled table of per-type facts. The Undefined row must exist because every lookup
  ''' helper falls back to it; the Setter replaces the whole table, so a replacement without an
  ''' Undefined row makes lookups of unlisted types throw KeyNotFoundException.
  ''' </summary>
  Public Shared Property HardcodedInfoDictionary As Dictionary(Of LicenseType, HardcodedLicenseTypeInfo)
    Get
      ' Built only while the backing field is Nothing, so a table assigned through the Setter is
      ' never refilled. Dictionary.Add throws on a repeated key, so each LicenseType may be added
      ' here at most once.
      If _HardcodedInfoDictionary Is Nothing Then
        _HardcodedInfoDictionary = New Dictionary(Of LicenseType, HardcodedLicenseTypeInfo)

        'In case LicenseType is undefined
        _HardcodedInfoDictionary.Add(LicenseType.Undefined,
                                     New HardcodedLicenseTypeInfo(LicenseType.Undefined,
                                                                  TypeCountModule.NotDefined,
                                                                  False))


        'В этот пункт меню попадают пункты у которых есть возможность вводить количество на одном из серверов инфраструктуры.
        'Если кол-во = 0, то модуль на этом сервере не активируется, но если кол-во больше нуля, то модуль будет запускаться
        _HardcodedInfoDictionary.Add(LicenseType.ConcurrentUsers,
                                      New HardcodedLicenseTypeInfo(LicenseType.ConcurrentUsers,
                                                                   TypeCountModule.IsCountModule,
                                                                   True))

        ' Count modules with an optional count: CreatedUsers here, and Workflow, MobileUsers,
        ' WebEditionBasic and SQLExpress further down, are IsCountModule with IsMandatoryCount
        ' False.
        _HardcodedInfoDictionary.Add(LicenseType.CreatedUsers,
                                      New HardcodedLicenseTypeInfo(LicenseType.CreatedUsers,
                                                                   TypeCountModule.IsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.Workflow,
                                     New HardcodedLicenseTypeInfo(LicenseType.Workflow,
                                                                  TypeCountModule.IsCountModule,
                                                                  False))

        ' From here on most rows are plain on/off modules, NotIsCountModule without a count; for
        ' this kind GetIsModuleExpireByLicenseType decides expiry from CountExpire.
        _HardcodedInfoDictionary.Add(LicenseType.PdfCreator,
                                     New HardcodedLicenseTypeInfo(LicenseType.PdfCreator,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.Encryption,
                                       New HardcodedLicenseTypeInfo(LicenseType.Encryption,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        _HardcodedInfoDictionary.Add(LicenseType.SQLView,
                                       New HardcodedLicenseTypeInfo(LicenseType.SQLView,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        'массовое поиск
        _HardcodedInfoDictionary.Add(LicenseType.ProcessorSearchModule,
                                     New HardcodedLicenseTypeInfo(LicenseType.ProcessorSearchModule,
                                                                TypeCountModule.IsCountModule,
                                                                True))

        _HardcodedInfoDictionary.Add(LicenseType.OutlookIntegration,
                                      New HardcodedLicenseTypeInfo(LicenseType.OutlookIntegration,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.MailList,
                                     New HardcodedLicenseTypeInfo(LicenseType.MailList,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.ImageIndexing,
                                     New HardcodedLicenseTypeInfo(LicenseType.ImageIndexing,
                                                                  TypeCountModule.NotIsCountModule,
                                                                   False))

        'логирование
        _HardcodedInfoDictionary.Add(LicenseType.LogModule,
                                     New HardcodedLicenseTypeInfo(LicenseType.LogModule,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.ExternalPublish,
                                      New HardcodedLicenseTypeInfo(LicenseType.ExternalPublish,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.SharePointPublishing,
                                      New HardcodedLicenseTypeInfo(LicenseType.SharePointPublishing,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.SoftPhoneIntegration,
                                      New HardcodedLicenseTypeInfo(LicenseType.SoftPhoneIntegration,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.ConvertToOffice2007,
                                      New HardcodedLicenseTypeInfo(LicenseType.ConvertToOffice2007,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.ExcelReference,
                                     New HardcodedLicenseTypeInfo(LicenseType.ExcelReference,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'subscription
        _HardcodedInfoDictionary.Add(LicenseType.Subscription,
                                       New HardcodedLicenseTypeInfo(LicenseType.Subscription,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        'Move to archive - Delivery to Rigsarkivet
        _HardcodedInfoDictionary.Add(LicenseType.StateArchiving,
                                       New HardcodedLicenseTypeInfo(LicenseType.StateArchiving,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        _HardcodedInfoDictionary.Add(LicenseType.MobileUsers,
                                       New HardcodedLicenseTypeInfo(LicenseType.MobileUsers,
                                                                    TypeCountModule.IsCountModule,
                                                                    False))

        _HardcodedInfoDictionary.Add(LicenseType.WebEditionBasic,
                                       New HardcodedLicenseTypeInfo(LicenseType.WebEditionBasic,
                                                                    TypeCountModule.IsCountModule,
                                                                    False))

        _HardcodedInfoDictionary.Add(LicenseType.CloudSolution,
                                     New HardcodedLicenseTypeInfo(LicenseType.CloudSolution,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.AutomaticDiscarding,
                                    New HardcodedLicenseTypeInfo(LicenseType.AutomaticDiscarding,
                                                                 TypeCountModule.NotIsCountModule,
                                                                 False))

        ' WorkflowUnlimited is the master of Workflow in MasterSlaveLicenseTypeDict, yet the two
        ' differ in kind here: Workflow is a count module and WorkflowUnlimited is a plain switch.
        _HardcodedInfoDictionary.Add(LicenseType.WorkflowUnlimited,
                                    New HardcodedLicenseTypeInfo(LicenseType.WorkflowUnlimited,
                                                                 TypeCountModule.NotIsCountModule,
                                                                 False))

        _HardcodedInfoDictionary.Add(LicenseType.ScanNoteInvoicesFlow,
                                      New HardcodedLicenseTypeInfo(LicenseType.ScanNoteInvoicesFlow,
                                                                   TypeCountModule.NotIsCountModule,
                                                                   False))

        ' ScanNoteInvoiceRecognition is a mandatory count module and also the master of
        ' ScanNoteInvoicesFlow, which is a plain switch.
        _HardcodedInfoDictionary.Add(LicenseType.ScanNoteInvoiceRecognition,
                                      New HardcodedLicenseTypeInfo(LicenseType.ScanNoteInvoiceRecognition,
                                                                   TypeCountModule.IsCountModule,
                                                                   True))

        ' SQLExpress is a count module whose count is optional.
        _HardcodedInfoDictionary.Add(LicenseType.SQLExpress,
                                      New HardcodedLicenseTypeInfo(LicenseType.SQLExpress,
                                                                   TypeCountModule.IsCountModule,
                                                                   False))

        _HardcodedInfoDictionary.Add(LicenseType.VideoConversionServer,
                                     New HardcodedLicenseTypeInfo(LicenseType.VideoConversionServer,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.DeliveryScheduler,
                                     New HardcodedLicenseTypeInfo(LicenseType.DeliveryScheduler,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.CVR_integration,
                                     New HardcodedLicenseTypeInfo(LicenseType.CVR_integration,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.CPR_integration,
                                    New HardcodedLicenseTypeInfo(LicenseType.CPR_integration,
                                                                   TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.Ftp,
                                     New HardcodedLicenseTypeInfo(LicenseType.Ftp,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'Publish to CMS / XML
        _HardcodedInfoDictionary.Add(LicenseType.XmlCreator,
                                     New HardcodedLicenseTypeInfo(LicenseType.XmlCreator,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'Digital post
        _HardcodedInfoDictionary.Add(LicenseType.DigitalPost,
                                     New HardcodedLicenseTypeInfo(LicenseType.DigitalPost,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))
        'agenda
        _HardcodedInfoDictionary.Add(LicenseType.Agenda,
                                     New HardcodedLicenseTypeInfo(LicenseType.Agenda,
                                                                  TypeCountModule.IsCountModule,
                                                                  True))

        ' The two agenda publishing rows are plain switches, while Agenda itself, added just
        ' above, is a mandatory count module.
        _HardcodedInfoDictionary.Add(LicenseType.AgendaPublishToHomepage,
                                     New HardcodedLicenseTypeInfo(LicenseType.AgendaPublishToHomepage,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        _HardcodedInfoDictionary.Add(LicenseType.AgendaPublishToFirstAgenda,
                                     New HardcodedLicenseTypeInfo(LicenseType.AgendaPublishToFirstAgenda,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'Enable pdf converstion on client . this control in document view
        _HardcodedInfoDictionary.Add(LicenseType.ClientPdfConversion,
                                       New HardcodedLicenseTypeInfo(LicenseType.ClientPdfConversion,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))
        '42
        _HardcodedInfoDictionary.Add(LicenseType.MapIntegration,
                                       New HardcodedLicenseTypeInfo(LicenseType.MapIntegration,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))
        'Public Access
        _HardcodedInfoDictionary.Add(LicenseType.PublicAccess,
                                       New HardcodedLicenseTypeInfo(LicenseType.PublicAccess,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        'We use this setting for hidden changing type of file contact  from xls to xlsx
        _HardcodedInfoDictionary.Add(LicenseType.IsUseXLSXtoContact,
                                       New HardcodedLicenseTypeInfo(LicenseType.IsUseXLSXtoContact,
                                                                    TypeCountModule.NotIsCountModule,
                                                                    False))

        'UnsecureConnection
        _HardcodedInfoDictionary.Add(LicenseType.UnsecureConnection,
                                     New HardcodedLicenseTypeInfo(LicenseType.UnsecureConnection,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'CurrencyManager
        _HardcodedInfoDictionary.Add(LicenseType.CurrencyManager,
                                     New HardcodedLicenseTypeInfo(LicenseType.CurrencyManager,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))
        'OneDrive
        _HardcodedInfoDictionary.Add(LicenseType.OneDrive,
                                     New HardcodedLicenseTypeInfo(LicenseType.OneDrive,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'PDF/UA support
        _HardcodedInfoDictionary.Add(LicenseType.PdfUaSupport,
                                     New HardcodedLicenseTypeInfo(LicenseType.PdfUaSupport,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

        'The new outlook
        _HardcodedInfoDictionary.Add(LicenseType.TheNewOutlook,
                                     New HardcodedLicenseTypeInfo(LicenseType.TheNewOutlook,
                                                                  TypeCountModule.NotIsCountModule,
                                                                  False))

      End If
      ' Returns the built table; the Undefined row added first is what every fallback lookup
      ' reads.
      Return _HardcodedInfoDictionary
    End Get
    Set(ByVal value As Dictionary(Of LicenseType, HardcodedLicenseTypeInfo))
      _HardcodedInfoDictionary = value
    End Set
  End Property

  ''' <summary>
  ''' Builds a display name: with useLabels the text comes from Label.GetLabel for the alias,
  ''' without it from the English text in the second branch of each If. WorkflowAdmin gives the same
  ''' fixed text either way, and any value without a case, LetterMerging included, goes to Case
  ''' Else.
  ''' </summary>
  Public Shared Function GetLicenseTypeName(ByVal licenseType As LicenseType, Optional ByVal useLabels As Boolean = True) As String
    Dim ret As String = String.Empty

    Select Case licenseType
      Case LicenseType.Undefined
        ret = If(useLabels, Label.GetLabel("@Module_00_Undefined"), "Unknown type of license")
      Case LicenseType.ConcurrentUsers
        ret = If(useLabels, Label.GetLabel("@Module_01_ConcurrentUsers"), "Concurrent users")
      Case LicenseType.CreatedUsers
        ret = If(useLabels, Label.GetLabel("@Module_02_CreatedUsers"), "External users")
      Case LicenseType.Workflow
        ret = If(useLabels, Label.GetLabel("@Module_04_Workflow"), "NOT IN USE - Workflow")
      Case LicenseType.PdfCreator
        ret = If(useLabels, Label.GetLabel("@Module_05_PdfCreator"), "NOT IN USE - PDF server conversion")
      Case LicenseType.Encryption
        ret = If(useLabels, Label.GetLabel("@Module_06_Encryption"), "NOT IN USE - Encryption")
      Case LicenseType.SQLView
        ret = If(useLabels, Label.GetLabel("@Module_07_SQLView"), "SQL views")
      Case LicenseType.ProcessorSearchModule
        ret = If(useLabels, Label.GetLabel("@Module_09_ProcessorSearch"), "Search engine")
      Case LicenseType.OutlookIntegration
        ret = If(useLabels, Label.GetLabel("@Module_10_OutlookIntegration"), "Office integration")
      Case LicenseType.MailList
        ret = If(useLabels, Label.GetLabel("@Module_11_MailList"), "Mail lists")
      Case LicenseType.ImageIndexing
        ret = If(useLabels, Label.GetLabel("@Module_12_ImageIndexing"), "OCR (PDF-TIF)")
      Case LicenseType.LogModule
        ret = If(useLabels, Label.GetLabel("@Module_13_LogModule"), "Log")
      Case LicenseType.ExternalPublish
        ret = If(useLabels, Label.GetLabel("@Module_14_ExternalPublish"), "Publish to TelleRa Portal Server")
      Case LicenseType.SharePointPublishing
        ret = If(useLabels, Label.GetLabel("@Module_15_SharePointPublishing"), "Publish to SharePoint")
      Case LicenseType.SoftPhoneIntegration
        ret = If(useLabels, Label.GetLabel("@Module_16_SoftPhoneIntegration"), "Automatic case creation")
      Case LicenseType.ConvertToOffice2007
        ret = If(useLabels, Label.GetLabel("@Module_17_ConvertToOffice2007"), "NOT IN USE - Conversion to MS Office 2007")
      Case LicenseType.WorkflowAdmin
        ret = If(useLabels, "NOT IN USE - WorkflowAdmin", "NOT IN USE - WorkflowAdmin")
      Case LicenseType.ExcelReference
        ret = If(useLabels, Label.GetLabel("@Module_20_ExcelReference"), "NOT IN USE - Excel references")
      Case LicenseType.Subscription
        ret = If(useLabels, Label.GetLabel("@Module_21_Subscription"), "Subscription")
      Case LicenseType.StateArchiving
        ret = If(useLabels, Label.GetLabel("@Module_22_StateArchiving"), "Delivery to Rigsarkivet")
      Case LicenseType.MobileUsers
        ret = If(useLabels, Label.GetLabel("@Module_23_iPhoneAPI"), "Mobile users")
      Case LicenseType.WebEditionBasic
        ret = If(useLabels, Label.GetLabel("@Module_24_WebEditionBasic"), "NOT IN USE - GartaNia Web Edition")
      Case LicenseType.CloudSolution
        ret = If(useLabels, Label.GetLabel("@Module_25_CloudSolution"), "Form-login solution")
      Case LicenseType.AutomaticDiscarding
        ret = If(useLabels, Label.GetLabel("@Module_26_AutomaticDiscarding"), "Discarding basic")
      Case LicenseType.WorkflowUnlimited
        ret = If(useLabels, Label.GetLabel("@Module_27_WorkflowUnlimited"), "NOT IN USE - Workflow Design Tools")
      Case LicenseType.ScanNoteInvoicesFlow
        ret = If(useLabels, Label.GetLabel("@Module_28_ScanNoteInvoiceFlow"), "Invoice management")
      Case LicenseType.ScanNoteInvoiceRecognition
        ret = If(useLabels, Label.GetLabel("@Module_29_ScanNoteInvoiceRecognition"), "ScanNote invoice recognition")
      Case LicenseType.SQLExpress
        ret = If(useLabels, Label.GetLabel("@Module_30_SQLExpress"), "SQL Express")
      Case LicenseType.VideoConversionServer
        ret = If(useLabels, Label.GetLabel("@Module_31_VideoConversionServer"), "Video conversion")
      Case LicenseType.DeliveryScheduler
        ret = If(useLabels, Label.GetLabel("@Module_32_DailyMail"), "Mail room and daily mail")
      Case LicenseType.CVR_integration
        ret = If(useLabels, Label.GetLabel("@Module_33_CVR_integration"), "CVR integration")
      Case LicenseType.CPR_integration
        ret = If(useLabels, Label.GetLabel("@Module_34_CPR_integration"), "CPR integration")
      Case LicenseType.Ftp
        ret = If(useLabels, Label.GetLabel("@Module_35_Ftp"), "Publish to FTP")
      Case LicenseType.XmlCreator
        ret = If(useLabels, Label.GetLabel("@Module_36_XmlCreator"), "Publish to CMS/XML")
      Case LicenseType.DigitalPost
        ret = If(useLabels, Label.GetLabel("@General_DigitalPost"), "Digital post")
      Case LicenseType.Agenda
        ret = If(useLabels, Label.GetLabel("@Module_38_Agenda"), "Agenda")
      Case LicenseType.AgendaPublishToHomepage
        ret = If(useLabels, Label.GetLabel("@Module_39_AgendaPublishToHomepage"), "Agenda publishing")
      Case LicenseType.AgendaPublishToFirstAgenda
        ret = If(useLabels, Label.GetLabel("@Agenda_PublishToFirstAgenda"), "Publish to FirstAgenda")
      Case LicenseType.ClientPdfConversion
        ret = If(useLabels, Label.GetLabel("@Module_41_ClientPdfConversion"), "PDF conversion")
      Case LicenseType.MapIntegration
        ret = If(useLabels, Label.GetLabel("@Module_42_MapIntegration"), "Map support")
      Case LicenseType.PublicAccess
        ret = If(useLabels, Label.GetLabel("@Module_43_PublicAccess"), "Public Access")

      Case LicenseType.IsUseXLSXtoContact
        ret = If(useLabels, Label.GetLabel("@Module_44_UseXLSXAsSource"), "Excel References")

      Case LicenseType.KontraktInLabels
        ret = If(useLabels, Label.GetLabel("@Module_45_KontraktInLabels"), "Contract")
      Case LicenseType.UnsecureConnection
        ret = If(useLabels, Label.GetLabel("@Module_46_UnsecureConnection"), "Unsecure connection")
      Case LicenseType.CurrencyManager
        ret = If(useLabels, Label.GetLabel("@Module_47_CurrencyManager"), "Currency manager")
      Case LicenseType.OneDrive
        ret = If(useLabels, Label.GetLabel("@General_OneDrive"), "OneDrive")
      Case LicenseType.PdfUaSupport
        ret = If(useLabels, Label.GetLabel("@License_PDFUASupport"), "PDF/UA support")
      Case LicenseType.TheNewOutlook
        ret = If(useLabels, Label.GetLabel("@Module_53_TheNewOutlook"), "The new outlook")
      Case Else
        ret = If(useLabels, Label.GetLabel("@License_Unknown"), "Unknown type of license")
    End Select

    'Если продукт возвращает метку
    If Not String.IsNullOrEmpty(ret) AndAlso ret.StartsWith("@") And useLabels Then
      ' A result still starting with @ means the label lookup gave the alias back untranslated, so
      ' the method calls itself with useLabels False to get the English text; e.g. an untranslated
      ' @Module_13_LogModule becomes Log. The recursion stops after one step because that call
      ' fails the useLabels test.
      ret = GetLicenseTypeName(licenseType, False)
    End If

    'В случае если продукт возвращает null, то устанавливаем значение Unknown
    If String.IsNullOrEmpty(ret) Then
      ' Covers a label lookup that returned an empty string or Nothing.
      ret = "Unknown type of license"
    End If

    Return ret
  End Function

  ''' <summary>
  ''' Matches GetLicenseTypeName case by case with the same aliases and English texts, plus a case
  ''' for LetterMerging with a fixed text; the @ fallback and the empty fallback at the end work the
  ''' same way.
  ''' </summary>
  Public Shared Function GetLicenseTypeDescription(ByVal licenseType As LicenseType, Optional ByVal useLabels As Boolean = True) As String
    Dim ret As String = String.Empty

    Select Case licenseType
      Case LicenseType.Undefined
        ret = If(useLabels, Label.GetLabel("@Module_00_Undefined"), "Unknown type of license")
      Case LicenseType.ConcurrentUsers
        ret = If(useLabels, Label.GetLabel("@Module_01_ConcurrentUsers"), "Concurrent users")
      Case LicenseType.CreatedUsers
        ret = If(useLabels, Label.GetLabel("@Module_02_CreatedUsers"), "External users")
      Case LicenseType.Workflow
        ret = If(useLabels, Label.GetLabel("@Module_04_Workflow"), "NOT IN USE - Workflow")
      Case LicenseType.PdfCreator
        ret = If(useLabels, Label.GetLabel("@Module_05_PdfCreator"), "NOT IN USE - PDF server conversion")
      Case LicenseType.Encryption
        ret = If(useLabels, Label.GetLabel("@Module_06_Encryption"), "NOT IN USE - Encryption")
      Case LicenseType.SQLView
        ret = If(useLabels, Label.GetLabel("@Module_07_SQLView"), "SQL views")
      Case LicenseType.ProcessorSearchModule
        ret = If(useLabels, Label.GetLabel("@Module_09_ProcessorSearch"), "Search engine")
      Case LicenseType.OutlookIntegration
        ret = If(useLabels, Label.GetLabel("@Module_10_OutlookIntegration"), "Office integration")
      Case LicenseType.MailList
        ret = If(useLabels, Label.GetLabel("@Module_11_MailList"), "Mail lists")
      Case LicenseType.ImageIndexing
        ret = If(useLabels, Label.GetLabel("@Module_12_ImageIndexing"), "OCR (PDF-TIF)")
      Case LicenseType.LogModule
        ret = If(useLabels, Label.GetLabel("@Module_13_LogModule"), "Log")
      Case LicenseType.ExternalPublish
        ret = If(useLabels, Label.GetLabel("@Module_14_ExternalPublish"), "Publish to TelleRa Portal Server")
      Case LicenseType.SharePointPublishing
        ret = If(useLabels, Label.GetLabel("@Module_15_SharePointPublishing"), "Publish to SharePoint")
      Case LicenseType.SoftPhoneIntegration
        ret = If(useLabels, Label.GetLabel("@Module_16_SoftPhoneIntegration"), "Automatic case creation")
      Case LicenseType.ConvertToOffice2007
        ret = If(useLabels, Label.GetLabel("@Module_17_ConvertToOffice2007"), "NOT IN USE - Conversion to MS Office 2007")
      ' Only this method has a case for LetterMerging; GetLicenseTypeName sends it to Case Else.
      Case LicenseType.LetterMerging
        ret = If(useLabels, "LetterMerging - always invisible", "LetterMerging - always invisible")
      Case LicenseType.WorkflowAdmin
        ret = If(useLabels, "NOT IN USE - WorkflowAdmin", "NOT IN USE - WorkflowAdmin")
      Case LicenseType.ExcelReference
        ret = If(useLabels, Label.GetLabel("@Module_20_ExcelReference"), "NOT IN USE - Excel references")
      Case LicenseType.Subscription
        ret = If(useLabels, Label.GetLabel("@Module_21_Subscription"), "Subscription")
      Case LicenseType.StateArchiving
        ret = If(useLabels, Label.GetLabel("@Module_22_StateArchiving"), "Delivery to Rigsarkivet")
      Case LicenseType.MobileUsers
        ret = If(useLabels, Label.GetLabel("@Module_23_iPhoneAPI"), "Mobile users")
      Case LicenseType.WebEditionBasic
        ret = If(useLabels, Label.GetLabel("@Module_24_WebEditionBasic"), "NOT IN USE - GartaNia Web Edition")
      Case LicenseType.CloudSolution
        ret = If(useLabels, Label.GetLabel("@Module_25_CloudSolution"), "Form-login solution")
      Case LicenseType.AutomaticDiscarding
        ret = If(useLabels, Label.GetLabel("@Module_26_AutomaticDiscarding"), "Discarding basic")
      Case LicenseType.WorkflowUnlimited
        ret = If(useLabels, Label.GetLabel("@Module_27_WorkflowUnlimited"), "NOT IN USE - Workflow Design Tools")
      Case LicenseType.ScanNoteInvoicesFlow
        ret = If(useLabels, Label.GetLabel("@Module_28_ScanNoteInvoiceFlow"), "Invoice management")
      Case LicenseType.ScanNoteInvoiceRecognition
        ret = If(useLabels, Label.GetLabel("@Module_29_ScanNoteInvoiceRecognition"), "ScanNote invoice recognition")
      Case LicenseType.SQLExpress
        ret = If(useLabels, Label.GetLabel("@Module_30_SQLExpress"), "SQL Express")
      Case LicenseType.VideoConversionServer
        ret = If(useLabels, Label.GetLabel("@Module_31_VideoConversionServer"), "Video conversion")
      Case LicenseType.DeliveryScheduler
        ret = If(useLabels, Label.GetLabel("@Module_32_DailyMail"), "Mail room and daily mail")
      Case LicenseType.CVR_integration
        ret = If(useLabels, Label.GetLabel("@Module_33_CVR_integration"), "CVR integration")
      Case LicenseType.CPR_integration
        ret = If(useLabels, Label.GetLabel("@Module_34_CPR_integration"), "CPR integration")
      Case LicenseType.Ftp
        ret = If(useLabels, Label.GetLabel("@Module_35_Ftp"), "Publish to FTP")
      Case LicenseType.XmlCreator
        ret = If(useLabels, Label.GetLabel("@Module_36_XmlCreator"), "Publish to CMS/XML")
      Case LicenseType.DigitalPost
        ret = If(useLabels, Label.GetLabel("@General_DigitalPost"), "Digital post")
      Case LicenseType.Agenda
        ret = If(useLabels, Label.GetLabel("@Module_38_Agenda"), "Agenda")
      Case LicenseType.AgendaPublishToHomepage
        ret = If(useLabels, Label.GetLabel("@Module_39_AgendaPublishToHomepage"), "Agenda publishing")
      Case LicenseType.AgendaPublishToFirstAgenda
        ret = If(useLabels, Label.GetLabel("@Agenda_PublishToFirstAgenda"), "Publish to FirstAgenda")
      Case LicenseType.ClientPdfConversion
        ret = If(useLabels, Label.GetLabel("@Module_41_ClientPdfConversion"), "PDF conversion")
      Case LicenseType.MapIntegration
        ret = If(useLabels, Label.GetLabel("@Module_42_MapIntegration"), "Map support")
      Case LicenseType.PublicAccess
        ret = If(useLabels, Label.GetLabel("@Module_43_PublicAccess"), "Public Access")
      Case LicenseType.IsUseXLSXtoContact
        ret = If(useLabels, Label.GetLabel("@Module_44_UseXLSXAsSource"), "Excel References")
      Case LicenseType.KontraktInLabels
        ret = If(useLabels, Label.GetLabel("@Module_45_KontraktInLabels"), "Contract")
      Case LicenseType.UnsecureConnection
        ret = If(useLabels, Label.GetLabel("@Module_46_UnsecureConnection"), "Unsecure connection")
      Case LicenseType.CurrencyManager
        ret = If(useLabels, Label.GetLabel("@Module_47_CurrencyManager"), "Currency manager")
      Case LicenseType.OneDrive
        ret = If(useLabels, Label.GetLabel("@General_OneDrive"), "OneDrive")
      Case LicenseType.PdfUaSupport
        ret = If(useLabels, Label.GetLabel("@License_PDFUASupport"), "PDF/UA support")
      Case LicenseType.TheNewOutlook
        ret = If(useLabels, Label.GetLabel("@Module_53_TheNewOutlook"), "The new outlook")
      Case Else
        ret = If(useLabels, Label.GetLabel("@License_Unknown"), "Unknown type of license")
    End Select

    'Если продукт возвращает метку
    If Not String.IsNullOrEmpty(ret) AndAlso ret.StartsWith("@") And useLabels Then
      ret = GetLicenseTypeDescription(licenseType, False)
    End If

    'В случае если продукт возвращает null, то устанавливаем значение Unknown
    If String.IsNullOrEmpty(ret) Then
      ret = "Unknown type of license"
    End If

    Return ret
  End Function

  ''' <summary>
  ''' Backing field for MasterSlaveLicenseTypeDict, built on first read.
  ''' </summary>
  Private Shared _MasterSlaveLicenseTypeDict As Dictionary(Of LicenseType, List(Of LicenseType))
  ''' <summary>
  ''' Maps a master type to the types it includes: WorkflowUnlimited to Workflow and
  ''' ScanNoteInvoiceRecognition to ScanNoteInvoicesFlow. SlaveMasterLicenseTypeDict holds the same
  ''' pairs reversed, so a pair added here must also be added there for GetMasterLicenseTypeBySlave
  ''' to find it.
  ''' </summary>
  Private Shared ReadOnly Property MasterSlaveLicenseTypeDict As Dictionary(Of LicenseType, List(Of LicenseType))
    Get
      If _MasterSlaveLicenseTypeDict Is Nothing Then
        _MasterSlaveLicenseTypeDict = New Dictionary(Of LicenseType, List(Of LicenseType))
        Dim WorkflowAdminSlaveLicenseTypeList As New List(Of LicenseType)
        WorkflowAdminSlaveLicenseTypeList.Add(LicenseType.Workflow)
        _MasterSlaveLicenseTypeDict.Add(LicenseType.WorkflowUnlimited, WorkflowAdminSlaveLicenseTypeList)

        Dim ScanNoteInvoiceRecognitionSlaveLicenseTypeList As New List(Of LicenseType)
        ScanNoteInvoiceRecognitionSlaveLicenseTypeList.Add(LicenseType.ScanNoteInvoicesFlow)
        _MasterSlaveLicenseTypeDict.Add(LicenseType.ScanNoteInvoiceRecognition, ScanNoteInvoiceRecognitionSlaveLicenseTypeList)
      End If
      Return _MasterSlaveLicenseTypeDict
    End Get
  End Property

  ''' <summary>
  ''' True only for WorkflowUnlimited and ScanNoteInvoiceRecognition, the two keys of the master
  ''' table.
  ''' </summary>
  Public Shared Function IsLicenseTypeMaster(ByVal licenseType As LicenseType) As Boolean
    If (MasterSlaveLicenseTypeDict IsNot Nothing) AndAlso MasterSlaveLicenseTypeDict.ContainsKey(licenseType) Then
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Returns the stored List itself, so a caller that adds to it changes the shared table; a type
  ''' that is no master gives Nothing rather than an empty list.
  ''' </summary>
  Public Shared Function GetSlaveLicenseTypeListByMaster(ByVal masterLicenseType As LicenseType) As List(Of LicenseType)
    If (MasterSlaveLicenseTypeDict IsNot Nothing) AndAlso MasterSlaveLicenseTypeDict.ContainsKey(masterLicenseType) Then
      Return MasterSlaveLicenseTypeDict.Item(masterLicenseType)
    End If
    Return Nothing
  End Function

  Private Shared _SlaveMasterLicenseTypeDict As Dictionary(Of LicenseType, LicenseType)
  ''' <summary>
  ''' Reverse of MasterSlaveLicenseTypeDict, keyed by the slave, so each slave can have only one
  ''' master.
  ''' </summary>
  Private Shared ReadOnly Property SlaveMasterLicenseTypeDict As Dictionary(Of LicenseType, LicenseType)
    Get
      If _SlaveMasterLicenseTypeDict Is Nothing Then
        _SlaveMasterLicenseTypeDict = New Dictionary(Of LicenseType, LicenseType)
        _SlaveMasterLicenseTypeDict.Add(LicenseType.Workflow, LicenseType.WorkflowUnlimited)
        _SlaveMasterLicenseTypeDict.Add(LicenseType.ScanNoteInvoicesFlow, LicenseType.ScanNoteInvoiceRecognition)
      End If
      Return _SlaveMasterLicenseTypeDict
    End Get
  End Property

  ''' <summary>
  ''' Undefined signals a type that is not a slave; e.g. Workflow gives WorkflowUnlimited, while
  ''' Agenda gives Undefined.
  ''' </summary>
  Public Shared Function GetMasterLicenseTypeBySlave(ByVal slaveLicenseType As LicenseType) As LicenseType
    If (SlaveMasterLicenseTypeDict IsNot Nothing) AndAlso SlaveMasterLicenseTypeDict.ContainsKey(slaveLicenseType) Then
      Return SlaveMasterLicenseTypeDict.Item(slaveLicenseType)
    End If
    Return LicenseType.Undefined
  End Function

#Region "GetIsModuleObsolete"
  Private Shared _ObsoleteModulesList As List(Of LicenseType)
  ''' <summary>
  ''' Modules treated as retired: Encryption, ConvertToOffice2007, ExcelReference and
  ''' KontraktInLabels, added on first read.
  ''' </summary>
  Private Shared ReadOnly Property ObsoleteModulesList As List(Of LicenseType)
    Get
      If _ObsoleteModulesList Is Nothing Then
        _ObsoleteModulesList = New List(Of LicenseType)
        _ObsoleteModulesList.Add(LicenseType.Encryption)
        _ObsoleteModulesList.Add(LicenseType.ConvertToOffice2007)
        _ObsoleteModulesList.Add(LicenseType.ExcelReference)
        _ObsoleteModulesList.Add(LicenseType.KontraktInLabels)

      End If
      Return _ObsoleteModulesList
    End Get
  End Property

  ''' <summary>
  ''' A plain membership test on those four types; e.g. Encryption is obsolete, while Workflow is
  ''' not, even though its English fallback name starts with NOT_IN_USE_PREFIX.
  ''' </summary>
  Public Shared Function IsModuleObsolete(ByVal licenseType As LicenseType) As Boolean
    Return ObsoleteModulesList.Contains(licenseType)
  End Function
#End Region

#End Region

  ''' <summary>
  ''' Modules parsed from the key, keyed by LicenseModule.ModuleId. Callers pass LicenseType values,
  ''' which widen to Integer, so a module is found only when its id equals the enum value. The field
  ''' stays Nothing when the constructor receives a Nothing key, which is why the lookups below test
  ''' it for Nothing.
  ''' </summary>
  Private _ModuleCollection As Dictionary(Of Integer, LicenseModule)
  ''' <summary>
  ''' Languages taken from LanguagesExtension.SupportedActiveLanguages while the key is parsed, not
  ''' from the key's XML.
  ''' </summary>
  Private _LanguageCollection As List(Of Languages)
  ''' <summary>
  ''' Parsed installationId; an absent, empty, unparsable or negative value leaves or sets 0, which
  ''' CheckAPIKeyAndInstallationId treats as no id.
  ''' </summary>
  Private _InstallationId As Integer = 0
  ''' <summary>
  ''' Parsed aPIKey; it stays Guid.Empty when the attribute is absent or is not a GUID, and
  ''' CheckAPIKeyAndInstallationId rejects Guid.Empty.
  ''' </summary>
  Private _APIKey As Guid
  Private _CustomerName As String = String.Empty
  Private _DataBaseName As String = String.Empty
  Private _DataBaseServerName As String = String.Empty
  Private _InstallationDescription As String = String.Empty
  Private _LicenseNote As String = String.Empty
  ''' <summary>
  ''' demoLicense attribute as an integer; 0 when absent or unparsable.
  ''' </summary>
  Private _DemoLicense As Integer = 0
  ''' <summary>
  ''' LicenseManager.License.MAX_DATE here means the key sets no end date; CountDaysExpire tests for
  ''' exactly this value.
  ''' </summary>
  Private _LicenseExpire As DateTime = LicenseManager.License.MAX_DATE
  ''' <summary>
  ''' Read by LoggedUserUsed only when no Provider is attached.
  ''' </summary>
  Private _LoggedUserUsed As Boolean = False

  ''' <summary>
  ''' Presence test that ignores expiry: the literal False goes to the ByRef flag of the private
  ''' overload, so the expiry result is computed and discarded. CheckIsCorrectLicenseKey calls the
  ''' private overload the same way.
  ''' </summary>
  Public Function ExistsModule(type As LicenseType) As Boolean
    Return HasModule(type, False)
  End Function

  ''' <summary>
  ''' Present and not expired: the private overload reports expiry through the ByRef flag, and And
  ''' combines both; e.g. a switch module whose CountExpire was yesterday is present, yet answers
  ''' False here. LicenseType.OneDrive always answers False.
  ''' </summary>
  Public Function HasModule(type As LicenseType) As Boolean
    If type = LicenseType.OneDrive Then Return False
    Dim isModuleExpire As Boolean = False
    Return HasModule(type, isModuleExpire) And Not isModuleExpire
  End Function

  ''' <summary>
  ''' True as soon as one listed type passes HasModule; the loop stops there, and an empty list
  ''' gives False.
  ''' </summary>
  Public Function HasModuleOr(ParamArray types() As LicenseType) As Boolean
    Dim result As Boolean = False
    For Each type As LicenseType In types
      If HasModule(type) Then
        result = True
        Exit For
      End If
    Next

    Return result
  End Function

  ''' <summary>
  ''' AndAlso stops calling HasModule after the first failing type; an empty list gives True.
  ''' </summary>
  Public Function HasModuleAnd(ParamArray types() As LicenseType) As Boolean
    Dim result As Boolean = True
    For Each type As LicenseType In types
      result = result AndAlso HasModule(type)
    Next

    Return result
  End Function

  ''' <summary>
  ''' Core presence check behind HasModule and ExistsModule. A zero value and OneDrive are never
  ''' present. WorkflowAdmin is answered through other entries: present whenever WorkflowUnlimited
  ''' is in the key, with that module's expiry; otherwise, if WorkflowAdmin has no row of its own,
  ''' by whether Workflow.WorkflowAccess.LoadActive with this licence's Provider returns an object,
  ''' with Workflow's expiry. Every other type is present exactly when its value is a key of
  ''' LicenseModuleCollection.
  ''' </summary>
  Private Function HasModule(type As LicenseType, ByRef isModuleExpire As Boolean) As Boolean
    If type = 0 Then Return False
    If type = LicenseType.OneDrive Then Return False

    If type = LicenseType.WorkflowAdmin AndAlso LicenseModuleCollection.ContainsKey(LicenseType.WorkflowUnlimited) Then
      isModuleExpire = GetIsModuleExpireByLicenseType(LicenseType.WorkflowUnlimited)
      Return True
    Else
      ' Reached only without WorkflowUnlimited; when WorkflowAdmin has its own module in the key,
      ' control falls through to the plain lookup below.
      If type = LicenseType.WorkflowAdmin AndAlso Not LicenseModuleCollection.ContainsKey(type) Then
        isModuleExpire = GetIsModuleExpireByLicenseType(LicenseType.Workflow)
        Return Workflow.WorkflowAccess.LoadActive(Provider) IsNot Nothing
      End If
    End If

    If Not LicenseModuleCollection.ContainsKey(type) Then Return False
    isModuleExpire = GetIsModuleExpireByLicenseType(type)
    Return True
  End Function

  ''' <summary>
  ''' Expiry applies only to switch modules: a zero value, a module not in the key or a count module
  ''' gives False, and a switch module is expired when the date part of CountExpire is before today.
  ''' E.g. CountExpire yesterday is expired, CountExpire today is not; count modules lose only their
  ''' extra quantity, in GetCountSimultaneouslyUsers.
  ''' </summary>
  Private Function GetIsModuleExpireByLicenseType(ByVal licenseType As LicenseType) As Boolean
    If licenseType = 0 Then Return False
    Dim currentModule As LicenseModule = Nothing
    If LicenseModuleCollection IsNot Nothing AndAlso LicenseModuleCollection.ContainsKey(licenseType) Then
      currentModule = LicenseModuleCollection(licenseType)
    End If
    If currentModule Is Nothing Then Return False
    If currentModule.IsCountModule Then Return False
    Dim toDayDate As DateTime = DateTime.Today
    Return (currentModule.CountExpire.Date < toDayDate)
  End Function

  ''' <summary>
  ''' Get Count licensing users
  ''' </summary>
  ''' <param name="licenseType"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetCountSimultaneouslyUsers(ByVal licenseType As LicenseType) As Integer
    ' Licensed quantity for one type: 0 for a zero value, for a licence whose end date is before
    ' today or for a module not in the key; Integer.MaxValue for a switch module; otherwise Count,
    ' plus CountWithExpire while CountExpire is today or later. E.g. Count 10 and CountWithExpire
    ' 5 give 15 up to the expiry day and 10 from the day after.
    If licenseType = 0 Then Return 0
    Dim toDayDate As DateTime = DateTime.Today
    If LicenseExpire < toDayDate Then Return 0

    Dim currentModule As LicenseModule = Nothing
    If LicenseModuleCollection IsNot Nothing AndAlso LicenseModuleCollection.ContainsKey(licenseType) Then
      currentModule = LicenseModuleCollection(licenseType)
    End If
    If currentModule Is Nothing Then
      Return 0
    End If
    If Not currentModule.IsCountModule Then Return Integer.MaxValue
    Dim result As Integer = currentModule.Count
    If currentModule.CountExpire >= toDayDate Then
      result = result + currentModule.CountWithExpire
    End If

    Return result
  End Function

  ''' <summary>
  ''' Index 0 of the language list, in the order SupportedActiveLanguages gave; the list must not be
  ''' empty, and CheckIsCorrectLicenseKey flags NoLanguages for exactly that case.
  ''' </summary>
  Public Function GetDefaultOrFirstLanguage() As Languages
    Return _LanguageCollection(0)
  End Function

  ''' <summary>
  ''' Returns the stored list itself, so a caller's changes are seen by this licence.
  ''' </summary>
  Public Function GetListOfEnumsLanguage() As List(Of Languages)
    Return _LanguageCollection
  End Function

  ''' <summary>
  ''' Nothing for a type the key does not contain, and also when the module table was never created.
  ''' </summary>
  Public Function GetLicenseModule(ByVal type As LicenseType) As LicenseModule
    If LicenseModuleCollection IsNot Nothing AndAlso LicenseModuleCollection.ContainsKey(type) Then
      Return LicenseModuleCollection(type)
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Exposes the dictionary itself, keyed by module id; HasModule and the other lookups read from
  ''' it.
  ''' </summary>
  Public ReadOnly Property LicenseModuleCollection() As Dictionary(Of Integer, LicenseModule)
    Get
      Return _ModuleCollection
    End Get
  End Property

  ''' <summary>
  ''' InstallationId and APIKey can be reassigned after parsing; CheckAPIKeyAndInstallationId reads
  ''' whatever values they hold at check time.
  ''' </summary>
  Public Property InstallationId() As Integer
    Get
      Return _InstallationId
    End Get

    Set(ByVal Value As Integer)
      _InstallationId = Value
    End Set
  End Property

  Public Property APIKey() As Guid
    Get
      Return _APIKey
    End Get
    Set(ByVal Value As Guid)
      _APIKey = Value
    End Set
  End Property

  ''' <summary>
  ''' This and the text properties below return values read from the installation/license element;
  ''' name, dataBase and dataBaseServerName are required by the constructor, and the optional ones
  ''' stay String.Empty when absent.
  ''' </summary>
  Public ReadOnly Property CustomerName() As String
    Get
      Return _CustomerName
    End Get
  End Property

  Public ReadOnly Property DataBaseName() As String
    Get
      Return _DataBaseName
    End Get
  End Property

  Public ReadOnly Property DataBaseServerName() As String
    Get
      Return _DataBaseServerName
    End Get
  End Property

  Public ReadOnly Property InstallationDescription() As String
    Get
      Return _InstallationDescription
    End Get
  End Property

  Public ReadOnly Property LicenseNote() As String
    Get
      Return _LicenseNote
    End Get
  End Property

  Public ReadOnly Property DemoLicense() As Integer
    Get
      Return _DemoLicense
    End Get
  End Property

  Public ReadOnly Property LicenseExpire() As DateTime
    Get
      Return _LicenseExpire
    End Get
  End Property

  ''' <summary>
  ''' Attached by the factory methods after a key passes and by CheckIsCorrectLicenseKey on its test
  ''' copy; HasModule uses it on the WorkflowAdmin path and LoggedUserUsed prefers it.
  ''' </summary>
  Friend Property Provider As Model.Provider
  ''' <summary>
  ''' With a Provider the getter returns Provider.LoggedUserUsed and ignores the field, so a value
  ''' assigned here is seen again only on a licence without a Provider.
  ''' </summary>
  Public Property LoggedUserUsed() As Boolean
    Get
      If Provider IsNot Nothing Then
        Return Provider.LoggedUserUsed
      Else
        Return _LoggedUserUsed
      End If
    End Get
    Set(ByVal Value As Boolean)
      _LoggedUserUsed = Value
    End Set
  End Property

  ''' <summary>
  ''' SQL Server information shared by all licences; the first non-Nothing value that any path
  ''' obtains is kept until something assigns the property again.
  ''' </summary>
  Public Shared Property CommonSQLServerSystemInfo As Model.PerfomanceTest.SQLServerSystemInfo
  Private _SQLServerSystemInfo As Model.PerfomanceTest.SQLServerSystemInfo
  ''' <summary>
  ''' Per-instance value backed by the shared one: the getter copies CommonSQLServerSystemInfo in
  ''' when the instance has none, and the setter seeds the shared field the first time a non-Nothing
  ''' value arrives, so the first licence to receive server information supplies it to later ones.
  ''' </summary>
  Public Property SQLServerSystemInfo As Model.PerfomanceTest.SQLServerSystemInfo
    Get
      If _SQLServerSystemInfo Is Nothing AndAlso CommonSQLServerSystemInfo IsNot Nothing Then
        _SQLServerSystemInfo = CommonSQLServerSystemInfo
      End If
      Return _SQLServerSystemInfo
    End Get
    Set(ByVal value As Model.PerfomanceTest.SQLServerSystemInfo)
      _SQLServerSystemInfo = value
      If CommonSQLServerSystemInfo Is Nothing AndAlso value IsNot Nothing Then
        CommonSQLServerSystemInfo = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Whole days from today to the licence end date; existsExpireDate tells "no end date", which
  ''' also returns 0, apart from a real 0, which means the licence ends today. A past date gives a
  ''' negative number, e.g. an end three days ago gives -3.
  ''' </summary>
  Public Function CountDaysExpire(ByRef existsExpireDate As Boolean) As Integer
    If LicenseExpire = LicenseManager.License.MAX_DATE Then
      existsExpireDate = False
      Return 0
    Else
      existsExpireDate = True
      Dim datTemp As DateTime = LicenseExpire.Date()
      Dim spanDifference As TimeSpan

      spanDifference = datTemp.Subtract(DateTime.Today)
      Return spanDifference.Days
    End If
  End Function

#Region "DaysExpire"
#Region "RenewalStatusCalculation"
  ''' <summary>
  ''' Length limit applied by GetShortCustomerName.
  ''' </summary>
  Const MAX_LENGTH_CUSTOMER_NAME As Integer = 40

  ''' <summary>
  ''' Nothing for a date that LicenseManager.License.IsCorrectDBDate rejects, otherwise the days
  ''' from today, negative when past. GetStatusExpire compares this nullable, and a comparison with
  ''' Nothing is never true in an If.
  ''' </summary>
  Private Shared Function CalculateDaysExpire(ByVal dateExpire As Date) As Integer?
    If Not LicenseManager.License.IsCorrectDBDate(dateExpire, True) Then
      Return Nothing
    Else
      Return dateExpire.Subtract(DateTime.Today).Days
    End If
  End Function

  ''' <summary>
  ''' Maps a date to its band. A date that IsDateNearOrLessMinDate flags is first replaced by
  ''' MAX_DATE, and a date that IsCorrectDBDate rejects means NoExpireDate. Then below 0 days is
  ''' expired, 0 is today, 1 to 7 is this week, 8 to 29 is this month and 30 or more is very long;
  ''' e.g. 10 days left gives LicenseFinishedOnThisMonth and exactly 7 gives
  ''' LicenseFinishedOnThisWeek.
  ''' </summary>
  Public Shared Function GetStatusExpire(ByVal dateExpire As Date) As StatusExpire
    If LicenseManager.License.IsDateNearOrLessMinDate(dateExpire) Then dateExpire = LicenseManager.License.MAX_DATE
    Dim daysLeft As Integer? = CalculateDaysExpire(dateExpire)
    Dim result As StatusExpire
    If Not LicenseManager.License.IsCorrectDBDate(dateExpire, True) Then
      result = StatusExpire.NoExpireDate
    ElseIf daysLeft < 0 Then
      'срок лицензии истек
      result = StatusExpire.IsExpired
    ElseIf daysLeft = 0 Then
      'срок лицензии истекает сегодня
      result = StatusExpire.LicenseFinishedToday
    ElseIf (daysLeft > 0) And (daysLeft <= 7) Then
      ' если осталось меньше или равно 7 дней
      result = StatusExpire.LicenseFinishedOnThisWeek
    ElseIf (daysLeft > 7) And (daysLeft < 30) Then
      'если осталось меньше месяца
      result = StatusExpire.LicenseFinishedOnThisMonth
    ElseIf daysLeft >= 30 Then
      result = StatusExpire.VeryLongLicense
    Else
      Throw New NotImplementedException("GetStatusExpireLicense - not implemented yet")
    End If

    Return result
  End Function

  ''' <summary>
  ''' Red for expired or ending today, orange for 1 to 29 days, grey for 30 or more; NoExpireDate
  ''' leaves the zero value of Enums.Images, since Nothing assigned to an enum is 0.
  ''' </summary>
  Public Shared Function GetWarningExpireImage(ByVal dateExpire As Date) As Enums.Images
    Dim status As StatusExpire = GetStatusExpire(dateExpire)
    Dim result As Enums.Images = Nothing
    Select Case status
      Case StatusExpire.NoExpireDate
        result = Nothing
      Case StatusExpire.IsExpired, StatusExpire.LicenseFinishedToday
        result = Enums.Images.NotificationExpireLicense_Red
      Case StatusExpire.LicenseFinishedOnThisWeek, StatusExpire.LicenseFinishedOnThisMonth
        result = Enums.Images.NotificationExpireLicense_Orange
      Case StatusExpire.VeryLongLicense
        result = Enums.Images.NotificationExpireLicense_Grey
    End Select

    Return result
  End Function

  ''' <summary>
  ''' Returns Color.Black for every date; the argument is not read.
  ''' </summary>
  Public Shared Function GetFontColorOfStatusExpire(ByVal dateExpire As Date) As Color
    Return Color.Black
  End Function

  ''' <summary>
  ''' Resolves the band with GetStatusExpire and passes it to the colour table below.
  ''' </summary>
  Public Shared Function GetFontColorOfStatusExpireForExcel(ByVal dateExpire As Date) As Color
    Return GetFontColorOfStatusExpireForExcel(GetStatusExpire(dateExpire))
  End Function

  ''' <summary>
  ''' One colour per band: red for expired, firebrick for today, dark magenta for this week, dark
  ''' green for this month, and black both for no end date and for 30 days or more.
  ''' </summary>
  Public Shared Function GetFontColorOfStatusExpireForExcel(ByVal statusExpire As StatusExpire) As Color
    Dim result As Color
    Select Case statusExpire
      Case StatusExpire.NoExpireDate
        result = Color.Black
      Case StatusExpire.IsExpired
        result = Color.Red
      Case StatusExpire.LicenseFinishedToday
        result = Color.Firebrick
      Case StatusExpire.LicenseFinishedOnThisWeek
        result = Color.DarkMagenta
      Case StatusExpire.LicenseFinishedOnThisMonth
        result = Color.DarkGreen
      Case StatusExpire.VeryLongLicense
        result = Color.Black
    End Select

    Return result
  End Function

  ''' <summary>
  ''' Date range for each band, as start and end of an end-date filter: expired runs up to
  ''' yesterday, today is today alone, this week is tomorrow to today plus 6, this month is today
  ''' plus 7 to today plus 29, very long starts at today plus 30, and NoExpireDate spans
  ''' Date.MinValue to Date.MaxValue. For a value without a case both ByRef dates keep what the
  ''' caller passed.
  ''' </summary>
  Public Shared Sub GetPeriodOfExpireStatus(ByVal statusExpire As StatusExpire, ByRef startPeriod As Date, ByRef finishPeriod As Date)
    Select Case statusExpire

      Case StatusExpire.NoExpireDate
        startPeriod = Date.MinValue
        finishPeriod = Date.MaxValue
      Case StatusExpire.IsExpired
        startPeriod = Date.MinValue
        finishPeriod = Date.Today.AddDays(-1)
      Case StatusExpire.LicenseFinishedToday
        startPeriod = Date.Today
        finishPeriod = Date.Today
      Case StatusExpire.LicenseFinishedOnThisWeek
        startPeriod = Date.Today.AddDays(1)
        finishPeriod = Date.Today.AddDays(6)
      Case StatusExpire.LicenseFinishedOnThisMonth
        startPeriod = Date.Today.AddDays(7)
        finishPeriod = Date.Today.AddDays(29)
      Case StatusExpire.VeryLongLicense
        startPeriod = Date.Today.AddDays(30)
        finishPeriod = Date.MaxValue
    End Select
  End Sub

#End Region

#End Region

#Region "CONSTRUCTORS"

  ''' <summary>
  ''' Parses the decrypted XML key and reports through the ByRef arguments instead of throwing. Each
  ''' problem adds a translated message to errorText and writes a flag to typeCorrectLicenseKey; the
  ''' flag is written only on problems, so on success the caller's starting value stays. The order
  ''' is header attributes, then the overall end date, then modules, then languages, and a failure
  ''' exits early with the remaining fields left at their defaults.
  ''' </summary>
  Private Sub New(ByVal xmlString As String,
                  ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey,
                  ByRef errorText As String)
    ' A Nothing key exits before the collections are created, so LicenseModuleCollection and the
    ' language list stay Nothing on this instance.
    If xmlString Is Nothing Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsEmpty
      Exit Sub
    End If
    _ModuleCollection = New Dictionary(Of Integer, LicenseModule)
    _LanguageCollection = New List(Of Languages)

    ' Empty text is reported like a missing key, and the exact text "License is corrupted" is
    ' taken as a marker for a corrupted key.
    If String.IsNullOrEmpty(xmlString) Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsEmpty
      Exit Sub
    ElseIf xmlString = "License is corrupted" Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
      Exit Sub
    End If

    Dim doc As New XmlDocument
    ' With no XmlResolver, LoadXml does not fetch external DTDs or entities that the key's XML
    ' names.
    doc.XmlResolver = Nothing
    Try
      doc.LoadXml(xmlString)
    Catch ex As Exception
      ' Malformed XML adds both the translated message and the full exception text.
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
      AddDescriptionError(ex.ToString, errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
      Exit Sub
    End Try
    Try
      ' The installation/license element must carry name, dataBase and dataBaseServerName; if any
      ' is absent the key counts as corrupted before an optional attribute is read.
      Dim nodeInstallationId As XmlNode = doc.SelectSingleNode("installation/license")
      If (nodeInstallationId Is Nothing) OrElse (nodeInstallationId.Attributes Is Nothing) OrElse (nodeInstallationId.Attributes("name") Is Nothing) OrElse
            (nodeInstallationId.Attributes("dataBase") Is Nothing) OrElse (nodeInstallationId.Attributes("dataBaseServerName") Is Nothing) Then
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
        AddDescriptionError("Empty name or dataBase or dataBaseServerName", errorText)
        typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
        Exit Sub
      Else
        _CustomerName = nodeInstallationId.Attributes("name").Value
        _DataBaseName = nodeInstallationId.Attributes("dataBase").Value
        _DataBaseServerName = nodeInstallationId.Attributes("dataBaseServerName").Value
        If (nodeInstallationId.Attributes("installationDescription") IsNot Nothing) Then _InstallationDescription = nodeInstallationId.Attributes("installationDescription").Value
        If (nodeInstallationId.Attributes("licenseNote") IsNot Nothing) Then _LicenseNote = nodeInstallationId.Attributes("licenseNote").Value
        ' Integer.TryParse writes 0 into the field when it fails, so an unparsable demoLicense
        ' ends as 0 either way.
        If (nodeInstallationId.Attributes("demoLicense") IsNot Nothing) AndAlso (Not Integer.TryParse(nodeInstallationId.Attributes("demoLicense").Value, _DemoLicense)) Then _DemoLicense = 0
        ' Date.TryParse writes Date.MinValue into _LicenseExpire when it fails, so the field is
        ' reset to MAX_DATE, meaning no end date; an absent attribute also leaves MAX_DATE. The
        ' text is parsed with the current culture's date rules.
        If (nodeInstallationId.Attributes("licenseExpire") IsNot Nothing) AndAlso (Not Date.TryParse(nodeInstallationId.Attributes("licenseExpire").Value, _LicenseExpire)) Then _LicenseExpire = LicenseManager.License.MAX_DATE
        ' An aPIKey that is empty or fails TextHelper.IsGuid becomes Guid.Empty rather than an
        ' error; only CheckAPIKeyAndInstallationId rejects it later.
        If nodeInstallationId.Attributes("aPIKey") IsNot Nothing Then
          Dim strAPIKey As String = nodeInstallationId.Attributes("aPIKey").Value
          If Not String.IsNullOrEmpty(strAPIKey) AndAlso TextHelper.IsGuid(strAPIKey) Then
            _APIKey = New Guid(strAPIKey)
          Else
            _APIKey = Guid.Empty
          End If
        End If
        ' Same pattern for installationId: empty, unparsable or negative text gives 0, e.g. "-5"
        ' parses to -5 and is then raised to 0.
        If nodeInstallationId.Attributes("installationId") IsNot Nothing Then
          Dim strInstallationId As String = nodeInstallationId.Attributes("installationId").Value
          If Not String.IsNullOrEmpty(strInstallationId) Then
            If Not Integer.TryParse(strInstallationId, _InstallationId) Then _InstallationId = 0
          Else
            _InstallationId = 0
          End If

          If _InstallationId < 0 Then _InstallationId = 0
        End If
      End If
    Catch ex As Exception
      ' Any other exception while reading the attributes counts as corruption.
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
      AddDescriptionError(ex.ToString, errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
      Exit Sub
    End Try

    'Первое, что проверяется, это приближающиеся к концу сроки лицензий
    If LicenseExpire <= DateTime.Today Then
      ' A licence ending today already counts as expired here, since the test is less than or
      ' equal to today. The flag replaces the caller's value rather than being ORed in, and
      ' parsing goes on, so the modules of an expired key are still loaded.
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseIsExpired)), errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseIsExpired
    End If

    Try
      ' Each module element becomes a LicenseModule keyed by its ModuleId.
      Dim licenseNodes As XmlNodeList = doc.SelectNodes("installation/license/modules/module")
      For Each licenseNode As XmlNode In licenseNodes
        Dim currentModule As New LicenseModule(licenseNode)
        ' Modules with ModuleId 20, 45 or 18 are left out, and for a repeated ModuleId only the
        ' first element is kept.
        If (currentModule Is Nothing) OrElse Not ((currentModule.ModuleId = 20) Or (currentModule.ModuleId = 45) Or (currentModule.ModuleId = 18)) Then
          If Not _ModuleCollection.ContainsKey(currentModule.ModuleId) Then
            _ModuleCollection.Add(currentModule.ModuleId, currentModule)
          End If
        End If
      Next

    Catch ex As Exception
      ' A module that fails to parse ORs in LicenseKeyIsCorrupted, so an expiry flag set above
      ' survives, and the languages are then not loaded, leaving the empty list created earlier.
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
      AddDescriptionError(ex.ToString, errorText)
      typeCorrectLicenseKey = typeCorrectLicenseKey Or TypeCorrectLicenseKey.LicenseKeyIsCorrupted
      Exit Sub
    End Try

    'Дальше проверяем ошибки в языках
    Try
      ' Languages come from the program's active list, not from the key; only an XmlException
      ' becomes ErrorLanguages, and any other exception leaves the constructor.
      _LanguageCollection = LanguagesExtension.SupportedActiveLanguages.ToList()
    Catch ex As XmlException
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.ErrorLanguages)), errorText)
      AddDescriptionError(ex.ToString, errorText)
      typeCorrectLicenseKey = typeCorrectLicenseKey Or TypeCorrectLicenseKey.ErrorLanguages
    End Try


  End Sub

  ''' <summary>
  ''' Maps exactly one flag to its label alias; Unknown, IsCorrect and any combined value such as 8
  ''' Or 64 give String.Empty, which CheckAndTranslateLabel and AddDescriptionError turn into no
  ''' message at all.
  ''' </summary>
  Public Shared Function GetAliasByTypeCorrectLicenseKey(ByVal typeCorrectLicenseKey As TypeCorrectLicenseKey) As String
    Dim result As String
    Select Case typeCorrectLicenseKey
      Case TypeCorrectLicenseKey.Unknown, TypeCorrectLicenseKey.IsCorrect
        result = String.Empty

      Case TypeCorrectLicenseKey.LicenseKeyIsEmpty
        result = "@LicensKey_FieldHasToBefilled"

      Case TypeCorrectLicenseKey.LicenseKeyIsCorrupted
        result = "@LicenseKey_CorruptOrNotvalid"
      Case TypeCorrectLicenseKey.LicenseIsExpired
        result = "@License_LicenseIsExpired"

      Case TypeCorrectLicenseKey.ErrorLanguages
        result = "@License_ErrorLanguages"

      Case TypeCorrectLicenseKey.NoModuleConcurentUsers
        result = "@License_InformatinoAboutUsersNumbers"

      Case TypeCorrectLicenseKey.NoLanguages
        result = "@License_ContainAtleastOneLanguage"

      Case TypeCorrectLicenseKey.WrongAPIKeyOrInstallationId
        result = "@WrongAPIKey"

      Case TypeCorrectLicenseKey.UnableToLoadSQLServerSystemInfo
        result = "@General_UnableToLoadISQLServerInformation"

      Case TypeCorrectLicenseKey.WrongSQLServerEdition
        result = "@General_WrongSQLServerEdition"

      Case Else
        result = String.Empty
    End Select
    Return result
  End Function

  ''' <summary>
  ''' Decides whether a key can still be parsed into a License: Unknown, or any value with the empty
  ''' or corrupted bit set, is refused; everything else, expired or languageless keys included, is
  ''' allowed. E.g. 8 gives True, while 4 Or 8 = 12 gives False.
  ''' </summary>
  Public Shared Function IsPossibleCreateLicense(ByVal typeCorrectLicenseKey As TypeCorrectLicenseKey) As Boolean
    If typeCorrectLicenseKey = License.TypeCorrectLicenseKey.Unknown Then
      Return False
    ElseIf ((typeCorrectLicenseKey And License.TypeCorrectLicenseKey.LicenseKeyIsEmpty) = License.TypeCorrectLicenseKey.LicenseKeyIsEmpty) OrElse
      ((typeCorrectLicenseKey And License.TypeCorrectLicenseKey.LicenseKeyIsCorrupted) = License.TypeCorrectLicenseKey.LicenseKeyIsCorrupted) Then
      Return False
    Else
      Return True
    End If
  End Function

#End Region

#Region "CheckInputLicenseName"
  ''' <summary>
  ''' Validates a plain XML key with a Provider but without SQL Server checks; an empty key is
  ''' answered here without parsing. All three public overloads pass Nothing as targetDBVersion, so
  ''' the APIKey and installationId test runs only from IsCorrectInputedInDBInstallerLicenseKey.
  ''' </summary>
  Public Shared Function IsCorrectLicenseKey(ByVal provider As Model.Provider,
                                             ByVal licenseKey As String,
                                             ByRef errorText As String) As TypeCorrectLicenseKey
    If String.IsNullOrEmpty(licenseKey) Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return TypeCorrectLicenseKey.LicenseKeyIsEmpty
    Else
      Return CheckIsCorrectLicenseKey(licenseKey, errorText, provider, False, Nothing)
    End If
  End Function

  ''' <summary>
  ''' Same validation without a Provider attached to the test licence.
  ''' </summary>
  Public Shared Function IsCorrectLicenseKey(ByVal licenseKey As String,
                                             ByRef errorText As String) As TypeCorrectLicenseKey
    If String.IsNullOrEmpty(licenseKey) Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return TypeCorrectLicenseKey.LicenseKeyIsEmpty
    Else
      Return CheckIsCorrectLicenseKey(licenseKey, errorText, Nothing, False, Nothing)
    End If
  End Function

  ''' <summary>
  ''' The only overload that can ask for SQL Server information; that then needs a provider, and
  ''' without one CheckIsCorrectLicenseKey throws ArgumentNullException inside its own Try and
  ''' reports it as corruption.
  ''' </summary>
  Public Shared Function IsCorrectLicenseKey(ByVal provider As Model.Provider,
                                             ByVal licenseKey As String,
                                             ByRef errorText As String,
                                             ByVal needLoadAndCheckSQLServerSystemInfo As Boolean) As TypeCorrectLicenseKey
    If String.IsNullOrEmpty(licenseKey) Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return TypeCorrectLicenseKey.LicenseKeyIsEmpty
    Else
      Return CheckIsCorrectLicenseKey(licenseKey, errorText, provider, needLoadAndCheckSQLServerSystemInfo, Nothing)
    End If
  End Function

  ''' <summary>
  ''' Validates a key entered while a database is installed or upgraded: decrypts first, then
  ''' validates with targetDBVersion, so target versions from 4.4 upward also need an APIKey and an
  ''' installationId. A decryption problem returns its own flag without further checks.
  ''' </summary>
  Public Shared Function IsCorrectInputedInDBInstallerLicenseKey(ByVal provider As Model.Provider,
                                                                 ByVal licenseKeyEncrypted As String,
                                                                 ByVal targetDBVersion As Version,
                                                                 ByRef errorText As String) As TypeCorrectLicenseKey
    Dim licenseKeyDecrypted As String = String.Empty
    Dim keyType As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    licenseKeyDecrypted = DecryptLicenseKey(provider, licenseKeyEncrypted, errorText, keyType, False)
    ' DecryptLicenseKey writes the flag only on failure, so Unknown here means decryption produced
    ' text.
    If keyType <> TypeCorrectLicenseKey.Unknown Then
      Return keyType
    ElseIf String.IsNullOrEmpty(licenseKeyDecrypted) Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return TypeCorrectLicenseKey.LicenseKeyIsEmpty
    Else
      Return CheckIsCorrectLicenseKey(licenseKeyDecrypted, errorText, provider, False, targetDBVersion)
    End If
  End Function

  ''' <summary>
  ''' Check if license is possible to create
  ''' </summary>
  ''' <param name="licenseKey"></param>
  ''' <param name="errorText"></param>
  ''' <param name="provider"></param>
  ''' <param name="needLoadAndCheckSQLServerSystemInfo"></param>
  ''' <param name="targetDBVersion">
  ''' When we install fresh new database or upgrade database to new version
  ''' targetDBVersion variable contains version of this database
  ''' if variable is Nothing we suppose we work with existing database
  ''' not selected fresh install or upgrade installation mode
  ''' </param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Shared Function CheckIsCorrectLicenseKey(ByVal licenseKey As String,
                                                   ByRef errorText As String,
                                                   ByVal provider As Model.Provider,
                                                   ByVal needLoadAndCheckSQLServerSystemInfo As Boolean,
                                                   ByVal targetDBVersion As Version) As TypeCorrectLicenseKey
    Dim keyType As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    Try
      Dim typeCorrectLicenseKeyDetected As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
      ' Parses the key into a throwaway License used only for the checks below; its own flag goes
      ' to typeCorrectLicenseKeyDetected and is consulted once, for corruption.
      Dim testLicense As License = New License(licenseKey, typeCorrectLicenseKeyDetected, errorText)
      If testLicense Is Nothing Then
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(typeCorrectLicenseKeyDetected)), errorText)
        Return typeCorrectLicenseKeyDetected
      End If
      If provider IsNot Nothing Then testLicense.Provider = provider

      ' SQL Server information is taken from the test licence, then from the shared cache, then
      ' loaded through the provider, and any value found seeds the shared cache.
      If needLoadAndCheckSQLServerSystemInfo Then
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Dim SQLServerSystemInfo As Model.PerfomanceTest.SQLServerSystemInfo
        If testLicense.SQLServerSystemInfo Is Nothing Then
          If CommonSQLServerSystemInfo Is Nothing Then
            SQLServerSystemInfo = GetSQLServerSystemInfo(provider, errorText)
          Else
            SQLServerSystemInfo = CommonSQLServerSystemInfo
          End If
        Else
          SQLServerSystemInfo = testLicense.SQLServerSystemInfo
        End If

        If CommonSQLServerSystemInfo Is Nothing AndAlso (SQLServerSystemInfo IsNot Nothing) Then CommonSQLServerSystemInfo = SQLServerSystemInfo

        ' No information at all ends the check with UnableToLoadSQLServerSystemInfo alone, before
        ' the expiry and module checks.
        If SQLServerSystemInfo Is Nothing Then Return TypeCorrectLicenseKey.UnableToLoadSQLServerSystemInfo

        If testLicense.SQLServerSystemInfo Is Nothing Then testLicense.SQLServerSystemInfo = SQLServerSystemInfo
        ' CheckValidSQLServerSystemInfo returns False only for a Nothing licence; for a licence
        ' under the SQL Express limitation it sets the stored engine edition to Express.
        If Not License.CheckValidSQLServerSystemInfo(testLicense, keyType, errorText) Then
          Return keyType
        End If
      End If

      ' A key the constructor reported as exactly LicenseKeyIsCorrupted stops here, after the SQL
      ' Server step, with the corrupted bit added.
      If typeCorrectLicenseKeyDetected = TypeCorrectLicenseKey.LicenseKeyIsCorrupted Then
        keyType = keyType Or TypeCorrectLicenseKey.LicenseKeyIsCorrupted
        Return keyType
      End If

      ' Only an end date before today is flagged here, so a licence ending today passes this test;
      ' the flag is ORed in and checking continues.
      If testLicense.LicenseExpire < Date.Today Then
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseIsExpired)), errorText)
        keyType = keyType Or TypeCorrectLicenseKey.LicenseIsExpired
      End If

      ' A licence without languages gets NoLanguages; GetDefaultOrFirstLanguage relies on at least
      ' one.
      If testLicense.GetListOfEnumsLanguage Is Nothing OrElse testLicense.GetListOfEnumsLanguage.Count = 0 Then
        License.AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.NoLanguages)), errorText)
        keyType = keyType Or TypeCorrectLicenseKey.NoLanguages
      End If

      ' The concurrent users module is required only of a licence not already flagged as expired,
      ' and its presence is tested without regard to its own expiry.
      If (keyType And TypeCorrectLicenseKey.LicenseIsExpired) <> TypeCorrectLicenseKey.LicenseIsExpired AndAlso
          Not testLicense.HasModule(LicenseType.ConcurrentUsers, False) Then
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.NoModuleConcurentUsers)), errorText)
        keyType = keyType Or TypeCorrectLicenseKey.NoModuleConcurentUsers
      End If

      ' Target versions 4.4 and later need a real APIKey and a positive installationId; e.g. 4.4
      ' and 5.0 are checked, 4.3 is not, and Nothing skips the test.
      If targetDBVersion IsNot Nothing Then
        If (targetDBVersion.Major > 4) OrElse
           (targetDBVersion.Major = 4 AndAlso targetDBVersion.Minor >= 4) Then
          If Not CheckAPIKeyAndInstallationId(testLicense) Then
            AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.WrongAPIKeyOrInstallationId)), errorText)
            keyType = keyType Or TypeCorrectLicenseKey.WrongAPIKeyOrInstallationId
          End If
        End If
      End If

      ' No flag raised means IsCorrect; a result that carries problem flags never includes
      ' IsCorrect.
      If keyType = TypeCorrectLicenseKey.Unknown Then keyType = TypeCorrectLicenseKey.IsCorrect
      Return keyType
    Catch ex As Exception
      ' Any unexpected exception, the ArgumentNullException for a missing provider included, is
      ' reported by its message and the corrupted bit.
      AddDescriptionError(ex.Message, errorText)
      keyType = keyType Or TypeCorrectLicenseKey.LicenseKeyIsCorrupted
      Return keyType
    End Try
  End Function

  ''' <summary>
  ''' Decrypts, then validates through the Provider overload of IsCorrectLicenseKey; a failed
  ''' decryption returns its flag and message without parsing.
  ''' </summary>
  Public Shared Function IsCorrectEncryptedLicenseKey(ByVal provider As Model.Provider,
                                                      ByVal licenseKeyEncrypted As String,
                                                      ByRef errorText As String,
                                                      ByVal needLoadAndCheckSQLServerSystemInfo As Boolean) As TypeCorrectLicenseKey
    Dim licenseKeyDecrypted As String = String.Empty
    Dim keyType As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    licenseKeyDecrypted = DecryptLicenseKey(provider, licenseKeyEncrypted, errorText, keyType, needLoadAndCheckSQLServerSystemInfo)
    If keyType <> TypeCorrectLicenseKey.Unknown Then
      Return keyType
    End If
    Return IsCorrectLicenseKey(provider, licenseKeyDecrypted, errorText, needLoadAndCheckSQLServerSystemInfo)
  End Function

  ''' <summary>
  ''' Returns the decrypted text or String.Empty; the flag is written only for an empty input or an
  ''' empty decryption result, so callers compare it with Unknown.
  ''' </summary>
  Private Shared Function DecryptLicenseKey(ByVal provider As Model.Provider,
                                            ByVal licenseKeyEncrypted As String,
                                            ByRef errorText As String,
                                            ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey,
                                            ByVal needLoadAndCheckSQLServerSystemInfo As Boolean) As String
    If errorText Is Nothing Then errorText = String.Empty
    If String.IsNullOrEmpty(licenseKeyEncrypted) Then
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsEmpty
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return String.Empty
    Else
      Dim licenseKeyDecrypted As String = Installation.DecryptData(licenseKeyEncrypted, String.Empty)
      If String.IsNullOrEmpty(licenseKeyDecrypted) Then
        typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
        Return String.Empty
      Else
        Return licenseKeyDecrypted
      End If
    End If
  End Function

  ''' <summary>
  ''' True only with a licence, a non-empty APIKey and an installationId above 0.
  ''' </summary>
  Private Shared Function CheckAPIKeyAndInstallationId(ByVal TestLicense As License) As Boolean
    If TestLicense Is Nothing Then
      Return False
    ElseIf TestLicense.APIKey = Guid.Empty Then
      Return False
    ElseIf TestLicense.InstallationId <= 0 Then
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Return License instance by licenseKeyEncrypted parameter
  ''' </summary>
  ''' <param name="licenseKeyEncrypted"></param>
  ''' <param name="typeCorrectLicenseKey"></param>
  ''' <param name="errorText"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetLicenseByEncryptedLicenseKey(ByVal licenseKeyEncrypted As String, ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey, ByRef errorText As String) As License
    Return GetLicenseByEncryptedLicenseKey(Nothing, licenseKeyEncrypted, typeCorrectLicenseKey, errorText)
  End Function

  ''' <summary>
  ''' Builds a licence from the encrypted key without caching it: decrypt, validate, then parse
  ''' again into the returned object, since the checked copy is discarded. A provider, when given,
  ''' is used for the check and attached to the result.
  ''' </summary>
  Public Shared Function GetLicenseByEncryptedLicenseKey(ByVal provider As Model.Provider, ByVal licenseKeyEncrypted As String, ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey, ByRef errorText As String) As License
    If errorText Is Nothing Then errorText = String.Empty
    If String.IsNullOrEmpty(licenseKeyEncrypted) Then
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsEmpty
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      Return Nothing
    Else
      Dim licenseKey As String = Installation.DecryptData(licenseKeyEncrypted, String.Empty)
      If String.IsNullOrEmpty(licenseKey) Then
        typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsCorrupted
        AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsCorrupted)), errorText)
        Return Nothing
      Else
        If provider Is Nothing Then
          typeCorrectLicenseKey = IsCorrectLicenseKey(licenseKey, errorText)
        Else
          typeCorrectLicenseKey = IsCorrectLicenseKey(provider, licenseKey, errorText)
        End If
        ' The constructor below can still change typeCorrectLicenseKey, e.g. to LicenseIsExpired
        ' for a licence ending today that passed the check, so callers see the value after
        ' construction.
        If Not IsPossibleCreateLicense(typeCorrectLicenseKey) Then Return Nothing
        Dim result As License = New License(licenseKey, typeCorrectLicenseKey, errorText)
        If (result IsNot Nothing And provider IsNot Nothing) Then result.Provider = provider
        Return result
      End If
    End If
  End Function

  ''' <summary>
  ''' Translates an alias through Label.GetLabel; when the lookup hands the alias back unchanged,
  ''' the known aliases get a built-in English text and any other alias is returned as it is.
  ''' </summary>
  Private Shared Function CheckAndTranslateLabel(ByVal aliasString As String) As String
    If String.IsNullOrEmpty(aliasString) Then
      Return String.Empty
    End If
    Dim result As String = Label.GetLabel(aliasString)
    If aliasString = result Then
      Select Case aliasString
        Case "@License_LicenseIsExpired"
          result = "License is expired."
        Case "@LicenseKey_CorruptOrNotvalid"
          result = "The license key is corrupted or not valid!"
        Case "@License_ErrorLanguages"
          result = "Error reading languages in the module."
        Case "@LicensKey_FieldHasToBefilled"
          result = "The field license key has to be filled in!"
        Case "@License_ContainAtleastOneLanguage"
          result = "The license should contain at least one language."
        Case "@License_InformatinoAboutUsersNumbers"
          result = "The license should contain information about the users numbers."
        Case "@License_InformatinoOnTheAmountOfUsers"
          result = "The license should contain information on the amount of users."
        Case "@General_UnableToLoadISQLServerInformation"
          result = "Unable to load information about SQL server"
        Case "@General_WrongSQLServerEdition"
          result = "Wrong SQL server edition"
        Case "@WrongAPIKey"
          result = "Wrong APIKey or InstallationId in license key"
        Case Else
          result = aliasString
      End Select
    End If
    Return result
  End Function

  ''' <summary>
  ''' Appends a message to errorText on a new line, skipping blank messages and any message already
  ''' contained in the text; e.g. text A plus B gives A, a newline and B, and adding A again leaves
  ''' it unchanged. Existing text is trimmed before the test and the join.
  ''' </summary>
  Private Shared Sub AddDescriptionError(ByVal newDescription As String, ByRef errorText As String)
    If errorText Is Nothing Then errorText = String.Empty
    If String.IsNullOrEmpty(newDescription.Trim) Then Return
    If Not String.IsNullOrEmpty(errorText.Trim) Then

      If Not errorText.Trim.Contains(newDescription) Then
        errorText = errorText.Trim & vbNewLine & newDescription
      End If
    Else
      errorText = newDescription
    End If
  End Sub

#End Region

#Region "CreateInstance"

#Region "GetLicenseFromSettings"

  ''' <summary>
  ''' Shared cache of the licence from the settings, with the flag and error text it was loaded
  ''' with; ClearGetLicense resets only the licence.
  ''' </summary>
  Private Shared _GetLicense As License = Nothing
  Private Shared _TypeCorrectLicenseKey As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
  Private Shared _ErrorText As String = String.Empty
  ''' <summary>
  ''' Where the program keeps the licence that its own check accepted (its common layer sets it);
  ''' GetLicense takes that licence before it reads the one the server holds.
  ''' </summary>
  Public Shared AcceptedLicense As Func(Of License)

  ''' <summary>
  ''' Serves the cached licence, loading it first through AcceptedLicense and, if that gives
  ''' nothing, from the encrypted key in the EncriptedLicense setting. Loading from the setting
  ''' needs a provider and throws ArgumentNullException without one; a key that does not pass is not
  ''' cached, so the next call reads the setting again.
  ''' </summary>
  Public Shared Function GetLicense(ByVal provider As Model.Provider, ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey, ByRef errorText As String) As License
    Dim fromCache As Boolean = False
    If _GetLicense Is Nothing AndAlso AcceptedLicense IsNot Nothing Then
      _GetLicense = AcceptedLicense()
      ' A licence from AcceptedLicense is taken as correct without running the key checks, and the
      ' stored error text is left as it was.
      If _GetLicense IsNot Nothing Then _TypeCorrectLicenseKey = TypeCorrectLicenseKey.IsCorrect
    End If
    If _GetLicense Is Nothing Then
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
      Dim settingValue As Setting.Value = Setting.Value.GetValueNew(provider, Setting.SettingEnum.EncriptedLicense)
      If settingValue Is Nothing Then Throw New ArgumentNullException(NameOf(settingValue))
      ' The key is read as the UserSetting value of the string setting.
      Dim encriptedLicenseKey As String = CType(settingValue, Setting.StringValue)(Setting.TypeSetting.UserSetting)
      Dim licenseTemp As License = GetLicense(provider, encriptedLicenseKey, typeCorrectLicenseKey, errorText)
      ' fromCache True marks a fresh load, whose call above has already filled the caller's flag
      ' and error text, so they are not overwritten below.
      fromCache = True
      If licenseTemp Is Nothing Then Return Nothing
      licenseTemp.Provider = provider
      _GetLicense = licenseTemp
      _TypeCorrectLicenseKey = typeCorrectLicenseKey
      _ErrorText = errorText
    End If
    ' When the licence came from the cache, the stored flag and error text are handed back
    ' instead.
    If Not fromCache Then
      typeCorrectLicenseKey = _TypeCorrectLicenseKey
      errorText = _ErrorText
    End If
    Return _GetLicense
  End Function

  ''' <summary>
  ''' The licence from the settings, as the overload with the check results gives it; the
  ''' results of the key check are not handed back (Nothing when the key does not pass).
  ''' </summary>
  Public Shared Function GetLicense(ByVal provider As Model.Provider) As License
    Dim typeCorrectLicenseKey As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    Dim errorText As String = String.Empty
    Return GetLicense(provider, typeCorrectLicenseKey, errorText)
  End Function

  ''' <summary>
  ''' Drops the cached licence so the next GetLicense loads again, starting with AcceptedLicense;
  ''' the stored flag and text stay until a later load writes them.
  ''' </summary>
  Public Shared Sub ClearGetLicense()
    _GetLicense = Nothing
  End Sub

#End Region

  ''' <summary>
  ''' Validates through the Provider overload, which runs no SQL Server checks, and parses a fresh
  ''' licence only when IsPossibleCreateLicense allows it; no Provider is attached to the result
  ''' here.
  ''' </summary>
  Public Shared Function GetLicense(ByVal provider As Model.Provider, ByVal licenseKey As String, ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey, ByRef errorText As String) As License
    typeCorrectLicenseKey = IsCorrectLicenseKey(provider, licenseKey, errorText)
    If Not IsPossibleCreateLicense(typeCorrectLicenseKey) Then Return Nothing
    Return New License(licenseKey, typeCorrectLicenseKey, errorText)
  End Function

  ''' <summary>
  ''' Like the overload above, and then, when asked and the new licence falls under the SQL Express
  ''' limitation, attaches the provider and server information and marks the edition as Express.
  ''' </summary>
  Public Shared Function GetLicense(ByVal provider As Model.Provider, ByVal licenseKey As String, ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey, ByRef errorText As String, ByVal needLoadAndCheckSQLServerSystemInfo As Boolean) As License
    typeCorrectLicenseKey = IsCorrectLicenseKey(provider, licenseKey, errorText)
    If Not IsPossibleCreateLicense(typeCorrectLicenseKey) Then Return Nothing
    Dim newLicense As License = New License(licenseKey, typeCorrectLicenseKey, errorText)
    If newLicense Is Nothing Then Return newLicense

    ' NeedLimitationForSQLExpress is asked about the new licence before any server information is
    ' attached to it.
    If needLoadAndCheckSQLServerSystemInfo AndAlso Model.PerfomanceTest.SQLServerSystemInfo.NeedLimitationForSQLExpress(newLicense) Then
      If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
      Dim SQLServerSystemInfo As Model.PerfomanceTest.SQLServerSystemInfo = Nothing

      If CommonSQLServerSystemInfo IsNot Nothing Then
        SQLServerSystemInfo = CommonSQLServerSystemInfo
      Else
        Try
          SQLServerSystemInfo = GetSQLServerSystemInfo(provider, errorText)
        Catch
        End Try

        If SQLServerSystemInfo IsNot Nothing And CommonSQLServerSystemInfo Is Nothing Then CommonSQLServerSystemInfo = SQLServerSystemInfo
      End If
      ' Exceptions while loading are swallowed above, and without information the licence is still
      ' returned, with the flag forced to IsCorrect.
      If (SQLServerSystemInfo Is Nothing) Then
        typeCorrectLicenseKey = TypeCorrectLicenseKey.IsCorrect
        Return newLicense
      End If

      newLicense.Provider = provider
      newLicense.SQLServerSystemInfo = SQLServerSystemInfo

      ' Only a Nothing licence fails this check, so here the edition is set and the licence is
      ' returned.
      If Not CheckValidSQLServerSystemInfo(newLicense, typeCorrectLicenseKey, errorText) Then
        Return Nothing
      End If
    End If

    Return newLicense
  End Function

  ''' <summary>
  ''' Prefers the shared cache, otherwise asks SQLServerSystemInfo.GetCurrentServerInfo through the
  ''' provider; a Nothing result adds the unable-to-load message without throwing, and a value found
  ''' seeds the cache.
  ''' </summary>
  Private Shared Function GetSQLServerSystemInfo(ByVal provider As Model.Provider, ByRef errorText As String) As Model.PerfomanceTest.SQLServerSystemInfo
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Dim ssi As Model.PerfomanceTest.SQLServerSystemInfo

    If CommonSQLServerSystemInfo IsNot Nothing Then
      ssi = CommonSQLServerSystemInfo
    Else
      ssi = Model.PerfomanceTest.SQLServerSystemInfo.GetCurrentServerInfo(provider)
    End If

    If ssi Is Nothing Then AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.UnableToLoadSQLServerSystemInfo)), errorText)
    If (CommonSQLServerSystemInfo Is Nothing) AndAlso (ssi IsNot Nothing) Then
      CommonSQLServerSystemInfo = ssi
    End If
    Return ssi
  End Function

  ''' <summary>
  ''' Returns False only for a Nothing licence, flagged as an empty key.
  ''' </summary>
  Private Shared Function CheckValidSQLServerSystemInfo(ByVal license As License,
                                                        ByRef typeCorrectLicenseKey As TypeCorrectLicenseKey,
                                                        ByRef errorText As String) As Boolean
    If license Is Nothing Then
      AddDescriptionError(CheckAndTranslateLabel(GetAliasByTypeCorrectLicenseKey(TypeCorrectLicenseKey.LicenseKeyIsEmpty)), errorText)
      typeCorrectLicenseKey = TypeCorrectLicenseKey.LicenseKeyIsEmpty
      Return False
    End If

    ' For a licence under the SQL Express limitation that has server information, EngineEditionId
    ' is overwritten with Express, so later readers of the licence's server information see
    ' Express whatever the server reported.
    If (Model.PerfomanceTest.SQLServerSystemInfo.NeedLimitationForSQLExpress(license)) AndAlso Not (license.SQLServerSystemInfo Is Nothing) Then
      license.SQLServerSystemInfo.EngineEditionId = Enums.MSSqlServerEngineEdition.Express
    End If
    Return True
  End Function

#End Region

  ''' <summary>
  ''' Reads the customer name from the cached licence; a Nothing provider, no licence or an empty
  ''' name all give String.Empty.
  ''' </summary>
  Public Shared Function GetCustomerName(ByVal provider As Model.Provider) As String
    If provider Is Nothing Then Return String.Empty
    Dim keyType As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    Dim errorText As String = String.Empty
    Dim currentLicense As License = License.GetLicense(provider, keyType, errorText)
    If currentLicense Is Nothing OrElse String.IsNullOrEmpty(currentLicense.CustomerName) Then Return String.Empty
    Return currentLicense.CustomerName
  End Function

  ''' <summary>
  ''' Customer name cut to MAX_LENGTH_CUSTOMER_NAME with an ellipsis through
  ''' Functions.String.CutLongText; names of 40 characters or fewer come back unchanged.
  ''' </summary>
  Public Shared Function GetShortCustomerName(ByVal provider As Model.Provider) As String
    If provider Is Nothing Then Return String.Empty
    Dim result As String = GetCustomerName(provider)
    If result Is Nothing Then Return String.Empty
    '   Остаемся в рамках 40 символов на наш взгляд необходимых для того чтобы оставаться в рамка видимости пользователя на крупных разрешениях монитора пользователя
    If result.Length > MAX_LENGTH_CUSTOMER_NAME Then
      result = Functions.String.CutLongText(result, MAX_LENGTH_CUSTOMER_NAME, "...")
    End If
    Return result
  End Function

  ''' <summary>
  ''' Same pattern as GetCustomerName, for the dataBase attribute.
  ''' </summary>
  Public Shared Function GetDataBaseName(ByVal provider As Model.Provider) As String
    If provider Is Nothing Then Return String.Empty
    Dim keyType As TypeCorrectLicenseKey = TypeCorrectLicenseKey.Unknown
    Dim errorText As String = String.Empty
    Dim currentLicense As License = License.GetLicense(provider, keyType, errorText)
    If currentLicense Is Nothing OrElse String.IsNullOrEmpty(currentLicense.DataBaseName) Then Return String.Empty
    Return currentLicense.DataBaseName
  End Function

  ''' <summary>
  ''' Delegates to provider.License; unlike the readers above, a Nothing provider throws.
  ''' </summary>
  Public Shared Function LoadEncriptedLicense(ByVal provider As Model.Provider) As String
    If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
    Return provider.License.LoadEncriptedLicense
  End Function

#Region "CloudSolution"

  ''' <summary>
  ''' Reflection on the enum member's field: GetField by the member's name finds its declared
  ''' attributes. A numeric value without a member turns into a name of digits, so GetField returns
  ''' Nothing and the answer is False.
  ''' </summary>
  Public Shared Function HasAttribute(Of T)(ByVal typeOfLicense As LicenseType) As Boolean
    Dim fieldInfo As System.Reflection.FieldInfo = typeOfLicense.GetType.GetField(typeOfLicense.ToString)
    If fieldInfo Is Nothing Then Return False
    Dim Attributes() As Object = fieldInfo.GetCustomAttributes(GetType(T), True)
    If Attributes Is Nothing OrElse Attributes.Length <= 0 Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Returns the first attribute of type T, but only for SortWeightAttribute,
  ''' HideLicenseTypeAttribute and IsHiddenInCloudModeAttribute, matched by the simple type name;
  ''' any other T gives Nothing even when the member carries it.
  ''' </summary>
  Public Shared Function GetAttribute(Of T)(ByVal typeOfLicense As LicenseType) As Attribute
    Dim fieldInfo As System.Reflection.FieldInfo = typeOfLicense.GetType.GetField(typeOfLicense.ToString)
    If fieldInfo Is Nothing Then Return Nothing
    Dim Attributes() As Object = fieldInfo.GetCustomAttributes(GetType(T), True)
    If Attributes Is Nothing OrElse Attributes.Length <= 0 Then Return Nothing
    Select Case GetType(T).Name
      Case "SortWeightAttribute"
        Return TryCast(Attributes(0), SortWeightAttribute)
      Case "HideLicenseTypeAttribute"
        Return TryCast(Attributes(0), HideLicenseTypeAttribute)
      Case "IsHiddenInCloudModeAttribute"
        Return TryCast(Attributes(0), IsHiddenInCloudModeAttribute)
    End Select
    Return Nothing
  End Function

  Public Shared Function IsHideLicenseType(ByVal typeOfLicense As LicenseType) As Boolean
    Return HasAttribute(Of HideLicenseTypeAttribute)(typeOfLicense)
  End Function

  Public Shared Function IsHiddenInCloudMode(ByVal typeOfLicense As LicenseType) As Boolean
    Return HasAttribute(Of IsHiddenInCloudModeAttribute)(typeOfLicense)
  End Function

  ''' <summary>
  ''' A type without SortWeightAttribute weighs 0, so it sorts together with any type whose weight
  ''' is 0.
  ''' </summary>
  Public Shared Function GetSortWeightLicenseType(ByVal typeOfLicense As LicenseType) As Integer
    Dim weightAttribute As SortWeightAttribute = TryCast(GetAttribute(Of SortWeightAttribute)(typeOfLicense), SortWeightAttribute)
    If weightAttribute Is Nothing Then Return 0
    Return weightAttribute.SortWeight
  End Function

  ''' <summary>
  ''' Comparison for sorting by weight; equal weights compare as 0, so their order is left to the
  ''' sort.
  ''' </summary>
  Public Shared Function SortLicenseTypeBySortWeight(ByVal x As LicenseType, ByVal y As LicenseType) As Integer
    Dim xSortWeight As Integer = GetSortWeightLicenseType(x)
    Dim ySortWeight As Integer = GetSortWeightLicenseType(y)
    Return xSortWeight.CompareTo(ySortWeight)
  End Function

  ''' <summary>
  ''' Integer form for module ids: two defined values compare by weight, two undefined values by
  ''' number, and an undefined value sorts before a defined one; e.g. an undefined id against
  ''' ConcurrentUsers gives -1.
  ''' </summary>
  Public Shared Function SortLicenseTypeBySortWeight(ByVal x As Integer, ByVal y As Integer) As Integer
    If System.Enum.IsDefined(GetType(LicenseType), x) AndAlso System.Enum.IsDefined(GetType(LicenseType), y) Then
      Return SortLicenseTypeBySortWeight(CType(x, LicenseType), CType(y, LicenseType))
    End If
    If Not System.Enum.IsDefined(GetType(LicenseType), x) AndAlso Not System.Enum.IsDefined(GetType(LicenseType), y) Then
      Return x.CompareTo(y)
    ElseIf Not System.Enum.IsDefined(GetType(LicenseType), x) AndAlso System.Enum.IsDefined(GetType(LicenseType), y) Then
      Return -1
    ElseIf System.Enum.IsDefined(GetType(LicenseType), x) AndAlso Not System.Enum.IsDefined(GetType(LicenseType), y) Then
      Return 1
    End If
  End Function

#End Region

  ''' <summary>
  ''' Does nothing for a Nothing provider; otherwise provider.License performs the reload.
  ''' </summary>
  Public Shared Sub ReloadLicense(ByVal provider As Model.Provider)
    If provider Is Nothing Then Return
    provider.License.ReloadLicense()
  End Sub

  ''' <summary>
  ''' Throws for a Nothing provider, otherwise returns, as text, what provider.License reports for
  ''' the given guid.
  ''' </summary>
  Public Shared Function GetCountOtherActiveUsers(ByVal provider As Model.Provider, ByVal guid As String) As String
    If provider Is Nothing Then Throw New ArgumentNullException("provider")
    Return provider.License.GetCountOtherActiveUsers(guid)
  End Function

  ''' <summary>
  ''' Checks the ConcurrentUsers count against the SQL Express cap; no licence or no users module
  ''' gives allowedCount 0 and False.
  ''' </summary>
  Public Shared Function SQLExpressCheckLicenseForCountUsers(ByVal license As License, ByRef allowedCount As Integer) As Boolean
    If license Is Nothing Then
      allowedCount = 0
      Return False
    End If

    Dim usersModule As LicenseModule = license.GetLicenseModule(LicenseType.ConcurrentUsers)
    If usersModule Is Nothing Then
      allowedCount = 0
      Return False
    End If

    ' Only Count is read, not CountWithExpire. E.g. Count 50 under the limitation gives
    ' allowedCount 30 and False, while without the limitation it gives 50 and True.
    Dim factCount As Integer = usersModule.Count
    If Model.PerfomanceTest.SQLServerSystemInfo.NeedLimitationForSQLExpress(license) AndAlso factCount > SQL_EXPRESS_MAX_COUNT_USERS Then
      allowedCount = SQL_EXPRESS_MAX_COUNT_USERS
      Return False
    Else
      allowedCount = factCount
      Return True
    End If
  End Function

  ''' <summary>
  ''' Applies the cap by count and name, without testing the SQL Server edition: up to 30 users pass
  ''' unchanged, and above 30 allowedCount becomes 30 and the result is False unless customerName
  ''' begins with ALDEVIA_LICENSE_PART_NAME.
  ''' </summary>
  Public Shared Function SQLExpressCheckLicenseForCountUsers(ByVal customerName As String, ByVal factCount As Integer, ByRef allowedCount As Integer) As Boolean
    If factCount <= SQL_EXPRESS_MAX_COUNT_USERS Then
      allowedCount = factCount
      Return True
    ElseIf factCount > SQL_EXPRESS_MAX_COUNT_USERS Then
      ' E.g. 50 users give 30 and False, or 50 and True for a matching name; StartsWith here
      ' compares with the current culture's rules.
      allowedCount = SQL_EXPRESS_MAX_COUNT_USERS
      'Для этой инсталляции допускаем любое количество пользователей
      If Not String.IsNullOrEmpty(customerName) AndAlso customerName.StartsWith(ALDEVIA_LICENSE_PART_NAME) Then
        allowedCount = factCount
        Return True
      Else
        Return False
      End If
    End If
  End Function

End Class
End Namespace
