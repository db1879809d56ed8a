' Gives the model a provider subclass that keeps one connection string and throws
' NotImplementedException from every service property it overrides. Callers get an instance only
' through the shared Create method. Create passes its argument to
' ApplicationContext.CreateDatabaseApplicationContext and then runs the private constructor. The
' constructor runs the base constructor, reads ApplicationContext.CurrentDatabase, and either
' copies that connection string into a private field or throws ApplicationException. The
' constructor never sees the Create argument itself, so the shared application context is the
' channel between the two, and Create must set it first. The ConnectionString property returns the
' copied field, and none of the overridden getters reads it or changes any state.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Providers.Checking

Namespace Model.Providers.Access
	''' <summary>
	''' The access provider class for the provider model.
	''' </summary>
	Public NotInheritable Class Provider
		Inherits GartaNia.Fundamentals.Model.Provider

		''' <summary>
		''' Private, so instances come only from Create. Passing False makes CheckCode end in "0".
		''' No modification context is given, so DefaultModificationContext is always Nothing for
		''' this provider.
		''' </summary>
		Private Sub New()
			' VB requires MyBase.New to be the first statement, so the base constructor always
			' runs before the context check below. If that check throws, the exception leaves both
			' New and Create. The half-built instance is then unreachable, along with whatever the
			' base constructor set up, and no caller ever gets a reference to it.
			MyBase.New(False)

			' OrElse short-circuits, so ConnectionString is only read when CurrentDatabase exists.
			' An empty connection string is treated the same as a missing one.
			If ApplicationContext.CurrentDatabase Is Nothing OrElse String.IsNullOrEmpty(ApplicationContext.CurrentDatabase.ConnectionString) Then
				' This is thrown from the constructor, so Create returns no provider. The type is
				' ApplicationException, not NotImplementedException, which lets callers tell a
				' missing context apart from an unimplemented service.
				Throw New ApplicationException("The current DatabaseApplicationContext has not been set. Always set the current ApplicationContext before using the GartaNia Model.")
			Else
				' The string is captured once. If CurrentDatabase is later replaced or its
				' connection string changes, this provider keeps the value read here.
				Me._ConnectionString = ApplicationContext.CurrentDatabase.ConnectionString
			End If
		End Sub

		''' <summary>
		''' This is the only way to obtain an instance. The order of the two statements matters,
		''' because the constructor reads ApplicationContext.CurrentDatabase rather than this
		''' argument.
		''' </summary>
		Public Shared Function Create(ByVal connectionString As String) As Provider
			' connectionString is passed on without any check here. Whatever this call leaves in
			' CurrentDatabase is what New validates, and an absent or empty connection string
			' there makes Create throw.
			ApplicationContext.CreateDatabaseApplicationContext(connectionString)
			' Each call returns a new instance. Providers created earlier keep the connection
			' strings they captured.
			Return New Provider()
		End Function

		''' <summary>
		''' This is assigned only in the constructor and only after the empty check. Once
		''' construction succeeds it is never Nothing or empty.
		''' </summary>
		Private _ConnectionString As String

		''' <summary>
		''' This exposes the captured value, not a live read of the application context. It is the
		''' only data this provider returns, apart from the base members.
		''' </summary>
		Public ReadOnly Property ConnectionString As String
			Get
				' The field is assigned in one place, the constructor, so every read returns the
				' same string. That string is whatever CurrentDatabase held at construction time.
				' It matches the Create argument only as far as CreateDatabaseApplicationContext
				' stored that argument there.
				Return Me._ConnectionString
			End Get
		End Property

		''' <summary>
		''' Every service property from here down throws NotImplementedException on each read. None
		''' of them returns Nothing or caches a value. Any code that reads all properties, for
		''' example by reflection over the instance, throws at the first one.
		''' </summary>
		Public Overrides ReadOnly Property DocumentKey As Providers.DocumentKey
			Get
				' No message is passed, so Message holds the runtime's default text. The stack
				' trace still contains the get_DocumentKey frame, and that frame is how a caller
				' can tell which of these parameterless throws was hit.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' An override must declare exactly the base member's type, because VB has no covariant
		''' return types. A real implementation must still declare Users.Address here.
		''' </summary>
		Public Overrides ReadOnly Property Address As Providers.Users.Address
			Get
				' The getter reads nothing and writes nothing before it throws. Retrying the read
				' raises the same exception each time, and a failed read leaves the provider
				' unchanged.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AddressType comes from the AddressBook namespace, while Address above comes from Users.
		''' The two overrides share a name prefix but are typed from different namespaces, and each
		''' must keep its own type.
		''' </summary>
		Public Overrides ReadOnly Property AddressType As Providers.AddressBook.AddressType
			Get
				' The default message applies here as well. A caller that logs only Message cannot
				' tell this failure apart from the DocumentKey or Address failures.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The class is NotInheritable, so these getters cannot be replaced in a subclass. A
		''' working backend needs its own subclass of the base provider.
		''' </summary>
		Public Overrides ReadOnly Property ArchiveFolder As Providers.ArchiveFolder
			Get
				' A Catch for ApplicationException around this read will not catch it, because
				' NotImplementedException derives from SystemException. In this class only the
				' constructor's failure is an ApplicationException, so the two cases need separate
				' handlers.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NotificationFolder throws before any folder object is created, so the failed read leaves
		''' nothing behind to clean up.
		''' </summary>
		Public Overrides ReadOnly Property NotificationFolder As Providers.NotificationFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentFlowFolder is typed directly in Providers rather than in a subnamespace. A
		''' replacement getter must return exactly that type to keep overriding the base member.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowFolder As Providers.DocumentFlowFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Reading DocumentFlowDisplayStatusItem throws at once. No status lookup or database
		''' access happens through this getter.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowDisplayStatusItem As Providers.DocumentFlowDisplayStatusItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AutomaticDiscardingArchiveFolder and AutomaticDiscardingCode, further down, are separate
		''' overrides, and both throw on read.
		''' </summary>
		Public Overrides ReadOnly Property AutomaticDiscardingArchiveFolder As Providers.AutomaticDiscardingArchiveFolder
			Get
				' The Throw ends the getter, so nothing placed between it and End Get could ever
				' run. The blank line that follows has no effect.
				Throw New NotImplementedException

			End Get
		End Property

		''' <summary>
		''' TemplateArchiveFolder and TemplateFolder are distinct overrides with distinct types, and
		''' each throws on its own.
		''' </summary>
		Public Overrides ReadOnly Property TemplateArchiveFolder As Providers.TemplateArchiveFolder
			Get
				' As in the previous getter, this Throw is the last statement that can execute in
				' the block.
				Throw New NotImplementedException

			End Get
		End Property

		''' <summary>
		''' Check is typed Providers.Check.Check, a type whose name repeats its namespace. The
		''' Checking namespace imported at the top of the file is a different namespace.
		''' </summary>
		Public Overrides ReadOnly Property Check As Providers.Check.Check
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Company throws before any CompanyPart exists, so callers get neither an object nor
		''' Nothing to fall back on.
		''' </summary>
		Public Overrides ReadOnly Property Company As Providers.CompanyPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Contact belongs to AddressBook. Every AddressBook-typed member in this class throws with
		''' the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property Contact As Providers.AddressBook.Contact
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' VB requires an overriding property to keep the ReadOnly modifier of the member it
		''' replaces, so a setter cannot be added here alone.
		''' </summary>
		Public Overrides ReadOnly Property CompanyPersonRelation As Providers.AddressBook.CompanyPersonRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' A search that reaches this provider ends here with NotImplementedException rather than
		''' an empty ContactSearchResult.
		''' </summary>
		Public Overrides ReadOnly Property ContactSearchResult As Providers.AddressBook.ContactSearchResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Customer never returns Nothing. A caller's Is Nothing check after the read is therefore
		''' never reached, because the exception comes first.
		''' </summary>
		Public Overrides ReadOnly Property Customer As Providers.Customer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Consultant behaves like Customer and raises the same exception type with the same
		''' default message on every read.
		''' </summary>
		Public Overrides ReadOnly Property Consultant As Providers.Consultant
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The getter takes no arguments, so no input or state can change its outcome.
		''' </summary>
		Public Overrides ReadOnly Property AdsMessage As Providers.AdsMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Survey has no branch or condition inside; the Throw is unconditional.
		''' </summary>
		Public Overrides ReadOnly Property Survey As Providers.Survey
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Code that reads Price inside a loop gets the exception on the first iteration, and the
		''' loop body never runs.
		''' </summary>
		Public Overrides ReadOnly Property Price As Providers.Price
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LicenseManager_Country is typed LicenseManager.Country, a different type from
		''' AddressBook.Country, which the Country property further down returns. The distinct names
		''' keep the two overrides apart even though their type names share a leaf.
		''' </summary>
		Public Overrides ReadOnly Property LicenseManager_Country As Providers.LicenseManager.Country
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Together with the Report members below, this is one of the few getters that pass a
		''' message: the property name. The other getters carry the framework's default message.
		''' </summary>
		Public Overrides ReadOnly Property Version As Providers.Version
			Get
				' Callers catching this see "Version" in Message. Keep the string equal to the
				' property name if the member is renamed.
				Throw New NotImplementedException("Version")
			End Get
		End Property

		''' <summary>
		''' Report, ReportVersion, ReportCustomer and ReportDownloadsLog each name themselves in the
		''' exception message.
		''' </summary>
		Public Overrides ReadOnly Property Report As Providers.Report
			Get
				' The message is the only difference from the other getters; the exception type is
				' the same.
				Throw New NotImplementedException("Report")
			End Get
		End Property

		''' <summary>
		''' ReportVersion passes its own name as the message, following the pattern of the Report
		''' getter. A Catch block can read Message to see which report member was hit without
		''' parsing the stack trace.
		''' </summary>
		Public Overrides ReadOnly Property ReportVersion As Providers.ReportVersion
			Get
				Throw New NotImplementedException("ReportVersion")
			End Get
		End Property

		''' <summary>
		''' ReportCustomer uses the same pattern. The message is a string literal, so renaming the
		''' property would leave the old name in Message unless the literal is edited too.
		''' </summary>
		Public Overrides ReadOnly Property ReportCustomer As Providers.ReportCustomer
			Get
				Throw New NotImplementedException("ReportCustomer")
			End Get
		End Property

		''' <summary>
		''' ReportDownloadsLog completes the set of report getters that carry a message.
		''' ReportTypeRelation, later in the class, throws with no message.
		''' </summary>
		Public Overrides ReadOnly Property ReportDownloadsLog As Providers.ReportDownloadsLog
			Get
				Throw New NotImplementedException("ReportDownloadsLog")
			End Get
		End Property

		''' <summary>
		''' CustomLabelItem comes from Localization and uses the default message, unlike the report
		''' getters just above.
		''' </summary>
		Public Overrides ReadOnly Property CustomLabelItem As Providers.Localization.CustomLabelItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CustomLabelItemChangeLog also throws, so neither a label item nor its change log can be
		''' read here.
		''' </summary>
		Public Overrides ReadOnly Property CustomLabelItemChangeLog As Providers.Localization.CustomLabelItemChangeLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DestinationLog is typed from the Email namespace, which also supplies the Email and
		''' EmailMessage overrides later on.
		''' </summary>
		Public Overrides ReadOnly Property DestinationLog As Providers.Email.DestinationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Diagnostics throws too, so code that inspects this provider cannot get a diagnostics
		''' object from it.
		''' </summary>
		Public Overrides ReadOnly Property Diagnostics As Providers.Diagnostics
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Document, DocumentContent and the other document services throw like every other member.
		''' Nothing in this provider reads or writes documents.
		''' </summary>
		Public Overrides ReadOnly Property Document As Providers.Document
			Get
				' The exception is raised fresh on each read. No document service is created or
				' cached at any point.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentContent throws before any content could be loaded, so no stream or buffer is
		''' opened.
		''' </summary>
		Public Overrides ReadOnly Property DocumentContent As Providers.DocumentContent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentExtension and DocumentFormatExtension, two members down, are separate overrides
		''' with separate types.
		''' </summary>
		Public Overrides ReadOnly Property DocumentExtension As Providers.DocumentExtension
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' With the default message, the only trace of which member failed is the
		''' get_DocumentFormat frame in the stack trace.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFormat As Providers.DocumentFormat
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Each of DocumentFormat and DocumentFormatExtension raises independently, so code that
		''' needs both stops at whichever it reads first.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFormatExtension As Providers.DocumentFormatExtension
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentIndexing begins the Indexing-typed members, and each of them throws the same
		''' way.
		''' </summary>
		Public Overrides ReadOnly Property DocumentIndexing As Providers.Indexing.DocumentIndexing
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UnusedIndexes is typed Indexing.UnusedIndexes and raises NotImplementedException like
		''' its neighbours.
		''' </summary>
		Public Overrides ReadOnly Property UnusedIndexes As Providers.Indexing.UnusedIndexes
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentIndexData throws, and no index data is built or returned.
		''' </summary>
		Public Overrides ReadOnly Property DocumentIndexData As Providers.Indexing.DocumentIndexData
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentIndexError throws as well, so indexing error records cannot be read through this
		''' provider.
		''' </summary>
		Public Overrides ReadOnly Property DocumentIndexError As Providers.Indexing.DocumentIndexError
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentStatus throws, and so do the two DocumentStatusProperty members that follow.
		''' </summary>
		Public Overrides ReadOnly Property DocumentStatus As Providers.DocumentStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentStatusProperty is typed directly in Providers. Its override must keep that type
		''' and the ReadOnly form.
		''' </summary>
		Public Overrides ReadOnly Property DocumentStatusProperty As Providers.DocumentStatusProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentStatusPropertyDocumentStatus throws with the runtime's default message, like its
		''' two neighbours.
		''' </summary>
		Public Overrides ReadOnly Property DocumentStatusPropertyDocumentStatus As Providers.DocumentStatusPropertyDocumentStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentDirection throws on every read, so no direction value, default or otherwise,
		''' comes back.
		''' </summary>
		Public Overrides ReadOnly Property DocumentDirection As Providers.DocumentDirection
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentStore throws without reading the captured connection string or opening any
		''' store.
		''' </summary>
		Public Overrides ReadOnly Property DocumentStore As Providers.DocumentStore
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentType is a different member from DocumentFlowType just below and has a different
		''' return type.
		''' </summary>
		Public Overrides ReadOnly Property DocumentType As Providers.DocumentType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentFlowType begins the run of flow-typed members, and each getter in that run
		''' raises NotImplementedException.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowType As Providers.DocumentFlowType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentFlow throws. Together with DocumentFlowFolder earlier, this means no flow data
		''' is reachable here.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlow As Providers.DocumentFlow
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentFlowPredefinedActor takes no input, so its result, an exception, never varies.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowPredefinedActor As Providers.DocumentFlowPredefinedActor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' A Try block around this read sees the same exception type as the other flow members.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowResponseType As Providers.DocumentFlowResponseType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentFlowAction throws and ends the run of DocumentFlow overrides.
		''' </summary>
		Public Overrides ReadOnly Property DocumentFlowAction As Providers.DocumentFlowAction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentVersion throws. DocumentVersionForDocumentDataMove below has its own type and
		''' its own throw.
		''' </summary>
		Public Overrides ReadOnly Property DocumentVersion As Providers.DocumentVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentVersionForDocumentDataMove raises NotImplementedException independently of
		''' DocumentVersion, with the default message.
		''' </summary>
		Public Overrides ReadOnly Property DocumentVersionForDocumentDataMove As Providers.DocumentVersionForDocumentDataMove
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EmailAddress is typed from Users, while EmailAddressType below is typed from
		''' AddressBook. Both throw.
		''' </summary>
		Public Overrides ReadOnly Property EmailAddress As Providers.Users.EmailAddress
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EmailAddressType shares the AddressBook namespace with PhoneType and AddressType, and
		''' throws like them.
		''' </summary>
		Public Overrides ReadOnly Property EmailAddressType As Providers.AddressBook.EmailAddressType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EncryptContract throws before any contract object exists.
		''' </summary>
		Public Overrides ReadOnly Property EncryptContract As Providers.EncryptContract
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EventEntry throws. SystemEvent and WorkflowSystemEvent, later in the class, are separate
		''' overrides that also throw.
		''' </summary>
		Public Overrides ReadOnly Property EventEntry As Providers.EventEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' File and the file-related members throw as well. The connection string captured in the
		''' constructor is not used by any getter.
		''' </summary>
		Public Overrides ReadOnly Property File As Providers.File
			Get
				' Every file getter raises the same exception type, so one Catch for
				' NotImplementedException covers all of them.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileFolder is distinct from FormFolder, IconFolder and the other folder overrides, each
		''' of which also throws.
		''' </summary>
		Public Overrides ReadOnly Property FileFolder As Providers.FileFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileStatus throws. FileStatusProperty and FileStatusPropertyFileStatus further down
		''' mirror the DocumentStatus members and throw the same way.
		''' </summary>
		Public Overrides ReadOnly Property FileStatus As Providers.FileStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileType returns no type object, not even Nothing; the read ends in the exception.
		''' </summary>
		Public Overrides ReadOnly Property FileType As Providers.FileType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileTypeFolder throws on every read, with the default message.
		''' </summary>
		Public Overrides ReadOnly Property FileTypeFolder As Providers.FileTypeFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileTypeTemplateDocument throws before any template document could be produced.
		''' </summary>
		Public Overrides ReadOnly Property FileTypeTemplateDocument As Providers.FileTypeTemplateDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are required because Function is a VB keyword. They are not part of the
		''' member's name.
		''' </summary>
		Public Overrides ReadOnly Property [Function] As [Function]
			Get
				' Unlike most return types here, [Function] carries no Providers prefix. It is
				' bound by VB's ordinary name lookup, starting from Model.Providers.Access and
				' moving outward.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' GeneralNotificationLink throws, and GeneralNotificationType below does the same.
		''' </summary>
		Public Overrides ReadOnly Property GeneralNotificationLink As Providers.GeneralNotificationLink
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' GeneralNotificationType throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property GeneralNotificationType As Providers.GeneralNotificationType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Group is typed Users.Group and throws, so group data cannot be read here.
		''' </summary>
		Public Overrides ReadOnly Property Group As Providers.Users.Group
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Installation throws. InstallationHistory, near the end of the class, throws too.
		''' </summary>
		Public Overrides ReadOnly Property Installation As Providers.Installation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Instance throws on read. It does not return this provider, which can be obtained only
		''' from Create.
		''' </summary>
		Public Overrides ReadOnly Property Instance As Providers.Instance
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Item is typed Taxonomy.Item, from the same namespace as TaxonomyType further down. Both
		''' throw.
		''' </summary>
		Public Overrides ReadOnly Property Item As Providers.Taxonomy.Item
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Label, LabelItem and CustomLabelItem all come from Localization, and all throw here.
		''' </summary>
		Public Overrides ReadOnly Property Label As Providers.Localization.Label
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LabelItem throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property LabelItem As Providers.Localization.LabelItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' License throws, as do LicenseModule, LicenseLanguage, LicenseManager_Country and
		''' TemporaryLicense, so no license data is available from this provider.
		''' </summary>
		Public Overrides ReadOnly Property License As Providers.License
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LicenseModule throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property LicenseModule As Providers.LicenseModule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LicenseLanguage throws on every read, and nothing is cached between reads.
		''' </summary>
		Public Overrides ReadOnly Property LicenseLanguage As Providers.LicenseLanguage
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' The MetaForms_ overrides must keep the underscore names from the base class, since
		''' overrides are matched by name.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_Field As Providers.MetaForms.Field
			Get
				' Like every MetaForms_ getter in this class, this one throws without a message.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MetaForms_FieldEnumValue throws, and no enumeration values are produced.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_FieldEnumValue As Providers.MetaForms.FieldEnumValue
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NextFormCriteria, further down, is typed from the same MetaForms namespace but is
		''' declared without the prefix.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_Form As Providers.MetaForms.Form
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MetaForms_FormVersion throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_FormVersion As Providers.MetaForms.FormVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MetaForms_PropertySelection throws on read.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_PropertySelection As Providers.MetaForms.PropertySelection
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MetaForms_Value throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_Value As Providers.MetaForms.Value
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are required because Module is a VB keyword.
		''' </summary>
		Public Overrides ReadOnly Property [Module] As [Module]
			Get
				' As with [Function], the return type [Module] is unqualified and is resolved by
				' ordinary name lookup from this namespace outward.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MostRecentlyUsed throws, so no list, empty or otherwise, is returned.
		''' </summary>
		Public Overrides ReadOnly Property MostRecentlyUsed As Providers.MostRecentlyUsed
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Notification throws, and each notification member that follows throws the same way.
		''' </summary>
		Public Overrides ReadOnly Property Notification As Providers.Notification
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NotificationEmailSentDates throws before any dates are read.
		''' </summary>
		Public Overrides ReadOnly Property NotificationEmailSentDates As Providers.NotificationEmailSentDates
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NotificationReference throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property NotificationReference As Providers.NotificationReference
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NotificationReminder throws. NotificationReminderLog below is a separate override.
		''' </summary>
		Public Overrides ReadOnly Property NotificationReminder As Providers.NotificationReminder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NotificationReminderLog throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property NotificationReminderLog As Providers.NotificationReminderLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NumberSeries throws, so no number can be issued through this provider.
		''' </summary>
		Public Overrides ReadOnly Property NumberSeries As Providers.NumberSeries
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NumberSeriesYear throws as well, independently of NumberSeries.
		''' </summary>
		Public Overrides ReadOnly Property NumberSeriesYear As Providers.NumberSeriesYear
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' OrganizationalUnit throws. OrganizationalUnitFolder and OUFolder are separate overrides
		''' that also throw.
		''' </summary>
		Public Overrides ReadOnly Property OrganizationalUnit As Providers.OrganizationalUnit
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' OrganizationalUnitFolder throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property OrganizationalUnitFolder As Providers.OrganizationalUnitFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Overrides bind by name, so OrganizationHierachy must keep exactly the spelling the base
		''' class uses.
		''' </summary>
		Public Overrides ReadOnly Property OrganizationHierachy As Providers.OrganizationHierachy
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Part throws. Company and Person return CompanyPart and PersonPart, which are different
		''' types.
		''' </summary>
		Public Overrides ReadOnly Property Part As Providers.Part
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PathElement throws on read.
		''' </summary>
		Public Overrides ReadOnly Property PathElement As Providers.PathElement
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Permission throws, so no permission object is returned. PermissionLogEntry throws as
		''' well.
		''' </summary>
		Public Overrides ReadOnly Property Permission As Providers.Permission
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Person returns PersonPart, not Archiving.Person. The StateArchivePerson override further
		''' down returns that other type.
		''' </summary>
		Public Overrides ReadOnly Property Person As Providers.PersonPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Phone is typed from Users, while PhoneType below is typed from AddressBook.
		''' </summary>
		Public Overrides ReadOnly Property Phone As Providers.Users.Phone
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PhoneType throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property PhoneType As Providers.AddressBook.PhoneType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are required because Property is a VB keyword. The return type is
		''' MicrosoftOfficeProperty.Property.
		''' </summary>
		Public Overrides ReadOnly Property [Property] As Providers.MicrosoftOfficeProperty.Property
			Get
				' [Property] and its sibling PropertyProfile both come from the same namespace,
				' and both throw.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PropertyProfile throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property PropertyProfile As Providers.MicrosoftOfficeProperty.PropertyProfile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Role throws, and RoleForItemSearchEntry below throws too.
		''' </summary>
		Public Overrides ReadOnly Property Role As Providers.Role
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' RoleForItemSearchEntry throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property RoleForItemSearchEntry As Providers.RoleForItemSearchEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Search is typed Search.Search. The Search namespace also supplies SearchPreferences,
		''' SearchResult, SearchCriteria and Synonym, and all of them throw here.
		''' </summary>
		Public Overrides ReadOnly Property Search As Providers.Search.Search
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchFilterItem comes from the SearchFilter namespace, not from Search.
		''' </summary>
		Public Overrides ReadOnly Property SearchFilterItem As Providers.SearchFilter.SearchFilterItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchPreferences throws on read.
		''' </summary>
		Public Overrides ReadOnly Property SearchPreferences As Providers.Search.SearchPreferences
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchResult is Search.SearchResult, while SearchResultView and SearchResultViewColumn
		''' below are typed directly in Providers.
		''' </summary>
		Public Overrides ReadOnly Property SearchResult As Providers.Search.SearchResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchCriteria throws, and no criteria object is built.
		''' </summary>
		Public Overrides ReadOnly Property SearchCriteria As Providers.Search.SearchCriteria
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' SearchResultView throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property SearchResultView As Providers.SearchResultView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchResultViewColumn throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property SearchResultViewColumn As Providers.SearchResultViewColumn
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ServiceStatus throws, and Service below does too, so neither a service nor its status
		''' comes back.
		''' </summary>
		Public Overrides ReadOnly Property ServiceStatus As Providers.ServiceStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Service throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property Service As Providers.Service
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The property is named Setting but typed Setting.Value. A replacement must keep both that
		''' name and that type to remain an override.
		''' </summary>
		Public Overrides ReadOnly Property Setting As Providers.Setting.Value
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SettingLog throws, so setting history cannot be read through this provider.
		''' </summary>
		Public Overrides ReadOnly Property SettingLog As Providers.Setting.SettingLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TaskType throws. TaskList, further down, throws too.
		''' </summary>
		Public Overrides ReadOnly Property TaskType As Providers.TaskType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TaxonomyType throws on read.
		''' </summary>
		Public Overrides ReadOnly Property TaxonomyType As Providers.Taxonomy.TaxonomyType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TemplateFolder throws. TemplateArchiveFolder, earlier, is a separate override.
		''' </summary>
		Public Overrides ReadOnly Property TemplateFolder As Providers.TemplateFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Test throws without a message. TestResultItem, later, carries its name as the message.
		''' </summary>
		Public Overrides ReadOnly Property Test As Providers.Test
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are optional here. The override still matches the base member User.
		''' </summary>
		Public Overrides ReadOnly Property [User] As Providers.Users.User
			Get
				' UserInformation, UserMobile and the other Users-typed members also throw.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UserInformation throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property UserInformation As Providers.Users.UserInformation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UserPreferences comes from the Preferences namespace and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property UserPreferences As Providers.Preferences.UserPreferences
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' UserToken throws before any token is produced.
		''' </summary>
		Public Overrides ReadOnly Property UserToken As Providers.UserToken
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' View throws, and ViewStatus below throws too.
		''' </summary>
		Public Overrides ReadOnly Property View As Providers.View
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ViewStatus throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property ViewStatus As Providers.ViewStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebServer is typed directly in Providers, not in Providers.Web like the WebSite members
		''' further down.
		''' </summary>
		Public Overrides ReadOnly Property WebServer As Providers.WebServer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' OUFolder throws. It is a different override from OrganizationalUnitFolder.
		''' </summary>
		Public Overrides ReadOnly Property OUFolder As Providers.OUFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Note throws, and so do NoteType and NoteProfile below.
		''' </summary>
		Public Overrides ReadOnly Property Note As Providers.Note
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NoteType throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property NoteType As Providers.NoteType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NoteProfile throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property NoteProfile As Providers.NoteProfile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ContactType is an AddressBook type and throws like the other AddressBook members.
		''' </summary>
		Public Overrides ReadOnly Property ContactType As Providers.AddressBook.ContactType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Icon is typed Icon.Icon, and IconFolder comes from the same namespace.
		''' </summary>
		Public Overrides ReadOnly Property Icon As Providers.Icon.Icon
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' IconFolder throws on read.
		''' </summary>
		Public Overrides ReadOnly Property IconFolder As Providers.Icon.IconFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Shortcut is typed Shortcut.Shortcut. DocumentShortCut, later, is a separate override
		''' typed in Providers.
		''' </summary>
		Public Overrides ReadOnly Property Shortcut As Providers.Shortcut.Shortcut
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FavouriteFolder begins the Favourites-typed members, and every one of them throws.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteFolder As Providers.Favourites.FavouriteFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FavouriteContent throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteContent As Providers.Favourites.FavouriteContent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FavouriteTab throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteTab As Providers.Favourites.FavouriteTab
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FavouriteTemplate throws and is the last of the Favourites members.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteTemplate As Providers.Favourites.FavouriteTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AutomaticFileCreation comes from the Integration namespace and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property AutomaticFileCreation As Providers.Integration.AutomaticFileCreation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebSite metadata provider
		''' </summary>
		''' <value>The WebSite metadata provider</value>
		Public Overrides ReadOnly Property WebSite As Providers.Web.WebSite
			Get
				' The Web overrides that follow throw like the rest. The doc comments on some of
				' them describe what the member is for, not what this provider does.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteThemeLayout throws, and each WebSiteTheme member that follows throws the same
		''' way.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteThemeLayout As Providers.Web.WebSiteThemeLayout
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteTheme throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteTheme As Providers.Web.WebSiteTheme
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteThemeFontFamily throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteThemeFontFamily As Providers.Web.WebSiteThemeFontFamily
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteThemeBackgroundImage throws before any image is loaded.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteThemeBackgroundImage As Providers.Web.WebSiteThemeBackgroundImage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteThemePopular throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteThemePopular As Providers.Web.WebSiteThemePopular
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPartDesign throws, and so do WebPartAreaDesign and WebPartAreaSideDesign below.
		''' </summary>
		Public Overrides ReadOnly Property WebPartDesign As Providers.Web.WebPartDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPartAreaDesign throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WebPartAreaDesign As Providers.Web.WebPartAreaDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPartAreaSideDesign throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebPartAreaSideDesign As Providers.Web.WebPartAreaSideDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebFolder metadata provider
		''' </summary>
		''' <value>The WebFolder metadata provider</value>
		Public Overrides ReadOnly Property WebFolder As Providers.Web.WebFolder
			Get
				' The value tag above describes a provider object, but at runtime the read ends
				' here in an exception.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebFile metadata provider
		''' </summary>
		''' <value>The WebFile metadata provider</value>
		Public Overrides ReadOnly Property WebFile As Providers.Web.WebFile
			Get
				' The read ends in NotImplementedException, as it does for WebFolder, and no
				' WebFile object is created.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPartContentTemplate throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WebPartContentTemplate As Providers.Web.WebPartContentTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPart throws. It is a separate override from the design members above.
		''' </summary>
		Public Overrides ReadOnly Property WebPart As Providers.Web.WebPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteZoneTemplate throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteZoneTemplate As Providers.Web.WebSiteZoneTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebComment metadata provider
		''' </summary>
		''' <value>The WebComment metadata provider</value>
		Public Overrides ReadOnly Property WebComment As Providers.Web.WebComment
			Get
				' The read throws. WebCommentAttachment below has its own override and throws too.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebCommentAttachment throws before any attachment is loaded.
		''' </summary>
		Public Overrides ReadOnly Property WebCommentAttachment As Providers.Web.WebCommentAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebMenuDesign throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebMenuDesign As Providers.Web.WebMenuDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebLike metadata provider
		''' </summary>
		''' <value>The WebLike metadata provider</value>
		Public Overrides ReadOnly Property WebLike As Providers.Web.WebLike
			Get
				' The read throws with the default message, and no WebLike object is produced.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebProjectSpaceTemplate throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WebProjectSpaceTemplate As Providers.Web.WebProjectSpaceTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' Gets the WebStyleSheet metadata provider
		''' </summary>
		''' <value>The WebStyleSheet metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheet As Providers.Web.WebStyleSheet
			Get
				' The read throws. WebStyleSheetItem and WebStyleSheetColor below do the same.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebStyleSheetItem metadata provider
		''' </summary>
		''' <value>The WebStyleSheetItem metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheetItem As Providers.Web.WebStyleSheetItem
			Get
				' This getter throws with the default message, just as the WebStyleSheet getter
				' does.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebColorType metadata provider
		''' </summary>
		''' <value>The WebColorType metadata provider</value>
		Public Overrides ReadOnly Property WebColorType As Providers.Web.WebColorType
			Get
				' The getter throws on every read, and no WebColorType object is created.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebStyleSheetColor metadata provider
		''' </summary>
		''' <value>The WebStyleSheetColor metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheetColor As Providers.Web.WebStyleSheetColor
			Get
				' The getter throws on read; it is the last of the style sheet members.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebLogin throws, so no login object is available from this provider.
		''' </summary>
		Public Overrides ReadOnly Property WebLogin As Providers.Web.WebLogin
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebPasswordReset throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebPasswordReset As Providers.Web.WebPasswordReset
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebEditedDocument throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WebEditedDocument As Providers.Web.WebEditedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebProcess throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WebProcess As Providers.Web.WebProcess
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebTrustedSite throws before any site entry exists.
		''' </summary>
		Public Overrides ReadOnly Property WebTrustedSite As Providers.Web.WebTrustedSite
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSiteSubscription is a Web type. Subscription, SubscriptionInfo and SubscriptionUser,
		''' later, are typed directly in Providers.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteSubscription As Providers.Web.WebSiteSubscription
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebStream throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebStream As Providers.Web.WebStream
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebSubscribedAction throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WebSubscribedAction As Providers.Web.WebSubscribedAction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebVisit throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WebVisit As Providers.Web.WebVisit
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SmsConfirmation is typed from Providers.Web even though its name has no Web prefix.
		''' </summary>
		Public Overrides ReadOnly Property SmsConfirmation As Providers.Web.SmsConfirmation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' IPAddress is also a Providers.Web type and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property IPAddress As Providers.Web.IPAddress
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AuthenticatorSession is the last Providers.Web override in this run and throws like the
		''' others.
		''' </summary>
		Public Overrides ReadOnly Property AuthenticatorSession As Providers.Web.AuthenticatorSession
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerSorting comes from Explorers. ExplorerView and the related members, later, share
		''' that namespace.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerSorting As Providers.Explorers.ExplorerSorting
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerItems throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerItems As Providers.Explorers.ExplorerItems
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MapOverlay throws on read.
		''' </summary>
		Public Overrides ReadOnly Property MapOverlay As Providers.MapOverlay
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DtSearchNoiseList throws, and so do DtSearchLog and dtSearchHelper below.
		''' </summary>
		Public Overrides ReadOnly Property DtSearchNoiseList As Providers.DtSearchNoiseList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DtSearchLog throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property DtSearchLog As Providers.DtSearchLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' VB ignores case, so this override matches the base member whatever capitalisation is
		''' used.
		''' </summary>
		Public Overrides ReadOnly Property dtSearchHelper As Providers.dtSearchHelper
			Get
				' The type name Providers.dtSearchHelper would bind whatever its capitalisation,
				' since VB type names are case-insensitive as well.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ZipNode comes from GeneralZIP and is unrelated to ZipCode, an AddressBook type further
		''' down.
		''' </summary>
		Public Overrides ReadOnly Property ZipNode As Providers.GeneralZIP.ZipNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FormData throws, and FormFolder below throws too.
		''' </summary>
		Public Overrides ReadOnly Property FormData As Providers.FormData
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FormFolder throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property FormFolder As Providers.FormFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ContactPosition is an AddressBook type and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property ContactPosition As Providers.AddressBook.ContactPosition
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SQLView throws before any query could run.
		''' </summary>
		Public Overrides ReadOnly Property SQLView As Providers.SQLView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NextFormCriteria is a MetaForms type declared without the MetaForms_ prefix, and it
		''' throws like those members.
		''' </summary>
		Public Overrides ReadOnly Property NextFormCriteria As Providers.MetaForms.NextFormCriteria
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AddressFormat throws, and AddressFormatCountry below throws too.
		''' </summary>
		Public Overrides ReadOnly Property AddressFormat As Providers.AddressBook.AddressFormat
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AddressFormatCountry throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property AddressFormatCountry As Providers.AddressBook.AddressFormatCountry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Country is AddressBook.Country, which is distinct from the LicenseManager.Country
		''' returned by LicenseManager_Country.
		''' </summary>
		Public Overrides ReadOnly Property Country As Providers.AddressBook.Country
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CountryAlias throws on read.
		''' </summary>
		Public Overrides ReadOnly Property CountryAlias As Providers.AddressBook.CountryAlias
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TelleRaAddressBook is an AddressBook type and throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property TelleRaAddressBook As Providers.AddressBook.TelleRaAddressBook
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TabItem comes from Designer, and XamlControl below shares that namespace.
		''' </summary>
		Public Overrides ReadOnly Property TabItem As Providers.Designer.TabItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' XamlControl throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property XamlControl As Providers.Designer.XamlControl
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' GartaniaTracking throws on read.
		''' </summary>
		Public Overrides ReadOnly Property GartaniaTracking As Providers.GartaniaTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UserDefinedMenu comes from Menu, as do UserDefinedMenuItem and ContextMenu.
		''' </summary>
		Public Overrides ReadOnly Property UserDefinedMenu As Providers.Menu.UserDefinedMenu
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UserDefinedMenuItem throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property UserDefinedMenuItem As Providers.Menu.UserDefinedMenuItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' NodeBase is typed Nodes.NodeBase and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property NodeBase As Providers.Nodes.NodeBase
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The fully qualified type Providers.Menu.ContextMenu keeps this override apart from any
		''' other ContextMenu type that is in scope.
		''' </summary>
		Public Overrides ReadOnly Property ContextMenu As Providers.Menu.ContextMenu
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' TaskList throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property TaskList As Providers.TaskList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileStatusProperty throws, mirroring DocumentStatusProperty.
		''' </summary>
		Public Overrides ReadOnly Property FileStatusProperty As Providers.FileStatusProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileStatusPropertyFileStatus throws on read, mirroring
		''' DocumentStatusPropertyDocumentStatus.
		''' </summary>
		Public Overrides ReadOnly Property FileStatusPropertyFileStatus As Providers.FileStatusPropertyFileStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowSendEvent is declared apart from the Workflow members below but behaves the same
		''' way.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowSendEvent As Providers.WorkflowSendEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CheckInParameters throws before any parameter object is built.
		''' </summary>
		Public Overrides ReadOnly Property CheckInParameters As Providers.CheckInParameters
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MailListType comes from MailList, as do DocumentMailList and DocumentMailListPart.
		''' </summary>
		Public Overrides ReadOnly Property MailListType As Providers.MailList.MailListType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentMailList throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property DocumentMailList As Providers.MailList.DocumentMailList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentMailListPart throws on read.
		''' </summary>
		Public Overrides ReadOnly Property DocumentMailListPart As Providers.MailList.DocumentMailListPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CustomSendTo throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property CustomSendTo As Providers.CustomSendTo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CustomTimePeriod throws. Archiving.Period, later, belongs to a separate override.
		''' </summary>
		Public Overrides ReadOnly Property CustomTimePeriod As Providers.CustomTimePeriod
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AutomaticDiscardingCode throws, as AutomaticDiscardingArchiveFolder does earlier.
		''' </summary>
		Public Overrides ReadOnly Property AutomaticDiscardingCode As Providers.AutomaticDiscardingCode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DBUpdateTrack throws on read.
		''' </summary>
		Public Overrides ReadOnly Property DBUpdateTrack As Providers.DBUpdateTrack
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MetaForms_Skin uses the MetaForms_ prefix, but its type, Providers.MetaFormSkin, lies
		''' outside the MetaForms namespace.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_Skin As Providers.MetaFormSkin
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Workflow members throw too. No workflow data can be read through this provider.
		''' </summary>
		Public Overrides ReadOnly Property Workflow As Providers.Workflow
			Get
				' The getter throws with the default message, and no workflow object is created.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowVersion throws. The WorkflowVersion members below are separate overrides.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowVersion As Providers.WorkflowVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowVersionMethod throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowVersionMethod As Providers.WorkflowVersionMethod
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowVersionProperty throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowVersionProperty As Providers.WorkflowVersionProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowInstance throws, and WorkflowInstanceNode below throws too.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowInstance As Providers.WorkflowInstance
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowInstanceNode throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowInstanceNode As Providers.WorkflowInstanceNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SystemEvent throws. WorkflowSystemEvent below is its own override.
		''' </summary>
		Public Overrides ReadOnly Property SystemEvent As Providers.SystemEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowSystemEvent throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowSystemEvent As Providers.WorkflowSystemEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowAccess throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowAccess As Providers.WorkflowAccess
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowExternalSiteRelation throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowExternalSiteRelation As Providers.WorkflowExternalSiteRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentShortCut is typed directly in Providers and is separate from Shortcut.Shortcut.
		''' </summary>
		Public Overrides ReadOnly Property DocumentShortCut As Providers.DocumentShortCut
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowTracking and the earlier GartaniaTracking are independent overrides, and both
		''' throw.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowTracking As Providers.WorkflowTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ZipCode is an AddressBook type and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property ZipCode As Providers.AddressBook.ZipCode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LogEntry begins the Log-typed members. LogMerge, LogException, PermissionLogEntry,
		''' ModificationLog and OfflineModificationLog all throw too.
		''' </summary>
		Public Overrides ReadOnly Property LogEntry As Providers.Log.LogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LogMerge throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property LogMerge As Providers.Log.LogMerge
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LogException is Log.LogException, a different type from the LogExceptionItem declared
		''' later directly in Providers.
		''' </summary>
		Public Overrides ReadOnly Property LogException As Providers.Log.LogException
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PermissionLogEntry throws on read.
		''' </summary>
		Public Overrides ReadOnly Property PermissionLogEntry As Providers.Log.PermissionLogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ModificationLog throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property ModificationLog As Providers.Log.ModificationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' OfflineModificationLog throws and is the last of the Log members.
		''' </summary>
		Public Overrides ReadOnly Property OfflineModificationLog As Providers.Log.OfflineModificationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ContactExclusion throws, and a separate exclusion override further down throws as well.
		''' </summary>
		Public Overrides ReadOnly Property ContactExclusion As Providers.AddressBook.ContactExclusion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExternalPublishSite begins the ExternalPublish-typed members, and each of them throws.
		''' </summary>
		Public Overrides ReadOnly Property ExternalPublishSite As Providers.ExternalPublish.ExternalPublishSite
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExternalPublishNode throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property ExternalPublishNode As Providers.ExternalPublish.ExternalPublishNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExternalPublishedElement throws on read.
		''' </summary>
		Public Overrides ReadOnly Property ExternalPublishedElement As Providers.ExternalPublish.ExternalPublishedElement
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchQuery is an ExternalPublish type, not a Search type, despite its name.
		''' </summary>
		Public Overrides ReadOnly Property SearchQuery As Providers.ExternalPublish.SearchQuery
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileReportObject comes from DocumentsAndFiles and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property FileReportObject As Providers.DocumentsAndFiles.FileReportObject
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileRolloutHistory throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property FileRolloutHistory As Providers.DocumentsAndFiles.FileRolloutHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Email is typed Email.Email, and EmailMessage below shares that namespace.
		''' </summary>
		Public Overrides ReadOnly Property Email As Providers.Email.Email
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EmailMessage throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property EmailMessage As Providers.Email.EmailMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TemporaryLicense throws, and License and its related members throw too.
		''' </summary>
		Public Overrides ReadOnly Property TemporaryLicense As Providers.TemporaryLicense
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The property name carries the CopyCutPaste prefix, while its type, ObjectIdent, takes
		''' that prefix from its namespace instead.
		''' </summary>
		Public Overrides ReadOnly Property CopyCutPasteObjectIdent As Providers.CopyCutPaste.ObjectIdent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CopyCutPasteCommand throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property CopyCutPasteCommand As Providers.CopyCutPaste.Command
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CopyCutPasteObjectsInfo throws on read.
		''' </summary>
		Public Overrides ReadOnly Property CopyCutPasteObjectsInfo As Providers.CopyCutPaste.ObjectsInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LinkedPicture throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property LinkedPicture As Providers.LinkedPicture
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Synonym comes from the Search namespace and throws.
		''' </summary>
		Public Overrides ReadOnly Property Synonym As Providers.Search.Synonym
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LetterMailingList throws, and LetterMailingListEntry below throws too.
		''' </summary>
		Public Overrides ReadOnly Property LetterMailingList As Providers.LetterMailing.LetterMailingList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' LetterMailingListEntry throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property LetterMailingListEntry As Providers.LetterMailing.LetterMailingListEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WorkflowActivityLogEntry throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WorkflowActivityLogEntry As Providers.WorkflowActivityLogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Subscription throws, and so do SubscriptionInfo and SubscriptionUser below.
		''' </summary>
		Public Overrides ReadOnly Property Subscription As Providers.Subscription
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SubscriptionInfo throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property SubscriptionInfo As Providers.SubscriptionInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SubscriptionUser throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property SubscriptionUser As Providers.SubscriptionUser
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' HotKey throws on read.
		''' </summary>
		Public Overrides ReadOnly Property HotKey As Providers.HotKey
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Configuration is typed Configuration.Configuration and throws.
		''' </summary>
		Public Overrides ReadOnly Property Configuration As Providers.Configuration.Configuration
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UserMobile comes from Users and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property UserMobile As Providers.Users.UserMobile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' StateArchiveDocument begins the Archiving-typed members. ArchiveDocument, later, is also
		''' an Archiving type.
		''' </summary>
		Public Overrides ReadOnly Property StateArchiveDocument As Providers.Archiving.StateArchiveDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This returns Archiving.Company, which is a different type from the CompanyPart returned
		''' by Company.
		''' </summary>
		Public Overrides ReadOnly Property StateArchiveCompany As Providers.Archiving.Company
			Get
				' The message is the default one, so Message alone does not show whether the
				' company or the person member failed.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This returns Archiving.Person, which is a different type from the PersonPart returned by
		''' Person.
		''' </summary>
		Public Overrides ReadOnly Property StateArchivePerson As Providers.Archiving.Person
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Period is Archiving.Period and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property Period As Providers.Archiving.Period
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PeriodDocument throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property PeriodDocument As Providers.Archiving.PeriodDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TestResultItem, EnvironmentStatisticsItem and SQLServerSystemInfo also name themselves
		''' in the exception message.
		''' </summary>
		Public Overrides ReadOnly Property TestResultItem As Providers.TestResultItem
			Get
				' Keep this string in step with the property name if the member is renamed.
				Throw New NotImplementedException("TestResultItem")
			End Get
		End Property

		''' <summary>
		''' EnvironmentStatisticsItem puts its name in Message, but EnvironmentStatistics further
		''' down does not.
		''' </summary>
		Public Overrides ReadOnly Property EnvironmentStatisticsItem As Providers.EnvironmentStatisticsItem
			Get
				Throw New NotImplementedException("EnvironmentStatisticsItem")
			End Get
		End Property

		''' <summary>
		''' LogExceptionItem throws without a message, unlike TestResultItem and
		''' EnvironmentStatisticsItem just above it.
		''' </summary>
		Public Overrides ReadOnly Property LogExceptionItem As Providers.LogExceptionItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerView joins ExplorerSorting and ExplorerItems in the Explorers namespace.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerView As Providers.Explorers.ExplorerView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerColumnDescriptor throws on read.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerColumnDescriptor As Providers.Explorers.ExplorerColumnDescriptor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ObjectCustomFieldValue is an Explorers type and throws.
		''' </summary>
		Public Overrides ReadOnly Property ObjectCustomFieldValue As Providers.Explorers.ObjectCustomFieldValue
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerCellFormattingRule throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerCellFormattingRule As Providers.Explorers.ExplorerCellFormattingRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ExplorerViewUserRelation throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerViewUserRelation As Providers.Explorers.ExplorerViewUserRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DebugInfo throws, so any code that reads it gets the exception just as other callers do.
		''' </summary>
		Public Overrides ReadOnly Property DebugInfo As Providers.DebugInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ADOU comes from the AD namespace, as does AdMappingItem below.
		''' </summary>
		Public Overrides ReadOnly Property ADOU As Providers.AD.ADOU
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PropertyChangeRule is typed PropertyChangeRule.PropertyChangeRule and throws.
		''' </summary>
		Public Overrides ReadOnly Property PropertyChangeRule As Providers.PropertyChangeRule.PropertyChangeRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' RuntimeMFRule is typed RuntimeMFRule.RuntimeMFRule and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property RuntimeMFRule As Providers.RuntimeMFRule.RuntimeMFRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' PerfomanceTestResult begins the PerfomanceTest members, whose names must match the base
		''' spelling for each override to bind.
		''' </summary>
		Public Overrides ReadOnly Property PerfomanceTestResult As Providers.PerfomanceTest.PerfomanceTestResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EnvironmentStatistics throws without a message, unlike EnvironmentStatisticsItem.
		''' </summary>
		Public Overrides ReadOnly Property EnvironmentStatistics As Providers.PerfomanceTest.EnvironmentStatistics
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SQLServerSystemInfo As Providers.PerfomanceTest.SQLServerSystemInfo
			Get
				' This carries a message, but the sibling PerfomanceTest members above do not.
				Throw New NotImplementedException("SQLServerSystemInfo")
			End Get
		End Property

		''' <summary>
		''' ImageRule comes from ImageMetadata and throws.
		''' </summary>
		Public Overrides ReadOnly Property ImageRule As Providers.ImageMetadata.ImageRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AdMappingItem throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property AdMappingItem As Providers.AD.AdMappingItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Feature throws. FeatureTrack, later, is a separate override.
		''' </summary>
		Public Overrides ReadOnly Property Feature As Providers.Feature
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OutlookAppointment As Providers.OutlookAppointment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SearchLogItem is typed directly in Providers, not in the Search namespace.
		''' </summary>
		Public Overrides ReadOnly Property SearchLogItem As Providers.SearchLogItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ArchiveDocument is an Archiving type and throws.
		''' </summary>
		Public Overrides ReadOnly Property ArchiveDocument As Providers.Archiving.ArchiveDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CustomImage throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property CustomImage As Providers.CustomImage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DocumentStatusTracking throws, and FileStatusTracking below mirrors it.
		''' </summary>
		Public Overrides ReadOnly Property DocumentStatusTracking As Providers.DocumentStatusTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FileStatusTracking throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property FileStatusTracking As Providers.FileStatusTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Subject throws on read.
		''' </summary>
		Public Overrides ReadOnly Property Subject As Providers.Subject
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CaseArchiveMapping throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property CaseArchiveMapping As Providers.CaseArchiveMapping
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostShipment begins the DigitalPost members, each typed directly in Providers and
		''' each throwing.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostShipment As Providers.DigitalPostShipment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostAttachment throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostAttachment As Providers.DigitalPostAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostReceivedMessage throws. DigitalPostMessage below is a separate override.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostReceivedMessage As Providers.DigitalPostReceivedMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostMessage throws on read.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostMessage As Providers.DigitalPostMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostLog throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostLog As Providers.DigitalPostLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostSenderSystem throws, and DigitalPostReceiverSystem below does too.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostSenderSystem As Providers.DigitalPostSenderSystem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DigitalPostReceiverSystem throws and is the last of the DigitalPost members.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostReceiverSystem As Providers.DigitalPostReceiverSystem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' MailRoomBatchDocument throws on read.
		''' </summary>
		Public Overrides ReadOnly Property MailRoomBatchDocument As Providers.MailRoomBatchDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This throws as well, so ConnectionString is the only connection information this
		''' provider exposes.
		''' </summary>
		Public Overrides ReadOnly Property DatabaseConnection As Providers.DatabaseConnection.DatabaseConnection
			Get
				' The constructor's check that a connection string exists has no bearing on this
				' getter, which throws regardless.
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UpgradeTimeSlot throws, and CustomerUpgrade below throws too.
		''' </summary>
		Public Overrides ReadOnly Property UpgradeTimeSlot As Providers.UpgradeTimeSlot
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CustomerUpgrade throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property CustomerUpgrade As Providers.CustomerUpgrade
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Alert is typed Alert.Alert and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property Alert As Providers.Alert.Alert
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Activity is typed Activity.Activity and throws on read.
		''' </summary>
		Public Overrides ReadOnly Property Activity As Providers.Activity.Activity
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The Agenda overrides follow, with other members mixed in. Their order does not have to
		''' match the base class.
		''' </summary>
		Public Overrides ReadOnly Property AgendaFolder As Providers.Agenda.Folder
			Get
				Throw New NotImplementedException
			End Get
		End Property
		''' <summary>
		''' AgendaCommittee follows AgendaFolder with no blank line between them, which has no
		''' effect on either override.
		''' </summary>
		Public Overrides ReadOnly Property AgendaCommittee As Providers.Agenda.Committee
			Get
				Throw New NotImplementedException
			End Get
		End Property
		''' <summary>
		''' AgendaCommitteeMember throws on read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaCommitteeMember As Providers.Agenda.CommitteeMember
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaFunction is typed Agenda.AgendaFunction, which is distinct from the [Function]
		''' override earlier.
		''' </summary>
		Public Overrides ReadOnly Property AgendaFunction As Providers.Agenda.AgendaFunction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' UpdateInfo sits among the Agenda members but is typed directly in Providers.
		''' </summary>
		Public Overrides ReadOnly Property UpdateInfo As Providers.UpdateInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaMeeting throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property AgendaMeeting As Providers.Agenda.AgendaMeeting
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ReportTypeRelation throws without a message, unlike Report and the other report getters
		''' that name themselves.
		''' </summary>
		Public Overrides ReadOnly Property ReportTypeRelation As Providers.ReportTypeRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaMeetingMember throws on read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaMeetingMember As Providers.Agenda.AgendaMeetingMember
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This exclusion override is independent of ContactExclusion, and both throw.
		''' </summary>
		Public Overrides ReadOnly Property OutlookExclusion As Providers.OutlookExclusion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' InstallationHistory throws, as Installation does.
		''' </summary>
		Public Overrides ReadOnly Property InstallationHistory As Providers.InstallationHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaItem throws, and AgendaItemForMerge and AgendaItemHistory below throw too.
		''' </summary>
		Public Overrides ReadOnly Property AgendaItem As Providers.Agenda.AgendaItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaItemForMerge throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property AgendaItemForMerge As Providers.Agenda.AgendaItemForMerge
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaItemHistory throws on read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaItemHistory As Providers.Agenda.AgendaItemHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaAttachment throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaAttachment As Providers.Agenda.AgendaAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' DtSearchQueryValidationRule throws, as the other DtSearch members do.
		''' </summary>
		Public Overrides ReadOnly Property DtSearchQueryValidationRule As Providers.DtSearchQueryValidationRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' ReplacementRule throws on read.
		''' </summary>
		Public Overrides ReadOnly Property ReplacementRule As Providers.ReplacementRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaGeneratedDocument throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property AgendaGeneratedDocument As Providers.Agenda.AgendaGeneratedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' General throws on read.
		''' </summary>
		Public Overrides ReadOnly Property General As Providers.General
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Currency throws, and CurrencyRate below throws too.
		''' </summary>
		Public Overrides ReadOnly Property Currency As Providers.Currency
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' CurrencyRate throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property CurrencyRate As Providers.CurrencyRate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaAnnotatedDocument throws on read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaAnnotatedDocument As Providers.Agenda.AgendaAnnotatedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' AgendaNote is an Agenda type, separate from Note, NoteType and NoteProfile.
		''' </summary>
		Public Overrides ReadOnly Property AgendaNote As Providers.Agenda.AgendaNote
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' FeatureTrack throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property FeatureTrack As Providers.FeatureTrack
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' ComposePdfOutputTab throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property ComposePdfOutputTab As Providers.ComposePdfOutputTab
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The Signing members throw like the rest.
		''' </summary>
		Public Overrides ReadOnly Property Envelope As Providers.Signing.Envelope
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' EnvelopeDocument throws on read.
		''' </summary>
		Public Overrides ReadOnly Property EnvelopeDocument As Providers.Signing.EnvelopeDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Signer throws, and so do SignerRoleType and SignerRole below.
		''' </summary>
		Public Overrides ReadOnly Property Signer As Providers.Signing.Signer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SignerRoleType throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property SignerRoleType As Providers.Signing.SignerRoleType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SignerRole throws on every read.
		''' </summary>
		Public Overrides ReadOnly Property SignerRole As Providers.Signing.SignerRole
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' SigningMessage throws on read.
		''' </summary>
		Public Overrides ReadOnly Property SigningMessage As Providers.Signing.SigningMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' RecycleBinQueueEntry returns RecycleBin.QueueEntry and throws.
		''' </summary>
		Public Overrides ReadOnly Property RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Conversation is typed Providers.Conversation, a different type from the
		''' ConversationV2.Conversation that ConversationV2 returns.
		''' </summary>
		Public Overrides ReadOnly Property Conversation As Providers.Conversation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' APIApplication comes before APIUser here, the reverse of the base class. Override order
		''' is irrelevant because matching is by name and signature.
		''' </summary>
		Public Overrides ReadOnly Property APIApplication As Providers.API.APIApplication
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' APIUser throws with the runtime's default message.
		''' </summary>
		Public Overrides ReadOnly Property APIUser As Providers.API.APIUser
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebHook is typed WebHook.WebHook, and WebHookEvent below shares that namespace.
		''' </summary>
		Public Overrides ReadOnly Property WebHook As Providers.WebHook.WebHook
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' WebHookEvent throws on read.
		''' </summary>
		Public Overrides ReadOnly Property WebHookEvent As Providers.WebHook.WebHookEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PublishedToOneDriveItem As Providers.OneDrive.PublishedToOneDriveItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This is the last override. Every abstract member of the base class has one here; if any
		''' were missing, the class would not compile.
		''' </summary>
		Public Overrides ReadOnly Property ConversationV2 As Providers.ConversationV2.Conversation
			Get
				Throw New NotImplementedException
			End Get
		End Property

	End Class
End Namespace
