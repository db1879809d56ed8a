' Exposes the web-service implementations of the sub-providers that the base Provider declares,
' with one overriding read-only property per area such as settings, localization labels, logs,
' folders, address book data, workflow, mail lists, e-mail and copy/cut/paste. An implemented
' getter follows one pattern. On its first read it constructs the matching implementation, passing
' this Provider instance (Me) to the constructor. It then stores that object in an
' underscore-prefixed field and returns the stored object on later reads. Nothing is built until a
' caller first reads a property, so only the areas actually used are created, and callers reach
' these objects through the base type without naming the web-service classes.
Imports GartaNia.Fundamentals.Model.Providers.MailList
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Model.Exceptions
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.Annotation
Imports GartaNia.Fundamentals.Model.Providers.Check
Imports GartaNia.Fundamentals.Model.Providers.Designer
Imports GartaNia.Fundamentals.Model.Providers.DocumentsAndFiles
Imports GartaNia.Fundamentals.Model.Providers.ExternalPublish
Imports GartaNia.Fundamentals.Model.Providers.Icon
Imports GartaNia.Fundamentals.Model.Providers.Localization
Imports GartaNia.Fundamentals.Model.Providers.Log
Imports GartaNia.Fundamentals.Model.Providers.LookupTables
Imports GartaNia.Fundamentals.Model.Providers.Menu
Imports GartaNia.Fundamentals.Model.Providers.MetaForms
Imports GartaNia.Fundamentals.Model.Providers.OU
Imports GartaNia.Fundamentals.Model.Providers.Security
Imports GartaNia.Fundamentals.Model.Providers.Setting
Imports GartaNia.Fundamentals.Model.Providers.Shortcut
Imports GartaNia.Fundamentals.Model.Providers.WebService.Webservice
Imports wsd = GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService

    Partial Public NotInheritable Class Provider
        Inherits GartaNia.Fundamentals.Model.Provider

