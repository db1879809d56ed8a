Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Providers.Checking

Namespace Model
	''' <summary>
	''' The provider class for the provider model.
	''' </summary>
	Partial Public MustInherit Class Provider
		''' <summary>
		''' Protected so derived providers can set or replace the default context after
		''' construction. DefaultModificationContext reads this field directly, so callers see the
		''' latest value assigned here.
		''' </summary>
		Protected _ModificationContext As ModificationContext

		''' <summary>
		''' Every provider gets a CheckCode stamped from the local clock plus the guard flag. Both
		''' constructors pass through here, so no provider is left without one.
		''' </summary>
		Public Sub New(inIsGuarded As Boolean)
			' VB converts True to -1 and False to 0. That appends "-1" or "0" to the pattern, and
			' both are copied as literal characters by a custom date format. Example: a provider
			' created on the 5th at 14:03:27.123 gets "051403271230" when unguarded and
			' "05140327123-1" when guarded. Only the day of the month is used, so a code can recur
			' a month later. Two providers with the same flag created in the same millisecond get
			' equal codes.
			Me.CheckCode = DateTime.Now().ToString("ddHHmmssfff" + CStr(CInt(inIsGuarded)))
		End Sub

		''' <summary>
		''' Use this overload to give the provider a default modification context. The
		''' single-argument overload leaves it as Nothing.
		''' </summary>
		Public Sub New(inDefaultModificationContext As ModificationContext, inIsGuarded As Boolean)
			' This must stay the first statement, because VB only allows a chained constructor
			' call there. CheckCode is therefore set before the context is stored.
			Me.New(inIsGuarded)
			' The context is stored exactly as passed, with no check. Nothing is accepted and
			' gives the same state as the single-argument constructor.
			Me._ModificationContext = inDefaultModificationContext
		End Sub

		''' <summary>
		''' Returns the context given at construction. It is Nothing when none was given and no
		''' derived class has assigned _ModificationContext since.
		''' </summary>
		Public ReadOnly Property DefaultModificationContext As ModificationContext
			Get
				Return Me._ModificationContext
			End Get
		End Property

		''' <summary>
		''' Gets the document key provider.
		''' </summary>
		''' <value>The document key provider.</value>
		Public MustOverride ReadOnly Property DocumentKey As Providers.DocumentKey

		''' <summary>
		''' Gets the address provider.
		''' </summary>
		''' <value>The address provider.</value>
		Public MustOverride ReadOnly Property Address As Providers.Users.Address

		''' <summary>
		''' Gets the address type provider.
		''' </summary>
		''' <value>The address type provider.</value>
		Public MustOverride ReadOnly Property AddressType As Providers.AddressBook.AddressType

		''' <summary>
		''' Gets the archive folder provider.
		''' </summary>
		''' <value>The archive folder provider.</value>
		Public MustOverride ReadOnly Property ArchiveFolder As Providers.ArchiveFolder

		''' <summary>
		''' Gets the notification folder provider.
		''' </summary>
		''' <value>The notification folder provider.</value>
		Public MustOverride ReadOnly Property NotificationFolder As Providers.NotificationFolder

		''' <summary>
		''' Gets the document flow folder provider
		''' </summary>
		''' <value>The document flow folder provider.</value>
		Public MustOverride ReadOnly Property DocumentFlowFolder As Providers.DocumentFlowFolder

		''' <summary>
		''' Undocumented abstract members still bind every concrete provider. A subclass that leaves
		''' one out does not compile, so each member added to this class needs an override in every
		''' provider, including the Access one.
		''' </summary>
		Public MustOverride ReadOnly Property DocumentFlowDisplayStatusItem As Providers.DocumentFlowDisplayStatusItem

		''' <summary>
		''' This is a separate member from ArchiveFolder and has its own type. Supplying one does
		''' not supply the other.
		''' </summary>
		Public MustOverride ReadOnly Property AutomaticDiscardingArchiveFolder As Providers.AutomaticDiscardingArchiveFolder

		''' <summary>
		''' This is separate from TemplateFolder further down. The two members return different
		''' types and must each be overridden.
		''' </summary>
		Public MustOverride ReadOnly Property TemplateArchiveFolder As Providers.TemplateArchiveFolder

		''' <summary>
		''' Gets the check provider.
		''' </summary>
		''' <value>The check provider.</value>
		Public MustOverride ReadOnly Property Check As Providers.Check.Check

		''' <summary>
		''' Gets the company provider.
		''' </summary>
		''' <value>The company provider.</value>
		Public MustOverride ReadOnly Property Company As Providers.CompanyPart

		''' <summary>
		''' Gets the contact provider.
		''' </summary>
		''' <value>The contact provider.</value>
		Public MustOverride ReadOnly Property Contact As Providers.AddressBook.Contact

		''' <summary>
		''' This type comes from AddressBook, while Company and Person return CompanyPart and
		''' PersonPart. The member name alone does not show which namespace the return type lives
		''' in.
		''' </summary>
		Public MustOverride ReadOnly Property CompanyPersonRelation As Providers.AddressBook.CompanyPersonRelation

		''' <summary>
		''' This is distinct from the Search.SearchResult member. An address-book search and the
		''' general search are exposed through different types.
		''' </summary>
		Public MustOverride ReadOnly Property ContactSearchResult As Providers.AddressBook.ContactSearchResult

		''' <summary>
		''' Gets the customer provider.
		''' </summary>
		''' <value>The customer provider.</value>
		Public MustOverride ReadOnly Property Customer As Providers.Customer

		''' <summary>
		''' Gets the consultant provider
		''' </summary>
		''' <value>The consultant provider</value>
		Public MustOverride ReadOnly Property Consultant As Providers.Consultant

		''' <summary>
		''' Gets the ads-message provider.
		''' </summary>
		''' <value>The ads-message provider.</value>
		Public MustOverride ReadOnly Property AdsMessage As Providers.AdsMessage

		''' <summary>
		''' Gets the survey messsage provider
		''' </summary>
		''' <value>The survey provider</value>
		Public MustOverride ReadOnly Property Survey As Providers.Survey

		''' <summary>
		''' Gets the price provider
		''' </summary>
		''' <value>The price provider</value>
		Public MustOverride ReadOnly Property Price As Providers.Price

		''' <summary>
		''' Gets the country provider
		''' </summary>
		''' <value>The country  provider</value>
		Public MustOverride ReadOnly Property LicenseManager_Country As Providers.LicenseManager.Country

		''' <summary>
		''' Gets the version provider.
		''' </summary>
		Public MustOverride ReadOnly Property Version As Providers.Version

		''' <summary>
		''' Gets the report provider
		''' </summary>
		''' <value>The report provider</value>
		Public MustOverride ReadOnly Property Report As Providers.Report

		''' <summary>
		''' Gets the report-version provider
		''' </summary>
		''' <value>The report-version provider</value>
		Public MustOverride ReadOnly Property ReportVersion As Providers.ReportVersion


		''' <summary>
		''' Gets the report-customer provider
		''' </summary>
		''' <value>The report-customer provider</value>
		Public MustOverride ReadOnly Property ReportCustomer As Providers.ReportCustomer

		''' <summary>
		''' Gets the report-log provider
		''' </summary>
		''' <value>The report-log provider</value>
		Public MustOverride ReadOnly Property ReportDownloadsLog As Providers.ReportDownloadsLog

		''' <summary>
		''' Gets the custom label item provider
		''' </summary>
		''' <value>The custom label item provider</value>
		Public MustOverride ReadOnly Property CustomLabelItem As Providers.Localization.CustomLabelItem

		''' <summary>
		''' Gets the custom label item change log provider
		''' </summary>
		''' <value>The custom label item change log provider</value>
		Public MustOverride ReadOnly Property CustomLabelItemChangeLog As Providers.Localization.CustomLabelItemChangeLog

		''' <summary>
		''' Gets the Destination log provider
		''' </summary>
		''' <value>The Destination log provider</value>
		Public MustOverride ReadOnly Property DestinationLog As Providers.Email.DestinationLog

		''' <summary>
		''' Gets the diagnostics provider
		''' </summary>
		''' <value>The diagnostics provider</value>
		Public MustOverride ReadOnly Property Diagnostics As Providers.Diagnostics

		''' <summary>
		''' Gets the document provider
		''' </summary>
		''' <value>The document provider</value>
		Public MustOverride ReadOnly Property Document As Providers.Document

		''' <summary>
		''' Gets the document content provider
		''' </summary>
		''' <value>The document content provider</value>
		Public MustOverride ReadOnly Property DocumentContent As Providers.DocumentContent

		''' <summary>
		''' Gets the document extension provider
		''' </summary>
		''' <value>The document extension provider</value>
		Public MustOverride ReadOnly Property DocumentExtension As Providers.DocumentExtension

		''' <summary>
		''' Gets the document format provider
		''' </summary>
		''' <value>The document format provider</value>
		Public MustOverride ReadOnly Property DocumentFormat As Providers.DocumentFormat

		''' <summary>
		''' Gets the document format extension provider
		''' </summary>
		''' <value>The document format extension provider</value>
		Public MustOverride ReadOnly Property DocumentFormatExtension As Providers.DocumentFormatExtension

		''' <summary>
		''' Indexing has four members: this one, UnusedIndexes, DocumentIndexData and
		''' DocumentIndexError. Each one is abstract on its own, so adding a fifth needs an override
		''' in every provider.
		''' </summary>
		Public MustOverride ReadOnly Property DocumentIndexing As Providers.Indexing.DocumentIndexing
		''' <summary>
		''' Gets the UnusedIndexes provider
		''' </summary>
		''' <value>The document index provider</value>
		Public MustOverride ReadOnly Property UnusedIndexes As Providers.Indexing.UnusedIndexes

		''' <summary>
		''' Gets the Document-Index-Data provider
		''' </summary>
		''' <value>The document index provider</value>
		Public MustOverride ReadOnly Property DocumentIndexData As Providers.Indexing.DocumentIndexData

		''' <summary>
		''' Gets the DocumentIndexError provider
		''' </summary>
		''' <value>The document index provider</value>
		Public MustOverride ReadOnly Property DocumentIndexError As Providers.Indexing.DocumentIndexError

		''' <summary>
		''' Gets the document status provider
		''' </summary>
		''' <value>The document status provider</value>
		Public MustOverride ReadOnly Property DocumentStatus As Providers.DocumentStatus

		''' <summary>
		''' Gets the DocumentStatusProperty provider
		''' </summary>
		''' <value>The DocumentStatusProperty provider</value>
		Public MustOverride ReadOnly Property DocumentStatusProperty As Providers.DocumentStatusProperty

		''' <summary>
		''' Gets the DocumentStatusPropertyDocumentStatus provider
		''' </summary>
		''' <value>The DocumentStatusPropertyDocumentStatus provider</value>
		Public MustOverride ReadOnly Property DocumentStatusPropertyDocumentStatus As Providers.DocumentStatusPropertyDocumentStatus

		''' <summary>
		''' Gets the document direction provider
		''' </summary>
		''' <value>The document direction provider</value>
		Public MustOverride ReadOnly Property DocumentDirection As Providers.DocumentDirection

		''' <summary>
		''' Gets the document store provider
		''' </summary>
		''' <value>The document store provider</value>
		Public MustOverride ReadOnly Property DocumentStore As Providers.DocumentStore

		''' <summary>
		''' Gets the document type provider
		''' </summary>
		''' <value>The document type provider</value>
		Public MustOverride ReadOnly Property DocumentType As Providers.DocumentType

		''' <summary>
		''' Gets the document flow type provider
		''' </summary>
		''' <value>The document flow type provider</value>
		Public MustOverride ReadOnly Property DocumentFlowType As Providers.DocumentFlowType

		''' <summary>
		''' Gets the document flow provider
		''' </summary>
		''' <value>The document flow provider</value>
		Public MustOverride ReadOnly Property DocumentFlow As Providers.DocumentFlow

		''' <summary>
		''' Gets the DocumentFlowPredefinedActor provider
		''' </summary>
		''' <value>The DocumentFlowPredefinedActor provider</value>
		Public MustOverride ReadOnly Property DocumentFlowPredefinedActor As Providers.DocumentFlowPredefinedActor

		''' <summary>
		''' Gets the DocumentFlowResponseType provider
		''' </summary>
		''' <value>The DocumentFlowResponseType provider</value>
		Public MustOverride ReadOnly Property DocumentFlowResponseType As Providers.DocumentFlowResponseType

		''' <summary>
		''' Gets the DocumentFlowAction provider
		''' </summary>
		''' <value>The DocumentFlowAction provider</value>
		Public MustOverride ReadOnly Property DocumentFlowAction As Providers.DocumentFlowAction

		''' <summary>
		''' Gets the document version provider
		''' </summary>
		''' <value>The document version provider</value>
		Public MustOverride ReadOnly Property DocumentVersion As Providers.DocumentVersion

		''' <summary>
		''' This is a separate member with its own type next to DocumentVersion. Overriding
		''' DocumentVersion does not satisfy it.
		''' </summary>
		Public MustOverride ReadOnly Property DocumentVersionForDocumentDataMove As Providers.DocumentVersionForDocumentDataMove

		''' <summary>
		''' Gets the e-mail-address provider
		''' </summary>
		''' <value>The e-mail-address provider</value>
		Public MustOverride ReadOnly Property EmailAddress As Providers.Users.EmailAddress

		''' <summary>
		''' Gets the e-mail-address-type provider
		''' </summary>
		''' <value>The e-mail-address-type provider</value>
		Public MustOverride ReadOnly Property EmailAddressType As Providers.AddressBook.EmailAddressType

		''' <summary>
		''' Gets the EncryptContract provider
		''' </summary>
		''' <value>The EncryptContract provider</value>
		Public MustOverride ReadOnly Property EncryptContract As Providers.EncryptContract

		''' <summary>
		''' Gets the event entry provider
		''' </summary>
		''' <value>The event entry provider.</value>
		Public MustOverride ReadOnly Property EventEntry As Providers.EventEntry

		''' <summary>
		''' Gets the file provider
		''' </summary>
		''' <value>The file provider</value>
		Public MustOverride ReadOnly Property File As Providers.File

		''' <summary>
		''' Gets the file-folder provider
		''' </summary>
		''' <value>The file-folder provider</value>
		Public MustOverride ReadOnly Property FileFolder As Providers.FileFolder

		''' <summary>
		''' Gets the file-status provider
		''' </summary>
		''' <value>The file-status provider</value>
		Public MustOverride ReadOnly Property FileStatus As Providers.FileStatus

		''' <summary>
		''' Gets the file-type provider
		''' </summary>
		''' <value>The file-type provider</value>
		Public MustOverride ReadOnly Property FileType As Providers.FileType

		''' <summary>
		''' Gets the file-type-folder provider
		''' </summary>
		''' <value>The file-type-folder provider</value>
		Public MustOverride ReadOnly Property FileTypeFolder As Providers.FileTypeFolder

		''' <summary>
		''' Gets the file-type-template-provider
		''' </summary>
		''' <value>The file-type-template-provider</value>
		Public MustOverride ReadOnly Property FileTypeTemplateDocument As Providers.FileTypeTemplateDocument

		''' <summary>
		''' Gets the funcion provider
		''' </summary>
		''' <value>The funcion provider</value>
		Public MustOverride ReadOnly Property [Function] As [Function]

		''' <summary>
		''' Gets the GeneralNotificationLink provider
		''' </summary>
		''' <value>The GeneralNotificationLink provider</value>
		Public MustOverride ReadOnly Property GeneralNotificationLink As Providers.GeneralNotificationLink

		''' <summary>
		''' Gets the GeneralNotificationType provider
		''' </summary>
		''' <value>The GeneralNotificationType provider</value>
		Public MustOverride ReadOnly Property GeneralNotificationType As Providers.GeneralNotificationType

		''' <summary>
		''' Gets the group provider
		''' </summary>
		''' <value>The group provider</value>
		Public MustOverride ReadOnly Property Group As Providers.Users.Group

		''' <summary>
		''' Gets the installation provider
		''' </summary>
		''' <value>The installation provider</value>
		Public MustOverride ReadOnly Property Installation As Providers.Installation

		''' <summary>
		''' Gets the instance provider
		''' </summary>
		''' <value>The instance provider</value>
		Public MustOverride ReadOnly Property Instance As Providers.Instance

		''' <summary>
		''' Gets the item provider
		''' </summary>
		''' <value>The item provider</value>
		Public MustOverride ReadOnly Property Item As Providers.Taxonomy.Item

		''' <summary>
		''' Gets the label provider
		''' </summary>
		''' <value>The label provider</value>
		Public MustOverride ReadOnly Property Label As Providers.Localization.Label

		''' <summary>
		''' Gets the label-item provider
		''' </summary>
		''' <value>The label-item provider</value>
		Public MustOverride ReadOnly Property LabelItem As Providers.Localization.LabelItem

		''' <summary>
		''' Gets the license provider
		''' </summary>
		''' <value>The license provider</value>
		Public MustOverride ReadOnly Property License As Providers.License

		''' <summary>
		''' Gets the license-module provider
		''' </summary>
		''' <value>The license-module provider</value>
		Public MustOverride ReadOnly Property LicenseModule As Providers.LicenseModule

		''' <summary>
		''' Gets the license language provider
		''' </summary>
		Public MustOverride ReadOnly Property LicenseLanguage As Providers.LicenseLanguage

		''' <summary>
		''' Gets the field provider.
		''' </summary>
		''' <value>The field provider.</value>
		Public MustOverride ReadOnly Property MetaForms_Field As Providers.MetaForms.Field

		''' <summary>
		''' Gets the field-enum-value provider.
		''' </summary>
		''' <value>The field-enum-value provider.</value>
		Public MustOverride ReadOnly Property MetaForms_FieldEnumValue As Providers.MetaForms.FieldEnumValue

		''' <summary>
		''' Gets the form provider.
		''' </summary>
		''' <value>The form provider.</value>
		Public MustOverride ReadOnly Property MetaForms_Form As Providers.MetaForms.Form

		''' <summary>
		''' Gets the form-version provider.
		''' </summary>
		''' <value>The form-version provider.</value>
		Public MustOverride ReadOnly Property MetaForms_FormVersion As Providers.MetaForms.FormVersion

		''' <summary>
		''' Gets the property-selection provider.
		''' </summary>
		''' <value>The property-selection provider.</value>
		Public MustOverride ReadOnly Property MetaForms_PropertySelection As Providers.MetaForms.PropertySelection

		''' <summary>
		''' Gets the value provider.
		''' </summary>
		''' <value>The value provider.</value>
		Public MustOverride ReadOnly Property MetaForms_Value As Providers.MetaForms.Value

		''' <summary>
		''' Gets the module provider
		''' </summary>
		''' <value>The module provider</value>
		Public MustOverride ReadOnly Property [Module] As Providers.[Module]

		''' <summary>
		''' Gets the most recently used (entry) provider
		''' </summary>
		''' <value>The most-recently-used provider</value>
		Public MustOverride ReadOnly Property MostRecentlyUsed As Providers.MostRecentlyUsed

		''' <summary>
		''' Gets the notification provider
		''' </summary>
		''' <value>The notification provider</value>
		Public MustOverride ReadOnly Property Notification As Providers.Notification

		''' <summary>
		''' Notification has five members here: Notification, this one, NotificationReference,
		''' NotificationReminder and NotificationReminderLog. Each must be overridden.
		''' </summary>
		Public MustOverride ReadOnly Property NotificationEmailSentDates As Providers.NotificationEmailSentDates

		''' <summary>
		''' Gets the notification-reference provider
		''' </summary>
		''' <value>The notification-reference provider</value>
		Public MustOverride ReadOnly Property NotificationReference As Providers.NotificationReference

		''' <summary>
		''' Gets the NotificationReminder provider
		''' </summary>
		''' <value>The NotificationReminder provider</value>
		Public MustOverride ReadOnly Property NotificationReminder As Providers.NotificationReminder

		''' <summary>
		''' This is kept apart from NotificationReminder. A provider must supply both.
		''' </summary>
		Public MustOverride ReadOnly Property NotificationReminderLog As Providers.NotificationReminderLog

		''' <summary>
		''' Gets the number-series provider
		''' </summary>
		''' <value>The number-series provider</value>
		Public MustOverride ReadOnly Property NumberSeries As Providers.NumberSeries

		''' <summary>
		''' Gets the number-series-year provider
		''' </summary>
		''' <value>The number-series-year provider</value>
		Public MustOverride ReadOnly Property NumberSeriesYear As Providers.NumberSeriesYear

		''' <summary>
		''' Gets the OrganizationalUnit provider
		''' </summary>
		''' <value>The OrganizationalUnit provider</value>
		Public MustOverride ReadOnly Property OrganizationalUnit As Providers.OrganizationalUnit

		''' <summary>
		''' Gets the OrganizationalUnitFolder provider
		''' </summary>
		''' <value>The OrganizationalUnitFolder provider</value>
		Public MustOverride ReadOnly Property OrganizationalUnitFolder As Providers.OrganizationalUnitFolder

		''' <summary>
		''' Gets the OrganizationHierachy provider
		''' </summary>
		''' <value>The OrganizationHierachy provider</value>
		Public MustOverride ReadOnly Property OrganizationHierachy As Providers.OrganizationHierachy

		''' <summary>
		''' Gets the Part provider
		''' </summary>
		''' <value>The Part provider</value>
		Public MustOverride ReadOnly Property Part As Providers.Part

		''' <summary>
		''' Gets the path-element provider
		''' </summary>
		''' <value>The path-element provider</value>
		Public MustOverride ReadOnly Property PathElement As Providers.PathElement

		''' <summary>
		''' Gets the permission provider
		''' </summary>
		''' <value>The permission provider</value>
		Public MustOverride ReadOnly Property Permission As Providers.Permission

		''' <summary>
		''' Gets the person provider
		''' </summary>
		''' <value>The person provider</value>
		Public MustOverride ReadOnly Property Person As Providers.PersonPart

		''' <summary>
		''' Gets the phone provider
		''' </summary>
		''' <value>The phone provider</value>
		Public MustOverride ReadOnly Property Phone As Providers.Users.Phone

		''' <summary>
		''' Gets the phone-type provider
		''' </summary>
		''' <value>The phone-type provider</value>
		Public MustOverride ReadOnly Property PhoneType As Providers.AddressBook.PhoneType

		''' <summary>
		''' Gets the property provider
		''' </summary>
		''' <value>The property provider</value>
		Public MustOverride ReadOnly Property [Property] As Providers.MicrosoftOfficeProperty.Property

		''' <summary>
		''' Gets the property-profile provider
		''' </summary>
		''' <value>The property-profile provider</value>
		Public MustOverride ReadOnly Property PropertyProfile As Providers.MicrosoftOfficeProperty.PropertyProfile

		''' <summary>
		''' Gets the role provider
		''' </summary>
		''' <value>The role provider</value>
		Public MustOverride ReadOnly Property Role As Providers.Role

		''' <summary>
		''' This sits between Role and Search, but declaration order has no effect. Overrides are
		''' matched by name and type, not by position.
		''' </summary>
		Public MustOverride ReadOnly Property RoleForItemSearchEntry As Providers.RoleForItemSearchEntry
		''' <summary>
		''' Gets the search provider
		''' </summary>
		''' <value>The search provider</value>
		Public MustOverride ReadOnly Property Search As Providers.Search.Search

		''' <summary>
		''' Gets the SearchFilterItem provider
		''' </summary>
		''' <value>The SearchFilterItem provider</value>
		Public MustOverride ReadOnly Property SearchFilterItem As Providers.SearchFilter.SearchFilterItem

		''' <summary>
		''' Gets the SearchPreferences provider
		''' </summary>
		''' <value>The SearchPreferences provider</value>
		Public MustOverride ReadOnly Property SearchPreferences As Providers.Search.SearchPreferences

		''' <summary>
		''' Gets the search-results provider
		''' </summary>
		''' <value>The search-results provider</value>
		Public MustOverride ReadOnly Property SearchResult As Providers.Search.SearchResult

		''' <summary>
		''' Gets the search-criteria provider
		''' </summary>
		''' <value>The search-criteria</value>
		Public MustOverride ReadOnly Property SearchCriteria As Providers.Search.SearchCriteria

		''' <summary>
		''' Gets the SearchResultView provider
		''' </summary>
		''' <value>The SearchResultView provider</value>
		Public MustOverride ReadOnly Property SearchResultView As Providers.SearchResultView

		''' <summary>
		''' Gets the SearchResultViewColumn provider
		''' </summary>
		''' <value>The SearchResultViewColumn provider</value>
		Public MustOverride ReadOnly Property SearchResultViewColumn As Providers.SearchResultViewColumn

		''' <summary>
		''' Gets the service-status provider
		''' </summary>
		Public MustOverride ReadOnly Property ServiceStatus As Providers.ServiceStatus

		''' <summary>
		''' Gets the service provider
		''' </summary>
		''' <value>The service provider</value>
		Public MustOverride ReadOnly Property Service As Providers.Service

		''' <summary>
		''' Gets the setting provider
		''' </summary>
		''' <value>The setting provider</value>
		Public MustOverride ReadOnly Property Setting As Providers.Setting.Value

		''' <summary>
		''' Gets the setting-log provider
		''' </summary>
		''' <value>The setting-log provider</value>
		Public MustOverride ReadOnly Property SettingLog As Providers.Setting.SettingLog

		''' <summary>
		''' Gets the task-type provider
		''' </summary>
		''' <value>The task-type provider</value>
		Public MustOverride ReadOnly Property TaskType As Providers.TaskType

		''' <summary>
		''' Gets the taxonomy-type provider
		''' </summary>
		''' <value>The taxonomy-type provider</value>
		Public MustOverride ReadOnly Property TaxonomyType As Providers.Taxonomy.TaxonomyType

		''' <summary>
		''' Gets the template folder provider
		''' </summary>
		''' <value>The template folder provider</value>
		Public MustOverride ReadOnly Property TemplateFolder As Providers.TemplateFolder

		''' <summary>
		''' Gets the test provider
		''' </summary>
		Public MustOverride ReadOnly Property Test As Providers.Test

		''' <summary>
		''' Gets the user provider
		''' </summary>
		''' <value>The user provider</value>
		Public MustOverride ReadOnly Property User As Providers.Users.User

		''' <summary>
		''' Gets the UserInformation provider
		''' </summary>
		''' <value>The UserInformation provider</value>
		Public MustOverride ReadOnly Property UserInformation As Providers.Users.UserInformation

		''' <summary>
		''' Gets the UserPreferences provider
		''' </summary>
		''' <value>The UserPreferences provider</value>
		Public MustOverride ReadOnly Property UserPreferences As Providers.Preferences.UserPreferences

		''' <summary>
		''' Gets the user-token provider
		''' </summary>
		''' <value>The user-token provider</value>
		Public MustOverride ReadOnly Property UserToken As Providers.UserToken

		''' <summary>
		''' Gets the view provider
		''' </summary>
		''' <value>The view provider</value>
		Public MustOverride ReadOnly Property View As Providers.View

		''' <summary>
		''' Gets the ViewStatus provider
		''' </summary>
		''' <value>The ViewStatus provider</value>
		Public MustOverride ReadOnly Property ViewStatus As Providers.ViewStatus

		''' <summary>
		''' Gets the WebServer metadata provider
		''' </summary>
		Public MustOverride ReadOnly Property WebServer As Providers.WebServer

		''' <summary>
		''' This is a separate member from OrganizationalUnitFolder, with its own type. Both must be
		''' overridden.
		''' </summary>
		Public MustOverride ReadOnly Property OUFolder As Providers.OUFolder

		''' <summary>
		''' Gets the Note metadata provider
		''' </summary>
		Public MustOverride ReadOnly Property Note As Providers.Note


		''' <summary>
		''' Gets the NoteType metadata provider
		''' </summary>
		Public MustOverride ReadOnly Property NoteType As Providers.NoteType

		''' <summary>
		''' Gets the NoteProfile metadata provider
		''' </summary>
		Public MustOverride ReadOnly Property NoteProfile As Providers.NoteProfile

		''' <summary>
		''' Gets the ContactType provider
		''' </summary>
		''' <value>The ContactType provider</value>
		Public MustOverride ReadOnly Property ContactType As Providers.AddressBook.ContactType

		''' <summary>
		''' Icon and IconFolder are both typed from the Icon namespace. Each needs its own override.
		''' </summary>
		Public MustOverride ReadOnly Property Icon As Providers.Icon.Icon
		Public MustOverride ReadOnly Property IconFolder As Providers.Icon.IconFolder

		''' <summary>
		''' This is distinct from DocumentShortCut further down. VB compares names without regard to
		''' case, so a member named DocumentShortcut would clash with that one, not with this.
		''' </summary>
		Public MustOverride ReadOnly Property Shortcut As Providers.Shortcut.Shortcut

		''' <summary>
		''' The four Favourites members are independent abstract members. None of them can be
		''' satisfied by returning another.
		''' </summary>
		Public MustOverride ReadOnly Property FavouriteFolder As Providers.Favourites.FavouriteFolder
		Public MustOverride ReadOnly Property FavouriteContent As Providers.Favourites.FavouriteContent
		Public MustOverride ReadOnly Property FavouriteTab As Providers.Favourites.FavouriteTab
		Public MustOverride ReadOnly Property FavouriteTemplate As Providers.Favourites.FavouriteTemplate


		''' <summary>
		''' This is the only member typed from the Integration namespace.
		''' </summary>
		Public MustOverride ReadOnly Property AutomaticFileCreation As Providers.Integration.AutomaticFileCreation

		''' <summary>
		''' The Web block runs from here to AuthenticatorSession. Every entry is a separate abstract
		''' member, so changes to the Web namespace usually touch many overrides in each provider.
		''' </summary>
		Public MustOverride ReadOnly Property WebSite As Providers.Web.WebSite
		Public MustOverride ReadOnly Property WebSiteThemeLayout As Providers.Web.WebSiteThemeLayout
		Public MustOverride ReadOnly Property WebSiteTheme As Providers.Web.WebSiteTheme
		Public MustOverride ReadOnly Property WebSiteThemeFontFamily As Providers.Web.WebSiteThemeFontFamily
		Public MustOverride ReadOnly Property WebSiteThemeBackgroundImage As Providers.Web.WebSiteThemeBackgroundImage
		Public MustOverride ReadOnly Property WebSiteThemePopular As Providers.Web.WebSiteThemePopular
		Public MustOverride ReadOnly Property WebPartDesign As Providers.Web.WebPartDesign

		''' <summary>
		''' Area and area-side designs are separate members from WebPartDesign above.
		''' </summary>
		Public MustOverride ReadOnly Property WebPartAreaDesign As Providers.Web.WebPartAreaDesign
		Public MustOverride ReadOnly Property WebPartAreaSideDesign As Providers.Web.WebPartAreaSideDesign

		''' <summary>
		''' WebFolder and WebFile are separate from FileFolder and File. Those return the
		''' document-management types, not the Web ones.
		''' </summary>
		Public MustOverride ReadOnly Property WebFolder As Providers.Web.WebFolder
		Public MustOverride ReadOnly Property WebFile As Providers.Web.WebFile

		''' <summary>
		''' Content templates, parts and zone templates each have their own member and type.
		''' </summary>
		Public MustOverride ReadOnly Property WebPartContentTemplate As Providers.Web.WebPartContentTemplate
		Public MustOverride ReadOnly Property WebPart As Providers.Web.WebPart
		Public MustOverride ReadOnly Property WebSiteZoneTemplate As Providers.Web.WebSiteZoneTemplate


		''' <summary>
		''' Comments and their attachments are separate members. A provider cannot return one for
		''' the other.
		''' </summary>
		Public MustOverride ReadOnly Property WebComment As Providers.Web.WebComment
		Public MustOverride ReadOnly Property WebCommentAttachment As Providers.Web.WebCommentAttachment
		Public MustOverride ReadOnly Property WebMenuDesign As Providers.Web.WebMenuDesign
		Public MustOverride ReadOnly Property WebLike As Providers.Web.WebLike
		Public MustOverride ReadOnly Property WebProjectSpaceTemplate As Providers.Web.WebProjectSpaceTemplate

		''' <summary>
		''' Style sheets, their items, colour types and style-sheet colours are four separate
		''' members.
		''' </summary>
		Public MustOverride ReadOnly Property WebStyleSheet As Providers.Web.WebStyleSheet
		Public MustOverride ReadOnly Property WebStyleSheetItem As Providers.Web.WebStyleSheetItem
		Public MustOverride ReadOnly Property WebColorType As Providers.Web.WebColorType
		Public MustOverride ReadOnly Property WebStyleSheetColor As Providers.Web.WebStyleSheetColor

		''' <summary>
		''' Login and password reset are exposed as separate members of the Web namespace.
		''' </summary>
		Public MustOverride ReadOnly Property WebLogin As Providers.Web.WebLogin
		Public MustOverride ReadOnly Property WebPasswordReset As Providers.Web.WebPasswordReset

		''' <summary>
		''' This is separate from the Document member. It returns Web.WebEditedDocument, not the
		''' document provider.
		''' </summary>
		Public MustOverride ReadOnly Property WebEditedDocument As Providers.Web.WebEditedDocument
		Public MustOverride ReadOnly Property WebProcess As Providers.Web.WebProcess
		Public MustOverride ReadOnly Property WebTrustedSite As Providers.Web.WebTrustedSite
		Public MustOverride ReadOnly Property WebSiteSubscription As Providers.Web.WebSiteSubscription
		Public MustOverride ReadOnly Property WebStream As Providers.Web.WebStream
		Public MustOverride ReadOnly Property WebSubscribedAction As Providers.Web.WebSubscribedAction
		Public MustOverride ReadOnly Property WebVisit As Providers.Web.WebVisit

		''' <summary>
		''' This is typed from the Web namespace even though it sits outside the block above.
		''' </summary>
		Public MustOverride ReadOnly Property SmsConfirmation As Providers.Web.SmsConfirmation

		''' <summary>
		''' This is also typed from the Web namespace.
		''' </summary>
		Public MustOverride ReadOnly Property IPAddress As Providers.Web.IPAddress

		''' <summary>
		''' This is the last Web-typed member in this group.
		''' </summary>
		Public MustOverride ReadOnly Property AuthenticatorSession As Providers.Web.AuthenticatorSession

		''' <summary>
		''' Explorer members are split across this spot and the ExplorerView group further down. All
		''' of them are typed from the Explorers namespace.
		''' </summary>
		Public MustOverride ReadOnly Property ExplorerSorting As Providers.Explorers.ExplorerSorting
		Public MustOverride ReadOnly Property ExplorerItems As Providers.Explorers.ExplorerItems
		Public MustOverride ReadOnly Property MapOverlay As Providers.MapOverlay
		''' <summary>
		''' DtSearchNoiseList, DtSearchLog and dtSearchHelper are three separate members.
		''' DtSearchQueryValidationRule further down is a fourth.
		''' </summary>
		Public MustOverride ReadOnly Property DtSearchNoiseList As Providers.DtSearchNoiseList
		Public MustOverride ReadOnly Property DtSearchLog As Providers.DtSearchLog
		''' <summary>
		''' The lower-case first letter is only spelling. VB is case-insensitive, so no other member
		''' may be named DtSearchHelper.
		''' </summary>
		Public MustOverride ReadOnly Property dtSearchHelper As Providers.dtSearchHelper
		''' <summary>
		''' This is the only member typed from the GeneralZIP namespace.
		''' </summary>
		Public MustOverride ReadOnly Property ZipNode As Providers.GeneralZIP.ZipNode
		Public MustOverride ReadOnly Property FormData As Providers.FormData
		Public MustOverride ReadOnly Property FormFolder As Providers.FormFolder
		Public MustOverride ReadOnly Property ContactPosition As Providers.AddressBook.ContactPosition
		''' <summary>
		''' This is an ordinary abstract member like the rest. The Access provider throws on it as
		''' well.
		''' </summary>
		Public MustOverride ReadOnly Property SQLView As Providers.SQLView
		Public MustOverride ReadOnly Property NextFormCriteria As Providers.MetaForms.NextFormCriteria
		''' <summary>
		''' AddressFormat, AddressFormatCountry, Country, CountryAlias and TelleRaAddressBook are
		''' all typed from AddressBook.
		''' </summary>
		Public MustOverride ReadOnly Property AddressFormat As Providers.AddressBook.AddressFormat
		Public MustOverride ReadOnly Property AddressFormatCountry As Providers.AddressBook.AddressFormatCountry
		''' <summary>
		''' This is separate from LicenseManager_Country. The two return different types from
		''' different namespaces.
		''' </summary>
		Public MustOverride ReadOnly Property Country As Providers.AddressBook.Country
		Public MustOverride ReadOnly Property CountryAlias As Providers.AddressBook.CountryAlias
		Public MustOverride ReadOnly Property TelleRaAddressBook As Providers.AddressBook.TelleRaAddressBook

		''' <summary>
		''' TabItem and XamlControl are typed from the Designer namespace.
		''' </summary>
		Public MustOverride ReadOnly Property TabItem As Providers.Designer.TabItem
		Public MustOverride ReadOnly Property XamlControl As Providers.Designer.XamlControl
		''' <summary>
		''' This is not typed from any sub-namespace, unlike the Designer members next to it.
		''' </summary>
		Public MustOverride ReadOnly Property GartaniaTracking As Providers.GartaniaTracking
		''' <summary>
		''' UserDefinedMenu, UserDefinedMenuItem and ContextMenu are all typed from the Menu
		''' namespace.
		''' </summary>
		Public MustOverride ReadOnly Property UserDefinedMenu As Providers.Menu.UserDefinedMenu
		Public MustOverride ReadOnly Property UserDefinedMenuItem As Providers.Menu.UserDefinedMenuItem

		''' <summary>
		''' This is typed from the Nodes namespace and is the only member that uses it.
		''' </summary>
		Public MustOverride ReadOnly Property NodeBase As Providers.Nodes.NodeBase
		Public MustOverride ReadOnly Property ContextMenu As Providers.Menu.ContextMenu

		''' <summary>
		''' This is separate from TaskType, which has its own member.
		''' </summary>
		Public MustOverride ReadOnly Property TaskList As Providers.TaskList

		''' <summary>
		''' These two mirror DocumentStatusProperty and DocumentStatusPropertyDocumentStatus, but
		''' use file types. They must be overridden separately.
		''' </summary>
		Public MustOverride ReadOnly Property FileStatusProperty As Providers.FileStatusProperty
		Public MustOverride ReadOnly Property FileStatusPropertyFileStatus As Providers.FileStatusPropertyFileStatus

		''' <summary>
		''' This is distinct from WorkflowSystemEvent and SystemEvent below.
		''' </summary>
		Public MustOverride ReadOnly Property WorkflowSendEvent As Providers.WorkflowSendEvent

		''' <summary>
		''' This is an abstract member like any data service, even though its name suggests a
		''' parameter set.
		''' </summary>
		Public MustOverride ReadOnly Property CheckInParameters As Providers.CheckInParameters

		''' <summary>
		''' MailListType, DocumentMailList and DocumentMailListPart come from the MailList
		''' namespace.
		''' </summary>
		Public MustOverride ReadOnly Property MailListType As Providers.MailList.MailListType
		Public MustOverride ReadOnly Property DocumentMailList As Providers.MailList.DocumentMailList
		Public MustOverride ReadOnly Property DocumentMailListPart As Providers.MailList.DocumentMailListPart

		''' <summary>
		''' CustomSendTo and CustomTimePeriod are independent members.
		''' </summary>
		Public MustOverride ReadOnly Property CustomSendTo As Providers.CustomSendTo
		Public MustOverride ReadOnly Property CustomTimePeriod As Providers.CustomTimePeriod

		''' <summary>
		''' This is separate from AutomaticDiscardingArchiveFolder.
		''' </summary>
		Public MustOverride ReadOnly Property AutomaticDiscardingCode As Providers.AutomaticDiscardingCode
		Public MustOverride ReadOnly Property DBUpdateTrack As Providers.DBUpdateTrack
		''' <summary>
		''' This is named with the MetaForms_ prefix but returns MetaFormSkin, not a type from the
		''' MetaForms namespace like the other MetaForms_ members.
		''' </summary>
		Public MustOverride ReadOnly Property MetaForms_Skin As Providers.MetaFormSkin
		''' <summary>
		''' The workflow block runs through WorkflowTracking. Each member has its own type, and
		''' WorkflowActivityLogEntry and WorkflowSendEvent sit elsewhere in the class.
		''' </summary>
		Public MustOverride ReadOnly Property Workflow As Providers.Workflow
		Public MustOverride ReadOnly Property WorkflowVersion As Providers.WorkflowVersion
		Public MustOverride ReadOnly Property WorkflowVersionMethod As Providers.WorkflowVersionMethod
		Public MustOverride ReadOnly Property WorkflowVersionProperty As Providers.WorkflowVersionProperty
		Public MustOverride ReadOnly Property WorkflowInstance As Providers.WorkflowInstance
		Public MustOverride ReadOnly Property WorkflowInstanceNode As Providers.WorkflowInstanceNode
		Public MustOverride ReadOnly Property SystemEvent As Providers.SystemEvent
		Public MustOverride ReadOnly Property WorkflowSystemEvent As Providers.WorkflowSystemEvent
		Public MustOverride ReadOnly Property WorkflowAccess As Providers.WorkflowAccess
		Public MustOverride ReadOnly Property WorkflowExternalSiteRelation As Providers.WorkflowExternalSiteRelation
		''' <summary>
		''' VB ignores case, so this name also covers DocumentShortcut. It does not clash with
		''' Shortcut.
		''' </summary>
		Public MustOverride ReadOnly Property DocumentShortCut As Providers.DocumentShortCut
		Public MustOverride ReadOnly Property WorkflowTracking As Providers.WorkflowTracking
		''' <summary>
		''' Gets the zip-code provider
		''' </summary>
		''' <value>The zip-code provider</value>
		Public MustOverride ReadOnly Property ZipCode As Providers.AddressBook.ZipCode

		''' <summary>
		''' Gets the LogEntry provider
		''' </summary>
		''' <value>The LogEntry provider</value>
		Public MustOverride ReadOnly Property LogEntry As Providers.Log.LogEntry

		''' <summary>
		''' Gets the LogMerge provider
		''' </summary>
		''' <value>The LogMerge provider</value>
		Public MustOverride ReadOnly Property LogMerge As Providers.Log.LogMerge

		''' <summary>
		''' Gets the LogException provider
		''' </summary>
		''' <value>The LogException provider</value>
		Public MustOverride ReadOnly Property LogException As Providers.Log.LogException

		''' <summary>
		''' This is the only Log member without a summary. It is still abstract and needs an
		''' override.
		''' </summary>
		Public MustOverride ReadOnly Property PermissionLogEntry As Providers.Log.PermissionLogEntry

		''' <summary>
		''' Gets the ModificationLog provider
		''' </summary>
		''' <value>The ModificationLog provider</value>
		Public MustOverride ReadOnly Property ModificationLog As Providers.Log.ModificationLog

		''' <summary>
		''' Gets the OfflineModificationLog provider
		''' </summary>
		''' <value>The OfflineModificationLog provider</value>
		Public MustOverride ReadOnly Property OfflineModificationLog As Providers.Log.OfflineModificationLog


		''' <summary>
		''' Gets the ContactExclusion provider
		''' </summary>
		Public MustOverride ReadOnly Property ContactExclusion As Providers.AddressBook.ContactExclusion

		''' <summary>
		''' The ExternalPublish members start here and include SearchQuery.
		''' </summary>
		Public MustOverride ReadOnly Property ExternalPublishSite As Providers.ExternalPublish.ExternalPublishSite
		Public MustOverride ReadOnly Property ExternalPublishNode As Providers.ExternalPublish.ExternalPublishNode
		Public MustOverride ReadOnly Property ExternalPublishedElement As Providers.ExternalPublish.ExternalPublishedElement
		''' <summary>
		''' This SearchQuery comes from ExternalPublish, not from the Search namespace used by
		''' Search, SearchCriteria and Synonym.
		''' </summary>
		Public MustOverride ReadOnly Property SearchQuery As Providers.ExternalPublish.SearchQuery
		''' <summary>
		''' FileReportObject and FileRolloutHistory come from the DocumentsAndFiles namespace.
		''' </summary>
		Public MustOverride ReadOnly Property FileReportObject As Providers.DocumentsAndFiles.FileReportObject
		''' <summary>
		''' Gets the file rollout history provider
		''' </summary>
		Public MustOverride ReadOnly Property FileRolloutHistory As Providers.DocumentsAndFiles.FileRolloutHistory
		''' <summary>
		''' Email.Email and Email.EmailMessage are separate from EmailAddress and DestinationLog.
		''' </summary>
		Public MustOverride ReadOnly Property Email As Providers.Email.Email
		Public MustOverride ReadOnly Property EmailMessage As Providers.Email.EmailMessage

		''' <summary>
		''' This is separate from License and LicenseModule.
		''' </summary>
		Public MustOverride ReadOnly Property TemporaryLicense As Providers.TemporaryLicense
		''' <summary>
		''' The three CopyCutPaste members return different types and are overridden separately.
		''' </summary>
		Public MustOverride ReadOnly Property CopyCutPasteObjectIdent As Providers.CopyCutPaste.ObjectIdent
		Public MustOverride ReadOnly Property CopyCutPasteCommand As Providers.CopyCutPaste.Command
		Public MustOverride ReadOnly Property CopyCutPasteObjectsInfo As Providers.CopyCutPaste.ObjectsInfo

		''' <summary>
		''' LinkedPicture, Synonym and the two LetterMailing members are unrelated entries that
		''' happen to be declared together.
		''' </summary>
		Public MustOverride ReadOnly Property LinkedPicture As Providers.LinkedPicture
		Public MustOverride ReadOnly Property Synonym As Providers.Search.Synonym
		Public MustOverride ReadOnly Property LetterMailingList As Providers.LetterMailing.LetterMailingList
		Public MustOverride ReadOnly Property LetterMailingListEntry As Providers.LetterMailing.LetterMailingListEntry
		''' <summary>
		''' This is separate from WorkflowTracking and the other workflow members above.
		''' </summary>
		Public MustOverride ReadOnly Property WorkflowActivityLogEntry As Providers.WorkflowActivityLogEntry
		''' <summary>
		''' Subscription, SubscriptionInfo and SubscriptionUser are three members. They are not part
		''' of the Web subscription members.
		''' </summary>
		Public MustOverride ReadOnly Property Subscription As Providers.Subscription
		Public MustOverride ReadOnly Property SubscriptionInfo As Providers.SubscriptionInfo
		Public MustOverride ReadOnly Property SubscriptionUser As Providers.SubscriptionUser
		Public MustOverride ReadOnly Property HotKey As Providers.HotKey
		''' <summary>
		''' The type is qualified by its namespace: Configuration.Configuration.
		''' </summary>
		Public MustOverride ReadOnly Property Configuration As Providers.Configuration.Configuration

		''' <summary>
		''' This is typed from Users alongside User and UserInformation, but declared here.
		''' </summary>
		Public MustOverride ReadOnly Property UserMobile As Providers.Users.UserMobile

		''' <summary>
		''' The Archiving members return Archiving types. ArchiveDocument further down is also from
		''' Archiving.
		''' </summary>
		Public MustOverride ReadOnly Property StateArchiveDocument As Providers.Archiving.StateArchiveDocument
		''' <summary>
		''' This returns Archiving.Company, not the CompanyPart returned by Company.
		''' </summary>
		Public MustOverride ReadOnly Property StateArchiveCompany As Providers.Archiving.Company
		''' <summary>
		''' This returns Archiving.Person, not the PersonPart returned by Person.
		''' </summary>
		Public MustOverride ReadOnly Property StateArchivePerson As Providers.Archiving.Person
		Public MustOverride ReadOnly Property Period As Providers.Archiving.Period
		Public MustOverride ReadOnly Property PeriodDocument As Providers.Archiving.PeriodDocument

		''' <summary>
		''' This is separate from PerfomanceTestResult, as EnvironmentStatisticsItem is separate
		''' from EnvironmentStatistics. Each pair uses two different types.
		''' </summary>
		Public MustOverride ReadOnly Property TestResultItem As Providers.TestResultItem
		Public MustOverride ReadOnly Property EnvironmentStatisticsItem As Providers.EnvironmentStatisticsItem
		''' <summary>
		''' This is separate from Log.LogException and returns a different type.
		''' </summary>
		Public MustOverride ReadOnly Property LogExceptionItem As Providers.LogExceptionItem
		''' <summary>
		''' The remaining Explorers members are ExplorerView, ExplorerColumnDescriptor,
		''' ObjectCustomFieldValue, ExplorerCellFormattingRule and ExplorerViewUserRelation.
		''' </summary>
		Public MustOverride ReadOnly Property ExplorerView As Providers.Explorers.ExplorerView
		Public MustOverride ReadOnly Property ExplorerColumnDescriptor As Providers.Explorers.ExplorerColumnDescriptor
		Public MustOverride ReadOnly Property ObjectCustomFieldValue As Providers.Explorers.ObjectCustomFieldValue
		Public MustOverride ReadOnly Property ExplorerCellFormattingRule As Providers.Explorers.ExplorerCellFormattingRule
		Public MustOverride ReadOnly Property ExplorerViewUserRelation As Providers.Explorers.ExplorerViewUserRelation
		Public MustOverride ReadOnly Property DebugInfo As Providers.DebugInfo
		''' <summary>
		''' This is typed from the AD namespace, like AdMappingItem further down.
		''' </summary>
		Public MustOverride ReadOnly Property ADOU As Providers.AD.ADOU
		''' <summary>
		''' The property name repeats its namespace, as in PropertyChangeRule.PropertyChangeRule,
		''' and likewise for RuntimeMFRule.
		''' </summary>
		Public MustOverride ReadOnly Property PropertyChangeRule As Providers.PropertyChangeRule.PropertyChangeRule
		Public MustOverride ReadOnly Property RuntimeMFRule As Providers.RuntimeMFRule.RuntimeMFRule

		''' <summary>
		''' These three are typed from the PerfomanceTest namespace; the spelling is as declared
		''' there.
		''' </summary>
		Public MustOverride ReadOnly Property PerfomanceTestResult As Providers.PerfomanceTest.PerfomanceTestResult
		Public MustOverride ReadOnly Property EnvironmentStatistics As Providers.PerfomanceTest.EnvironmentStatistics
		Public MustOverride ReadOnly Property SQLServerSystemInfo As Providers.PerfomanceTest.SQLServerSystemInfo

		''' <summary>
		''' This is typed from the ImageMetadata namespace.
		''' </summary>
		Public MustOverride ReadOnly Property ImageRule As Providers.ImageMetadata.ImageRule
		Public MustOverride ReadOnly Property AdMappingItem As Providers.AD.AdMappingItem
		Public MustOverride ReadOnly Property Feature As Providers.Feature
		Public MustOverride ReadOnly Property OutlookAppointment As Providers.OutlookAppointment

		''' <summary>
		''' This is unrelated to the Search namespace members despite the name.
		''' </summary>
		Public MustOverride ReadOnly Property SearchLogItem As Providers.SearchLogItem

		''' <summary>
		''' This returns Archiving.ArchiveDocument and is distinct from StateArchiveDocument.
		''' </summary>
		Public MustOverride ReadOnly Property ArchiveDocument As Providers.Archiving.ArchiveDocument
		Public MustOverride ReadOnly Property CustomImage As Providers.CustomImage
		''' <summary>
		''' DocumentStatusTracking and FileStatusTracking are separate from DocumentStatus and
		''' FileStatus.
		''' </summary>
		Public MustOverride ReadOnly Property DocumentStatusTracking As Providers.DocumentStatusTracking
		Public MustOverride ReadOnly Property FileStatusTracking As Providers.FileStatusTracking
		Public MustOverride ReadOnly Property Subject As Providers.Subject
		Public MustOverride ReadOnly Property CaseArchiveMapping As Providers.CaseArchiveMapping

		''' <summary>
		''' Digital post has seven members: this one, DigitalPostAttachment,
		''' DigitalPostReceivedMessage, DigitalPostMessage, DigitalPostLog, DigitalPostSenderSystem
		''' and DigitalPostReceiverSystem.
		''' </summary>
		Public MustOverride ReadOnly Property DigitalPostShipment As Providers.DigitalPostShipment
		Public MustOverride ReadOnly Property DigitalPostAttachment As Providers.DigitalPostAttachment
		Public MustOverride ReadOnly Property DigitalPostReceivedMessage As Providers.DigitalPostReceivedMessage
		Public MustOverride ReadOnly Property DigitalPostMessage As Providers.DigitalPostMessage
        Public MustOverride ReadOnly Property DigitalPostLog As Providers.DigitalPostLog

        Public MustOverride ReadOnly Property DigitalPostSenderSystem As Providers.DigitalPostSenderSystem
		Public MustOverride ReadOnly Property DigitalPostReceiverSystem As Providers.DigitalPostReceiverSystem

        ''' <summary>
        ''' This is a standalone member with its own type.
        ''' </summary>
        Public MustOverride ReadOnly Property MailRoomBatchDocument As Providers.MailRoomBatchDocument

		''' <summary>
		''' The type is DatabaseConnection.DatabaseConnection.
		''' </summary>
		Public MustOverride ReadOnly Property DatabaseConnection As Providers.DatabaseConnection.DatabaseConnection
        ''' <summary>
        ''' UpgradeTimeSlot and CustomerUpgrade are independent members.
        ''' </summary>
        Public MustOverride ReadOnly Property UpgradeTimeSlot As Providers.UpgradeTimeSlot
        Public MustOverride ReadOnly Property CustomerUpgrade As Providers.CustomerUpgrade

		''' <summary>
		''' The property names repeat their namespaces: Alert.Alert and Activity.Activity.
		''' </summary>
		Public MustOverride ReadOnly Property Alert As Providers.Alert.Alert
		Public MustOverride ReadOnly Property Activity As Providers.Activity.Activity

		''' <summary>
		''' Gets the folder provider
		''' </summary>
		''' <value>The folder provider</value>
		Public MustOverride ReadOnly Property AgendaFolder As Providers.Agenda.Folder

		''' <summary>
		''' Gets the committee provider
		''' </summary>
		''' <value>The committee provider</value>
		Public MustOverride ReadOnly Property AgendaCommittee As Providers.Agenda.Committee

		''' <summary>
		''' Gets the committeeMember provider
		''' </summary>
		''' <value>The committeeMember provider</value>
		Public MustOverride ReadOnly Property AgendaCommitteeMember As Providers.Agenda.CommitteeMember

		''' <summary>
		''' Gets the agendafunction provider
		''' </summary>
		''' <value>The agendafunction provider</value>
		Public MustOverride ReadOnly Property AgendaFunction As Providers.Agenda.AgendaFunction

		''' <summary>
		'''  Gets the UpdateInfo provider
		''' </summary>
		Public MustOverride ReadOnly Property UpdateInfo As Providers.UpdateInfo

		''' <summary>
		''' Gets the AgendaMeeting provider
		''' </summary>
		''' <value>The AgendaMeeting provider</value>
		Public MustOverride ReadOnly Property AgendaMeeting As Providers.Agenda.AgendaMeeting
		''' <summary>
		''' This is declared among the Agenda members but is not typed from the Agenda namespace.
		''' </summary>
		Public MustOverride ReadOnly Property ReportTypeRelation As Providers.ReportTypeRelation

		''' <summary>
		''' Gets the AgendaMeetingMember provider
		''' </summary>
		''' <value>The AgendaMeetingMember provider</value>
		Public MustOverride ReadOnly Property AgendaMeetingMember As Providers.Agenda.AgendaMeetingMember
		''' <summary>
		''' OutlookExclusion and InstallationHistory are declared between Agenda members.
		''' Declaration order does not affect overriding.
		''' </summary>
		Public MustOverride ReadOnly Property OutlookExclusion As Providers.OutlookExclusion
		Public MustOverride ReadOnly Property InstallationHistory As Providers.InstallationHistory

		''' <summary>
		''' Gets the AgendaItem provider
		''' </summary>
		''' <value>The AgendaItem provider</value>
		Public MustOverride ReadOnly Property AgendaItem As Providers.Agenda.AgendaItem
		''' <summary>
		''' Gets the AgendaItemForMerge provider
		''' </summary>
		Public MustOverride ReadOnly Property AgendaItemForMerge As Providers.Agenda.AgendaItemForMerge

		''' <summary>
		''' Gets the AgendaItemHistory provider
		''' </summary>
		''' <value>The AgendaItemHistory provider</value>
		Public MustOverride ReadOnly Property AgendaItemHistory As Providers.Agenda.AgendaItemHistory

		''' <summary>
		''' Gets the AgendaAttachment provider
		''' </summary>
		''' <value>The AgendaAttachment provider</value>
		Public MustOverride ReadOnly Property AgendaAttachment As Providers.Agenda.AgendaAttachment
		''' <summary>
		''' This is separate from the other dtSearch members. Providers must override it as well.
		''' </summary>
		Public MustOverride ReadOnly Property DtSearchQueryValidationRule As Providers.DtSearchQueryValidationRule
		''' <summary>
		''' This is independent of PropertyChangeRule and RuntimeMFRule.
		''' </summary>
		Public MustOverride ReadOnly Property ReplacementRule As Providers.ReplacementRule

		''' <summary>
		''' Gets the AgendaGeneratedDocument provider
		''' </summary>
		''' <value>The AgendaGeneratedDocument provider</value>
		Public MustOverride ReadOnly Property AgendaGeneratedDocument As Providers.Agenda.AgendaGeneratedDocument

		''' <summary>
		''' Gets the General provider
		''' </summary>
		Public MustOverride ReadOnly Property General As Providers.General

		''' <summary>
		''' Gets the currency provider
		''' </summary>
		Public MustOverride ReadOnly Property Currency As Providers.Currency

		''' <summary>
		''' Gets the currency-rate provider
		''' </summary>
		Public MustOverride ReadOnly Property CurrencyRate As Providers.CurrencyRate

		''' <summary>
		''' Gets the AgendaAnnotatedDocument provider
		''' </summary>
		''' <value>The AgendaAnnotatedDocument provider</value>
		Public MustOverride ReadOnly Property AgendaAnnotatedDocument As Providers.Agenda.AgendaAnnotatedDocument
		''' <summary>
		''' This is separate from Note, NoteType and NoteProfile. It returns Agenda.AgendaNote.
		''' </summary>
		Public MustOverride ReadOnly Property AgendaNote As Providers.Agenda.AgendaNote
		''' <summary>
		''' This is separate from Feature and returns its own type.
		''' </summary>
		Public MustOverride ReadOnly Property FeatureTrack As Providers.FeatureTrack

		''' <summary>
		''' This is a standalone member, declared just before the Signing group.
		''' </summary>
		Public MustOverride ReadOnly Property ComposePdfOutputTab As Providers.ComposePdfOutputTab
		''' <summary>
		''' The six Signing members cover envelopes, their documents, signers, signer role types,
		''' signer roles and messages. Each needs an override.
		''' </summary>
		Public MustOverride ReadOnly Property Envelope As Providers.Signing.Envelope
		Public MustOverride ReadOnly Property EnvelopeDocument As Providers.Signing.EnvelopeDocument
		Public MustOverride ReadOnly Property Signer As Providers.Signing.Signer
		Public MustOverride ReadOnly Property SignerRoleType As Providers.Signing.SignerRoleType
		Public MustOverride ReadOnly Property SignerRole As Providers.Signing.SignerRole
		Public MustOverride ReadOnly Property SigningMessage As Providers.Signing.SigningMessage


		''' <summary>
		''' This returns RecycleBin.QueueEntry.
		''' </summary>
		Public MustOverride ReadOnly Property RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
		''' <summary>
		''' This is kept alongside ConversationV2. Both members must be supplied, and they return
		''' different types.
		''' </summary>
		Public MustOverride ReadOnly Property Conversation As Providers.Conversation

		''' <summary>
		''' Gets the APIUser provider
		''' </summary>
		''' <value>The APIUser provider</value>
		Public MustOverride ReadOnly Property APIUser As Providers.API.APIUser

		''' <summary>
		''' Gets the APIApplication provider
		''' </summary>
		''' <value>The APIApplication provider</value>
		Public MustOverride ReadOnly Property APIApplication As Providers.API.APIApplication

		''' <summary>
		''' Gets the WebHook provider
		''' </summary>
		''' <value>The WebHook provider</value>
		Public MustOverride ReadOnly Property WebHook As Providers.WebHook.WebHook

		''' <summary>
		''' Gets the WebHookEvent provider
		''' </summary>
		''' <value>The WebHookEvent provider</value>
		Public MustOverride ReadOnly Property WebHookEvent As Providers.WebHook.WebHookEvent
		''' <summary>
		''' This is typed from the OneDrive namespace.
		''' </summary>
		Public MustOverride ReadOnly Property PublishedToOneDriveItem As Providers.OneDrive.PublishedToOneDriveItem

		''' <summary>
		''' This returns ConversationV2.Conversation, which is a different type from the
		''' Conversation member above.
		''' </summary>
		Public MustOverride ReadOnly Property ConversationV2 As Providers.ConversationV2.Conversation
	End Class
End Namespace
