' Supplies, for this partial Provider class, the web-service implementations of its many
' sub-providers: favourites, web sites and parts, explorers, archiving, digital post, agenda and
' more. Most properties here override a base Provider member and follow one lazy pattern. On the
' first read, the backing field is Nothing, so the getter builds the concrete class with Me as its
' argument, stores it and returns it. Every later read returns that stored reference. Each built
' object is handed this provider through Me, and callers see it only through the base type the
' override declares.
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Entities
Imports GartaNia.Fundamentals.Model.Enums
Imports GartaNia.Fundamentals.Model.Helpers
Imports Ionic.Zip
Imports System.Data.SqlClient
Imports GartaNia.Fundamentals.FileAndFolderSystem
Imports GartaNia.Shared
Imports System.Drawing.Imaging
Imports GartaNia.Fundamentals.Model.Providers.DetachedFile
Imports GartaNia.Fundamentals.BarcodeLabelHelper

Namespace Model.Providers.WebService

	Partial Public NotInheritable Class Provider
		Inherits GartaNia.Fundamentals.Model.Provider

		''' <summary>
		''' Copy/cut/paste info for this provider. It is built on the first read and reused
		''' afterwards, so any state it keeps carries across calls.
		''' </summary>
		Public Overrides ReadOnly Property CopyCutPasteObjectsInfo As Providers.CopyCutPaste.ObjectsInfo
			Get
				' Nothing in the backing field means the object has not been built yet. Nothing in
				' this getter clears the field, so after the first assignment the check fails and
				' the stored object is returned.
				If Me._CopyCutPasteObjectsInfo Is Nothing Then
					' The WebService.CopyCutPaste class is constructed, but the property's type is
					' the base Providers.CopyCutPaste.ObjectsInfo. Callers therefore reach only
					' base members unless they cast.
					Me._CopyCutPasteObjectsInfo = New GartaNia.Fundamentals.Model.Providers.WebService.CopyCutPaste.CopyCutPasteObjectsInfo(Me)
				End If

				Return Me._CopyCutPasteObjectsInfo
			End Get
		End Property

		''' <summary>
		''' For example, the first FavouriteFolder read finds _FavouriteFolder Nothing, builds one
		''' folder provider with Me and stores it. A second read skips the If and hands back that
		''' same reference.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteFolder As Providers.Favourites.FavouriteFolder
			Get
				If Me._FavouriteFolder Is Nothing Then
					' Me is passed so the folder provider holds a reference back to this Provider.
					' Two separate Provider objects therefore each get their own folder provider.
					Me._FavouriteFolder = New Providers.WebService.Favourites.FafouriteFolder(Me)
				End If

				Return Me._FavouriteFolder
			End Get
		End Property

		''' <summary>
		''' Favourite content has its own backing field, so reading FavouriteFolder does not create
		''' this object, and the reverse holds too.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteContent As Providers.Favourites.FavouriteContent
			Get
				If Me._FavouriteContent Is Nothing Then
					Me._FavouriteContent = New Providers.WebService.Favourites.FafouriteContent(Me)
				End If

				Return Me._FavouriteContent
			End Get
		End Property

		Public Overrides ReadOnly Property FavouriteTab As Providers.Favourites.FavouriteTab
			Get
				If Me._FavouriteTab Is Nothing Then
					' The tab provider is built from the Providers.WebService.Favourites
					' namespace, like the folder and content providers above.
					Me._FavouriteTab = New Providers.WebService.Favourites.FafouriteTab(Me)
				End If


				Return Me._FavouriteTab
			End Get
		End Property

		''' <summary>
		''' The template provider is cached like the other favourites providers; its concrete class
		''' also comes from Providers.WebService.Favourites.
		''' </summary>
		Public Overrides ReadOnly Property FavouriteTemplate As Providers.Favourites.FavouriteTemplate
			Get
				If Me._FavouriteTemplate Is Nothing Then
					Me._FavouriteTemplate = New Providers.WebService.Favourites.FavouriteTemplate(Me)
				End If

				Return Me._FavouriteTemplate
			End Get
		End Property

		''' <summary>
		''' Integration area: the automatic file creation provider is taken from
		''' Providers.WebService.Integration and returned as the base Providers.Integration type.
		''' </summary>
		Public Overrides ReadOnly Property AutomaticFileCreation As Providers.Integration.AutomaticFileCreation
			Get
				If Me._AutomaticFileCreation Is Nothing Then
					Me._AutomaticFileCreation = New Providers.WebService.Integration.AutomaticFileCreation(Me)
				End If

				Return Me._AutomaticFileCreation
			End Get
		End Property

		''' <summary>
		''' In the Web group, each property that builds an object pairs a base Providers.Web type
		''' with the class of the same name under Providers.WebService.Web, built lazily with Me.
		''' </summary>
		Public Overrides ReadOnly Property WebSite As Providers.Web.WebSite
			Get
				If Me._WebSite Is Nothing Then
					Me._WebSite = New Providers.WebService.Web.WebSite(Me)
				End If

				Return Me._WebSite
			End Get
		End Property

		''' <summary>
		''' Theme layout, theme, font family, background image and popular-theme providers are
		''' separate cached objects. Reading one of them never builds the others.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteThemeLayout As Providers.Web.WebSiteThemeLayout
			Get
				If Me._WebSiteThemeLayout Is Nothing Then
					Me._WebSiteThemeLayout = New Providers.WebService.Web.WebSiteThemeLayout(Me)
				End If

				Return Me._WebSiteThemeLayout
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteTheme As Providers.Web.WebSiteTheme
			Get
				If Me._WebSiteTheme Is Nothing Then
					Me._WebSiteTheme = New Providers.WebService.Web.WebSiteTheme(Me)
				End If

				Return Me._WebSiteTheme
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemeFontFamily As Providers.Web.WebSiteThemeFontFamily
			Get
				If Me._WebSiteThemeFontFamily Is Nothing Then
					' The font family provider is constructed only when first requested. Code that
					' never reads this property never creates it.
					Me._WebSiteThemeFontFamily = New Providers.WebService.Web.WebSiteThemeFontFamily(Me)
				End If

				Return Me._WebSiteThemeFontFamily
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemeBackgroundImage As Providers.Web.WebSiteThemeBackgroundImage
			Get
				If Me._WebSiteThemeBackgroundImage Is Nothing Then
					' The background image provider follows the same build-once rule. The
					' reference returned here stays the same for later reads.
					Me._WebSiteThemeBackgroundImage = New Providers.WebService.Web.WebSiteThemeBackgroundImage(Me)
				End If

				Return Me._WebSiteThemeBackgroundImage
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteThemePopular As Providers.Web.WebSiteThemePopular
			Get
				If Me._WebSiteThemePopular Is Nothing Then
					Me._WebSiteThemePopular = New Providers.WebService.Web.WebSiteThemePopular(Me)
				End If

				Return Me._WebSiteThemePopular
			End Get
		End Property

		''' <summary>
		''' Part, area and area-side design providers each keep their own backing field, so the
		''' three are created and cached independently.
		''' </summary>
		Public Overrides ReadOnly Property WebPartDesign As Providers.Web.WebPartDesign
			Get
				If Me._WebPartDesign Is Nothing Then
					Me._WebPartDesign = New Providers.WebService.Web.WebPartDesign(Me)
				End If

				Return Me._WebPartDesign
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartAreaDesign As Providers.Web.WebPartAreaDesign
			Get
				If Me._WebPartAreaDesign Is Nothing Then
					Me._WebPartAreaDesign = New Providers.WebService.Web.WebPartAreaDesign(Me)
				End If

				Return Me._WebPartAreaDesign
			End Get
		End Property

		Public Overrides ReadOnly Property WebPartAreaSideDesign As Providers.Web.WebPartAreaSideDesign
			Get
				If Me._WebPartAreaSideDesign Is Nothing Then
					Me._WebPartAreaSideDesign = New Providers.WebService.Web.WebPartAreaSideDesign(Me)
				End If

				Return Me._WebPartAreaSideDesign
			End Get
		End Property

		''' <summary>
		''' The folder and file providers are distinct instances even though both receive the same
		''' Me.
		''' </summary>
		Public Overrides ReadOnly Property WebFolder As Providers.Web.WebFolder
			Get
				If Me._WebFolder Is Nothing Then
					Me._WebFolder = New Providers.WebService.Web.WebFolder(Me)
				End If

				Return Me._WebFolder
			End Get
		End Property

		Public Overrides ReadOnly Property WebFile As Providers.Web.WebFile
			Get
				If Me._WebFile Is Nothing Then
					Me._WebFile = New Providers.WebService.Web.WebFile(Me)
				End If

				Return Me._WebFile
			End Get
		End Property

		''' <summary>
		''' The content template provider is cached separately from WebPart below; each is built on
		''' its own first read.
		''' </summary>
		Public Overrides ReadOnly Property WebPartContentTemplate As Providers.Web.WebPartContentTemplate
			Get
				If Me._WebPartContentTemplate Is Nothing Then
					Me._WebPartContentTemplate = New Providers.WebService.Web.WebPartContentTemplate(Me)
				End If

				Return Me._WebPartContentTemplate
			End Get
		End Property

		Public Overrides ReadOnly Property WebPart As Providers.Web.WebPart
			Get
				If Me._WebPart Is Nothing Then
					' The web part provider is built here on first access and stored for reuse.
					Me._WebPart = New Providers.WebService.Web.WebPart(Me)
				End If

				Return Me._WebPart
			End Get
		End Property

		Public Overrides ReadOnly Property WebSiteZoneTemplate As Providers.Web.WebSiteZoneTemplate
			Get
				If Me._WebSiteZoneTemplate Is Nothing Then
					Me._WebSiteZoneTemplate = New Providers.WebService.Web.WebSiteZoneTemplate(Me)
				End If

				Return Me._WebSiteZoneTemplate
			End Get
		End Property

		''' <summary>
		''' Comment and comment-attachment providers are built independently. Requesting attachments
		''' does not create the comment provider.
		''' </summary>
		Public Overrides ReadOnly Property WebComment As Providers.Web.WebComment
			Get
				If Me._WebComment Is Nothing Then
					Me._WebComment = New Providers.WebService.Web.WebComment(Me)
				End If

				Return Me._WebComment
			End Get
		End Property

		Public Overrides ReadOnly Property WebCommentAttachment As Providers.Web.WebCommentAttachment
			Get
				If Me._WebCommentAttachment Is Nothing Then
					Me._WebCommentAttachment = New Providers.WebService.Web.WebCommentAttachment(Me)
				End If

				Return Me._WebCommentAttachment
			End Get
		End Property

		''' <summary>
		''' The menu design provider follows the same lazy pattern. Its class comes from
		''' Providers.WebService.Web.
		''' </summary>
		Public Overrides ReadOnly Property WebMenuDesign As Providers.Web.WebMenuDesign
			Get
				If Me._WebMenuDesign Is Nothing Then
					Me._WebMenuDesign = New Providers.WebService.Web.WebMenuDesign(Me)
				End If

				Return Me._WebMenuDesign
			End Get
		End Property

		Public Overrides ReadOnly Property WebLike As Providers.Web.WebLike
			Get
				If Me._WebLike Is Nothing Then
					Me._WebLike = New Providers.WebService.Web.WebLike(Me)
				End If

				Return Me._WebLike
			End Get
		End Property

		''' <summary>
		''' The project space template provider is created once per Provider read sequence and then
		''' returned from the backing field.
		''' </summary>
		Public Overrides ReadOnly Property WebProjectSpaceTemplate As Providers.Web.WebProjectSpaceTemplate
			Get
				If Me._WebProjectSpaceTemplate Is Nothing Then
					Me._WebProjectSpaceTemplate = New Providers.WebService.Web.WebProjectSpaceTemplate(Me)
				End If

				Return Me._WebProjectSpaceTemplate
			End Get
		End Property

		Public Overrides ReadOnly Property WebStyleSheet As Providers.Web.WebStyleSheet
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebStyleSheetItem As Providers.Web.WebStyleSheetItem
			Get
				Throw New NotImplementedException
			End Get

		End Property

		Public Overrides ReadOnly Property WebColorType As Providers.Web.WebColorType
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebStyleSheetColor As Providers.Web.WebStyleSheetColor
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property WebLogin As Providers.Web.WebLogin
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The password reset provider is built from Providers.WebService.Web on the first read and
		''' reused afterwards.
		''' </summary>
		Public Overrides ReadOnly Property WebPasswordReset As Providers.Web.WebPasswordReset
			Get
				If Me._WebPasswordReset Is Nothing Then
					Me._WebPasswordReset = New Providers.WebService.Web.WebPasswordReset(Me)
				End If

				Return Me._WebPasswordReset
			End Get
		End Property

		Public Overrides ReadOnly Property WebEditedDocument As Providers.Web.WebEditedDocument
			Get
				If Me._WebEditedDocument Is Nothing Then
					Me._WebEditedDocument = New Providers.WebService.Web.WebEditedDocument(Me)
				End If

				Return Me._WebEditedDocument
			End Get
		End Property

		''' <summary>
		''' The process provider is cached in its own field; no other property here touches
		''' _WebProcess.
		''' </summary>
		Public Overrides ReadOnly Property WebProcess As Providers.Web.WebProcess
			Get
				If Me._WebProcess Is Nothing Then
					Me._WebProcess = New Providers.WebService.Web.WebProcess(Me)
				End If

				Return Me._WebProcess
			End Get
		End Property

		Public Overrides ReadOnly Property WebTrustedSite As Providers.Web.WebTrustedSite
			Get
				If Me._WebTrustedSite Is Nothing Then
					Me._WebTrustedSite = New Providers.WebService.Web.WebTrustedSite(Me)
				End If

				Return Me._WebTrustedSite
			End Get
		End Property

		''' <summary>
		''' Site subscription and subscribed action are separate Web providers, each with its own
		''' cached instance.
		''' </summary>
		Public Overrides ReadOnly Property WebSiteSubscription As Providers.Web.WebSiteSubscription
			Get
				If Me._WebSiteSubscription Is Nothing Then
					Me._WebSiteSubscription = New Providers.WebService.Web.WebSiteSubscription(Me)
				End If

				Return Me._WebSiteSubscription
			End Get
		End Property

		''' <summary>
		''' The stream provider is returned through the base Providers.Web.WebStream type once it
		''' has been built.
		''' </summary>
		Public Overrides ReadOnly Property WebStream As Providers.Web.WebStream
			Get
				If Me._WebStream Is Nothing Then
					Me._WebStream = New Providers.WebService.Web.WebStream(Me)
				End If

				Return Me._WebStream
			End Get
		End Property

		Public Overrides ReadOnly Property WebSubscribedAction As Providers.Web.WebSubscribedAction
			Get
				If Me._WebSubscribedAction Is Nothing Then
					Me._WebSubscribedAction = New Providers.WebService.Web.WebSubscribedAction(Me)
				End If

				Return Me._WebSubscribedAction
			End Get
		End Property

		Public Overrides ReadOnly Property WebVisit As Providers.Web.WebVisit
			Get
				If Me._WebVisit Is Nothing Then
					Me._WebVisit = New Providers.WebService.Web.WebVisit(Me)
				End If

				Return Me._WebVisit
			End Get
		End Property

		''' <summary>
		''' SmsConfirmation, IPAddress and AuthenticatorSession carry no Web prefix, yet their base
		''' types live in Providers.Web and their concrete classes in Providers.WebService.Web.
		''' </summary>
		Public Overrides ReadOnly Property SmsConfirmation As Providers.Web.SmsConfirmation
			Get
				If Me._SmsConfirmation Is Nothing Then
					Me._SmsConfirmation = New Providers.WebService.Web.SmsConfirmation(Me)
				End If

				Return Me._SmsConfirmation
			End Get
		End Property

		Public Overrides ReadOnly Property IPAddress As Providers.Web.IPAddress
			Get
				If Me._IPAddress Is Nothing Then
					Me._IPAddress = New Providers.WebService.Web.IPAddress(Me)
				End If

				Return Me._IPAddress
			End Get
		End Property

		Public Overrides ReadOnly Property AuthenticatorSession As Providers.Web.AuthenticatorSession
			Get
				If Me._AuthenticatorSession Is Nothing Then
					Me._AuthenticatorSession = New Providers.WebService.Web.AuthenticatorSession(Me)
				End If

				Return Me._AuthenticatorSession
			End Get
		End Property

		''' <summary>
		''' In the Explorer group, sorting, items, view, custom field value, column descriptor, cell
		''' formatting rule and view-user relation each map a Providers.Explorers type to a
		''' Providers.WebService.Explorers class.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerSorting As Providers.Explorers.ExplorerSorting
			Get
				If Me._ExplorerSorting Is Nothing Then
					Me._ExplorerSorting = New Providers.WebService.Explorers.ExplorerSorting(Me)
				End If

				Return Me._ExplorerSorting
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerItems As Providers.Explorers.ExplorerItems
			Get
				If Me._ExplorerItems Is Nothing Then
					Me._ExplorerItems = New Providers.WebService.Explorers.ExplorerItems(Me)
				End If

				Return Me._ExplorerItems
			End Get
		End Property

		Public Overrides ReadOnly Property LinkedPicture As Providers.LinkedPicture
			Get
				If Me._LinkedPicture Is Nothing Then
					' Webservice with a lower-case s names the same namespace as WebService,
					' because Visual Basic identifiers are case-insensitive.
					Me._LinkedPicture = New Providers.Webservice.LinkedPicture(Me)
				End If

				Return Me._LinkedPicture
			End Get
		End Property

		''' <summary>
		''' From here on, many getters use the field name without Me. Inside this class both forms
		''' refer to the same backing field.
		''' </summary>
		Public Overrides ReadOnly Property Synonym As Providers.Search.Synonym
			Get
				If _Synonym Is Nothing Then
					' The unqualified name Synonym is resolved by Visual Basic type lookup. The
					' search starts at this class, moves out through Model.Providers.WebService
					' and its parent namespaces, then the imports. The class built therefore
					' depends on that lookup.
					_Synonym = New Synonym(Me)
				End If

				Return _Synonym
			End Get
		End Property

		Public Overrides ReadOnly Property LetterMailingList As Providers.LetterMailing.LetterMailingList
			Get
				If _LetterMailingList Is Nothing Then
					' The letter mailing list class is named through
					' Providers.Webservice.LetterMailing, which the case-insensitive rule makes
					' the WebService namespace.
					_LetterMailingList = New Providers.Webservice.LetterMailing.LetterMailingList(Me)
				End If

				Return _LetterMailingList
			End Get
		End Property

		''' <summary>
		''' The list and its entries are cached separately, so code that reads only entries does not
		''' bring the list provider into existence.
		''' </summary>
		Public Overrides ReadOnly Property LetterMailingListEntry As Providers.LetterMailing.LetterMailingListEntry
			Get
				If _LetterMailingListEntry Is Nothing Then
					_LetterMailingListEntry = New Providers.Webservice.LetterMailing.LetterMailingListEntry(Me)
				End If

				Return _LetterMailingListEntry
			End Get
		End Property

		Public Overrides ReadOnly Property NoteProfile As Providers.NoteProfile
			Get
				If _NoteProfile Is Nothing Then
					' NoteProfile is constructed through an unqualified name, so the same lookup
					' rules as for Synonym decide which class is built.
					_NoteProfile = New NoteProfile(Me)
				End If

				Return _NoteProfile
			End Get
		End Property

		''' <summary>
		''' Subscription, SubscriptionInfo and SubscriptionUser each get an independent cached
		''' instance, all constructed through unqualified names.
		''' </summary>
		Public Overrides ReadOnly Property Subscription As Providers.Subscription
			Get
				If _Subscription Is Nothing Then
					_Subscription = New Subscription(Me)
				End If

				Return _Subscription
			End Get
		End Property

		Public Overrides ReadOnly Property SubscriptionInfo As Providers.SubscriptionInfo
			Get
				If _SubscriptionInfo Is Nothing Then
					_SubscriptionInfo = New SubscriptionInfo(Me)
				End If

				Return _SubscriptionInfo
			End Get
		End Property

		Public Overrides ReadOnly Property SubscriptionUser As Providers.SubscriptionUser
			Get
				If _SubscriptionUser Is Nothing Then
					_SubscriptionUser = New SubscriptionUser(Me)
				End If

				Return _SubscriptionUser
			End Get
		End Property

		Public Overrides ReadOnly Property Configuration As Providers.Configuration.Configuration
			Get
				If _Configuration Is Nothing Then
					' New expects a type here, so name lookup searches types and namespaces. This
					' property, which has the same name, is therefore not what gets constructed.
					_Configuration = New Configuration(Me)
				End If

				Return _Configuration
			End Get
		End Property

		Public Overrides ReadOnly Property UserMobile As Providers.Users.UserMobile
			Get
				If _UserMobile Is Nothing Then
					' The user mobile provider is built on the first read and returned as the base
					' Providers.Users.UserMobile type.
					_UserMobile = New UserMobile(Me)
				End If

				Return _UserMobile
			End Get
		End Property

		Public Overrides ReadOnly Property StateArchiveDocument As Providers.Archiving.StateArchiveDocument
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property StateArchiveCompany As Providers.Archiving.Company
			Get
				Throw New NotImplementedException
			End Get
		End Property

		Public Overrides ReadOnly Property StateArchivePerson As Providers.Archiving.Person
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' Archiving group: Period, PeriodDocument and ArchiveDocument are built from
		''' Providers.WebService.Archiving classes and are fully qualified, so they do not depend on
		''' unqualified lookup.
		''' </summary>
		Public Overrides ReadOnly Property Period As Providers.Archiving.Period
			Get
				If Me._Period Is Nothing Then
					Me._Period = New Providers.WebService.Archiving.Period(Me)
				End If

				Return Me._Period
			End Get
		End Property

		Public Overrides ReadOnly Property PeriodDocument As Providers.Archiving.PeriodDocument
			Get
				If Me._PeriodDocument Is Nothing Then
					Me._PeriodDocument = New Providers.WebService.Archiving.PeriodDocument(Me)
				End If

				Return Me._PeriodDocument
			End Get
		End Property

		Public Overrides ReadOnly Property ArchiveDocument As Providers.Archiving.ArchiveDocument
			Get
				If Me._ArchiveDocument Is Nothing Then
					Me._ArchiveDocument = New Providers.WebService.Archiving.ArchiveDocument(Me)
				End If

				Return Me._ArchiveDocument
			End Get
		End Property

		''' <summary>
		''' The explorer view provider belongs with the explorer properties above and uses the same
		''' namespace mapping.
		''' </summary>
		Public Overrides ReadOnly Property ExplorerView As Providers.Explorers.ExplorerView
			Get
				If Me._ExplorerView Is Nothing Then
					Me._ExplorerView = New Providers.WebService.Explorers.ExplorerView(Me)
				End If

				Return Me._ExplorerView
			End Get
		End Property

		''' <summary>
		''' Custom field values are typed in Providers.Explorers even though the name has no
		''' Explorer prefix; the concrete class comes from Providers.WebService.Explorers.
		''' </summary>
		Public Overrides ReadOnly Property ObjectCustomFieldValue As Providers.Explorers.ObjectCustomFieldValue
			Get
				If Me._ObjectCustomFieldValue Is Nothing Then
					Me._ObjectCustomFieldValue = New Providers.WebService.Explorers.ObjectCustomFieldValue(Me)
				End If

				Return Me._ObjectCustomFieldValue
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerColumnDescriptor As Providers.Explorers.ExplorerColumnDescriptor
			Get
				If Me._ExplorerColumnDescriptor Is Nothing Then
					Me._ExplorerColumnDescriptor = New Providers.WebService.Explorers.ExplorerColumnDescriptor(Me)
				End If

				Return Me._ExplorerColumnDescriptor
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerCellFormattingRule As Providers.Explorers.ExplorerCellFormattingRule
			Get
				If Me._ExplorerCellFormattingRule Is Nothing Then
					Me._ExplorerCellFormattingRule = New Providers.WebService.Explorers.ExplorerCellFormattingRule(Me)
				End If

				Return Me._ExplorerCellFormattingRule
			End Get
		End Property

		Public Overrides ReadOnly Property ExplorerViewUserRelation As Providers.Explorers.ExplorerViewUserRelation
			Get
				If Me._ExplorerViewUserRelation Is Nothing Then
					Me._ExplorerViewUserRelation = New Providers.WebService.Explorers.ExplorerViewUserRelation(Me)
				End If

				Return Me._ExplorerViewUserRelation
			End Get
		End Property

		Public Overrides ReadOnly Property DebugInfo As Providers.DebugInfo
			Get
				If _DebugInfo Is Nothing Then
					' The debug info provider is built from an unqualified name and then stored,
					' so later reads skip construction.
					_DebugInfo = New DebugInfo(Me)
				End If

				Return _DebugInfo
			End Get
		End Property

		Public Overrides ReadOnly Property ADOU As Providers.AD.ADOU
			Get
				Throw New NotImplementedException
			End Get
		End Property

		''' <summary>
		''' The property change rule provider is constructed unqualified. Its return type is the
		''' class of the same name inside the Providers.PropertyChangeRule namespace.
		''' </summary>
		Public Overrides ReadOnly Property PropertyChangeRule As Providers.PropertyChangeRule.PropertyChangeRule
			Get
				If _PropertyChangeRule Is Nothing Then
					_PropertyChangeRule = New PropertyChangeRule(Me)
				End If

				Return _PropertyChangeRule
			End Get
		End Property

		''' <summary>
		''' RuntimeMFRule follows the same pattern as PropertyChangeRule: its base type sits in a
		''' namespace of the same name, and the concrete class is found by unqualified lookup.
		''' </summary>
		Public Overrides ReadOnly Property RuntimeMFRule As Providers.RuntimeMFRule.RuntimeMFRule
			Get
				If _RuntimeMFRule Is Nothing Then
					_RuntimeMFRule = New RuntimeMFRule(Me)
				End If

				Return _RuntimeMFRule
			End Get
		End Property

		''' <summary>
		''' PerfomanceTestResult, EnvironmentStatistics and SQLServerSystemInfo are built from the
		''' fully qualified Providers.WebService.PerfomanceTest namespace and keep one cached
		''' instance each.
		''' </summary>
		Public Overrides ReadOnly Property PerfomanceTestResult As Providers.PerfomanceTest.PerfomanceTestResult
			Get
				If _PerfomanceTestResult Is Nothing Then
					_PerfomanceTestResult = New Providers.WebService.PerfomanceTest.PerfomanceTestResult(Me)
				End If

				Return _PerfomanceTestResult
			End Get
		End Property

		Public Overrides ReadOnly Property EnvironmentStatistics As Providers.PerfomanceTest.EnvironmentStatistics
			Get
				If _EnvironmentStatistics Is Nothing Then
					_EnvironmentStatistics = New Providers.WebService.PerfomanceTest.EnvironmentStatistics(Me)
				End If

				Return _EnvironmentStatistics
			End Get
		End Property

		Public Overrides ReadOnly Property SQLServerSystemInfo As Providers.PerfomanceTest.SQLServerSystemInfo
			Get
				If _SQLServerSystemInfo Is Nothing Then
					_SQLServerSystemInfo = New Providers.WebService.PerfomanceTest.SQLServerSystemInfo(Me)
				End If

				Return _SQLServerSystemInfo
			End Get
		End Property

		''' <summary>
		''' ImageRule returns the base Providers.ImageMetadata.ImageRule type while constructing the
		''' class found by unqualified lookup.
		''' </summary>
		Public Overrides ReadOnly Property ImageRule As Providers.ImageMetadata.ImageRule
			Get
				If _ImageRule Is Nothing Then
					_ImageRule = New ImageRule(Me)
				End If

				Return _ImageRule
			End Get
		End Property

		''' <summary>
		''' The AD mapping item provider is cached in _AdMappingItem, and its base type sits under
		''' Providers.AD.
		''' </summary>
		Public Overrides ReadOnly Property AdMappingItem As Providers.AD.AdMappingItem
			Get
				If _AdMappingItem Is Nothing Then
					_AdMappingItem = New AdMappingItem(Me)
				End If

				Return _AdMappingItem
			End Get
		End Property

		Public Overrides ReadOnly Property Feature As Providers.Feature
			Get
				If _Feature Is Nothing Then
					' Feature is constructed with an explicit Providers.Webservice qualification
					' rather than an unqualified name.
					_Feature = New Providers.Webservice.Feature(Me)
				End If

				Return _Feature
			End Get
		End Property

		Public Overrides ReadOnly Property SearchLogItem As Providers.SearchLogItem
			Get
				If _SearchLogItem Is Nothing Then
					' The search log item provider is built on demand; nothing else here reads or
					' writes _SearchLogItem.
					_SearchLogItem = New SearchLogItem(Me)
				End If

				Return _SearchLogItem
			End Get
		End Property

		Public Overrides ReadOnly Property CustomImage As Providers.CustomImage
			Get
				If _CustomImage Is Nothing Then
					' CustomImage is qualified through Providers.Webservice, as Feature is, and is
					' reused after the first build.
					_CustomImage = New Providers.Webservice.CustomImage(Me)
				End If

				Return _CustomImage
			End Get
		End Property

		''' <summary>
		''' File and document status tracking are two separate providers with separate backing
		''' fields, so each is built on its own first read.
		''' </summary>
		Public Overrides ReadOnly Property FileStatusTracking As Providers.FileStatusTracking
			Get
				If _FileStatusTracking Is Nothing Then
					_FileStatusTracking = New FileStatusTracking(Me)
				End If

				Return _FileStatusTracking
			End Get
		End Property

		Public Overrides ReadOnly Property DocumentStatusTracking As Providers.DocumentStatusTracking
			Get
				If _DocumentStatusTracking Is Nothing Then
					_DocumentStatusTracking = New DocumentStatusTracking(Me)
				End If

				Return _DocumentStatusTracking
			End Get
		End Property

		Public Overrides ReadOnly Property Subject As Providers.Subject
			Get
				If _Subject Is Nothing Then
					' Subject is constructed with Me on its first read and returned from the field
					' afterwards.
					_Subject = New Subject(Me)
				End If

				Return _Subject
			End Get
		End Property

		Public Overrides ReadOnly Property CaseArchiveMapping As Providers.CaseArchiveMapping
			Get
				If _CaseArchiveMapping Is Nothing Then
					' Case archive mapping is built unqualified and typed as
					' Providers.CaseArchiveMapping for callers.
					_CaseArchiveMapping = New CaseArchiveMapping(Me)
				End If

				Return _CaseArchiveMapping
			End Get
		End Property

		''' <summary>
		''' Seven digital post providers follow: shipment, attachment, message, received message,
		''' log, sender system and receiver system. Each holds its own lazily built instance.
		''' </summary>
		Public Overrides ReadOnly Property DigitalPostShipment As Providers.DigitalPostShipment
			Get
				If _DigitalPostShipment Is Nothing Then
					_DigitalPostShipment = New DigitalPostShipment(Me)
				End If

				Return _DigitalPostShipment
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostAttachment As Providers.DigitalPostAttachment
			Get
				If _DigitalPostAttachment Is Nothing Then
					_DigitalPostAttachment = New DigitalPostAttachment(Me)
				End If

				Return _DigitalPostAttachment
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostMessage As Providers.DigitalPostMessage
			Get
				If _DigitalPostMessage Is Nothing Then
					_DigitalPostMessage = New DigitalPostMessage(Me)
				End If

				Return _DigitalPostMessage
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostReceivedMessage As Providers.DigitalPostReceivedMessage
			Get
				If _DigitalPostReceivedMessage Is Nothing Then
					' Received messages get a provider distinct from DigitalPostMessage, so the
					' two never share a cached object.
					_DigitalPostReceivedMessage = New DigitalPostReceivedMessage(Me)
				End If

				Return _DigitalPostReceivedMessage
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostLog As Providers.DigitalPostLog
			Get
				If _DigitalPostLog Is Nothing Then
					_DigitalPostLog = New DigitalPostLog(Me)
				End If

				Return _DigitalPostLog
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostSenderSystem As Providers.DigitalPostSenderSystem
			Get
				If _DigitalPostSenderSystem Is Nothing Then
					' Sender and receiver systems are cached separately, even though they are
					' built the same way.
					_DigitalPostSenderSystem = New DigitalPostSenderSystem(Me)
				End If

				Return _DigitalPostSenderSystem
			End Get
		End Property

		Public Overrides ReadOnly Property DigitalPostReceiverSystem As Providers.DigitalPostReceiverSystem
			Get
				If _DigitalPostReceiverSystem Is Nothing Then
					_DigitalPostReceiverSystem = New DigitalPostReceiverSystem(Me)
				End If

				Return _DigitalPostReceiverSystem
			End Get
		End Property

		Public Overrides ReadOnly Property MailRoomBatchDocument As Providers.MailRoomBatchDocument
			Get
				If _MailRoomBatchDocument Is Nothing Then
					' The mail room batch document provider is constructed unqualified on first
					' read and reused afterwards.
					_MailRoomBatchDocument = New MailRoomBatchDocument(Me)
				End If

				Return _MailRoomBatchDocument
			End Get
		End Property

		Public Overrides ReadOnly Property DatabaseConnection As Providers.DatabaseConnection.DatabaseConnection
			Get
				If _DatabaseConnection Is Nothing Then
					' DatabaseConnection.DatabaseConnection is a partly qualified type name.
					' Lookup resolves its first part as a namespace or type, then finds the class
					' inside it.
					_DatabaseConnection = New DatabaseConnection.DatabaseConnection(Me)
				End If

				Return _DatabaseConnection
			End Get
		End Property

		Public Overrides ReadOnly Property Alert As Providers.Alert.Alert
			Get
				If _Alert Is Nothing Then
					' Alert is qualified through Providers.Webservice.Alert, and the base type
					' comes from Providers.Alert.
					_Alert = New Providers.Webservice.Alert.Alert(Me)
				End If

				Return _Alert
			End Get
		End Property

		Public Overrides ReadOnly Property Activity As Providers.Activity.Activity
			Get
				If _Activity Is Nothing Then
					' Activity.Activity is resolved the same way as the database connection name:
					' the first part by lookup, then the class inside it.
					_Activity = New Activity.Activity(Me)
				End If

				Return _Activity
			End Get
		End Property

		''' <summary>
		''' Agenda group: folder, committee, committee member, function, meeting, meeting member,
		''' item, item for merge, item history and attachment each map a Providers.Agenda type to a
		''' class under Providers.WebService.Agenda.
		''' </summary>
		Public Overrides ReadOnly Property AgendaFolder As Providers.Agenda.Folder
			Get
				If _AgendaFolder Is Nothing Then
					_AgendaFolder = New Providers.Webservice.Agenda.Folder(Me)
				End If

				Return _AgendaFolder
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaCommittee As Providers.Agenda.Committee
			Get
				If _AgendaCommittee Is Nothing Then
					_AgendaCommittee = New Providers.Webservice.Agenda.Committee(Me)
				End If

				Return _AgendaCommittee
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaCommitteeMember As Providers.Agenda.CommitteeMember
			Get
				If _AgendaCommitteeMember Is Nothing Then
					_AgendaCommitteeMember = New Providers.Webservice.Agenda.CommitteeMember(Me)
				End If

				Return _AgendaCommitteeMember
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaFunction As Providers.Agenda.AgendaFunction
			Get
				If _AgendaFunction Is Nothing Then
					_AgendaFunction = New Providers.Webservice.Agenda.AgendaFunction(Me)
				End If

				Return _AgendaFunction
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaMeeting As Providers.Agenda.AgendaMeeting
			Get
				If _AgendaMeeting Is Nothing Then
					' WebService in this qualification and Webservice in the neighbouring getters
					' name the same namespace, because case is ignored.
					_AgendaMeeting = New Providers.WebService.Agenda.AgendaMeeting(Me)
				End If

				Return _AgendaMeeting
			End Get
		End Property

		Public Overrides ReadOnly Property ReportTypeRelation As Providers.ReportTypeRelation
			Get
				If _ReportTypeRelation Is Nothing Then
					' ReportTypeRelation is built from an unqualified name even though it sits
					' among the agenda properties; it is not part of Providers.Agenda.
					_ReportTypeRelation = New ReportTypeRelation(Me)
				End If

				Return _ReportTypeRelation
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaMeetingMember As Providers.Agenda.AgendaMeetingMember
			Get
				If _AgendaMeetingMember Is Nothing Then
					_AgendaMeetingMember = New Providers.Webservice.Agenda.AgendaMeetingMember(Me)
				End If

				Return _AgendaMeetingMember
			End Get
		End Property

		Public Overrides ReadOnly Property OutlookExclusion As Providers.OutlookExclusion
			Get
				If _OutlookExclusion Is Nothing Then
					' The Outlook exclusion provider is built on demand and cached like the other
					' unqualified providers.
					_OutlookExclusion = New OutlookExclusion(Me)
				End If

				Return _OutlookExclusion
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaItem As Providers.Agenda.AgendaItem
			Get
				If _AgendaItem Is Nothing Then
					_AgendaItem = New Providers.Webservice.Agenda.AgendaItem(Me)
				End If

				Return _AgendaItem
			End Get
		End Property

		''' <summary>
		''' The item-for-merge provider is separate from AgendaItem, and each is constructed only
		''' when its own property is read.
		''' </summary>
		Public Overrides ReadOnly Property AgendaItemForMerge As Providers.Agenda.AgendaItemForMerge
			Get
				If _AgendaItemForMerge Is Nothing Then
					_AgendaItemForMerge = New Providers.Webservice.Agenda.AgendaItemForMerge(Me)
				End If

				Return _AgendaItemForMerge
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaItemHistory As Providers.Agenda.AgendaItemHistory
			Get
				If _AgendaItemHistory Is Nothing Then
					' Item history keeps its own instance, so reading AgendaItem does not create
					' the history provider.
					_AgendaItemHistory = New Providers.Webservice.Agenda.AgendaItemHistory(Me)
				End If

				Return _AgendaItemHistory
			End Get
		End Property

		Public Overrides ReadOnly Property AgendaAttachment As Providers.Agenda.AgendaAttachment
			Get
				If _AgendaAttachment Is Nothing Then
					_AgendaAttachment = New Providers.Webservice.Agenda.AgendaAttachment(Me)
				End If

				Return _AgendaAttachment
			End Get
		End Property

		''' <summary>
		''' The query validation rule provider is built from an unqualified name. Like the providers
		''' above, it stays in its backing field once built, because nothing here clears it.
		''' </summary>
		Public Overrides ReadOnly Property DtSearchQueryValidationRule As Providers.DtSearchQueryValidationRule
			Get
				If _DtSearchQueryValidationRule Is Nothing Then
					_DtSearchQueryValidationRule = New DtSearchQueryValidationRule(Me)
				End If

				Return _DtSearchQueryValidationRule
			End Get
		End Property
	End Class

End Namespace