#Region " Properties "

        ''' <summary>
        ''' Provides access to the the user preferences.
        ''' This information is used in several parts of the system.
        ''' Therefore it is simplyer to address the user preferences from this source.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property UserPreferences As Providers.Preferences.UserPreferences
            Get
                ' While _UserPreferences is Nothing, the getter builds a UserPreferences around
                ' this provider (Me) and keeps it; after that the test fails and construction is
                ' skipped. Example: three reads in a row cost one constructor call, and all three
                ' callers get the same reference, so anything the object holds is shared among
                ' them.
                If _UserPreferences Is Nothing Then _UserPreferences = New UserPreferences(Me)
                ' Both paths reach this line with the field set: either it already held an object
                ' or the previous line just assigned one. If the constructor throws instead, the
                ' exception leaves the getter before this line and the field stays Nothing, so the
                ' next read tries construction again.
                Return _UserPreferences
            End Get
        End Property

        ''' <summary>
        ''' Callers receive this object typed as Providers.Setting.Value, the type the base Provider
        ''' declares for this member; the New expression in the getter settles which class stands
        ''' behind it.
        ''' </summary>
        Public Overrides ReadOnly Property Setting As Providers.Setting.Value
            Get
                ' Uses the same first-read construction as UserPreferences: the setting object is
                ' created once with Me and reused, so repeated setting lookups through this
                ' property go to one object.
                If _Setting Is Nothing Then _Setting = New Setting(Me)
                Return _Setting
            End Get
        End Property

        Public Overrides ReadOnly Property SettingLog As Providers.Setting.SettingLog
            Get
                ' The setting log is a separate object from Setting. Reading SettingLog does not
                ' create Setting, and reading Setting does not create SettingLog, because each
                ' getter only tests and fills its own field.
                If _SettingLog Is Nothing Then _SettingLog = New SettingLog(Me)
                Return _SettingLog
            End Get
        End Property

        Public Overrides ReadOnly Property HotKey As Providers.HotKey
            Get
                ' HotKey is created on demand, so until some caller reads this property no HotKey
                ' object exists for this provider.
                If _HotKey Is Nothing Then _HotKey = New HotKey(Me)
                Return _HotKey
            End Get
        End Property

        Public Overrides ReadOnly Property Test As Providers.Test
            Get
                If _Test Is Nothing Then _Test = New Test(Me)
                Return _Test
            End Get
        End Property

        ''' <summary>
        ''' Localization is split over four members (Label, LabelItem, CustomLabelItem and
        ''' CustomLabelItemChangeLog), each with its own cached object, so code that only needs
        ''' label items does not pay for building the others.
        ''' </summary>
        Public Overrides ReadOnly Property Label As Providers.Localization.Label
            Get
                ' The constructor receives Me, which gives the label object a reference to this
                ' particular web-service provider and not to some other Provider instance.
                If _Label Is Nothing Then _Label = New Label(Me)
                Return _Label
            End Get
        End Property

        Public Overrides ReadOnly Property LabelItem As Providers.Localization.LabelItem
            Get
                If _LabelItem Is Nothing Then _LabelItem = New LabelItem(Me)
                Return _LabelItem
            End Get
        End Property

        Public Overrides ReadOnly Property CustomLabelItem As Providers.Localization.CustomLabelItem
            Get
                ' Custom label items are cached apart from the plain LabelItem object above, so
                ' the two can be created and used independently.
                If _CustomLabelItem Is Nothing Then _CustomLabelItem = New CustomLabelItem(Me)
                Return _CustomLabelItem
            End Get
        End Property

        Public Overrides ReadOnly Property CustomLabelItemChangeLog As Providers.Localization.CustomLabelItemChangeLog
            Get
                ' The change log for custom label items is its own object; reading CustomLabelItem
                ' does not create it.
                If _CustomLabelItemChangeLog Is Nothing Then _CustomLabelItemChangeLog = New CustomLabelItemChangeLog(Me)
                Return _CustomLabelItemChangeLog
            End Get
        End Property

        Public Overrides ReadOnly Property Check As Providers.Check.Check
            Get
                If _Check Is Nothing Then _Check = New Check(Me)
                Return _Check
            End Get
        End Property

        Public Overrides ReadOnly Property NotificationEmailSentDates As Providers.NotificationEmailSentDates
            Get
                If _NotificationEmailSentDates Is Nothing Then _NotificationEmailSentDates = New NotificationEmailSentDates(Me)
                Return _NotificationEmailSentDates
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentExtension As Providers.DocumentExtension
            Get
                If _DocumentExtension Is Nothing Then _DocumentExtension = New DocumentExtension(Me)
                Return _DocumentExtension
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentFormat As Providers.DocumentFormat
            Get
                If _DocumentFormat Is Nothing Then _DocumentFormat = New DocumentFormat(Me)
                Return _DocumentFormat
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentFormatExtension As Providers.DocumentFormatExtension
            Get
                If _DocumentFormatExtension Is Nothing Then _DocumentFormatExtension = New DocumentFormatExtension(Me)
                Return _DocumentFormatExtension
            End Get
        End Property

        Public Overrides ReadOnly Property NumberSeries As Providers.NumberSeries
            Get
                ' NumberSeries and NumberSeriesYear are cached independently; reading one leaves
                ' the other's field untouched.
                If _NumberSeries Is Nothing Then _NumberSeries = New NumberSeries(Me)
                Return _NumberSeries
            End Get
        End Property

        Public Overrides ReadOnly Property NumberSeriesYear As Providers.NumberSeriesYear
            Get
                If _NumberSeriesYear Is Nothing Then _NumberSeriesYear = New NumberSeriesYear(Me)
                Return _NumberSeriesYear
            End Get
        End Property

        Public Overrides ReadOnly Property GartaniaTracking As Providers.GartaniaTracking
            Get
                If _GartaniaTracking Is Nothing Then _GartaniaTracking = New GartaniaTracking(Me)
                Return _GartaniaTracking
            End Get
        End Property

        Public Overrides ReadOnly Property EventEntry As Providers.EventEntry
            Get
                ' EventEntry is created on its first read and then shared by every later caller of
                ' this property on this provider.
                If _EventEntry Is Nothing Then _EventEntry = New EventEntry(Me)
                Return _EventEntry
            End Get
        End Property

        Public Overrides ReadOnly Property ServiceStatus As Providers.ServiceStatus
            Get
                If _ServiceStatus Is Nothing Then _ServiceStatus = New ServiceStatus(Me)
                Return _ServiceStatus
            End Get
        End Property

        Public Overrides ReadOnly Property Service As Providers.Service
            Get
                ' Service and ServiceStatus keep separate fields, so obtaining the status object
                ' does not build the service object.
                If _Service Is Nothing Then _Service = New Service(Me)
                Return _Service
            End Get
        End Property

        Public Overrides ReadOnly Property Diagnostics As Providers.Diagnostics
            Get
                If _Diagnostics Is Nothing Then _Diagnostics = New Diagnostics(Me)
                Return _Diagnostics
            End Get
        End Property

        Public Overrides ReadOnly Property FileTypeFolder As Providers.FileTypeFolder
            Get
                If _FileTypeFolder Is Nothing Then _FileTypeFolder = New FileTypeFolder(Me)
                Return _FileTypeFolder
            End Get
        End Property

        Public Overrides ReadOnly Property FileTypeTemplateDocument As Providers.FileTypeTemplateDocument
            Get
                If _FileTypeTemplateDocument Is Nothing Then _FileTypeTemplateDocument = New FileTypeTemplateDocument(Me)
                Return _FileTypeTemplateDocument
            End Get
        End Property

        Public Overrides ReadOnly Property Instance As Providers.Instance
            Get
                ' Instance returns a new Instance object built with Me and then cached. It is a
                ' sub-provider of this Provider, not a reference to the Provider itself.
                If _Instance Is Nothing Then _Instance = New Instance(Me)
                Return _Instance
            End Get
        End Property

        Public Overrides ReadOnly Property EncryptContract As Providers.EncryptContract
            Get
                If _EncryptContract Is Nothing Then _EncryptContract = New EncryptContract(Me)
                Return _EncryptContract
            End Get
        End Property

        Public Overrides ReadOnly Property View As Providers.View
            Get
                If _View Is Nothing Then _View = New View(Me)
                Return _View
            End Get
        End Property

        Public Overrides ReadOnly Property ViewStatus As Providers.ViewStatus
            Get
                If _ViewStatus Is Nothing Then _ViewStatus = New ViewStatus(Me)
                Return _ViewStatus
            End Get
        End Property

        Public Overrides ReadOnly Property ArchiveFolder As Providers.ArchiveFolder
            Get
                ' The folder members (archive, notification, document flow, automatic discarding
                ' and template archive) each keep their own object, so the folder kinds share no
                ' state through this class.
                If _ArchiveFolder Is Nothing Then _ArchiveFolder = New ArchiveFolder(Me)
                Return _ArchiveFolder
            End Get
        End Property

        Public Overrides ReadOnly Property NotificationFolder As Providers.NotificationFolder
            Get
                If _NotificationFolder Is Nothing Then _NotificationFolder = New NotificationFolder(Me)
                Return _NotificationFolder
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentFlowFolder As Providers.DocumentFlowFolder
            Get
                If _DocumentFlowFolder Is Nothing Then _DocumentFlowFolder = New DocumentFlowFolder(Me)
                Return _DocumentFlowFolder
            End Get
        End Property

        Public Overrides ReadOnly Property AutomaticDiscardingArchiveFolder As Providers.AutomaticDiscardingArchiveFolder
            Get
                If _AutomaticDiscardingArchiveFolder Is Nothing Then _AutomaticDiscardingArchiveFolder = New AutomaticDiscardingArchiveFolder(Me)
                Return _AutomaticDiscardingArchiveFolder
            End Get
        End Property

        Public Overrides ReadOnly Property TemplateArchiveFolder As Providers.TemplateArchiveFolder
            Get
                If _TemplateArchiveFolder Is Nothing Then _TemplateArchiveFolder = New TemplateArchiveFolder(Me)
                Return _TemplateArchiveFolder
            End Get
        End Property

        Public Overrides ReadOnly Property ContactType As Providers.AddressBook.ContactType
            Get
                ' Address book members such as ContactType and ContactPosition are built one at a
                ' time, on the first read of each.
                If _ContactType Is Nothing Then _ContactType = New ContactType(Me)
                Return _ContactType
            End Get
        End Property

        Public Overrides ReadOnly Property ContactPosition As Providers.AddressBook.ContactPosition
            Get
                If _ContactPosition Is Nothing Then _ContactPosition = New ContactPosition(Me)
                Return _ContactPosition
            End Get
        End Property

        Public Overrides ReadOnly Property LogEntry As Providers.Log.LogEntry
            Get
                ' LogEntry is constructed with a bare name, while LogMerge, LogException,
                ' ModificationLog and OfflineModificationLog below use the Webservice qualifier;
                ' otherwise the log getters share the same create-once pattern.
                If _LogEntry Is Nothing Then _LogEntry = New LogEntry(Me)
                Return _LogEntry
            End Get
        End Property

        Public Overrides ReadOnly Property LogMerge As Providers.Log.LogMerge
            Get
                ' The Webservice qualifier pins the class to the web-service namespace. Because
                ' both Providers.Log and WebService.Webservice are imported, a bare LogMerge would
                ' match a type in each, and Visual Basic would reject it as ambiguous.
                If _LogMerge Is Nothing Then _LogMerge = New Webservice.LogMerge(Me)
                Return _LogMerge
            End Get
        End Property

        Public Overrides ReadOnly Property LogException As Providers.Log.LogException
            Get
                ' Qualified for the same reason as LogMerge: Providers.Log.LogException is also in
                ' scope through the Imports.
                If _LogException Is Nothing Then _LogException = New Webservice.LogException(Me)
                Return _LogException
            End Get
        End Property

        Public Overrides ReadOnly Property PermissionLogEntry As Providers.Log.PermissionLogEntry
            Get
                ' The permission log entry object is cached apart from LogEntry, so the two log
                ' kinds are created independently.
                If _PermissionLogEntry Is Nothing Then _PermissionLogEntry = New PermissionLogEntry(Me)
                Return _PermissionLogEntry
            End Get
        End Property

        Public Overrides ReadOnly Property ModificationLog As Providers.Log.ModificationLog
            Get
                ' ModificationLog and OfflineModificationLog are separate cached objects; reading
                ' one does not build the other.
                If _ModificationLog Is Nothing Then _ModificationLog = New Webservice.ModificationLog(Me)
                Return _ModificationLog
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineModificationLog As Providers.Log.OfflineModificationLog
            Get
                ' Same qualifier reasoning as ModificationLog: the returned type lives in
                ' Providers.Log, so the created class is named through Webservice.
                If _OfflineModificationLog Is Nothing Then _OfflineModificationLog = New Webservice.OfflineModificationLog(Me)
                Return _OfflineModificationLog
            End Get
        End Property

        Public Overrides ReadOnly Property OUFolder As Providers.OUFolder
            Get
                If _OUFolder Is Nothing Then _OUFolder = New OUFolder(Me)
                Return _OUFolder
            End Get
        End Property

        Public Overrides ReadOnly Property Note As Providers.Note
            Get
                If _Note Is Nothing Then _Note = New Note(Me)
                Return _Note
            End Get
        End Property

        Public Overrides ReadOnly Property NoteType As Providers.NoteType
            Get
                If _NoteType Is Nothing Then _NoteType = New NoteType(Me)
                Return _NoteType
            End Get
        End Property

        Public Overrides ReadOnly Property OutlookAppointment As Providers.OutlookAppointment
            Get
                If _OutlookAppointment Is Nothing Then _OutlookAppointment = New OutlookAppointment(Me)
                Return _OutlookAppointment
            End Get
        End Property

        Public Overrides ReadOnly Property RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
            Get
                ' The wsd alias names the web-service namespace outright. The class created is
                ' WebService.RecycleBin.QueueEntry, and callers see it as the
                ' Providers.RecycleBin.QueueEntry type it is returned as.
                If _RecycleBinQueueEntry Is Nothing Then _RecycleBinQueueEntry = New wsd.RecycleBin.QueueEntry(Me)
                Return _RecycleBinQueueEntry
            End Get
        End Property

        Public Overrides ReadOnly Property ConversationV2 As Providers.ConversationV2.Conversation
            Get
                ' Uses the alias the same way as the recycle bin queue:
                ' wsd.ConversationV2.Conversation is the class created, while callers see
                ' Providers.ConversationV2.Conversation.
                If _ConversationV2 Is Nothing Then _ConversationV2 = New wsd.ConversationV2.Conversation(Me)
                Return _ConversationV2
            End Get
        End Property

        Public Overrides ReadOnly Property MapOverlay As Providers.MapOverlay
            Get
                If _MapOverlay Is Nothing Then _MapOverlay = New MapOverlay(Me)
                Return _MapOverlay
            End Get
        End Property

        Public Overrides ReadOnly Property Customer As Providers.Customer
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property Installation As Providers.Installation
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property License As Providers.License
            Get
                ' License is built from Webservice.License, named in full so that the created
                ' class is the web-service one and not the Providers.License type it is returned
                ' as; it is then cached like the other members.
                If _License Is Nothing Then _License = New Webservice.License(Me)
                Return _License
            End Get
        End Property

        Public Overrides ReadOnly Property LicenseModule As Providers.LicenseModule
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property LicenseLanguage As Providers.LicenseLanguage
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property [Module] As Providers.[Module]
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property WebServer As Providers.WebServer
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property Consultant As Providers.Consultant
            Get
                Throw New NotImplementedException("Consultant")
            End Get
        End Property

        Public Overrides ReadOnly Property AdsMessage As Providers.AdsMessage
            Get
                Throw New NotImplementedException("AdsMessage")
            End Get
        End Property

        Public Overrides ReadOnly Property Survey As Providers.Survey
            Get
                ' Survey follows the create-once pattern: the first read builds it with Me, and
                ' later reads return that object.
                If _Survey Is Nothing Then _Survey = New Survey(Me)
                Return _Survey
            End Get
        End Property

        Public Overrides ReadOnly Property TemporaryLicense As Providers.TemporaryLicense
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property TestResultItem As Providers.TestResultItem
            Get
                Throw New NotImplementedException("TestResultItem")
            End Get
        End Property

        Public Overrides ReadOnly Property EnvironmentStatisticsItem As Providers.EnvironmentStatisticsItem
            Get
                Throw New NotImplementedException("EnvironmentStatisticsItem")
            End Get
        End Property

        Public Overrides ReadOnly Property LogExceptionItem As Providers.LogExceptionItem
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property Price As Providers.Price
            Get
                Throw New NotImplementedException("Price")
            End Get
        End Property

        Public Overrides ReadOnly Property UpgradeTimeSlot As Providers.UpgradeTimeSlot
            Get
                Throw New NotImplementedException("UpgradeTimeSlot")
            End Get
        End Property

        Public Overrides ReadOnly Property CustomerUpgrade As Providers.CustomerUpgrade
            Get
                Throw New NotImplementedException("CustomerUpgrade")
            End Get
        End Property

        Public Overrides ReadOnly Property LicenseManager_Country As Providers.LicenseManager.Country
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property Version As Providers.Version
            Get
                Throw New NotImplementedException("Version")
            End Get
        End Property

        Public Overrides ReadOnly Property Report As Providers.Report
            Get
                ' Report is built on first read and reused afterwards, so report state kept in the
                ' object persists across calls on this provider.
                If _Report Is Nothing Then _Report = New Report(Me)
                Return _Report
            End Get
        End Property

        Public Overrides ReadOnly Property ReportCustomer As Providers.ReportCustomer
            Get
                Throw New NotImplementedException("ReportCustomer")
            End Get
        End Property

        Public Overrides ReadOnly Property ReportVersion As Providers.ReportVersion
            Get
                Throw New NotImplementedException("ReportVersion")
            End Get
        End Property

        Public Overrides ReadOnly Property ReportDownloadsLog As Providers.ReportDownloadsLog
            Get
                Throw New NotImplementedException("ReportDownloadsLog")
            End Get
        End Property

        Public Overrides ReadOnly Property FormFolder As Providers.FormFolder
            Get
                If _FormFolder Is Nothing Then _FormFolder = New FormFolder(Me)
                Return _FormFolder
            End Get
        End Property

        Public Overrides ReadOnly Property FormData As Providers.FormData
            Get
                If _FormData Is Nothing Then _FormData = New FormData(Me)
                Return _FormData
            End Get
        End Property

        Public Overrides ReadOnly Property SQLView As Providers.SQLView
            Get
                ' The property is spelled SQLView and its field _SqlView. Visual Basic identifiers
                ' ignore case, so both spellings refer to the same declarations.
                If _SqlView Is Nothing Then _SqlView = New SQLView(Me)
                Return _SqlView
            End Get
        End Property

        Public Overrides ReadOnly Property NextFormCriteria As Providers.MetaForms.NextFormCriteria
            Get
                ' wsd.MetaForms.NextFormCriteria selects the web-service class, while the return
                ' type is the Providers.MetaForms one brought in by the Imports.
                If _NextFormCriteria Is Nothing Then _NextFormCriteria = New wsd.MetaForms.NextFormCriteria(Me)
                Return _NextFormCriteria
            End Get
        End Property

        Public Overrides ReadOnly Property AddressFormat As Providers.AddressBook.AddressFormat
            Get
                If _AddressFormat Is Nothing Then _AddressFormat = New AddressFormat(Me)
                Return _AddressFormat
            End Get
        End Property

        Public Overrides ReadOnly Property AddressFormatCountry As Providers.AddressBook.AddressFormatCountry
            Get
                ' AddressFormatCountry is backed by the field _AddressFormatContry and built from
                ' the class AddressFormatContry, while callers use the property's spelling.
                ' Renaming one of these names without the others breaks compilation.
                If _AddressFormatContry Is Nothing Then _AddressFormatContry = New AddressFormatContry(Me)
                Return _AddressFormatContry
            End Get
        End Property

        Public Overrides ReadOnly Property Country As Providers.AddressBook.Country
            Get
                ' Country and CountryAlias are separate cached objects, so looking up aliases does
                ' not build the country object.
                If _Country Is Nothing Then _Country = New Country(Me)
                Return _Country
            End Get
        End Property

        Public Overrides ReadOnly Property CountryAlias As Providers.AddressBook.CountryAlias
            Get
                If _CountryAlias Is Nothing Then _CountryAlias = New CountryAlias(Me)
                Return _CountryAlias
            End Get
        End Property

        Public Overrides ReadOnly Property TelleRaAddressBook As Providers.AddressBook.TelleRaAddressBook
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentKey As Providers.DocumentKey
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Public Overrides ReadOnly Property TabItem As Providers.Designer.TabItem
            Get
                ' The designer members TabItem and XamlControl are each created on first read with
                ' Me and kept for reuse.
                If _TabItem Is Nothing Then _TabItem = New TabItem(Me)
                Return _TabItem
            End Get
        End Property

        Public Overrides ReadOnly Property XamlControl As Providers.Designer.XamlControl
            Get
                If _XamlControl Is Nothing Then _XamlControl = New XamlControl(Me)
                Return _XamlControl
            End Get
        End Property

        Public Overrides ReadOnly Property UserDefinedMenu As Providers.Menu.UserDefinedMenu
            Get
                ' Naming wsd.Menu in full keeps the created class in the web-service namespace, so
                ' the name cannot resolve to the Providers.Menu type that the Imports bring into
                ' scope and that serves as the return type.
                If _UserDefinedMenu Is Nothing Then _UserDefinedMenu = New wsd.Menu.UserDefinedMenu(Me)
                Return _UserDefinedMenu
            End Get
        End Property

        Public Overrides ReadOnly Property UserDefinedMenuItem As Providers.Menu.UserDefinedMenuItem
            Get
                ' Menu items are cached apart from the menu object above; the same wsd.Menu
                ' qualification applies.
                If _UserDefinedMenuItem Is Nothing Then _UserDefinedMenuItem = New wsd.Menu.UserDefinedMenuItem(Me)
                Return _UserDefinedMenuItem
            End Get
        End Property

        Public Overrides ReadOnly Property NodeBase As Providers.Nodes.NodeBase
            Get
                ' NodeBase is returned typed as Providers.Nodes.NodeBase and is created once per
                ' provider on its first read.
                If _NodeBase Is Nothing Then _NodeBase = New NodeBase(Me)
                Return _NodeBase
            End Get
        End Property

        Public Overrides ReadOnly Property TaskList As Providers.TaskList
            Get
                If _TaskList Is Nothing Then _TaskList = New TaskList(Me)
                Return _TaskList
            End Get
        End Property

        Public Overrides ReadOnly Property FileStatusProperty As Providers.FileStatusProperty
            Get
                ' FileStatusProperty and FileStatusPropertyFileStatus are distinct objects with
                ' distinct fields, so each is built only when its own property is read.
                If _FileStatusProperty Is Nothing Then _FileStatusProperty = New FileStatusProperty(Me)
                Return _FileStatusProperty
            End Get
        End Property

        Public Overrides ReadOnly Property FileStatusPropertyFileStatus As Providers.FileStatusPropertyFileStatus
            Get
                If _FileStatusPropertyFileStatus Is Nothing Then _FileStatusPropertyFileStatus = New FileStatusPropertyFileStatus(Me)
                Return _FileStatusPropertyFileStatus
            End Get
        End Property

        Public Overrides ReadOnly Property MailListType As Providers.MailList.MailListType
            Get
                ' The three mail-list members use classes from wsd.MailList. The Imports bring
                ' Providers.MailList into scope, so the alias keeps the created class in the
                ' web-service namespace.
                If _MailListType Is Nothing Then _MailListType = New wsd.MailList.MailListType(Me)
                Return _MailListType
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentMailList As Providers.MailList.DocumentMailList
            Get
                If _DocumentMailList Is Nothing Then _DocumentMailList = New wsd.MailList.DocumentMailList(Me)
                Return _DocumentMailList
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentMailListPart As Providers.MailList.DocumentMailListPart
            Get
                If _DocumentMailListPart Is Nothing Then _DocumentMailListPart = New wsd.MailList.DocumentMailListPart(Me)
                Return _DocumentMailListPart
            End Get
        End Property

        Public Overrides ReadOnly Property DtSearchNoiseList As Providers.DtSearchNoiseList
            Get
                If _DtSearchNoiseList Is Nothing Then _DtSearchNoiseList = New DtSearchNoiseList(Me)
                Return _DtSearchNoiseList
            End Get
        End Property

        Public Overrides ReadOnly Property DtSearchLog As Providers.DtSearchLog
            Get
                If _DtSearchLog Is Nothing Then _DtSearchLog = New DtSearchLog(Me)
                Return _DtSearchLog
            End Get
        End Property

        Public Overrides ReadOnly Property dtSearchHelper As Providers.dtSearchHelper
            Get
                ' The property is declared dtSearchHelper and the field is _DtSearchHelper.
                ' Because Visual Basic ignores case in identifiers, these names still line up with
                ' the Providers.dtSearchHelper return type.
                If _DtSearchHelper Is Nothing Then _DtSearchHelper = New dtSearchHelper(Me)
                Return _DtSearchHelper
            End Get
        End Property

        Public Overrides ReadOnly Property CustomSendTo As Providers.CustomSendTo
            Get
                If _CustomSendTo Is Nothing Then _CustomSendTo = New CustomSendTo(Me)
                Return _CustomSendTo
            End Get
        End Property

        Public Overrides ReadOnly Property CustomTimePeriod As Providers.CustomTimePeriod
            Get
                If _CustomTimePeriod Is Nothing Then _CustomTimePeriod = New CustomTimePeriod(Me)
                Return _CustomTimePeriod
            End Get
        End Property

        Public Overrides ReadOnly Property AutomaticDiscardingCode As Providers.AutomaticDiscardingCode
            Get
                If _AutomaticDiscardingCode Is Nothing Then _AutomaticDiscardingCode = New AutomaticDiscardingCode(Me)
                Return _AutomaticDiscardingCode
            End Get
        End Property

        Public Overrides ReadOnly Property DBUpdateTrack As Providers.DBUpdateTrack
            Get
                If _DBUpdateTrack Is Nothing Then _DBUpdateTrack = New DBUpdateTrack(Me)
                Return _DBUpdateTrack
            End Get
        End Property

        Public Overrides ReadOnly Property MetaForms_Skin As Providers.MetaFormSkin
            Get
                ' The property name MetaForms_Skin differs from the MetaFormSkin class it builds
                ' and returns; callers reach the object only through the property name.
                If _MetaForms_Skin Is Nothing Then _MetaForms_Skin = New MetaFormSkin(Me)
                Return _MetaForms_Skin
            End Get
        End Property

        Public Overrides ReadOnly Property Workflow As Providers.Workflow
            Get
                ' Workflow and its related members (versions, methods, properties, instances,
                ' nodes, send events, access, tracking) are cached separately, so creating, for
                ' example, the workflow instance object does not create the workflow object.
                If _Workflow Is Nothing Then _Workflow = New Webservice.Workflow(Me)
                Return _Workflow
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowVersion As Providers.WorkflowVersion
            Get
                If _WorkflowVersion Is Nothing Then _WorkflowVersion = New Webservice.WorkflowVersion(Me)
                Return _WorkflowVersion
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowVersionMethod As Providers.WorkflowVersionMethod
            Get
                If _WorkflowVersionMethod Is Nothing Then _WorkflowVersionMethod = New Webservice.WorkflowVersionMethod(Me)
                Return _WorkflowVersionMethod
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowVersionProperty As Providers.WorkflowVersionProperty
            Get
                If _WorkflowVersionProperty Is Nothing Then _WorkflowVersionProperty = New Webservice.WorkflowVersionProperty(Me)
                Return _WorkflowVersionProperty
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowInstance As Providers.WorkflowInstance
            Get
                ' WorkflowInstance is built from Webservice.WorkflowInstance on first read;
                ' WorkflowInstanceNode below has its own field and is created only when it is
                ' read.
                If _WorkflowInstance Is Nothing Then _WorkflowInstance = New Webservice.WorkflowInstance(Me)
                Return _WorkflowInstance
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowInstanceNode As Providers.WorkflowInstanceNode
            Get
                If _WorkflowInstanceNode Is Nothing Then _WorkflowInstanceNode = New Webservice.WorkflowInstanceNode(Me)
                Return _WorkflowInstanceNode
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowSendEvent As Providers.WorkflowSendEvent
            Get
                If _WorkflowSendEvent Is Nothing Then _WorkflowSendEvent = New Webservice.WorkflowSendEvent(Me)
                Return _WorkflowSendEvent
            End Get
        End Property

        Public Overrides ReadOnly Property CheckInParameters As Providers.CheckInParameters
            Get
                ' CheckInParameters is created with Me on first read and then reused by all later
                ' callers of this provider.
                If _CheckInParameters Is Nothing Then _CheckInParameters = New CheckInParameters(Me)
                Return _CheckInParameters
            End Get
        End Property

        Public Overrides ReadOnly Property SystemEvent As Providers.SystemEvent
            Get
                ' SystemEvent and WorkflowSystemEvent below are separate objects, so reading the
                ' workflow system event does not create the general system event object.
                If _SystemEvent Is Nothing Then _SystemEvent = New Webservice.SystemEvent(Me)
                Return _SystemEvent
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowSystemEvent As Providers.WorkflowSystemEvent
            Get
                If _WorkflowSystemEvent Is Nothing Then _WorkflowSystemEvent = New Webservice.WorkflowSystemEvent(Me)
                Return _WorkflowSystemEvent
            End Get
        End Property

        Public Overrides ReadOnly Property DocumentShortCut As Providers.DocumentShortCut
            Get
                If _DocumentShortCut Is Nothing Then _DocumentShortCut = New DocumentShortCut(Me)
                Return _DocumentShortCut
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowTracking As Providers.WorkflowTracking
            Get
                ' WorkflowTracking is constructed with a bare class name, unlike the
                ' Webservice-qualified workflow members around it; the caching is the same.
                If _WorkflowTracking Is Nothing Then _WorkflowTracking = New WorkflowTracking(Me)
                Return _WorkflowTracking
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowAccess As Providers.WorkflowAccess
            Get
                If _WorkflowAccess Is Nothing Then _WorkflowAccess = New Webservice.WorkflowAccess(Me)
                Return _WorkflowAccess
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowExternalSiteRelation As Providers.WorkflowExternalSiteRelation
            Get
                ' The trailing underscore continues the single-line If onto the next line, so the
                ' assignment after Then still runs only when the field is Nothing.
                If _WorkflowExternalSiteRelation Is Nothing _
                    Then _WorkflowExternalSiteRelation = New Webservice.WorkflowExternalSiteRelation(Me)

                ' Returns the cached object whether it was just created or already existed.
                Return _WorkflowExternalSiteRelation
            End Get
        End Property

        Public Overrides ReadOnly Property WorkflowActivityLogEntry As Providers.WorkflowActivityLogEntry
            Get
                If _WorkflowActivityLogEntry Is Nothing Then _WorkflowActivityLogEntry = New Webservice.WorkflowActivityLogEntry(Me)
                Return _WorkflowActivityLogEntry
            End Get
        End Property

        Public Overrides ReadOnly Property ZipCode As Providers.AddressBook.ZipCode
            Get
                If _ZipCode Is Nothing Then _ZipCode = New ZipCode(Me)
                Return _ZipCode
            End Get
        End Property

        Public Overrides ReadOnly Property ContactExclusion As Providers.AddressBook.ContactExclusion
            Get
                If _ContactExclusion Is Nothing Then _ContactExclusion = New ContactExclusion(Me)
                Return _ContactExclusion
            End Get
        End Property

        Public Overrides ReadOnly Property Icon As Providers.Icon.Icon
            Get
                If _Icon Is Nothing Then _Icon = New Icon(Me)
                Return _Icon
            End Get
        End Property

        Public Overrides ReadOnly Property IconFolder As Providers.Icon.IconFolder
            Get
                If _IconFolder Is Nothing Then _IconFolder = New IconFolder(Me)
                Return _IconFolder
            End Get
        End Property

        Public Overrides ReadOnly Property ExternalPublishSite As Providers.ExternalPublish.ExternalPublishSite
            Get
                ' Each external publishing member (site, node, published element) gets its own
                ' Webservice-qualified object, created on first read.
                If _ExternalPublishSite Is Nothing _
                    Then _ExternalPublishSite = New Webservice.ExternalPublishSite(Me)

                Return _ExternalPublishSite
            End Get
        End Property

        Public Overrides ReadOnly Property ExternalPublishNode As Providers.ExternalPublish.ExternalPublishNode
            Get
                If _ExternalPublishNode Is Nothing _
                    Then _ExternalPublishNode = New Webservice.ExternalPublishNode(Me)

                Return _ExternalPublishNode
            End Get
        End Property

        Public Overrides ReadOnly Property ExternalPublishedElement As Providers.ExternalPublish.ExternalPublishedElement
            Get
                If _ExternalPublishedElement Is Nothing _
                    Then _ExternalPublishedElement = New Webservice.ExternalPublishedElement(Me)

                Return _ExternalPublishedElement
            End Get
        End Property

        Public Overrides ReadOnly Property SearchQuery As Providers.ExternalPublish.SearchQuery
            Get
                ' SearchQuery is returned as the ExternalPublish kind of search query and is built
                ' from the Webservice class of the same name.
                If _SearchQuery Is Nothing Then _SearchQuery = New Webservice.SearchQuery(Me)
                Return _SearchQuery
            End Get
        End Property

        Public Overrides ReadOnly Property FileReportObject As Providers.DocumentsAndFiles.FileReportObject
            Get
                ' wsd.DocumentsAndFiles names the web-service class, while
                ' Providers.DocumentsAndFiles, which the Imports bring in, supplies the return
                ' type.
                If _FileReportObject Is Nothing Then _FileReportObject = New wsd.DocumentsAndFiles.FileReportObject(Me)
                Return _FileReportObject
            End Get
        End Property

        Public Overrides ReadOnly Property FileRolloutHistory As Providers.DocumentsAndFiles.FileRolloutHistory
            Get
                ' The rollout history object is created independently of FileReportObject, each on
                ' its own first read.
                If _FileRolloutHistory Is Nothing Then _FileRolloutHistory = New wsd.DocumentsAndFiles.FileRolloutHistory(Me)
                Return _FileRolloutHistory
            End Get
        End Property

        Public Overrides ReadOnly Property Shortcut As Providers.Shortcut.Shortcut
            Get
                ' Shortcut is the property, Providers.Shortcut.Shortcut the declared type and
                ' wsd.Shortcut.Shortcut the created class; the full wsd path keeps the three
                ' apart.
                If _Shortcut Is Nothing Then _Shortcut = New wsd.Shortcut.Shortcut(Me)
                Return _Shortcut
            End Get
        End Property

        Public Overrides ReadOnly Property ContextMenu As Providers.Menu.ContextMenu
            Get
                If _ContextMenu Is Nothing Then _ContextMenu = New wsd.Menu.ContextMenu(Me)
                Return _ContextMenu
            End Get
        End Property

        Public Overrides ReadOnly Property Email As Providers.Email.Email
            Get
                ' Email and EmailMessage keep separate fields, so sending or reading messages
                ' through EmailMessage does not require the Email object to exist first.
                If _Email Is Nothing Then _Email = New wsd.Email.Email(Me)
                Return _Email
            End Get
        End Property

        Public Overrides ReadOnly Property EmailMessage As Providers.Email.EmailMessage
            Get
                If _EmailMessage Is Nothing Then _EmailMessage = New wsd.Email.EmailMessage(Me)
                Return _EmailMessage
            End Get
        End Property

        Public Overrides ReadOnly Property CopyCutPasteCommand As Providers.CopyCutPaste.Command
            Get
                ' The copy/cut/paste command object is created from wsd.CopyCutPaste.Command and
                ' returned as Providers.CopyCutPaste.Command.
                If _CopyCutPasteCommand Is Nothing Then _CopyCutPasteCommand = New wsd.CopyCutPaste.Command(Me)
                Return _CopyCutPasteCommand
            End Get
        End Property

        Public Overrides ReadOnly Property CopyCutPasteObjectIdent As Providers.CopyCutPaste.ObjectIdent
            Get
                ' The created class, CopyCutPasteObjectIdent, has a different name from the
                ' Providers.CopyCutPaste.ObjectIdent type it is returned as; callers see only the
                ' latter.
                If _CopyCutPasteObjectIdent Is Nothing Then _CopyCutPasteObjectIdent = New wsd.CopyCutPaste.CopyCutPasteObjectIdent(Me)
                Return _CopyCutPasteObjectIdent
            End Get
        End Property

#End Region

    End Class

End Namespace
