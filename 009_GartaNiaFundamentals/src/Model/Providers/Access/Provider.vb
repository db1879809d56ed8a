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
				Return Me._ConnectionString
			End Get
		End Property

		''' <summary>
		''' Every service property from here down throws NotImplementedException on each read. None
		''' of them returns Nothing or caches a value. Any code that reads all properties, for
		''' example by reflection over the instance, throws at the first one.
		''' </summary>
		Public Overrides ReadOnly Property DocumentKey As DocumentKey
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' An override must declare exactly the base member's type, because VB has no covariant
		''' return types. A real implementation must still declare Users.Address here.
		''' </summary>
		Public Overrides ReadOnly Property Address As Users.Address
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AddressType As AddressBook.AddressType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The class is NotInheritable, so these getters cannot be replaced in a subclass. A
		''' working backend needs its own subclass of the base provider.
		''' </summary>
		Public Overrides ReadOnly Property ArchiveFolder As ArchiveFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NotificationFolder As NotificationFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowFolder As DocumentFlowFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowDisplayStatusItem As DocumentFlowDisplayStatusItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AutomaticDiscardingArchiveFolder As AutomaticDiscardingArchiveFolder
			Get
				Throw New NotImplementedException

			End Get
		End Property

		Public Overrides ReadOnly Property TemplateArchiveFolder As TemplateArchiveFolder
			Get
				Throw New NotImplementedException

			End Get
		End Property

		Public Overrides ReadOnly Property Check As Check.Check
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Company As CompanyPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Contact As AddressBook.Contact
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CompanyPersonRelation As AddressBook.CompanyPersonRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ContactSearchResult As AddressBook.ContactSearchResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Customer As Customer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Consultant As Consultant
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AdsMessage As AdsMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Survey As Survey
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Price As Price
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LicenseManager_Country As LicenseManager.Country
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Together with the Report members below, this is one of the few getters that pass a
		''' message: the property name. The other getters carry the framework's default message.
		''' </summary>
		Public Overrides ReadOnly Property Version As Version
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
		Public Overrides ReadOnly Property Report As Report
			Get
				' The message is the only difference from the other getters; the exception type is
				' the same.
				Throw New NotImplementedException("Report")
			End Get
		End Property

		Public Overrides ReadOnly Property ReportVersion As ReportVersion
			Get
				Throw New NotImplementedException("ReportVersion")
			End Get
		End Property

		Public Overrides ReadOnly Property ReportCustomer As ReportCustomer
			Get
				Throw New NotImplementedException("ReportCustomer")
			End Get
		End Property

		Public Overrides ReadOnly Property ReportDownloadsLog As ReportDownloadsLog
			Get
				Throw New NotImplementedException("ReportDownloadsLog")
			End Get
		End Property

		Public Overrides ReadOnly Property CustomLabelItem As Localization.CustomLabelItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CustomLabelItemChangeLog As Localization.CustomLabelItemChangeLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DestinationLog As Email.DestinationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Diagnostics As Diagnostics
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Document, DocumentContent and the other document services throw like every other member.
		''' Nothing in this provider reads or writes documents.
		''' </summary>
		Public Overrides ReadOnly Property Document As Document
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentContent As DocumentContent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentExtension As DocumentExtension
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFormat As DocumentFormat
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFormatExtension As DocumentFormatExtension
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentIndexing As Indexing.DocumentIndexing
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UnusedIndexes As Indexing.UnusedIndexes
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentIndexData As Indexing.DocumentIndexData
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentIndexError As Indexing.DocumentIndexError
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStatus As DocumentStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStatusProperty As DocumentStatusProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentDirection As DocumentDirection
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStore As DocumentStore
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentType As DocumentType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowType As DocumentFlowType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlow As DocumentFlow
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowPredefinedActor As DocumentFlowPredefinedActor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowResponseType As DocumentFlowResponseType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentFlowAction As DocumentFlowAction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentVersion As DocumentVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentVersionForDocumentDataMove As DocumentVersionForDocumentDataMove
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EmailAddress As Users.EmailAddress
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EmailAddressType As AddressBook.EmailAddressType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EncryptContract As EncryptContract
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EventEntry As EventEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' File and the file-related members throw as well. The connection string captured in the
		''' constructor is not used by any getter.
		''' </summary>
		Public Overrides ReadOnly Property File As File
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileFolder As FileFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileStatus As FileStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileType As FileType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileTypeFolder As FileTypeFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileTypeTemplateDocument As FileTypeTemplateDocument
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
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property GeneralNotificationLink As GeneralNotificationLink
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property GeneralNotificationType As GeneralNotificationType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Group As Users.Group
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Installation As Installation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Instance As Instance
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Item As Taxonomy.Item
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Label As Localization.Label
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LabelItem As Localization.LabelItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property License As License
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LicenseModule As LicenseModule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LicenseLanguage As LicenseLanguage
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' The MetaForms_ overrides must keep the underscore names from the base class, since
		''' overrides are matched by name.
		''' </summary>
		Public Overrides ReadOnly Property MetaForms_Field As MetaForms.Field
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_FieldEnumValue As MetaForms.FieldEnumValue
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_Form As MetaForms.Form
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_FormVersion As MetaForms.FormVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_PropertySelection As MetaForms.PropertySelection
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_Value As MetaForms.Value
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are required because Module is a VB keyword.
		''' </summary>
		Public Overrides ReadOnly Property [Module] As [Module]
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MostRecentlyUsed As MostRecentlyUsed
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Notification As Notification
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NotificationEmailSentDates As NotificationEmailSentDates
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NotificationReference As NotificationReference
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NotificationReminder As NotificationReminder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NotificationReminderLog As NotificationReminderLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NumberSeries As NumberSeries
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NumberSeriesYear As NumberSeriesYear
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OrganizationalUnit As OrganizationalUnit
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OrganizationalUnitFolder As OrganizationalUnitFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OrganizationHierachy As OrganizationHierachy
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Part As Part
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PathElement As PathElement
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Permission As Permission
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Person As PersonPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Phone As Users.Phone
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PhoneType As AddressBook.PhoneType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are required because Property is a VB keyword. The return type is
		''' MicrosoftOfficeProperty.Property.
		''' </summary>
		Public Overrides ReadOnly Property [Property] As MicrosoftOfficeProperty.Property
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PropertyProfile As MicrosoftOfficeProperty.PropertyProfile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Role As Role
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property RoleForItemSearchEntry As RoleForItemSearchEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Search As Search.Search
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchFilterItem As SearchFilter.SearchFilterItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchPreferences As Search.SearchPreferences
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchResult As Search.SearchResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchCriteria As Search.SearchCriteria
			Get
				Throw New NotImplementedException
			End Get
		End Property


		Public Overrides ReadOnly Property SearchResultView As SearchResultView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchResultViewColumn As SearchResultViewColumn
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ServiceStatus As ServiceStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Service As Service
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Setting As Setting.Value
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SettingLog As Setting.SettingLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TaskType As TaskType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TaxonomyType As Taxonomy.TaxonomyType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TemplateFolder As TemplateFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Test As Test
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The brackets are optional here. The override still matches the base member User.
		''' </summary>
		Public Overrides ReadOnly Property [User] As Users.User
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UserInformation As Users.UserInformation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UserPreferences As Preferences.UserPreferences
			Get
				Throw New NotImplementedException
			End Get
		End Property


		Public Overrides ReadOnly Property UserToken As UserToken
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property View As View
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ViewStatus As ViewStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebServer As WebServer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OUFolder As OUFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Note As Note
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NoteType As NoteType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NoteProfile As NoteProfile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ContactType As AddressBook.ContactType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Icon As Icon.Icon
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property IconFolder As Icon.IconFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Shortcut As Shortcut.Shortcut
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FavouriteFolder As Favourites.FavouriteFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FavouriteContent As Favourites.FavouriteContent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FavouriteTab As Favourites.FavouriteTab
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FavouriteTemplate As Favourites.FavouriteTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AutomaticFileCreation As Integration.AutomaticFileCreation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebSite metadata provider
		''' </summary>
		''' <value>The WebSite metadata provider</value>
		Public Overrides ReadOnly Property WebSite As Web.WebSite
			Get
				' The Web overrides that follow throw like the rest. The doc comments on some of
				' them describe what the member is for, not what this provider does.
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemeLayout As Web.WebSiteThemeLayout
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteTheme As Web.WebSiteTheme
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemeFontFamily As Web.WebSiteThemeFontFamily
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemeBackgroundImage As Web.WebSiteThemeBackgroundImage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemePopular As Web.WebSiteThemePopular
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartDesign As Web.WebPartDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartAreaDesign As Web.WebPartAreaDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartAreaSideDesign As Web.WebPartAreaSideDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebFolder metadata provider
		''' </summary>
		''' <value>The WebFolder metadata provider</value>
		Public Overrides ReadOnly Property WebFolder As Web.WebFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebFile metadata provider
		''' </summary>
		''' <value>The WebFile metadata provider</value>
		Public Overrides ReadOnly Property WebFile As Web.WebFile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartContentTemplate As Web.WebPartContentTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPart As Web.WebPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteZoneTemplate As Web.WebSiteZoneTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebComment metadata provider
		''' </summary>
		''' <value>The WebComment metadata provider</value>
		Public Overrides ReadOnly Property WebComment As Web.WebComment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebCommentAttachment As Web.WebCommentAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebMenuDesign As Web.WebMenuDesign
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebLike metadata provider
		''' </summary>
		''' <value>The WebLike metadata provider</value>
		Public Overrides ReadOnly Property WebLike As Web.WebLike
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebProjectSpaceTemplate As Web.WebProjectSpaceTemplate
			Get
				Throw New NotImplementedException
			End Get
		End Property


		''' <summary>
		''' Gets the WebStyleSheet metadata provider
		''' </summary>
		''' <value>The WebStyleSheet metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheet As Web.WebStyleSheet
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebStyleSheetItem metadata provider
		''' </summary>
		''' <value>The WebStyleSheetItem metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheetItem As Web.WebStyleSheetItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebColorType metadata provider
		''' </summary>
		''' <value>The WebColorType metadata provider</value>
		Public Overrides ReadOnly Property WebColorType As Web.WebColorType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Gets the WebStyleSheetColor metadata provider
		''' </summary>
		''' <value>The WebStyleSheetColor metadata provider</value>
		Public Overrides ReadOnly Property WebStyleSheetColor As Web.WebStyleSheetColor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebLogin As Web.WebLogin
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebPasswordReset As Web.WebPasswordReset
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebEditedDocument As Web.WebEditedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebProcess As Web.WebProcess
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebTrustedSite As Web.WebTrustedSite
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteSubscription As Web.WebSiteSubscription
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebStream As Web.WebStream
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebSubscribedAction As Web.WebSubscribedAction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebVisit As Web.WebVisit
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SmsConfirmation As Web.SmsConfirmation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property IPAddress As Web.IPAddress
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AuthenticatorSession As Web.AuthenticatorSession
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerSorting As Explorers.ExplorerSorting
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerItems As Explorers.ExplorerItems
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MapOverlay As MapOverlay
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DtSearchNoiseList As DtSearchNoiseList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DtSearchLog As DtSearchLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' VB ignores case, so this override matches the base member whatever capitalisation is
		''' used.
		''' </summary>
		Public Overrides ReadOnly Property dtSearchHelper As dtSearchHelper
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ZipNode As GeneralZIP.ZipNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FormData As FormData
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FormFolder As FormFolder
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ContactPosition As AddressBook.ContactPosition
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SQLView As SQLView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NextFormCriteria As MetaForms.NextFormCriteria
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AddressFormat As AddressBook.AddressFormat
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AddressFormatCountry As AddressBook.AddressFormatCountry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Country As AddressBook.Country
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CountryAlias As AddressBook.CountryAlias
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TelleRaAddressBook As AddressBook.TelleRaAddressBook
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TabItem As Designer.TabItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property XamlControl As Designer.XamlControl
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property GartaniaTracking As GartaniaTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UserDefinedMenu As Menu.UserDefinedMenu
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UserDefinedMenuItem As Menu.UserDefinedMenuItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property NodeBase As Nodes.NodeBase
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ContextMenu As Menu.ContextMenu
			Get
				Throw New NotImplementedException
			End Get
		End Property


		Public Overrides ReadOnly Property TaskList As TaskList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileStatusProperty As FileStatusProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileStatusPropertyFileStatus As FileStatusPropertyFileStatus
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowSendEvent As WorkflowSendEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CheckInParameters As CheckInParameters
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MailListType As MailList.MailListType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentMailList As MailList.DocumentMailList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentMailListPart As MailList.DocumentMailListPart
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CustomSendTo As CustomSendTo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CustomTimePeriod As CustomTimePeriod
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AutomaticDiscardingCode As AutomaticDiscardingCode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DBUpdateTrack As DBUpdateTrack
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MetaForms_Skin As MetaFormSkin
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Workflow members throw too. No workflow data can be read through this provider.
		''' </summary>
		Public Overrides ReadOnly Property Workflow As Workflow
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowVersion As WorkflowVersion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowVersionMethod As WorkflowVersionMethod
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowVersionProperty As WorkflowVersionProperty
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowInstance As WorkflowInstance
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowInstanceNode As WorkflowInstanceNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SystemEvent As SystemEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowSystemEvent As WorkflowSystemEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowAccess As WorkflowAccess
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowExternalSiteRelation As WorkflowExternalSiteRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentShortCut As DocumentShortCut
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowTracking As WorkflowTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ZipCode As AddressBook.ZipCode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LogEntry As Log.LogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LogMerge As Log.LogMerge
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LogException As Log.LogException
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PermissionLogEntry As Log.PermissionLogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ModificationLog As Log.ModificationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OfflineModificationLog As Log.OfflineModificationLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ContactExclusion As AddressBook.ContactExclusion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExternalPublishSite As ExternalPublish.ExternalPublishSite
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExternalPublishNode As ExternalPublish.ExternalPublishNode
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExternalPublishedElement As ExternalPublish.ExternalPublishedElement
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchQuery As ExternalPublish.SearchQuery
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileReportObject As DocumentsAndFiles.FileReportObject
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileRolloutHistory As DocumentsAndFiles.FileRolloutHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Email As Email.Email
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EmailMessage As Email.EmailMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property TemporaryLicense As TemporaryLicense
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CopyCutPasteObjectIdent As CopyCutPaste.ObjectIdent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CopyCutPasteCommand As CopyCutPaste.Command
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CopyCutPasteObjectsInfo As CopyCutPaste.ObjectsInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LinkedPicture As LinkedPicture
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Synonym As Search.Synonym
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LetterMailingList As LetterMailing.LetterMailingList
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property LetterMailingListEntry As LetterMailing.LetterMailingListEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WorkflowActivityLogEntry As WorkflowActivityLogEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Subscription As Subscription
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SubscriptionInfo As SubscriptionInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SubscriptionUser As SubscriptionUser
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property HotKey As HotKey
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Configuration As Configuration.Configuration
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UserMobile As Users.UserMobile
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property StateArchiveDocument As Archiving.StateArchiveDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This returns Archiving.Company, which is a different type from the CompanyPart returned
		''' by Company.
		''' </summary>
		Public Overrides ReadOnly Property StateArchiveCompany As Archiving.Company
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This returns Archiving.Person, which is a different type from the PersonPart returned by
		''' Person.
		''' </summary>
		Public Overrides ReadOnly Property StateArchivePerson As Archiving.Person
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Period As Archiving.Period
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PeriodDocument As Archiving.PeriodDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' TestResultItem, EnvironmentStatisticsItem and SQLServerSystemInfo also name themselves
		''' in the exception message.
		''' </summary>
		Public Overrides ReadOnly Property TestResultItem As TestResultItem
			Get
				' Keep this string in step with the property name if the member is renamed.
				Throw New NotImplementedException("TestResultItem")
			End Get
		End Property

		Public Overrides ReadOnly Property EnvironmentStatisticsItem As EnvironmentStatisticsItem
			Get
				Throw New NotImplementedException("EnvironmentStatisticsItem")
			End Get
		End Property

		Public Overrides ReadOnly Property LogExceptionItem As LogExceptionItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerView As Explorers.ExplorerView
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerColumnDescriptor As Explorers.ExplorerColumnDescriptor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ObjectCustomFieldValue As Explorers.ObjectCustomFieldValue
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerCellFormattingRule As Explorers.ExplorerCellFormattingRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerViewUserRelation As Explorers.ExplorerViewUserRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DebugInfo As DebugInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ADOU As AD.ADOU
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PropertyChangeRule As PropertyChangeRule.PropertyChangeRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property RuntimeMFRule As RuntimeMFRule.RuntimeMFRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PerfomanceTestResult As PerfomanceTest.PerfomanceTestResult
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EnvironmentStatistics As PerfomanceTest.EnvironmentStatistics
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SQLServerSystemInfo As PerfomanceTest.SQLServerSystemInfo
			Get
				' This carries a message, but the sibling PerfomanceTest members above do not.
				Throw New NotImplementedException("SQLServerSystemInfo")
			End Get
		End Property

		Public Overrides ReadOnly Property ImageRule As ImageMetadata.ImageRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AdMappingItem As AD.AdMappingItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Feature As Feature
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OutlookAppointment As OutlookAppointment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SearchLogItem As SearchLogItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ArchiveDocument As Archiving.ArchiveDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CustomImage As CustomImage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStatusTracking As DocumentStatusTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FileStatusTracking As FileStatusTracking
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Subject As Subject
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CaseArchiveMapping As CaseArchiveMapping
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostShipment As DigitalPostShipment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostAttachment As DigitalPostAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostReceivedMessage As DigitalPostReceivedMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostMessage As DigitalPostMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostLog As DigitalPostLog
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostSenderSystem As DigitalPostSenderSystem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostReceiverSystem As DigitalPostReceiverSystem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property MailRoomBatchDocument As MailRoomBatchDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This throws as well, so ConnectionString is the only connection information this
		''' provider exposes.
		''' </summary>
		Public Overrides ReadOnly Property DatabaseConnection As DatabaseConnection.DatabaseConnection
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UpgradeTimeSlot As UpgradeTimeSlot
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CustomerUpgrade As CustomerUpgrade
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Alert As Alert.Alert
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Activity As Activity.Activity
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The Agenda overrides follow, with other members mixed in. Their order does not have to
		''' match the base class.
		''' </summary>
		Public Overrides ReadOnly Property AgendaFolder As Agenda.Folder
			Get
				Throw New NotImplementedException
			End Get
		End Property
		Public Overrides ReadOnly Property AgendaCommittee As Agenda.Committee
			Get
				Throw New NotImplementedException
			End Get
		End Property
		Public Overrides ReadOnly Property AgendaCommitteeMember As Agenda.CommitteeMember
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaFunction As Agenda.AgendaFunction
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property UpdateInfo As UpdateInfo
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaMeeting As Agenda.AgendaMeeting
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ReportTypeRelation As ReportTypeRelation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaMeetingMember As Agenda.AgendaMeetingMember
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property OutlookExclusion As OutlookExclusion
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property InstallationHistory As InstallationHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaItem As Agenda.AgendaItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaItemForMerge As Agenda.AgendaItemForMerge
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaItemHistory As Agenda.AgendaItemHistory
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaAttachment As Agenda.AgendaAttachment
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property DtSearchQueryValidationRule As DtSearchQueryValidationRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property ReplacementRule As ReplacementRule
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaGeneratedDocument As Agenda.AgendaGeneratedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property General As General
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Currency As Currency
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property CurrencyRate As CurrencyRate
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaAnnotatedDocument As Agenda.AgendaAnnotatedDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaNote As Agenda.AgendaNote
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property FeatureTrack As FeatureTrack
			Get
				Throw New NotImplementedException
			End Get
		End Property


		Public Overrides ReadOnly Property ComposePdfOutputTab As ComposePdfOutputTab
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The Signing members throw like the rest.
		''' </summary>
		Public Overrides ReadOnly Property Envelope As Signing.Envelope
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property EnvelopeDocument As Signing.EnvelopeDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Signer As Signing.Signer
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SignerRoleType As Signing.SignerRoleType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SignerRole As Signing.SignerRole
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property SigningMessage As Signing.SigningMessage
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property RecycleBinQueueEntry As RecycleBin.QueueEntry
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property Conversation As Conversation
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' APIApplication comes before APIUser here, the reverse of the base class. Override order
		''' is irrelevant because matching is by name and signature.
		''' </summary>
		Public Overrides ReadOnly Property APIApplication As API.APIApplication
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property APIUser As API.APIUser
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebHook As WebHook.WebHook
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebHookEvent As WebHook.WebHookEvent
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property PublishedToOneDriveItem As OneDrive.PublishedToOneDriveItem
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' This is the last override. Every abstract member of the base class has one here; if any
		''' were missing, the class would not compile.
		''' </summary>
		Public Overrides ReadOnly Property ConversationV2 As ConversationV2.Conversation
			Get
				Throw New NotImplementedException
			End Get
		End Property

	End Class
End Namespace
