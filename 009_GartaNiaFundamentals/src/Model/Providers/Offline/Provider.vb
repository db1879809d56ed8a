' Serves the model's provider parts from a local offline folder and a separate cache folder, both
' fixed when the provider is built. Callers get an instance only through one of the two Create
' functions, and each runs a private constructor. The five-argument Create also clones the given
' user and binds that clone to the provider after construction has finished. User records come
' from an OfflineCache read from the offline folder, so LoadOfflineCache or
' LoadOfflineCacheIfNotLoaded must run before GetAllUsers. The part properties never read or load
' that cache: each one either keeps a part built around Me in its own private field or throws
' NotImplementedException.
Imports System.IO
Imports GartaNia.Fundamentals.Model.CheckIn
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Providers.ExternalPublish
Imports GartaNia.Fundamentals.Model.Search
Imports GartaNia.Fundamentals.Model.Template
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Workflows
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Model.Providers.AD
Imports GartaNia.Fundamentals.Model.Providers.DtSearchQueryValidationRule
Imports GartaNia.Fundamentals.Model.Providers.ImageMetadata
Imports GartaNia.Fundamentals.Model.Providers.LetterMailing
Imports GartaNia.Fundamentals.Model.Providers.LicenseManager
Imports GartaNia.Fundamentals.Model.Providers.Localization
Imports GartaNia.Fundamentals.Model.Providers.MailList
Imports GartaNia.Fundamentals.Model.Providers.MicrosoftOfficeProperty
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Model.Providers.Search
Imports GartaNia.Fundamentals.Model.Providers.SearchFilter
Imports GartaNia.Fundamentals.Model.Providers.Setting
Imports GartaNia.Fundamentals.Model.Providers.Taxonomy
Imports GartaNia.Fundamentals.Model.Providers.Web.Internal
Imports GartaNia.Fundamentals.Model.Providers.Web.Public
Imports GartaNia.Fundamentals.Model.NodesWithTypeAttribute
Imports GartaNia.Fundamentals.Model.Providers.Archiving
Imports GartaNia.Fundamentals.Model.Providers.Log
Imports GartaNia.Fundamentals.Model.Providers.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Offline
''' <summary>
''' Provider that works from a local offline folder and a cache folder. Parts usable offline are
''' created lazily. Reading any other part throws NotImplementedException, so code that may run with
''' this provider should touch only the lazily created parts.
''' </summary>
Public NotInheritable Class Provider
	Inherits Model.Provider
	''' <summary>
	''' Set only in the constructors and never Nothing afterwards, because both constructors throw
	''' ArgumentNullException first. Friend lets other types in this assembly read the folders
	''' directly.
	''' </summary>
	Friend ReadOnly OfflineStorage As DirectoryInfo
	''' <summary>
	''' Within this class only GetCacheStoragePath reads this field. The OfflineCache is built from
	''' OfflineStorage alone, never from this folder.
	''' </summary>
	Friend ReadOnly CacheStorage As DirectoryInfo

	''' <summary>
	''' Builds a provider without a user. Both folders are required, and a Nothing folder throws
	''' ArgumentNullException.
	''' </summary>
	Public Shared Function Create(offlineFolder As DirectoryInfo, cacheStorage As DirectoryInfo) As Provider
		' The base is built through MyBase.New(False) and no user is cloned or bound, so there is
		' no SetProvider step here. The User property of the returned provider still returns a
		' part, because that property builds its own part on first read and never depends on a
		' user being passed.
		Return New Provider(offlineFolder, cacheStorage)
	End Function
	''' <summary>
	''' Builds an online-style provider around a clone of the given user. A Nothing user fails at
	''' Clone with a NullReferenceException before any provider is built.
	''' </summary>
	Public Shared Function Create(offlineFolder As DirectoryInfo, cacheStorage As DirectoryInfo, user As Model.Users.User, userName As String,
																password As String) As Provider
		' Clone runs before the constructor's folder checks. When a folder is Nothing, the clone
		' has already been made and is dropped along with the ArgumentNullException. The caller's
		' own user object is left unbound either way.
		Dim clonedUser = user.Clone()
		' The clone is passed to the constructor, and the provider must exist before the clone can
		' be bound to it. While Provider's constructor runs, the clone has therefore not yet had
		' SetProvider called with this provider.
		Dim provider = New Provider(offlineFolder, cacheStorage, clonedUser, userName, password)
		' Only the object returned by Clone is bound to the new provider. The caller's user
		' instance is never handed to SetProvider.
		clonedUser.SetProvider(provider)
		' By this point the clone has gone to the base constructor and has then been given this
		' provider through SetProvider, so both steps have run before the caller sees the
		' provider. If SetProvider throws, the new provider is not returned and nothing else in
		' this code keeps a reference to it.
		Return provider
	End Function
	''' <summary>
	''' The constructor is Private and the class is NotInheritable, so the Create functions are the
	''' only way to build a provider. This overload serves the two-argument Create.
	''' </summary>
	Private Sub New(offlineFolder As DirectoryInfo, cacheStorage As DirectoryInfo)
		' VB requires the base constructor call to be the first statement, so the base is always
		' constructed before the null checks below can throw.
		MyBase.New(False)
		' When both folders are Nothing, this test fires first and the exception names
		' offlineFolder, so the cacheStorage test is never reached.
		If offlineFolder Is Nothing Then
			Throw New ArgumentNullException("offlineFolder")
		End If
		' The field is assigned before cacheStorage is checked. When that check throws, the
		' half-set object is never returned to the caller.
		OfflineStorage = offlineFolder
		' This is reached only with a valid offline folder. Example: Create(someDir, Nothing)
		' passes the first test, assigns OfflineStorage and then throws here, naming cacheStorage.
		If cacheStorage Is Nothing Then
			Throw New ArgumentNullException("cacheStorage")
		End If
		' VB identifiers are case-insensitive, so the parameter cacheStorage hides the field
		' CacheStorage here. Without Me., the statement would assign the parameter to itself and
		' leave the field Nothing.
		Me.CacheStorage = cacheStorage
	End Sub
	''' <summary>
	''' Used only by the five-argument Create, which passes the clone of the caller's user rather
	''' than the user itself. The folder checks and assignments follow the same order as in the
	''' two-argument constructor, so both overloads report the same parameter name for the same bad
	''' input.
	''' </summary>
	Private Sub New(offlineFolder As DirectoryInfo, cacheStorage As DirectoryInfo, user As Model.Users.User, userName As String, password As String)
		' The base constructor runs before the folder checks, so it still receives the user and
		' credentials when a folder argument is Nothing. This class keeps no field of its own for
		' userName or password.
		MyBase.New(user, userName, password)
		If offlineFolder Is Nothing Then
			Throw New ArgumentNullException("offlineFolder")
		End If
		' OfflineStorage is ReadOnly, and VB allows a ReadOnly field to be assigned only inside a
		' constructor of its own class. That is why each constructor sets the folders itself
		' instead of calling a shared helper method.
		OfflineStorage = offlineFolder
		' If this throws, the base constructor has already run with the user and credentials and
		' OfflineStorage is set. The object is dropped, and Create never reaches SetProvider, so
		' the clone stays unbound.
		If cacheStorage Is Nothing Then
			Throw New ArgumentNullException("cacheStorage")
		End If
		' Me. is required for the same reason as in the other constructor: without it the
		' parameter would be assigned to itself and the field would stay Nothing.
		Me.CacheStorage = cacheStorage
	End Sub
	''' <summary>
	''' DirectoryInfo.FullName gives the absolute path whether or not the folder exists on disk, so
	''' this call never touches the file system.
	''' </summary>
	Public Function GetOfflineStoragePath() As String
		' DirectoryInfo works out its full path when it is constructed. A relative folder path was
		' therefore resolved against the working directory current at that moment, and a later
		' change of working directory does not alter what this returns.
		Return OfflineStorage.FullName
	End Function
	''' <summary>
	''' Like GetOfflineStoragePath, this returns the absolute path without checking that the folder
	''' exists.
	''' </summary>
	Public Function GetCacheStoragePath() As String
		' Code outside this assembly cannot see the Friend DirectoryInfo fields, so there this
		' string and the offline path string are what this class exposes about the folders.
		Return CacheStorage.FullName
	End Function

	#Region "Old properties"

	''' <summary>
	''' Stays Nothing until LoadOfflineCache or LoadOfflineCacheIfNotLoaded runs. GetObjectById,
	''' GetAllObjects, Exists and GetAllUsers dereference it without a check, so calling them
	''' earlier throws a NullReferenceException.
	''' </summary>
	Private Property Objects As OfflineCache
	''' <summary>
	''' Always builds a new OfflineCache from the offline folder and drops the previous one, so
	''' repeated calls re-read the folder each time. Only the Objects cache is replaced. Parts
	''' already created through the properties below keep their instances. The cache folder is not
	''' passed in.
	''' </summary>
	Public Sub LoadOfflineCache()
		' If the OfflineCache constructor throws, the assignment never happens and Objects keeps
		' the previous cache, or stays Nothing on a first load. On success the old cache is
		' replaced in one assignment. Example: two calls in a row read the folder twice, and
		' GetAllUsers afterwards sees only the second read.
		Objects = New OfflineCache(OfflineStorage, Me)
	End Sub
	''' <summary>
	''' Loads only on the first call and keeps the existing cache afterwards. Use LoadOfflineCache
	''' to force a re-read.
	''' </summary>
	Public Sub LoadOfflineCacheIfNotLoaded()
		' Only a Nothing test decides whether to load. Example: after this call, a change to the
		' folder on disk, and a second call, the second call does nothing and the change is not
		' seen until LoadOfflineCache runs. A first load that throws leaves Objects Nothing, so
		' the next call tries again.
		If Objects Is Nothing Then
			' This is built the same way as in LoadOfflineCache. The two must stay in step, since
			' either one may be the call that first fills Objects.
			Objects = New OfflineCache(OfflineStorage, Me)
		End If
	End Sub
	''' <summary>
	''' Requires the offline cache to be loaded; see Objects.
	''' </summary>
	Private Function GetObjectById(type As Type, id As Integer) As GartaNiaObject
		' What comes back for an id the cache does not hold is decided by OfflineCache.GetObject,
		' not by this method.
		Return Objects.GetObject(type, id)
	End Function
	''' <summary>
	''' Requires the offline cache to be loaded. The result may be Nothing, which GetAllUsers
	''' handles.
	''' </summary>
	Private Function GetAllObjects(type As Type) As GartaNiaObjectList(Of GartaNiaObject)
		' The type is passed through unchanged. In this class GetAllUsers is the only caller, and
		' it always asks for GetType(Model.Users.User).
		Return Objects.GetObjects(type)
	End Function
	''' <summary>
	''' Returns a new list the caller may change without affecting the cache. If the cache yields
	''' Nothing for the User type, the result is an empty list, not Nothing. Entries that are not
	''' Users are skipped, so the count can be lower than what the cache holds. Example: 3 cached
	''' entries of which 1 does not cast to User gives 2 users.
	''' </summary>
	Public Function GetAllUsers() As GartaNiaObjectList(Of Model.Users.User)
		' The cache is asked for Model.Users.User, the same type the TryCast below uses, so the
		' filter matches the request.
		Dim allObjects = GetAllObjects(GetType(Model.Users.User))
		' A new list is made on each call. Two GetAllUsers calls return two distinct lists, so
		' adding to or removing from one affects neither the other nor the cache.
		Dim allUsers = New GartaNiaObjectList(Of Model.Users.User)
		' This guards only against a Nothing list. If the cache itself was never loaded,
		' GetAllObjects has already thrown a NullReferenceException before this line.
		If allObjects IsNot Nothing Then
			' The loop variable is typed Object so that the TryCast below does the filtering.
			' Declaring it As Model.Users.User would make For Each convert each item, which would
			' throw InvalidCastException at the first entry that is not a User.
			For Each item As Object In allObjects
				' TryCast gives Nothing both for entries of another type and for Nothing entries,
				' so both kinds are dropped. Example: cached entries User A, Nothing, User B give
				' a list of two users.
				Dim user = TryCast(item, Model.Users.User)
				If user IsNot Nothing Then
					' Users are added in the order the cache list enumerates them; this loop does
					' no sorting of its own.
					allUsers.Add(user)
				End If
			Next
		End If
		' Only the list is new. TryCast works on reference types, so the list holds references to
		' the same User objects the cache holds, and changing a returned user's fields changes
		' what the cache holds too.
		Return allUsers
	End Function
	''' <summary>
	''' Requires the offline cache to be loaded; see Objects.
	''' </summary>
	Private Function Exists(type As Type, id As Integer) As Boolean
		Return Objects.ObjectExists(type, id)
	End Function
	#End Region

#Region "Required Providers"
	''' <summary>
	''' Only the FileType getter writes this field, and no member of the class sets it back to
	''' Nothing.
	''' </summary>
	Private _FileType As FileType
	''' <summary>
	''' Each part is created on the first read and then reused for the life of this provider.
	''' Passing Me binds the part to this provider, so two providers never share a part instance.
	''' </summary>
	Public Overrides ReadOnly Property FileType As Providers.FileType
		Get
			' The test and the assignment below are not locked together. If two threads make the
			' first read at the same moment, each can build its own FileType, and the later
			' assignment is the one kept. The same holds for every lazily created part in this
			' class.
			If _FileType Is Nothing Then
				' If the FileType constructor throws, the field stays Nothing and the exception
				' reaches the caller, so the next read runs the constructor again.
				_FileType = New FileType(Me)
			End If
			' The field is returned rather than a local, so every caller gets the one stored
			' instance, and any state kept inside that FileType part is shared by all code using
			' this provider.
			Return _FileType
		End Get
	End Property
	Private _DocumentType As DocumentType
	''' <summary>
	''' DocumentType, DocumentFormat and the DocumentFlow parts below follow the same first-read
	''' pattern. Each has its own field and getter, and none of these getters reads another part's
	''' property.
	''' </summary>
	Public Overrides ReadOnly Property DocumentType As Providers.DocumentType
		Get
			If _DocumentType Is Nothing Then
				_DocumentType = New DocumentType(Me)
			End If
			Return _DocumentType
		End Get
	End Property
	Private _DocumentFormat As DocumentFormat
	''' <summary>
	''' DocumentFormatExtension in the second region is also built on first read, so this provider
	''' returns both the format part and the format-extension part instead of throwing.
	''' </summary>
	Public Overrides ReadOnly Property DocumentFormat As Providers.DocumentFormat
		Get
			If _DocumentFormat Is Nothing Then
				_DocumentFormat = New DocumentFormat(Me)
			End If
			Return _DocumentFormat
		End Get
	End Property
	Private _DocumentFlowType As DocumentFlowType
	''' <summary>
	''' DocumentFlowType, DocumentFlow, DocumentFlowDisplayStatusItem, DocumentFlowPredefinedActor,
	''' DocumentFlowResponseType and DocumentFlowAction are all built on first read, whereas
	''' DocumentFlowFolder in the second region throws.
	''' </summary>
	Public Overrides ReadOnly Property DocumentFlowType As Providers.DocumentFlowType
		Get
			If _DocumentFlowType Is Nothing Then
				_DocumentFlowType = New DocumentFlowType(Me)
			End If
			Return _DocumentFlowType
		End Get
	End Property
	Private _DocumentFlow As DocumentFlow
	Public Overrides ReadOnly Property DocumentFlow As Providers.DocumentFlow
		Get
			If _DocumentFlow Is Nothing Then
				_DocumentFlow = New DocumentFlow(Me)
			End If
			' Example: reading DocumentFlow twice on one provider returns the same object, so
			' comparing the two results with Is gives True. A second provider built from the same
			' folders returns a different object, because its own field starts as Nothing.
			Return _DocumentFlow
		End Get
	End Property
	Private _DocumentFlowDisplayStatusItem As DocumentFlowDisplayStatusItem
	Public Overrides ReadOnly Property DocumentFlowDisplayStatusItem As Providers.DocumentFlowDisplayStatusItem
		Get
			If _DocumentFlowDisplayStatusItem Is Nothing Then
				_DocumentFlowDisplayStatusItem = New DocumentFlowDisplayStatusItem(Me)
			End If
			Return _DocumentFlowDisplayStatusItem
		End Get
	End Property
	Private _DocumentFlowPredefinedActor As DocumentFlowPredefinedActor
	Public Overrides ReadOnly Property DocumentFlowPredefinedActor As Providers.DocumentFlowPredefinedActor
		Get
			If _DocumentFlowPredefinedActor Is Nothing Then
				_DocumentFlowPredefinedActor = New DocumentFlowPredefinedActor(Me)
			End If
			Return _DocumentFlowPredefinedActor
		End Get
	End Property
	Private _DocumentFlowResponseType As DocumentFlowResponseType
	Public Overrides ReadOnly Property DocumentFlowResponseType As Providers.DocumentFlowResponseType
		Get
			If _DocumentFlowResponseType Is Nothing Then
				_DocumentFlowResponseType = New DocumentFlowResponseType(Me)
			End If
			Return _DocumentFlowResponseType
		End Get
	End Property
	Private _DocumentFlowAction As DocumentFlowAction
	Public Overrides ReadOnly Property DocumentFlowAction As Providers.DocumentFlowAction
		Get
			If _DocumentFlowAction Is Nothing Then
				_DocumentFlowAction = New DocumentFlowAction(Me)
			End If
			Return _DocumentFlowAction
		End Get
	End Property
	Private _AddressType As AddressType
	''' <summary>
	''' The AddressBook parts built on first read are AddressType, EmailAddressType, PhoneType,
	''' ContactType and ZipCode, plus ContactPosition further down. The AddressBook members Contact,
	''' CompanyPersonRelation, ContactSearchResult, AddressFormat, AddressFormatCountry, Country,
	''' CountryAlias, TelleRaAddressBook and ContactExclusion throw.
	''' </summary>
	Public Overrides ReadOnly Property AddressType As Providers.AddressBook.AddressType
		Get
			If _AddressType Is Nothing Then
				_AddressType = New AddressType(Me)
			End If
			Return _AddressType
		End Get
	End Property
	Private _EmailAddressType As EmailAddressType
	Public Overrides ReadOnly Property EmailAddressType As Providers.AddressBook.EmailAddressType
		Get
			If _EmailAddressType Is Nothing Then
				_EmailAddressType = New EmailAddressType(Me)
			End If
			Return _EmailAddressType
		End Get
	End Property
	Private _PhoneType As PhoneType
	Public Overrides ReadOnly Property PhoneType As Providers.AddressBook.PhoneType
		Get
			If _PhoneType Is Nothing Then
				_PhoneType = New PhoneType(Me)
			End If
			Return _PhoneType
		End Get
	End Property
	Private _TaskType As TaskType
	Public Overrides ReadOnly Property TaskType As Providers.TaskType
		Get
			If _TaskType Is Nothing Then
				_TaskType = New TaskType(Me)
			End If
			Return _TaskType
		End Get
	End Property
	Private _TaskList As TaskList
	Public Overrides ReadOnly Property TaskList As Providers.TaskList
		Get
			If _TaskList Is Nothing Then
				_TaskList = New TaskList(Me)
			End If
			Return _TaskList
		End Get
	End Property
	Private _ContactType As ContactType
	Public Overrides ReadOnly Property ContactType As Providers.AddressBook.ContactType
		Get
			If _ContactType Is Nothing Then
				_ContactType = New ContactType(Me)
			End If
			Return _ContactType
		End Get
	End Property
	Private _DocumentExtension As DocumentExtension
	Public Overrides ReadOnly Property DocumentExtension As Providers.DocumentExtension
		Get
			If _DocumentExtension Is Nothing Then
				_DocumentExtension = New DocumentExtension(Me)
			End If
			Return _DocumentExtension
		End Get
	End Property
	Private _DocumentStatus As DocumentStatus
	''' <summary>
	''' DocumentStatus, DocumentStatusProperty and DocumentStatusPropertyDocumentStatus are built
	''' here, while DocumentStatusTracking near the end of the class throws.
	''' </summary>
	Public Overrides ReadOnly Property DocumentStatus As Providers.DocumentStatus
		Get
			If _DocumentStatus Is Nothing Then
				_DocumentStatus = New DocumentStatus(Me)
			End If
			Return _DocumentStatus
		End Get
	End Property
	Private _DocumentStatusProperty As DocumentStatusProperty
	Public Overrides ReadOnly Property DocumentStatusProperty As Providers.DocumentStatusProperty
		Get
			If _DocumentStatusProperty Is Nothing Then
				_DocumentStatusProperty = New DocumentStatusProperty(Me)
			End If
			Return _DocumentStatusProperty
		End Get
	End Property
	Private _DocumentStatusPropertyDocumentStatus As DocumentStatusPropertyDocumentStatus
	Public Overrides ReadOnly Property DocumentStatusPropertyDocumentStatus As Providers.DocumentStatusPropertyDocumentStatus
		Get
			If _DocumentStatusPropertyDocumentStatus Is Nothing Then
				_DocumentStatusPropertyDocumentStatus = New DocumentStatusPropertyDocumentStatus(Me)
			End If
			Return _DocumentStatusPropertyDocumentStatus
		End Get
	End Property
	Private _FileStatus As FileStatus
	''' <summary>
	''' FileStatus and FileStatusPropertyFileStatus are built on first read, but FileStatusProperty
	''' and FileStatusTracking in the second region throw.
	''' </summary>
	Public Overrides ReadOnly Property FileStatus As Providers.FileStatus
		Get
			If _FileStatus Is Nothing Then
				_FileStatus = New FileStatus(Me)
			End If
			Return _FileStatus
		End Get
	End Property
	Private _FileStatusPropertyFileStatus As FileStatusPropertyFileStatus
	Public Overrides ReadOnly Property FileStatusPropertyFileStatus As Providers.FileStatusPropertyFileStatus
		Get
			If _FileStatusPropertyFileStatus Is Nothing Then
				_FileStatusPropertyFileStatus = New FileStatusPropertyFileStatus(Me)
			End If
			Return _FileStatusPropertyFileStatus
		End Get
	End Property
	Private _View As View
	''' <summary>
	''' View and ViewStatus are built here. SearchResultView and ExplorerView are separate parts:
	''' SearchResultView throws, and ExplorerView is built on first read.
	''' </summary>
	Public Overrides ReadOnly Property View As Providers.View
		Get
			If _View Is Nothing Then
				_View = New View(Me)
			End If
			Return _View
		End Get
	End Property
	Private _ViewStatus As ViewStatus
	Public Overrides ReadOnly Property ViewStatus As Providers.ViewStatus
		Get
			If _ViewStatus Is Nothing Then
				_ViewStatus = New ViewStatus(Me)
			End If
			Return _ViewStatus
		End Get
	End Property
	Private _Document As Document
	''' <summary>
	''' Document is built on first read, but File, FileFolder, DocumentKey and DocumentStore in the
	''' second region throw.
	''' </summary>
	Public Overrides ReadOnly Property Document As Providers.Document
		Get
			If _Document Is Nothing Then
				_Document = New Document(Me)
			End If
			Return _Document
		End Get
	End Property
	Private _DocumentContent As DocumentContent
	Public Overrides ReadOnly Property DocumentContent As Providers.DocumentContent
		Get
			If _DocumentContent Is Nothing Then
				_DocumentContent = New DocumentContent(Me)
			End If
			Return _DocumentContent
		End Get
	End Property
	Private _DocumentVersion As DocumentVersion
	''' <summary>
	''' DocumentVersion and DocumentVersionForDocumentDataMove are separate parts with separate
	''' fields, even though the second name extends the first, so reading one never fills the
	''' other's field.
	''' </summary>
	Public Overrides ReadOnly Property DocumentVersion As Providers.DocumentVersion
		Get
			If _DocumentVersion Is Nothing Then
				_DocumentVersion = New DocumentVersion(Me)
			End If
			Return _DocumentVersion
		End Get
	End Property
	Private _DocumentVersionForDocumentDataMove As DocumentVersionForDocumentDataMove
	Public Overrides ReadOnly Property DocumentVersionForDocumentDataMove As Providers.DocumentVersionForDocumentDataMove
		Get
			If _DocumentVersionForDocumentDataMove Is Nothing Then
				_DocumentVersionForDocumentDataMove = New DocumentVersionForDocumentDataMove(Me)
			End If
			Return _DocumentVersionForDocumentDataMove
		End Get
	End Property
	Private _ZipCode As ZipCode
	Public Overrides ReadOnly Property ZipCode As Providers.AddressBook.ZipCode
		Get
			If _ZipCode Is Nothing Then
				_ZipCode = New ZipCode(Me)
			End If
			Return _ZipCode
		End Get
	End Property
	Private _NoteType As NoteType
	''' <summary>
	''' NoteType is built here, while Note and NoteProfile in the second region throw.
	''' </summary>
	Public Overrides ReadOnly Property NoteType As Providers.NoteType
		Get
			If _NoteType Is Nothing Then
				_NoteType = New NoteType(Me)
			End If
			Return _NoteType
		End Get
	End Property
	Private _AgendaFunction As AgendaFunction
	''' <summary>
	''' AgendaFunction is the only Agenda part built on first read. Every other Providers.Agenda
	''' member in the second region throws.
	''' </summary>
	Public Overrides ReadOnly Property AgendaFunction As Providers.Agenda.AgendaFunction
		Get
			If _AgendaFunction Is Nothing Then
				_AgendaFunction = New AgendaFunction(Me)
			End If
			Return _AgendaFunction
		End Get
	End Property
	Private _SigningMessage As SigningMessage
	''' <summary>
	''' SigningMessage is the only Signing part built here. Envelope, EnvelopeDocument, Signer,
	''' SignerRoleType and SignerRole throw.
	''' </summary>
	Public Overrides ReadOnly Property SigningMessage As Providers.Signing.SigningMessage
		Get
			If _SigningMessage Is Nothing Then
				_SigningMessage = New SigningMessage(Me)
			End If
			Return _SigningMessage
		End Get
	End Property
	#End Region
#Region "Unused providers"

	''' <summary>
	''' From here on, a member without a backing field throws NotImplementedException on every read.
	''' Members with a backing field are created on first use like the ones above, even though they
	''' sit in this region.
	''' </summary>
	Public Overrides ReadOnly Property DocumentKey As Providers.DocumentKey
		Get
			' No field or state sits behind this getter. Each read creates and throws a new
			' NotImplementedException with the default message, so a caller cannot test for the
			' part without catching the exception, and a retry gives the same result.
			Throw New NotImplementedException
		End Get
	End Property
	Private _Address As Address
	''' <summary>
	''' Address, EmailAddress, Phone and User from Providers.Users are built on first read in this
	''' region, while Group, UserInformation and UserMobile throw.
	''' </summary>
	Public Overrides ReadOnly Property Address As Providers.Users.Address
		Get
			If _Address Is Nothing Then
				_Address = New Address(Me)
			End If
			Return _Address
		End Get
	End Property

	Public Overrides ReadOnly Property Check As Providers.Check.Check
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Company returns CompanyPart and Person returns PersonPart. StateArchiveCompany and
	''' StateArchivePerson, further down, return Archiving types instead. All four throw.
	''' </summary>
	Public Overrides ReadOnly Property Company As Providers.CompanyPart
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Contact As Providers.AddressBook.Contact
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CompanyPersonRelation As Providers.AddressBook.CompanyPersonRelation
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ContactSearchResult As Providers.AddressBook.ContactSearchResult
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' All four Localization members, CustomLabelItem, CustomLabelItemChangeLog, Label and
	''' LabelItem, throw on every read.
	''' </summary>
	Public Overrides ReadOnly Property CustomLabelItem As Providers.Localization.CustomLabelItem
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CustomLabelItemChangeLog As Providers.Localization.CustomLabelItemChangeLog
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' DestinationLog, Email and EmailMessage are the Providers.Email members, and all of them
	''' throw.
	''' </summary>
	Public Overrides ReadOnly Property DestinationLog As Providers.Email.DestinationLog
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Diagnostics As Providers.Diagnostics
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Unlike its neighbours in this region, this part is created on first read and reused.
	''' </summary>
	Private _DocumentFormatExtension As DocumentFormatExtension
	Public Overrides ReadOnly Property DocumentFormatExtension As Providers.DocumentFormatExtension
		Get
			If _DocumentFormatExtension Is Nothing Then
				_DocumentFormatExtension = New DocumentFormatExtension(Me)
			End If
			Return _DocumentFormatExtension
		End Get
	End Property

	''' <summary>
	''' DocumentIndexing, UnusedIndexes, DocumentIndexData and DocumentIndexError are the four
	''' Providers.Indexing members, and each throws.
	''' </summary>
	Public Overrides ReadOnly Property DocumentIndexing As Providers.Indexing.DocumentIndexing
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property UnusedIndexes As Providers.Indexing.UnusedIndexes
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentIndexData As Providers.Indexing.DocumentIndexData
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentIndexError As Providers.Indexing.DocumentIndexError
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentStore As Providers.DocumentStore
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Private _EmailAddress As EmailAddress
	Public Overrides ReadOnly Property EmailAddress As Providers.Users.EmailAddress
		Get
			If _EmailAddress Is Nothing Then
				_EmailAddress = New EmailAddress(Me)
			End If
			Return _EmailAddress
		End Get
	End Property

	Public Overrides ReadOnly Property EventEntry As Providers.EventEntry
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' An override must return exactly the type the base declares, so the unqualified File here has
	''' to bind to that base type even though the Imports at the top also bring System.IO.File into
	''' scope.
	''' </summary>
	Public overrides ReadOnly Property File As File
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FileFolder As Providers.FileFolder
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' The brackets let the keyword Function serve as both the member name and the type name. Like
	''' its neighbours, the getter throws.
	''' </summary>
	Public Overrides ReadOnly Property [Function] As [Function]
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property GeneralNotificationLink As Providers.GeneralNotificationLink
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property GeneralNotificationType As Providers.GeneralNotificationType
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Group As Providers.Users.Group
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Item and TaxonomyType are the two Providers.Taxonomy members, and both throw.
	''' </summary>
	Public Overrides ReadOnly Property Item As Providers.Taxonomy.Item
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property TaxonomyType As Providers.Taxonomy.TaxonomyType
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Label As Providers.Localization.Label
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LabelItem As Providers.Localization.LabelItem
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' All six prefixed members from here to MetaForms_FormVersion throw, as does NextFormCriteria,
	''' while MetaForms_Skin further down is built on first read.
	''' </summary>
	Public Overrides ReadOnly Property MetaForms_Value As Providers.MetaForms.Value
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MetaForms_PropertySelection As Providers.MetaForms.PropertySelection
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MetaForms_Field As Providers.MetaForms.Field
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MetaForms_FieldEnumValue As Providers.MetaForms.FieldEnumValue
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MetaForms_Form As Providers.MetaForms.Form
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MetaForms_FormVersion As Providers.MetaForms.FormVersion
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MostRecentlyUsed As Providers.MostRecentlyUsed
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Notification, NotificationEmailSentDates, NotificationReference, NotificationReminder,
	''' NotificationReminderLog and NotificationFolder all throw, and so do GeneralNotificationLink
	''' and GeneralNotificationType above.
	''' </summary>
	Public Overrides ReadOnly Property Notification As Providers.Notification
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NotificationEmailSentDates As Providers.NotificationEmailSentDates
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NotificationReference As Providers.NotificationReference
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NotificationReminder As Providers.NotificationReminder
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NotificationReminderLog As Providers.NotificationReminderLog
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NumberSeries As Providers.NumberSeries
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NumberSeriesYear As Providers.NumberSeriesYear
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' OrganizationalUnit, OrganizationalUnitFolder, OrganizationHierachy and OUFolder all throw.
	''' </summary>
	Public Overrides ReadOnly Property OrganizationalUnit As Providers.OrganizationalUnit
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property OrganizationalUnitFolder As Providers.OrganizationalUnitFolder
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property OrganizationHierachy As Providers.OrganizationHierachy
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Part As Providers.Part
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property PathElement As Providers.PathElement
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Permission, Role and RoleForItemSearchEntry all throw, as does PermissionLogEntry among the
	''' log members.
	''' </summary>
	Public Overrides ReadOnly Property Permission As Providers.Permission
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Person As Providers.PersonPart
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Private _Phone As Phone
	Public Overrides ReadOnly Property Phone As Providers.Users.Phone
		Get
			If _Phone Is Nothing Then
				_Phone = New Phone(Me)
			End If
			Return _Phone
		End Get
	End Property

	''' <summary>
	''' Property is a VB keyword, hence the brackets. The return type is fully qualified to
	''' MicrosoftOfficeProperty.Property, and PropertyProfile from the same namespace throws as
	''' well.
	''' </summary>
	Public Overrides ReadOnly Property [Property] As Model.Providers.MicrosoftOfficeProperty.Property
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property PropertyProfile As Providers.MicrosoftOfficeProperty.PropertyProfile
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Role As Providers.Role
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property RoleForItemSearchEntry As Providers.RoleForItemSearchEntry
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Search, SearchFilterItem, SearchPreferences, SearchResult, SearchCriteria, SearchResultView
	''' and SearchResultViewColumn all throw, and so do Synonym, SearchQuery and SearchLogItem
	''' further down.
	''' </summary>
	Public Overrides ReadOnly Property Search As Providers.Search.Search
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchFilterItem As Providers.SearchFilter.SearchFilterItem
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchPreferences As Providers.Search.SearchPreferences
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchResult As Providers.Search.SearchResult
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchCriteria As Providers.Search.SearchCriteria
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchResultView As Providers.SearchResultView
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchResultViewColumn As Providers.SearchResultViewColumn
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ServiceStatus As Providers.ServiceStatus
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Service As Providers.Service
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property TemplateFolder As Providers.TemplateFolder
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Test As Providers.Test
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property UserInformation As Providers.Users.UserInformation
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property UserToken As Providers.UserToken
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' FileType is built on first read in the first region, but FileTypeFolder and
	''' FileTypeTemplateDocument throw.
	''' </summary>
	Public Overrides ReadOnly Property FileTypeFolder As Providers.FileTypeFolder
		Get
			Throw New NotImplementedException()
		End Get
	End Property

	Public Overrides ReadOnly Property FileTypeTemplateDocument As Providers.FileTypeTemplateDocument
		Get
			Throw New NotImplementedException()
		End Get
	End Property

	''' <summary>
	''' New NotImplementedException() with empty parentheses calls the same parameterless
	''' constructor as the form without them used elsewhere, so both give the default message.
	''' </summary>
	Public Overrides ReadOnly Property Instance As Providers.Instance
		Get
			Throw New NotImplementedException()
		End Get
	End Property

	''' <summary>
	''' The folder members below throw with the member's name as the exception message.
	''' </summary>
	Public Overrides ReadOnly Property ArchiveFolder As Providers.ArchiveFolder
		Get
			Throw New NotImplementedException("ArchiveFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property NotificationFolder As Providers.NotificationFolder
		Get
			Throw New NotImplementedException("NotificationFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentFlowFolder As Providers.DocumentFlowFolder
		Get
			Throw New NotImplementedException("DocumentFlowFolder")
		End Get
	End Property

	''' <summary>
	''' AutomaticDiscardingArchiveFolder throws, while AutomaticDiscardingCode further down is built
	''' on first read.
	''' </summary>
	Public Overrides ReadOnly Property AutomaticDiscardingArchiveFolder As Providers.AutomaticDiscardingArchiveFolder
		Get
			Throw New NotImplementedException("AutomaticDiscardingArchiveFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property TemplateArchiveFolder As Providers.TemplateArchiveFolder
		Get
			Throw New NotImplementedException("TemplateArchiveFolder")
		End Get
	End Property

	''' <summary>
	''' Created on first read and reused, unlike most members in this region.
	''' </summary>
	Private _ContactPosition As ContactPosition
	Public Overrides ReadOnly Property ContactPosition As Providers.AddressBook.ContactPosition
		Get
			If _ContactPosition Is Nothing Then
				_ContactPosition = new ContactPosition(Me)
			End If
			Return _ContactPosition
		End Get
	End Property

	Public Overrides ReadOnly Property OUFolder As Providers.OUFolder
		Get
			Throw New NotImplementedException("OUFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property Note As Providers.Note
		Get
			Throw New NotImplementedException("OUFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property GartaniaTracking As Providers.GartaniaTracking
		Get
			Throw New NotImplementedException("Gartania tracking")
		End Get
	End Property

	''' <summary>
	''' ContextMenu, UserDefinedMenu and UserDefinedMenuItem are the three Providers.Menu members,
	''' and all of them throw.
	''' </summary>
	Public Overrides ReadOnly Property ContextMenu As Providers.Menu.ContextMenu
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Customer, Installation, License, LicenseModule, LicenseLanguage, [Module], WebServer and
	''' TemporaryLicense all throw, as does LicenseManager_Country.
	''' </summary>
	Public Overrides ReadOnly Property Customer As Providers.Customer
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Installation As Providers.Installation
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property License As Providers.License
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LicenseModule As Providers.LicenseModule
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LicenseLanguage As Providers.LicenseLanguage
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Module is a VB keyword, so both the member name and the type name Providers.[Module] need
	''' brackets.
	''' </summary>
	Public Overrides ReadOnly Property [Module] As Providers.[Module]
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebServer As Providers.WebServer
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' From Consultant through ReportDownloadsLog, each member except LicenseManager_Country passes
	''' its own name as the exception message, so the requested part can be told from the message
	''' alone. LicenseManager_Country uses the default message.
	''' </summary>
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
			Throw New NotImplementedException("Survey")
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

	Public Overrides ReadOnly Property Price As Providers.Price
		Get
			Throw New NotImplementedException("Price")
		End Get
	End Property

	Public Overrides ReadOnly Property LicenseManager_Country As Providers.LicenseManager.Country
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Version As Providers.Version
		Get
			Throw New NotImplementedException("Version")
		End Get
	End Property

	Public Overrides ReadOnly Property Report As Providers.Report
		Get
			Throw New NotImplementedException("Report")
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


	Public Overrides ReadOnly Property UserDefinedMenu As Providers.Menu.UserDefinedMenu
		Get
			Throw New NotImplementedException("OUFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property UserDefinedMenuItem As Providers.Menu.UserDefinedMenuItem
		Get
			Throw New NotImplementedException("OUFolder")
		End Get
	End Property

	''' <summary>
	''' Created on first read, while DocumentMailList and DocumentMailListPart below throw on every
	''' read.
	''' </summary>
	Private _MailListType As MailListType
	Public Overrides ReadOnly Property MailListType As Providers.MailList.MailListType
		Get
			If _MailListType Is Nothing Then
				_MailListType = New MailListType(Me)
			End If
			Return _MailListType
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentMailList As Providers.MailList.DocumentMailList
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentMailListPart As Providers.MailList.DocumentMailListPart
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' IconFolder throws, while Icon further down is built on first read, so of the two only the
	''' icon part itself is returned.
	''' </summary>
	Public Overrides ReadOnly Property IconFolder As Providers.Icon.IconFolder
		Get
			Throw New NotImplementedException("IconFolder")
		End Get
	End Property

	Public Overrides ReadOnly Property Shortcut As Providers.Shortcut.Shortcut
		Get
			Throw New NotImplementedException("Gartania tracking")
		End Get
	End Property

	''' <summary>
	''' FavouriteFolder, FavouriteContent, FavouriteTab and FavouriteTemplate are the four
	''' Providers.Favourites members, and all of them throw.
	''' </summary>
	Public Overrides ReadOnly Property FavouriteFolder As Providers.Favourites.FavouriteFolder
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FavouriteContent As Providers.Favourites.FavouriteContent
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FavouriteTab As Providers.Favourites.FavouriteTab
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FavouriteTemplate As Providers.Favourites.FavouriteTemplate
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AutomaticFileCreation As Providers.Integration.AutomaticFileCreation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Every member from WebSite through AuthenticatorSession returns a Providers.Web type, has no
	''' backing field and throws on every read.
	''' </summary>
	Public Overrides ReadOnly Property WebSite As Providers.Web.WebSite
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteThemeLayout As Providers.Web.WebSiteThemeLayout
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteTheme As Providers.Web.WebSiteTheme
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteThemeFontFamily As Providers.Web.WebSiteThemeFontFamily
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteThemeBackgroundImage As Providers.Web.WebSiteThemeBackgroundImage
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteThemePopular As Providers.Web.WebSiteThemePopular
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebPartDesign As Providers.Web.WebPartDesign
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebPartAreaDesign As Providers.Web.WebPartAreaDesign
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebPartAreaSideDesign As Providers.Web.WebPartAreaSideDesign
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebFolder As Providers.Web.WebFolder
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebFile As Providers.Web.WebFile
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebPartContentTemplate As Providers.Web.WebPartContentTemplate
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebPart As Providers.Web.WebPart
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteZoneTemplate As Providers.Web.WebSiteZoneTemplate
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebComment As Providers.Web.WebComment
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebCommentAttachment As Providers.Web.WebCommentAttachment
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebMenuDesign As Providers.Web.WebMenuDesign
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebLike As Providers.Web.WebLike
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebProjectSpaceTemplate As Providers.Web.WebProjectSpaceTemplate
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebStyleSheet As Providers.Web.WebStyleSheet
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebStyleSheetItem As Providers.Web.WebStyleSheetItem
		Get
			Throw new NotImplementedException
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

	Public Overrides ReadOnly Property WebPasswordReset As Providers.Web.WebPasswordReset
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebEditedDocument As Providers.Web.WebEditedDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebProcess As Providers.Web.WebProcess
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebTrustedSite As Providers.Web.WebTrustedSite
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSiteSubscription As Providers.Web.WebSiteSubscription
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebStream As Providers.Web.WebStream
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebSubscribedAction As Providers.Web.WebSubscribedAction
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebVisit As Providers.Web.WebVisit
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SmsConfirmation As Providers.Web.SmsConfirmation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property IPAddress As Providers.Web.IPAddress
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AuthenticatorSession As Providers.Web.AuthenticatorSession
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Of the Explorers members, ExplorerView, ExplorerColumnDescriptor and
	''' ExplorerCellFormattingRule are built on first read, while ExplorerSorting, ExplorerItems,
	''' ObjectCustomFieldValue and ExplorerViewUserRelation throw.
	''' </summary>
	Public Overrides ReadOnly Property ExplorerSorting As Providers.Explorers.ExplorerSorting
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' DocumentDirection and MapOverlay throw with their own names as the message.
	''' </summary>
	Public Overrides ReadOnly Property DocumentDirection As Providers.DocumentDirection
		Get
			Throw new NotImplementedException("DocumentDirection")
		End Get
	End Property

	Public Overrides ReadOnly Property ExplorerItems As Providers.Explorers.ExplorerItems
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property MapOverlay As Providers.MapOverlay
		Get
			Throw New NotImplementedException("MapOverlay")
		End Get
	End Property

	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Private _EncryptContract As EncryptContract
	Public Overrides ReadOnly Property EncryptContract As Providers.EncryptContract
		Get
			If _EncryptContract Is Nothing Then
				_EncryptContract = New EncryptContract(Me)
			End If
			Return _EncryptContract
		End Get
	End Property

	''' <summary>
	''' The field is declared with the Preferences. qualifier, while the getter creates the instance
	''' from the unqualified UserPreferences. For the assignment to compile, the New expression must
	''' give a type that can be stored in this field.
	''' </summary>
	Private _UserPreferences As Preferences.UserPreferences
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property UserPreferences As Providers.Preferences.UserPreferences
		Get
			If _UserPreferences Is Nothing Then
				_UserPreferences = New UserPreferences(Me)
			End If
			Return _UserPreferences
		End Get
	End Property

	''' <summary>
	''' The backing field uses a name other than _User. It is Nothing until the first read of User.
	''' </summary>
	Private _OfflineUser As User
	''' <summary>
	''' Returns a part created here with this provider, never the user object given to the
	''' five-argument Create. That clone goes only to the base constructor and SetProvider.
	''' </summary>
	Public Overrides ReadOnly Property User As Providers.Users.User
		Get
			' _OfflineUser is set nowhere else, so this property behaves the same for providers
			' from either Create overload, whether or not a user was passed.
			If _OfflineUser Is Nothing Then
				_OfflineUser = New User(Me)
			End If
			Return _OfflineUser
		End Get
	End Property

	Private _Setting As Setting
	''' <summary>
	''' The backing field is typed Setting, but the override must keep the base signature's type
	''' Value, so callers see the instance through Value.
	''' </summary>
	Public Overrides ReadOnly Property Setting As Providers.Setting.Value
		Get
			If _Setting Is Nothing Then
				_Setting = New Setting(Me)
			End If
			Return _Setting
		End Get
	End Property

	''' <summary>
	''' Only Setting is usable offline; reading the setting log always throws.
	''' </summary>
	Public Overrides ReadOnly Property SettingLog As Providers.Setting.SettingLog
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Private _ModificationLog As Model.Providers.Log.ModificationLog
	''' <summary>
	''' ModificationLog is the only Providers.Log part built here. LogEntry, LogMerge, LogException,
	''' PermissionLogEntry and OfflineModificationLog throw.
	''' </summary>
	Public Overrides ReadOnly Property ModificationLog As Providers.Log.ModificationLog
		Get
			If _ModificationLog Is Nothing Then
				_ModificationLog = New Log.ModificationLog(Me)
			End If
			Return _ModificationLog
		End Get
	End Property

	''' <summary>
	''' The offline modification log part is not created by this provider; reading it always throws.
	''' </summary>
	Public Overrides ReadOnly Property OfflineModificationLog As Providers.Log.OfflineModificationLog
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Configuration As Providers.Configuration.Configuration
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Private _Icon As Providers.Icon.Icon
	Public Overrides ReadOnly Property Icon As Providers.Icon.Icon
		Get
			If _Icon Is Nothing Then
				_Icon = New Icon.Icon(Me)
			End If
			Return _Icon
		End Get
	End Property

	Private _HotKey As HotKey
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property HotKey As Providers.HotKey
		Get
			If _HotKey Is Nothing Then
				_HotKey = New HotKey(Me)
			End If
			Return _HotKey
		End Get
	End Property


	Public Overrides ReadOnly Property FormData As Providers.FormData
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FormFolder As Providers.FormFolder
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SQLView As Providers.SQLView
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NextFormCriteria As Providers.MetaForms.NextFormCriteria
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AddressFormat As Providers.AddressBook.AddressFormat
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AddressFormatCountry As Providers.AddressBook.AddressFormatCountry
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Country As Providers.AddressBook.Country
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CountryAlias As Providers.AddressBook.CountryAlias
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' Like File, this return type is written without the Providers. prefix. Since the override
	''' must match the base, it still names the base's TelleRaAddressBook type.
	''' </summary>
	public Overrides ReadOnly Property TelleRaAddressBook As AddressBook.TelleRaAddressBook
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' TabItem and XamlControl, the two Providers.Designer members, both throw.
	''' </summary>
	Public Overrides ReadOnly Property TabItem As Providers.Designer.TabItem
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CheckInParameters As Providers.CheckInParameters
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowSendEvent As Providers.WorkflowSendEvent
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property XamlControl As Providers.Designer.XamlControl
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NodeBase As Providers.Nodes.NodeBase
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FileStatusProperty As Providers.FileStatusProperty
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DtSearchNoiseList As Providers.DtSearchNoiseList
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DtSearchLog As Providers.DtSearchLog
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' VB names are case-insensitive, so dtSearchHelper overrides the base member whatever its
	''' casing there. The lower-case first letter has no effect.
	''' </summary>
	Public Overrides ReadOnly Property dtSearchHelper As Providers.dtSearchHelper
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CustomSendTo As Providers.CustomSendTo
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CustomTimePeriod As Providers.CustomTimePeriod
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _AutomaticDiscardingCode As AutomaticDiscardingCode
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property AutomaticDiscardingCode As Providers.AutomaticDiscardingCode
		Get
			If _AutomaticDiscardingCode Is Nothing Then
				_AutomaticDiscardingCode = new AutomaticDiscardingCode(Me)
			End If
			Return _AutomaticDiscardingCode
		End Get
	End Property

	Public Overrides ReadOnly Property DBUpdateTrack As Providers.DBUpdateTrack
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _MetaForms_Skin As MetaFormSkin
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property MetaForms_Skin As Providers.MetaFormSkin
		Get
			' MetaForms_Skin returns Providers.MetaFormSkin, a type outside the MetaForms
			' namespace that the other MetaForms_ members return from.
			If _MetaForms_Skin Is Nothing Then
				_MetaForms_Skin = New MetaFormSkin(Me)
			End If
			Return _MetaForms_Skin
		End Get
	End Property

	''' <summary>
	''' Workflow, WorkflowVersion, WorkflowVersionMethod, WorkflowVersionProperty, WorkflowInstance,
	''' WorkflowInstanceNode, WorkflowTracking, WorkflowAccess, WorkflowExternalSiteRelation,
	''' WorkflowSystemEvent, WorkflowSendEvent and WorkflowActivityLogEntry all throw, as does
	''' SystemEvent.
	''' </summary>
	Public Overrides ReadOnly Property Workflow As Providers.Workflow
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowVersion As Providers.WorkflowVersion
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowVersionMethod As Providers.WorkflowVersionMethod
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowVersionProperty As Providers.WorkflowVersionProperty
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowInstance As Providers.WorkflowInstance
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowInstanceNode As Providers.WorkflowInstanceNode
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SystemEvent As Providers.SystemEvent
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowSystemEvent As Providers.WorkflowSystemEvent
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentShortCut As Providers.DocumentShortCut
		Get
			Throw new NotImplementedException
		End Get
	End Property


	Public Overrides ReadOnly Property WorkflowTracking As Providers.WorkflowTracking
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowAccess As Providers.WorkflowAccess
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowExternalSiteRelation As Providers.WorkflowExternalSiteRelation
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LogEntry As Providers.Log.LogEntry
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LogMerge As Providers.Log.LogMerge
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LogException As Providers.Log.LogException
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property PermissionLogEntry As Providers.Log.PermissionLogEntry
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ContactExclusion As Providers.AddressBook.ContactExclusion
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' ExternalPublishSite, ExternalPublishNode, ExternalPublishedElement and SearchQuery are the
	''' Providers.ExternalPublish members, and all of them throw.
	''' </summary>
	Public Overrides ReadOnly Property ExternalPublishSite As Providers.ExternalPublish.ExternalPublishSite
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ExternalPublishNode As Providers.ExternalPublish.ExternalPublishNode
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ExternalPublishedElement As Providers.ExternalPublish.ExternalPublishedElement
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchQuery As Providers.ExternalPublish.SearchQuery
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' FileReportObject and FileRolloutHistory, the DocumentsAndFiles members, both throw.
	''' </summary>
	Public Overrides ReadOnly Property FileReportObject As Providers.DocumentsAndFiles.FileReportObject
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FileRolloutHistory As Providers.DocumentsAndFiles.FileRolloutHistory
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Email As Providers.Email.Email
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property EmailMessage As Providers.Email.EmailMessage
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property TemporaryLicense As Providers.TemporaryLicense
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' The three CopyCutPaste members all throw, whichever constructor spelling they use.
	''' </summary>
	Public Overrides ReadOnly Property CopyCutPasteCommand As Providers.CopyCutPaste.Command
		Get
			Throw New NotImplementedException()
		End Get
	End Property

	Public Overrides ReadOnly Property CopyCutPasteObjectIdent As Providers.CopyCutPaste.ObjectIdent
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CopyCutPasteObjectsInfo As Providers.CopyCutPaste.ObjectsInfo
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LinkedPicture As Providers.LinkedPicture
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Synonym As Providers.Search.Synonym
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LetterMailingList As Providers.LetterMailing.LetterMailingList
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LetterMailingListEntry As Providers.LetterMailing.LetterMailingListEntry
		Get
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property NoteProfile As Providers.NoteProfile
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WorkflowActivityLogEntry As Providers.WorkflowActivityLogEntry
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Subscription As Providers.Subscription
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SubscriptionInfo As Providers.SubscriptionInfo
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SubscriptionUser As Providers.SubscriptionUser
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property UserMobile As Providers.Users.UserMobile
		Get
			Throw new NotImplementedException
		End Get
	End Property

	''' <summary>
	''' StateArchiveDocument, StateArchiveCompany, StateArchivePerson, Period, PeriodDocument and
	''' ArchiveDocument are the six Providers.Archiving members, and all of them throw.
	''' </summary>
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
			Throw new NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Period As Providers.Archiving.Period
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property PeriodDocument As Providers.Archiving.PeriodDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ArchiveDocument As Providers.Archiving.ArchiveDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property LogExceptionItem As Providers.LogExceptionItem
		Get
			throw new NotImplementedException
		End Get
	End Property

	Private _ExplorerView As ExplorerView
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property ExplorerView As Providers.Explorers.ExplorerView
		Get
			If _ExplorerView Is Nothing Then
				_ExplorerView = New ExplorerView(Me)
			End If
			Return _ExplorerView
		End Get
	End Property

	Public Overrides ReadOnly Property ObjectCustomFieldValue As Providers.Explorers.ObjectCustomFieldValue
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _ExplorerColumnDescriptor As ExplorerColumnDescriptor
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property ExplorerColumnDescriptor As Providers.Explorers.ExplorerColumnDescriptor
		Get
			If _ExplorerColumnDescriptor Is Nothing Then
				_ExplorerColumnDescriptor = new ExplorerColumnDescriptor(Me)
			End If
			Return _ExplorerColumnDescriptor
		End Get
	End Property

	Private _ExplorerCellFormattingRule As ExplorerCellFormattingRule
	''' <summary>
	''' Created on first read and reused. ExplorerViewUserRelation, by contrast, throws.
	''' </summary>
	Public Overrides ReadOnly Property ExplorerCellFormattingRule As Providers.Explorers.ExplorerCellFormattingRule
		Get
			If _ExplorerCellFormattingRule Is Nothing Then
				_ExplorerCellFormattingRule = new ExplorerCellFormattingRule(Me)
			End If
			Return _ExplorerCellFormattingRule
		End Get
	End Property

	Public Overrides ReadOnly Property ExplorerViewUserRelation As Providers.Explorers.ExplorerViewUserRelation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property DebugInfo As Providers.DebugInfo
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' ADOU and AdMappingItem, the Providers.AD members, both throw.
	''' </summary>
	Public Overrides ReadOnly Property ADOU As Providers.AD.ADOU
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property PropertyChangeRule As Providers.PropertyChangeRule.PropertyChangeRule
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property RuntimeMFRule As Providers.RuntimeMFRule.RuntimeMFRule
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' PerfomanceTestResult, EnvironmentStatistics and SQLServerSystemInfo are the PerfomanceTest
	''' members, and all of them throw. Only SQLServerSystemInfo passes a message.
	''' </summary>
	Public Overrides ReadOnly Property PerfomanceTestResult As Providers.PerfomanceTest.PerfomanceTestResult
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property EnvironmentStatistics As Providers.PerfomanceTest.EnvironmentStatistics
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SQLServerSystemInfo As Providers.PerfomanceTest.SQLServerSystemInfo
		Get
			Throw new NotImplementedException("SQLServerSystemInfo")
		End Get
	End Property

	Private _ImageRule As ImageRule
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property ImageRule As Providers.ImageMetadata.ImageRule
		Get
			If _ImageRule Is Nothing Then
				_ImageRule = new ImageRule(Me)
			End If
			Return _ImageRule
		End Get
	End Property

	Public Overrides ReadOnly Property AdMappingItem As Providers.AD.AdMappingItem
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Feature As Providers.Feature
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' OutlookAppointment throws, while OutlookExclusion and OutlookLicenseInfo are built on first
	''' read.
	''' </summary>
	Public Overrides ReadOnly Property OutlookAppointment As Providers.OutlookAppointment
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SearchLogItem As Providers.SearchLogItem
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Private _LoginInfo As LoginInfo
	''' <summary>
	''' Not an override: this member exists only on the offline provider, so callers need a
	''' reference typed as this Provider to reach it. It is created on first read and reused.
	''' </summary>
	Public ReadOnly Property LoginInfo As LoginInfo
		Get
			If _LoginInfo Is Nothing Then
				_LoginInfo = New LoginInfo(Me)
			End If
			Return _LoginInfo
		End Get
	End Property

	Private _OutlookLicenseInfo As OutlookLicenseInfo
	''' <summary>
	''' Not an override, like LoginInfo: reachable only through this Provider type. It is created on
	''' first read and reused.
	''' </summary>
	Public ReadOnly Property OutlookLicenseInfo As OutlookLicenseInfo
		Get
			If _OutlookLicenseInfo Is Nothing Then
				_OutlookLicenseInfo = New OutlookLicenseInfo(Me)
			End If
			Return _OutlookLicenseInfo
		End Get
	End Property
	Private _CustomImage As CustomImage
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property CustomImage As Providers.CustomImage
		Get
			If _CustomImage Is Nothing Then
				_CustomImage = New CustomImage(Me)
			End If
			Return _CustomImage
		End Get
	End Property

	Public Overrides ReadOnly Property DocumentStatusTracking As Providers.DocumentStatusTracking
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FileStatusTracking As Providers.FileStatusTracking
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _Subject As Subject
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property Subject As Providers.Subject
		Get
			If _Subject Is Nothing Then
				_Subject = New Subject(Me)
			End If
			Return _Subject
		End Get
	End Property

	Public Overrides ReadOnly Property CaseArchiveMapping As Providers.CaseArchiveMapping
		Get
			Throw New NotImplementedException
		End Get
	End Property
	''' <summary>
	''' The DigitalPost members, from DigitalPostShipment through DigitalPostReceiverSystem, all
	''' throw, and so does MailRoomBatchDocument.
	''' </summary>
	Public Overrides ReadOnly Property DigitalPostShipment As Providers.DigitalPostShipment
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostReceivedMessage As Providers.DigitalPostReceivedMessage
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostMessage As Providers.DigitalPostMessage
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostAttachment As Providers.DigitalPostAttachment
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostLog As Providers.DigitalPostLog
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostSenderSystem As Providers.DigitalPostSenderSystem
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DigitalPostReceiverSystem As Providers.DigitalPostReceiverSystem
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property MailRoomBatchDocument As Providers.MailRoomBatchDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property
	Public Overrides ReadOnly Property DatabaseConnection As Providers.DatabaseConnection.DatabaseConnection
		Get
			Throw New NotImplementedException
		End Get
	End Property

	''' <summary>
	''' UpgradeTimeSlot, CustomerUpgrade, InstallationHistory and UpdateInfo all throw. Only
	''' UpdateInfo names itself in the message.
	''' </summary>
	Public Overrides ReadOnly Property UpgradeTimeSlot As Providers.UpgradeTimeSlot
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property CustomerUpgrade As Providers.CustomerUpgrade
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Alert As Providers.Alert.Alert
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Activity As Providers.Activity.Activity
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaFolder As Providers.Agenda.Folder
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaCommittee As Providers.Agenda.Committee
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaCommitteeMember As Providers.Agenda.CommitteeMember
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property UpdateInfo As Providers.UpdateInfo
		Get
			Throw New NotImplementedException("UpdateInfo")
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaMeeting As Providers.Agenda.AgendaMeeting
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ReportTypeRelation As Providers.ReportTypeRelation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaMeetingMember As Providers.Agenda.AgendaMeetingMember
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _OutlookExclusion As OutlookExclusion
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property OutlookExclusion As Providers.OutlookExclusion
		Get
			If _OutlookExclusion Is Nothing Then
				_OutlookExclusion = New OutlookExclusion(Me)
			End If
			Return _OutlookExclusion
		End Get
	End Property

	Public Overrides ReadOnly Property InstallationHistory As Providers.InstallationHistory
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaItem As Providers.Agenda.AgendaItem
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaItemForMerge As Providers.Agenda.AgendaItemForMerge
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaItemHistory As Providers.Agenda.AgendaItemHistory
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaAttachment As Providers.Agenda.AgendaAttachment
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _DtSearchQueryValidationRule As DtSearchQueryValidationRule
	''' <summary>
	''' Created on first read and reused, while the other dtSearch members throw.
	''' </summary>
	Public Overrides ReadOnly Property DtSearchQueryValidationRule As Providers.DtSearchQueryValidationRule
		Get
			If _DtSearchQueryValidationRule Is Nothing Then
				_DtSearchQueryValidationRule = New DtSearchQueryValidationRule(Me)
			End If
			Return _DtSearchQueryValidationRule
		End Get
	End Property

	Public Overrides ReadOnly Property ReplacementRule As Providers.ReplacementRule
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaGeneratedDocument As Providers.Agenda.AgendaGeneratedDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property General As Providers.General
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _Currency As Currency
	''' <summary>
	''' Created on first read and reused, while CurrencyRate throws.
	''' </summary>
	Public Overrides ReadOnly Property Currency As Providers.Currency
		Get
			If _Currency Is Nothing Then
				_Currency = New Currency(Me)
			End If
			Return _Currency
		End Get
	End Property

	Public Overrides ReadOnly Property CurrencyRate As Providers.CurrencyRate
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaAnnotatedDocument As Providers.Agenda.AgendaAnnotatedDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property AgendaNote As Providers.Agenda.AgendaNote
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property FeatureTrack As Providers.FeatureTrack
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Private _ComposePdfOutputTab As ComposePdfOutputTab
	''' <summary>
	''' Created on first read and reused.
	''' </summary>
	Public Overrides ReadOnly Property ComposePdfOutputTab As Providers.ComposePdfOutputTab
		Get
			If _ComposePdfOutputTab Is Nothing Then
				_ComposePdfOutputTab = New ComposePdfOutputTab(Me)
			End If
			Return _ComposePdfOutputTab
		End Get
	End Property

	Public Overrides ReadOnly Property RecycleBinQueueEntry As Providers.RecycleBin.QueueEntry
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property ZipNode As Providers.GeneralZIP.ZipNode
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Conversation As Providers.Conversation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Envelope As Providers.Signing.Envelope
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property EnvelopeDocument As Providers.Signing.EnvelopeDocument
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property Signer As Providers.Signing.Signer
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SignerRoleType As Providers.Signing.SignerRoleType
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property SignerRole As Providers.Signing.SignerRole
		Get
			Throw New NotImplementedException
		End Get
	End Property
	''' <summary>
	''' APIApplication and APIUser, the Providers.API members, both throw, as do WebHook and
	''' WebHookEvent.
	''' </summary>
	Public Overrides ReadOnly Property APIApplication As Providers.API.APIApplication
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property APIUser As Providers.API.APIUser
		Get
			Throw New NotImplementedException
		End Get
	End Property

	Public Overrides ReadOnly Property WebHook As Providers.WebHook.WebHook
		Get
			Throw New NotImplementedException
		End Get
	End Property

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
	''' This returns ConversationV2.Conversation, a type distinct from the Providers.Conversation
	''' returned by Conversation above. Both throw.
	''' </summary>
	Public Overrides ReadOnly Property ConversationV2 As Providers.ConversationV2.Conversation
		Get
			Throw New NotImplementedException
		End Get
	End Property

	#End Region
End Class
End Namespace
