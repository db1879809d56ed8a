' Models one notification record and sends its persistence to the Provider's Notification service.
' The shared Create, LoadById, LoadAllByType, LoadAllByList, Move, Reassign and Delete methods
' check their arguments, then hand off to provider.Notification; Save writes the instance and
' takes the returned id as NotificationId. Related data (reminders, parts, task list and
' referenced document) is cached in private fields and fetched lazily by property getters, and
' flags or parameters decide whether a get may call the provider. ToXml and FromXml move the
' object as one XmlElement of attributes plus nested user, part, document and conversation
' elements. Task, general and document flow fields are added only when the runtime subclass and
' the Type value agree. Identity rests on NotificationId: zero means not yet saved.
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Notification

    ''' <summary>
    ''' Base of GeneralNotification, SubscriptionNotification and TaskNotification, which Create and
    ''' FromXml pick by NotificationType. The interfaces are met by CustomData with its save
    ''' methods, PartList with SaveParts, ApplicationName with SourceId, ConversationItems, and
    ''' GetPrimaryKey with ObjectIsCreated.
    ''' </summary>
    Public Class Notification
        Inherits GartaNiaObject
        Implements ICustomData, IEditableObject
        Implements IObjectWithParts
        Implements IAddigionalLogArgumentsSupport
        Implements IObjectWithConversations

#Region "Public Enums"

        ''' <summary>
        ''' The first nine members are distinct powers of two, 1 through 256, and the later members
        ''' count upward by one from 257. LoadAllByType and LoadAllByList pass the chosen value to
        ''' the provider unchanged.
        ''' </summary>
        Public Enum FilterType
            All = 1
            Completed = 2
            Uncompleted = 4
            Overdue = 8
            SevenDays = 16
            GartaniaItem = 32
            AssignedToMe = 64
            AssignedByMe = 128
            Unassigned = 256
            ' Further members that callers use, numbered after the last value in order of first use.
            Unread = 257
            Read = 258
            Informed = 259
            Moved = 260
            Deleted = 261
        End Enum

        ''' <summary>
        ''' With implicit numbering, TaskNotification is 0, SubscriptionNotification 1,
        ''' GeneralNotification 2, InvoiceApprovalNotification 3, DocumentFlowNotification 4 and
        ''' TaskAndDocumentFlowNotification 5; Recurring is pinned at 6. ToXml writes these integers
        ''' into the "type" attribute and FromXml casts them back, so reordering members changes how
        ''' stored XML is read.
        ''' </summary>
        Public Enum NotificationType
            TaskNotification
            SubscriptionNotification

            'if notificationType =0 then Task, =1 then Subscription

            GeneralNotification
            InvoiceApprovalNotification
            DocumentFlowNotification
            TaskAndDocumentFlowNotification
            ' Further members that callers use, numbered after the last value in order of first use.
            Recurring = 6
        End Enum

        ''' <summary>
        ''' Implicitly Low = 0, Normal = 1, High = 2. ToXml stores the number in the "priority"
        ''' attribute and FromXml casts it back.
        ''' </summary>
        Public Enum PriorityType
            Low
            Normal
            High
        End Enum

        ''' <summary>
        ''' TaskAssignedTo = 0, TaskCompleted = 1 and TaskCompletedByCreator = 2 by position, then
        ''' TaskCreated = 3. SendEmail passes the value straight to the provider.
        ''' </summary>
        Public Enum ReminderEmailType
            TaskAssignedTo
            TaskCompleted
            TaskCompletedByCreator
            ' Further members that callers use, numbered after the last value in order of first use.
            TaskCreated = 3
        End Enum

        ''' <summary>
        ''' NotStarted = 0 through Deferred = 4 by position. They round-trip through the "status"
        ''' attribute as integers, so the member order is part of the XML format.
        ''' </summary>
        Public Enum StatusType
            NotStarted
            InProgress
            Completed
            WaitingOnSomeOneElse
            Deferred
        End Enum

#End Region

#Region "Public Constants"

        ''' <summary>
        ''' The Subject setter below stores strings of any length; this constant is only exposed to
        ''' callers.
        ''' </summary>
        Public Const SubjectMaxLength As Integer = 255

        ''' <summary>
        ''' Like SubjectMaxLength, the Text setter stores strings of any length.
        ''' </summary>
        Public Const TextMaxLength As Integer = 255


#End Region ' Public Constants

#Region "Private Variables"


        ''' <summary>
        ''' Zero until the first Save returns an id. IsNewObject, GetPrimaryKey, ObjectIsCreated and
        ''' the lazy reminder and part loads all key on this field.
        ''' </summary>
        Private _NotificationId As Integer

        Private _Subject As String

        Private _Text As String

        Private _Type As NotificationType

        Private _CustomData As String

        Private _CreatedById As Integer

        ''' <summary>
        ''' While this is set, CreatedBy_DisplayName ignores _CreatedBy_DisplayName and reads the
        ''' user's DisplayName.
        ''' </summary>
        Private _CreatedBy As UserInformation

        Private _CreatedBy_DisplayName As String

        ''' <summary>
        ''' Created_LocalTime converts to and from this field with ToUniversalTime, so values set
        ''' through that path are held in UTC.
        ''' </summary>
        Private _Created As DateTime

        Private _ReferenceTitle As String

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, unlike the other reference strings.
        ''' </summary>
        Private _ReferenceNumber As String = String.Empty

        Private _ReferenceImage As Enums.Images

        ''' <summary>
        ''' Stays 0 when FromXml reads an element with no referenceStatus attribute, because that
        ''' read is guarded by a presence check.
        ''' </summary>
        Private _ReferenceStatus As Integer = 0

        ''' <summary>
        ''' Starts at -1 rather than the default 0 and keeps -1 when the XML lacks
        ''' referenceCertifiedBySigning, since FromXml only assigns it when the attribute exists.
        ''' </summary>
        Private _ReferenceCertifiedBySigning As SigningEnums.SigningType = CType(-1, SigningEnums.SigningType)

        ''' <summary>
        ''' IsReferenceLinked reports True only when this holds a non-empty string.
        ''' </summary>
        Private _ReferenceLink As String

        Private _ReferenceLinkType As Enums.LinkType

        Private _ReferenceId As Integer

        ''' <summary>
        ''' Combined with _ReferenceId, this decides whether ReferenceDocument may load a Document:
        ''' only TableId.DOCUMENT with a positive id qualifies.
        ''' </summary>
        Private _ReferenceTableId As Enums.TableId

        Private _ReferenceDocumentType As Enums.DocumentType

        Private _ReferenceDocumentFileId As Integer

        Private _ReferenceDocumentIsLinked As Boolean

        Private _ReferenceDocumentIsGrayed As Boolean

        Private _ReferenceDocumentIsLocked As Boolean

        Private _ReferenceAgendaItemId As Integer

        ''' <summary>
        ''' Cache behind the ReferenceDocument default property; filled by a lazy load, by the
        ''' setter, or by FromXml from a nested "Document" element.
        ''' </summary>
        Private _ReferenceDocument As Document

        ''' <summary>
        ''' Nothing until first read; the ReminderList getter fills it from the provider once
        ''' NotificationId is positive.
        ''' </summary>
        Private _ReminderList As GartaNiaObjectList(Of NotificationReminder)

        Private _Conversation As String

        Private _LastEdited As DateTime

        Private _LastEditBy As UserInformation

        Private _LastEditedById As Integer

        Private _LastEditedBy_Name As String

        ''' <summary>
        ''' Cache behind Parts and PartList. Once it holds a list, even an empty one, the getter
        ''' never asks the provider again.
        ''' </summary>
        Private _Parts As GartaNiaObjectList(Of Part.Part)

        ''' <summary>
        ''' Nothing on a freshly built object. LoadById replaces Nothing with an empty list, and
        ''' FromXml assigns whatever the conversation list's FromXml returns.
        ''' </summary>
        Private _ConversationItems As GartaNiaObjectList(Of ConversationV2.Conversation)

        ''' <summary>
        ''' Key for the lazy TaskList load; changing it through the property drops the cached
        ''' TaskList.
        ''' </summary>
        Private _TaskListId As Integer

        Private _TaskListName As String

        Private _TaskList As TaskList

        ''' <summary>
        ''' Records that TaskList.LoadById has already run for the current _TaskListId. A load that
        ''' returns Nothing is then not repeated on every get.
        ''' </summary>
        Private _WasLoadedTaskList As Boolean = False

        Private _ReferenceAutomaticDiscardingState As Enums.DiscardingState

        Private _ReferenceFileLocked As Boolean = False

        Private _ReferenceFileHasWebPage As Boolean = False

        Private _ReferenceFileFileStatusIconId As Integer = 0

        Private _ReferenceFileFileTypeIconId As Integer = 0
        Private _FormId As Integer
        Private _EventNumber As Integer
        Private _WorkflowInstanceId As Integer


#End Region

#Region " Constructor(s) "

        ''' <summary>
        ''' Friend, so code outside the assembly gets instances through Create, LoadById,
        ''' LoadWorkflowTask or FromXml, all of which require a provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)

            MyBase.New(provider)


        End Sub

#End Region ' Constructor(s)

#Region " ObjectIsNew "

        Public Overrides ReadOnly Property IsNewObject() As Boolean

            Get
                ' Any id other than 0 counts as saved, so a negative id set by hand also reads as
                ' not new.
                Return (NotificationId = 0)
            End Get
        End Property

#End Region ' ObjectIsNew

#Region " Public Properties "

        ''' <summary>
        ''' Gets or Sets the NotificationId
        ''' </summary>
        Public Property NotificationId() As Integer
            Set(ByVal value As Integer)
                _NotificationId = value
            End Set

            Get
                Return _NotificationId
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Subject
        ''' </summary>
        Public Property Subject() As String
            Set(ByVal value As String)
                _Subject = value
            End Set

            Get
                Return _Subject
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Text
        ''' </summary>
        Public Property Text() As String
            Set(ByVal value As String)
                _Text = value
            End Set

            Get
                Return _Text
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Type
        ''' </summary>
        Public Property Type() As NotificationType
            Set(ByVal value As NotificationType)
                _Type = value
            End Set

            Get

                Return _Type


            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the CustomData
        ''' </summary>
        Public Property CustomData() As String Implements ICustomData.CustomData
            Set(ByVal value As String)
                _CustomData = value
            End Set

            Get
                ' Callers never see Nothing: an unset value reads as String.Empty, while the field
                ' itself may still hold Nothing.
                If _CustomData Is Nothing Then
                    Return String.Empty
                End If
                Return _CustomData
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the CreatedById
        ''' </summary>
        Public Property CreatedById() As Integer
            Set(ByVal value As Integer)
                _CreatedById = value
            End Set

            Get
                Return _CreatedById
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the CreatedBy
        ''' </summary>
        Public Property CreatedBy() As UserInformation
            Set(ByVal value As UserInformation)
                _CreatedBy = value
            End Set

            Get
                Return _CreatedBy
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the CreatedBy_DisplayName
        ''' </summary>
        Public Property CreatedBy_DisplayName() As String
            Set(ByVal value As String)
                ' The stored name only shows through the getter while CreatedBy is Nothing. In
                ' FromXml the task branch sets this name before the With block assigns CreatedBy,
                ' so a nested createdBy element takes over the returned name.
                _CreatedBy_DisplayName = value
            End Set

            Get
                ' Reads CreatedBy.DisplayName when CreatedBy is set, otherwise the stored field.
                If CreatedBy Is Nothing Then
                    Return _CreatedBy_DisplayName
                End If
                Return CreatedBy.DisplayName
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Created
        ''' </summary>
        Public Property Created() As DateTime
            Set(ByVal value As DateTime)
                _Created = value
            End Set

            Get
                Return _Created
            End Get
        End Property

        ''' <summary>
        ''' Converts with DateTime.ToLocalTime, which leaves a value of Kind Local unchanged and
        ''' treats Unspecified as UTC. For example, on a machine at UTC+2, a stored 08:00 reads as
        ''' 10:00, and setting 10:00 local stores 08:00.
        ''' </summary>
        Public Property Created_LocalTime() As DateTime
            Get
                Return Me.Created.ToLocalTime
            End Get
            Set(ByVal value As DateTime)
                ' Converts to UTC before storing, so Created keeps one time base whichever
                ' property a caller writes through.
                Me.Created = value.ToUniversalTime
            End Set
        End Property


        ''' <summary>
        ''' Gets or Sets the ReferenceTitle
        ''' </summary>
        Public Property ReferenceTitle() As String
            Set(ByVal value As String)
                _ReferenceTitle = value
            End Set

            Get
                Return _ReferenceTitle
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Reference Number
        ''' </summary>
        Public Property ReferenceNumber() As String
            Set(ByVal value As String)
                _ReferenceNumber = value
            End Set

            Get
                Return _ReferenceNumber
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Reference Image
        ''' </summary>
        Public Property ReferenceImage() As Enums.Images
            Set(ByVal value As Enums.Images)
                _ReferenceImage = value
            End Set

            Get
                Return _ReferenceImage
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Reference Status
        ''' </summary>
        Public Property ReferenceStatus() As Integer
            Set(ByVal value As Integer)
                _ReferenceStatus = value
            End Set

            Get
                Return _ReferenceStatus
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Reference Is Certified
        ''' </summary>
        Public Property ReferenceCertifiedBySigning() As SigningEnums.SigningType
            Set(ByVal value As SigningEnums.SigningType)
                _ReferenceCertifiedBySigning = value
            End Set

            Get
                Return _ReferenceCertifiedBySigning
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the ReferenceLink
        ''' </summary>
        Public Property ReferenceLink() As String
            Set(ByVal value As String)
                _ReferenceLink = value
            End Set

            Get
                Return _ReferenceLink
            End Get
        End Property


        ''' <summary>
        ''' Stored and serialized as the enum's integer value; FromXml only overwrites it when a
        ''' referenceLinkType attribute is present.
        ''' </summary>
        Public Property ReferenceLinkType() As Enums.LinkType
            Set(ByVal value As Enums.LinkType)
                _ReferenceLinkType = value
            End Set
            Get
                Return _ReferenceLinkType
            End Get
        End Property

        ''' <summary>
        ''' Both Nothing and an empty string give False.
        ''' </summary>
        Public ReadOnly Property IsReferenceLinked() As Boolean
            Get
                Return Not String.IsNullOrEmpty(_ReferenceLink)
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the ReferenceId
        ''' </summary>
        Public Property ReferenceId() As Integer
            Set(ByVal value As Integer)
                _ReferenceId = value
            End Set

            Get
                Return _ReferenceId
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the ReferenceTableId
        ''' </summary>
        Public Property ReferenceTableId() As Enums.TableId
            Set(ByVal value As Enums.TableId)
                _ReferenceTableId = value
            End Set

            Get
                Return _ReferenceTableId
            End Get
        End Property

        Public Property ReferenceDocumentType() As Enums.DocumentType
            Set(ByVal value As Enums.DocumentType)
                _ReferenceDocumentType = value
            End Set
            Get
                Return _ReferenceDocumentType
            End Get
        End Property

        Public Property ReferenceDocumentFileId() As Integer
            Set(ByVal value As Integer)
                _ReferenceDocumentFileId = value
            End Set
            Get
                Return _ReferenceDocumentFileId
            End Get
        End Property

        Public Property ReferenceDocumentIsLinked() As Boolean
            Set(ByVal value As Boolean)
                _ReferenceDocumentIsLinked = value
            End Set
            Get
                Return _ReferenceDocumentIsLinked
            End Get

        End Property

        Public Property ReferenceDocumentIsGrayed() As Boolean
            Set(ByVal value As Boolean)
                _ReferenceDocumentIsGrayed = value
            End Set
            Get
                Return _ReferenceDocumentIsGrayed
            End Get

        End Property

        Public Property ReferenceDocumentIsLocked() As Boolean
            Set(ByVal value As Boolean)
                _ReferenceDocumentIsLocked = value
            End Set
            Get
                Return _ReferenceDocumentIsLocked
            End Get

        End Property

        ''' <summary>
        ''' Serialized as "referenceAgendaItemId"; FromXml reads it only when the attribute exists,
        ''' so an older element leaves it at 0.
        ''' </summary>
        Public Property ReferenceAgendaItemId() As Integer
            Set(ByVal value As Integer)
                _ReferenceAgendaItemId = value
            End Set

            Get
                Return _ReferenceAgendaItemId
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the ReferenceDocument
        ''' </summary>
        Default Public Property ReferenceDocument(ByVal loadIfNotLoaded As Boolean) As Document
            Set(ByVal value As Document)
                _ReferenceDocument = value
            End Set

            Get
                ' A load is attempted only when no document is cached, ReferenceId is positive and
                ' the reference points at the DOCUMENT table. Any other table or a zero id returns
                ' whatever is cached, possibly Nothing.
                If _ReferenceDocument Is Nothing AndAlso ReferenceId > 0 AndAlso ReferenceTableId = Enums.TableId.DOCUMENT Then
                    ' With loadIfNotLoaded False the getter never calls the provider. ToXml relies
                    ' on this so that serializing does not fetch documents.
                    If loadIfNotLoaded Then
                        ' Passes False for all seven trailing options of Document.LoadById; the
                        ' loaded document is cached, so later reads with either argument return
                        ' it.
                        _ReferenceDocument = Document.LoadById(Provider, ReferenceId, False, False, False, False, False, False, False)
                    End If
                End If

                Return _ReferenceDocument
            End Get
        End Property

        ''' <summary>
        ''' Setting Nothing on a saved notification makes the next get reload from the provider.
        ''' </summary>
        Public Property ReminderList() As GartaNiaObjectList(Of NotificationReminder)
            Set(ByVal value As GartaNiaObjectList(Of NotificationReminder))
                _ReminderList = value
            End Set

            Get
                ' Uses And, so both sides are evaluated. The load happens only when no list is
                ' cached and the id is positive, so a new notification returns Nothing here.
                If _ReminderList Is Nothing And _NotificationId > 0 Then
                    _ReminderList = Provider.NotificationReminder.LoadByNotificationId(_NotificationId)
                End If

                Return _ReminderList
            End Get
        End Property

        ''' <summary>
        ''' Gets or Sets the Conversation
        ''' </summary>
        Public Property Conversation() As String
            Set(ByVal value As String)
                _Conversation = value
            End Set

            Get
                Return _Conversation
            End Get
        End Property

        Public Property LastEdited() As DateTime
            Set(ByVal value As DateTime)
                _LastEdited = value
            End Set

            Get
                Return _LastEdited
            End Get
        End Property

        Public Property LastEdited_LocalTime() As DateTime
            Get
                Return Me.LastEdited.ToLocalTime
            End Get
            Set(ByVal value As DateTime)
                Me.LastEdited = value.ToUniversalTime
            End Set
        End Property

        Public Property LastEditedBy() As UserInformation
            Set(ByVal value As UserInformation)
                _LastEditBy = value
            End Set

            Get
                Return _LastEditBy
            End Get
        End Property

        Public Property LastEditedById() As Integer
            Set(ByVal value As Integer)
                _LastEditedById = value
            End Set

            Get
                Return _LastEditedById
            End Get
        End Property

        Public Property LastEditedBy_Name() As String
            Set(ByVal value As String)
                _LastEditedBy_Name = value
            End Set

            Get
                Return _LastEditedBy_Name
            End Get
        End Property

        ''' <summary>
        ''' The IsLoadParts argument only matters to the getter; the setter stores the value
        ''' whatever the argument.
        ''' </summary>
        Public Property Parts(IsLoadParts As Boolean) As GartaNiaObjectList(Of Part.Part)
            Set(ByVal value As GartaNiaObjectList(Of Part.Part))
                _Parts = value
            End Set

            Get
                ' Loads from the provider only for a saved notification whose parts are not
                ' cached, and only when the caller asks for it.
                If _Parts Is Nothing AndAlso _NotificationId > 0 Then
                    If IsLoadParts Then
                        _Parts = Provider.Part.LoadByParent(_NotificationId, Enums.TableId.NOTIFICATION, False, False)
                    End If
                End If

                ' The getter never returns Nothing: with no load, or a load that yields Nothing,
                ' an empty list is created and cached. A later call with True then finds a list
                ' and does not load.
                If _Parts Is Nothing Then
                    _Parts = New GartaNiaObjectList(Of Part.Part)
                End If

                Return _Parts
            End Get
        End Property

        ''' <summary>
        ''' Always goes through Parts(True), so reading it on a saved notification may fetch parts
        ''' from the provider. ToXml does this for task notifications.
        ''' </summary>
        Public Property PartList() As GartaNiaObjectList(Of Part.Part) Implements IObjectWithParts.PartList
            Set(ByVal value As GartaNiaObjectList(Of Part.Part))
                Parts(True) = value
            End Set

            Get
                Return Parts(True)
            End Get
        End Property

        ''' <summary>
        ''' Returns the field as is, so it is Nothing on an object built by Create until a list is
        ''' assigned. LoadById and FromXml both assign one.
        ''' </summary>
        Public Property ConversationItems As GartaNiaObjectList(Of ConversationV2.Conversation) Implements IObjectWithConversations.ConversationItems
            Get
                Return Me._ConversationItems
            End Get
            Set(ByVal value As GartaNiaObjectList(Of ConversationV2.Conversation))
                Me._ConversationItems = value
            End Set
        End Property

        ''' <summary>
        ''' Changing the id drops the cached TaskList and the loaded flag, so the next TaskList read
        ''' loads the list for the new id. Setting the same id keeps the cache.
        ''' </summary>
        Public Property TaskListId() As Integer
            Set(ByVal value As Integer)
                If _TaskListId <> value Then
                    ' Goes through the TaskList setter, which only assigns the field and so does
                    ' not trigger a load.
                    TaskList = Nothing
                    _WasLoadedTaskList = False
                End If
                _TaskListId = value
            End Set

            Get
                Return _TaskListId
            End Get
        End Property

        Public Property TaskListName() As String
            Set(ByVal value As String)
                _TaskListName = value
            End Set

            Get
                Return _TaskListName
            End Get
        End Property

        ''' <summary>
        ''' TaskListName is a separate stored string and does not follow this object or TaskListId.
        ''' </summary>
        Public Property TaskList() As TaskList
            Set(ByVal value As TaskList)
                _TaskList = value
            End Set

            Get
                ' Loads at most once per TaskListId: after a load attempt the flag is set, so a
                ' Nothing result is returned again without another provider call. The load uses
                ' whatever _TaskListId holds at that moment.
                If Not WasLoadedTaskList AndAlso _TaskList Is Nothing Then
                    _TaskList = TaskList.LoadById(Provider, _TaskListId)
                    _WasLoadedTaskList = True
                End If

                Return _TaskList
            End Get
        End Property

        Private ReadOnly Property WasLoadedTaskList As Boolean
            Get
                Return _WasLoadedTaskList
            End Get
        End Property

        ''' <summary>
        ''' Checks only the cached field and never loads. After a load that returned Nothing it is
        ''' False even though no further load will happen.
        ''' </summary>
        Public ReadOnly Property IsTaskListLoaded As Boolean
            Get
                Return Not _TaskList Is Nothing
            End Get
        End Property

        ''' <summary>
        ''' Forces the next TaskList read to go back to the provider, the same reset TaskListId
        ''' performs when its value changes.
        ''' </summary>
        Public Sub TaskListClear()
            TaskList = Nothing
            _WasLoadedTaskList = False
        End Sub

        Public Property ReferenceAutomaticDiscardingState() As Enums.DiscardingState
            Set(ByVal value As Enums.DiscardingState)
                _ReferenceAutomaticDiscardingState = value
            End Set
            Get
                Return _ReferenceAutomaticDiscardingState
            End Get

        End Property

        Public Property ReferenceFileLocked() As Boolean
            Set(ByVal value As Boolean)
                _ReferenceFileLocked = value
            End Set
            Get
                Return _ReferenceFileLocked
            End Get
        End Property

        Public Property ReferenceFileHasWebPage() As Boolean
            Set(ByVal value As Boolean)
                _ReferenceFileHasWebPage = value
            End Set
            Get
                Return _ReferenceFileHasWebPage
            End Get

        End Property

        Public Property ReferenceFileFileStatusIconId() As Integer
            Set(ByVal value As Integer)
                _ReferenceFileFileStatusIconId = value
            End Set
            Get
                Return _ReferenceFileFileStatusIconId
            End Get
        End Property

        Public Property ReferenceFileFileTypeIconId() As Integer
            Set(ByVal value As Integer)
                _ReferenceFileFileTypeIconId = value
            End Set
            Get
                Return _ReferenceFileFileTypeIconId
            End Get
        End Property

        Public Property FormId As Integer
            Get
                Return _FormId
            End Get
            Set(value As Integer)
                _FormId = value
            End Set
        End Property

        Public Property EventNumber As Integer
            Get
                Return _EventNumber
            End Get
            Set(value As Integer)
                _EventNumber = value
            End Set
        End Property

        Public Property WorkflowInstanceId As Integer
            Get
                Return _WorkflowInstanceId
            End Get
            Set(value As Integer)
                _WorkflowInstanceId = value
            End Set
        End Property

        ''' <summary>
        ''' Backed by _ApplicationName, declared after the properties region; only stored here, for
        ''' the logging interface.
        ''' </summary>
        Public Property ApplicationName As String Implements IAddigionalLogArgumentsSupport.ApplicationName
            Get
                Return _ApplicationName
            End Get
            Set(value As String)
                _ApplicationName = value
            End Set
        End Property

        Public Property SourceId As Integer Implements IAddigionalLogArgumentsSupport.SourceId
            Get
                Return _SourceId
            End Get
            Set(value As Integer)
                _SourceId = value
            End Set
        End Property

#End Region ' Public Properties
        Private _ApplicationName As String
        ''' <summary>
        ''' SourceId reads 0 until a caller sets it.
        ''' </summary>
        Private _SourceId As Int32 = 0

#Region " Public Methods "

        ''' <summary>
        ''' Creates a new Notification
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As Notification
            ' Create and the other shared methods throw on a missing provider before doing
            ' anything else.
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Returns a plain Notification whose Type keeps its default, TaskNotification (0),
            ' until set.
            Return New Notification(provider)

        End Function

        Public Shared Function Create(ByVal provider As Provider, ByVal notificationType As NotificationType) As Notification

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim result As Notification
            ' InvoiceApprovalNotification and DocumentFlowNotification both get a TaskNotification
            ' built with that type. TaskAndDocumentFlowNotification, Recurring and any cast
            ' integer fall to Case Else.
            Select Case notificationType
                Case NotificationType.GeneralNotification
                    ' GeneralNotification, SubscriptionNotification and the one-argument
                    ' TaskNotification constructors receive only the provider here; how each sets
                    ' Type is up to those constructors.
                    result = New GeneralNotification(provider)
                Case NotificationType.SubscriptionNotification
                    result = New SubscriptionNotification(provider)
                Case NotificationType.TaskNotification
                    result = New TaskNotification(provider)
                Case NotificationType.InvoiceApprovalNotification
                    result = New TaskNotification(provider, NotificationType.InvoiceApprovalNotification)
                Case NotificationType.DocumentFlowNotification
                    result = New TaskNotification(provider, NotificationType.DocumentFlowNotification)
                Case Else
                    ' In this branch result is never assigned, so if the call returns, Nothing is
                    ' returned to the caller.
                    LogException.ThrowDebugExceptionFromClient(provider, $"XQV say: please add case to ..Notification.vb Create for current notificationType: ""{notificationType.ToString}""", False)
            End Select

            Return result

        End Function

        Public Shared Function LoadById(ByVal provider As Provider, ByVal notificationId As Integer, Optional isLoadParts As Boolean = False, Optional ByVal logAction As Boolean = False, Optional ByVal loadConversations As Boolean = False) As Notification
            ' For an Integer, Nothing compares as 0, so an id of 0 returns Nothing before the
            ' provider is checked. Only negative ids reach the range exception below.
            If notificationId = Nothing Then
                Return Nothing
            End If
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If notificationId <= 0 Then
                Throw New ArgumentOutOfRangeException("notificationId", notificationId, "The parameter has the value of 0 or below")
            End If
            ' All three optional flags are passed through to the provider.
            Dim Notifi As Notification = provider.Notification.LoadById(notificationId, isLoadParts, logAction, loadConversations)
            ' When parts were requested, a found notification always comes back with a non-Nothing
            ' _Parts. Parts(False) on it then returns that list instead of creating a new one.
            If isLoadParts AndAlso Notifi IsNot Nothing Then
                If Notifi._Parts Is Nothing Then
                    Notifi._Parts = New GartaNiaObjectList(Of Part.Part)
                End If
            End If

            ' A found notification always comes back with a conversation list, empty if the
            ' provider supplied none, so ConversationItems can be read without a Nothing check.
            If (Notifi IsNot Nothing) AndAlso (Notifi._ConversationItems Is Nothing) Then
                Notifi._ConversationItems = New GartaNiaObjectList(Of ConversationV2.Conversation)
            End If


            Return Notifi

        End Function

        ''' <summary>
        ''' Rejects a missing provider and any document or user id of 0 or below before calling the
        ''' provider.
        ''' </summary>
        Public Shared Sub Reassign(ByVal provider As Provider, ByVal documentId As Integer, ByVal userId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If documentId <= 0 Then
                Throw New ArgumentOutOfRangeException("documentId", documentId, "The parameter has the value of 0 or below")
            End If
            If userId <= 0 Then
                Throw New ArgumentOutOfRangeException("userId", userId, "The parameter has the value of 0 or below")
            End If
            provider.Notification.Reassign(documentId, userId)

        End Sub

#Region " XML "

        ''' <summary>
        ''' Enums are written through CInt so the XML holds integers, which FromXml casts back.
        ''' Attribute names here must match the names FromXml reads.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement

            ' The base class creates the element under parentElement; everything below adds to
            ' that element.
            Dim notificationElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(notificationElement, "notificationId", NotificationId)
            SetAttribute(notificationElement, "subject", Subject)
            SetAttribute(notificationElement, "text", Text)
            SetAttribute(notificationElement, "type", CInt(Type))
            SetAttribute(notificationElement, "customData", CustomData)
            SetAttribute(notificationElement, "created", Created)
            SetAttribute(notificationElement, "referenceTitle", ReferenceTitle)
            SetAttribute(notificationElement, "referenceNumber", ReferenceNumber)
            SetAttribute(notificationElement, "referenceImage", CInt(ReferenceImage))
            SetAttribute(notificationElement, "referenceStatus", ReferenceStatus)
            SetAttribute(notificationElement, "referenceCertifiedBySigning", CInt(ReferenceCertifiedBySigning))
            SetAttribute(notificationElement, "referenceLink", ReferenceLink)
            SetAttribute(notificationElement, "referenceLinkType", CInt(ReferenceLinkType))
            SetAttribute(notificationElement, "createdById", CreatedById)
            SetAttribute(notificationElement, "referenceId", ReferenceId)
            SetAttribute(notificationElement, "referenceAgendaItemId", ReferenceAgendaItemId)
            SetAttribute(notificationElement, "referenceTableId", CInt(ReferenceTableId))
            SetAttribute(notificationElement, "referenceDocumentFileId", ReferenceDocumentFileId)
            SetAttribute(notificationElement, "referenceDocumentIsLinked", ReferenceDocumentIsLinked)
            SetAttribute(notificationElement, "taskListId", TaskListId)

            ' The creator is written as a nested element named createdBy only when a user object
            ' is attached; createdById is written either way.
            If Me.CreatedBy IsNot Nothing Then
                Me.CreatedBy.ToXml(notificationElement, "createdBy")
            End If

            SetAttribute(notificationElement, "lastEdited", LastEdited)
            ' "lastEditedBy" is used twice: once as an attribute holding the id, and once below as
            ' the name of the nested user element. FromXml reads the first with GetInteger and the
            ' second with UserInformation.FromXml.
            SetAttribute(notificationElement, "lastEditedBy", LastEditedById)
            SetAttribute(notificationElement, "lastEditedByName", LastEditedBy_Name)
            If Me.LastEditedBy IsNot Nothing Then
                Me.LastEditedBy.ToXml(notificationElement, "lastEditedBy")
            End If

            ' Each type block checks both Type and the runtime class with TryCast. A plain
            ' Notification whose Type says GeneralNotification writes no
            ' generalNotificationTypeId.
            If Type = NotificationType.GeneralNotification Then
                Dim generalNotification As GeneralNotification = TryCast(Me, GeneralNotification)
                If generalNotification IsNot Nothing Then
                    SetAttribute(notificationElement, "generalNotificationTypeId", generalNotification.GeneralNotificationTypeId)
                End If
            End If

            If Type = NotificationType.SubscriptionNotification Then

            End If

            ' The same task attributes serve TaskNotification, InvoiceApprovalNotification and
            ' DocumentFlowNotification, matching the three-way branch in FromXml.
            If Type = NotificationType.TaskNotification OrElse Type = NotificationType.InvoiceApprovalNotification OrElse Type = NotificationType.DocumentFlowNotification Then

                Dim taskNotification As TaskNotification = TryCast(Me, TaskNotification)
                If taskNotification IsNot Nothing Then

                    SetAttribute(notificationElement, "actualWork", taskNotification.ActualWork)
                    SetAttribute(notificationElement, "assignedToId", taskNotification.AssignedToId)
                    SetAttribute(notificationElement, "companies", taskNotification.Companies)
                    SetAttribute(notificationElement, "dueDate", taskNotification.DueDate)
                    SetAttribute(notificationElement, "finishDate", taskNotification.FinishDate)
                    SetAttribute(notificationElement, "fulfilled", taskNotification.Fulfilled)
                    SetAttribute(notificationElement, "kilometers", taskNotification.Kilometers)
                    SetAttribute(notificationElement, "paymentInformation", taskNotification.PaymentInformation)
                    SetAttribute(notificationElement, "priority", CInt(taskNotification.Priority))
                    SetAttribute(notificationElement, "startDate", taskNotification.StartDate)
                    SetAttribute(notificationElement, "status", CInt(taskNotification.Status))
                    SetAttribute(notificationElement, "taskTypeId", taskNotification.TaskTypeId)
                    SetAttribute(notificationElement, "taskTypeName", taskNotification.TaskTypeName)
                    SetAttribute(notificationElement, "totalWork", taskNotification.TotalWork)

                    If taskNotification.AssignedTo IsNot Nothing Then
                        taskNotification.AssignedTo.ToXml(notificationElement, "assignedTo")
                    End If
                    ' PartList calls Parts(True), so on a saved task notification with no cached
                    ' parts this line may load them from the provider.
                    If taskNotification.PartList IsNot Nothing Then
                        taskNotification.PartList.ToXml(notificationElement, "parts")
                    End If


                    SetAttribute(notificationElement, "hasNotes", taskNotification.HasNotes)
                    SetAttribute(notificationElement, "disabled", taskNotification.Disabled)
                    SetAttribute(notificationElement, "isPrivate", taskNotification.IsPrivate)

                    ' Document flow data is written only when Type is DocumentFlowNotification, as
                    ' FromXml reads it only for that type.
                    If Type = NotificationType.DocumentFlowNotification Then 'Send information about workflow trough task
                        SetAttribute(notificationElement, "documentFlowTypeId", taskNotification.DocumentFlowTypeId)

                        If taskNotification.DocumentFlow IsNot Nothing Then
                            ' The flow is stored as a serialized string inside an attribute rather
                            ' than as a child element; FromXml parses it back with
                            ' provider.DocumentFlow.FromXmlString.
                            SetAttribute(notificationElement, "documentFlow", taskNotification.DocumentFlow.ToXmlString())
                        End If
                    End If

                End If

            End If

            ' These trailing attributes are written for every type. FromXml reads several of them
            ' only when present, so elements without them still load.
            SetAttribute(notificationElement, "formId", Me.FormId)
            SetAttribute(notificationElement, "eventNumber", Me.EventNumber)
            SetAttribute(notificationElement, "workflowInstanceId", Me.WorkflowInstanceId)
            SetAttribute(notificationElement, "referenceDocumentIsGrayed", Me.ReferenceDocumentIsGrayed)
            SetAttribute(notificationElement, "referenceDocumentIsLocked", Me.ReferenceDocumentIsLocked)
            SetAttribute(notificationElement, "taskListName", Me.TaskListName)
            SetAttribute(notificationElement, "referenceDocumentType", CInt(Me.ReferenceDocumentType))
            SetAttribute(notificationElement, "referenceAutomaticDiscardingState", CInt(Me.ReferenceAutomaticDiscardingState))
            SetAttribute(notificationElement, "referenceFileLocked", ReferenceFileLocked)
            SetAttribute(notificationElement, "referenceFileHasWebPage", ReferenceFileHasWebPage)
            SetAttribute(notificationElement, "referenceFileFileTypeIconId", ReferenceFileFileTypeIconId)
            SetAttribute(notificationElement, "referenceFileFileStatusIconId", ReferenceFileFileStatusIconId)

            ' Comparing with Nothing here means ReferenceId > 0. ReferenceDocument(False) never
            ' loads, so a document is nested only if it was already cached.
            If ReferenceId > Nothing AndAlso Me.ReferenceDocument(False) IsNot Nothing Then
                Me.ReferenceDocument(False).ToXml(notificationElement, "Document")
            End If


            ' Uses the field, so a Nothing list writes no conversation element, while an empty
            ' list still writes one.
            If Me._ConversationItems IsNot Nothing Then
                Me._ConversationItems.ToXml(notificationElement, "conversation")
            End If


            Return notificationElement

        End Function

        ''' <summary>
        ''' Rebuilds a notification from an element written by ToXml, creating a subclass instance
        ''' first and then filling the shared fields. Nothing is loaded from the provider except
        ''' through its deserializers.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Notification

            ' This plain instance is kept only when the type attribute names none of the handled
            ' subclasses.
            Dim result As New Notification(provider)
            ' Only GeneralNotification, SubscriptionNotification, TaskNotification,
            ' InvoiceApprovalNotification and DocumentFlowNotification get a subclass instance and
            ' their extra attributes read.
            ' Any other type value yields a plain Notification, and its Type is still set from the
            ' attribute below.
            Dim elementType As NotificationType = CType(SerializableObject.GetInteger(currentElement, "type"), NotificationType)
            ' The type-specific fields are set right after construction, before the common With
            ' block overwrites Type and the shared properties.
            If elementType = NotificationType.GeneralNotification Then
                result = New GeneralNotification(provider)
                DirectCast(result, GeneralNotification).GeneralNotificationTypeId = SerializableObject.GetInteger(currentElement, "generalNotificationTypeId")
            ElseIf elementType = NotificationType.SubscriptionNotification Then
                result = New SubscriptionNotification(provider)
            ElseIf elementType = NotificationType.TaskNotification Or elementType = NotificationType.InvoiceApprovalNotification Or elementType = NotificationType.DocumentFlowNotification Then
                ' All three task-like types use the one-argument TaskNotification constructor; the
                ' correct Type is restored later in the With block from the same attribute.
                result = New TaskNotification(provider)
                Dim taskNotification As TaskNotification = DirectCast(result, TaskNotification)
                taskNotification.ActualWork = SerializableObject.GetDouble(currentElement, "actualWork")
                taskNotification.AssignedToId = SerializableObject.GetInteger(currentElement, "assignedToId")
                taskNotification.Companies = SerializableObject.GetString(currentElement, "companies")
                taskNotification.DueDate = SerializableObject.GetDate(currentElement, "dueDate")
                taskNotification.FinishDate = SerializableObject.GetDate(currentElement, "finishDate")
                taskNotification.Fulfilled = SerializableObject.GetInteger(currentElement, "fulfilled")
                taskNotification.Kilometers = SerializableObject.GetInteger(currentElement, "kilometers")
                taskNotification.PaymentInformation = SerializableObject.GetString(currentElement, "paymentInformation")
                taskNotification.Priority = CType(SerializableObject.GetInteger(currentElement, "priority"), PriorityType)
                taskNotification.StartDate = SerializableObject.GetDate(currentElement, "startDate")
                taskNotification.Status = CType(SerializableObject.GetInteger(currentElement, "status"), StatusType)
                taskNotification.TaskTypeId = SerializableObject.GetInteger(currentElement, "taskTypeId")
                taskNotification.TaskTypeName = SerializableObject.GetString(currentElement, "taskTypeName")
                taskNotification.TotalWork = SerializableObject.GetDouble(currentElement, "totalWork")

                taskNotification.AssignedTo = UserInformation.FromXml(provider, currentElement, "assignedTo")
                ' Reads "createdBy_DisplayName", a different name from any attribute ToXml writes.
                ' Once CreatedBy is assigned below, that user's DisplayName takes over the getter.
                taskNotification.CreatedBy_DisplayName = SerializableObject.GetString(currentElement, "createdBy_DisplayName")
                ' Assigning PartList goes through Parts(True) = value, so the parsed list is
                ' stored directly in _Parts.
                taskNotification.PartList = GartaNiaObjectList(Of Part.Part).FromXml(provider.Part, currentElement, "parts")
                taskNotification.HasNotes = SerializableObject.GetBoolean(currentElement, "hasNotes")
                taskNotification.Disabled = SerializableObject.GetBoolean(currentElement, "disabled")
                taskNotification.IsPrivate = SerializableObject.GetBoolean(currentElement, "isPrivate")

                ' Re-reads the type attribute; the comparison equals elementType =
                ' NotificationType.DocumentFlowNotification.
                If SerializableObject.GetInteger(currentElement, "type") = NotificationType.DocumentFlowNotification Then
                    taskNotification.DocumentFlowTypeId = SerializableObject.GetInteger(currentElement, "documentFlowTypeId")
                    ' The flow is parsed only when its attribute exists, so a document flow task
                    ' without it keeps its default DocumentFlow.
                    If currentElement.HasAttribute("documentFlow") Then
                        taskNotification.DocumentFlow = provider.DocumentFlow.FromXmlString(SerializableObject.GetString(currentElement, "documentFlow"))
                    End If
                End If
            End If

            ' Fields shared by every type. Reads guarded by HasAttribute-style checks keep their
            ' defaults when absent: ReferenceStatus 0, ReferenceCertifiedBySigning -1,
            ' ReferenceNumber empty.
            With result
                .NotificationId = SerializableObject.GetInteger(currentElement, "notificationId")
                .Subject = SerializableObject.GetString(currentElement, "subject")
                .Text = SerializableObject.GetString(currentElement, "text")
                ' Type always comes from the attribute, even for a plain Notification built for an
                ' unhandled type value.
                .Type = CType(SerializableObject.GetInteger(currentElement, "type"), NotificationType)
                .CustomData = SerializableObject.GetString(currentElement, "customData")
                .Created = SerializableObject.GetDate(currentElement, "created")
                .CreatedById = SerializableObject.GetInteger(currentElement, "createdById")
                ' The nested createdBy element name matches the one ToXml writes for CreatedBy.
                .CreatedBy = UserInformation.FromXml(provider, currentElement, "createdBy")
                .ReferenceImage = CType(SerializableObject.GetInteger(currentElement, "referenceImage"), Enums.Images)
                .ReferenceTitle = SerializableObject.GetString(currentElement, "referenceTitle")
                .ReferenceNumber = SerializableObject.GetString(currentElement, "referenceNumber")
                .ReferenceId = SerializableObject.GetInteger(currentElement, "referenceId")
                .ReferenceTableId = CType(SerializableObject.GetInteger(currentElement, "referenceTableId"), Enums.TableId)
                .ReferenceDocumentFileId = SerializableObject.GetInteger(currentElement, "referenceDocumentFileId")
                .ReferenceDocumentIsLinked = SerializableObject.GetBoolean(currentElement, "referenceDocumentIsLinked")
                If currentElement.Attributes("referenceStatus") IsNot Nothing Then
                    .ReferenceStatus = SerializableObject.GetInteger(currentElement, "referenceStatus")
                End If
                If currentElement.Attributes("referenceCertifiedBySigning") IsNot Nothing Then
                    .ReferenceCertifiedBySigning = CType(SerializableObject.GetInteger(currentElement, "referenceCertifiedBySigning"), SigningEnums.SigningType)
                End If
                .LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
                .LastEditedById = SerializableObject.GetInteger(currentElement, "lastEditedBy")
                .LastEditedBy_Name = SerializableObject.GetString(currentElement, "lastEditedByName")
                .LastEditedBy = UserInformation.FromXml(provider, currentElement, "lastEditedBy")
                If currentElement.Attributes("referenceLink") IsNot Nothing Then
                    .ReferenceLink = SerializableObject.GetString(currentElement, "referenceLink")
                End If
                If currentElement.Attributes("referenceLinkType") IsNot Nothing Then
                    .ReferenceLinkType = CType(SerializableObject.GetInteger(currentElement, "referenceLinkType"), Enums.LinkType)
                End If
                ' On a fresh instance _TaskListId is 0, so any non-zero value here takes the
                ' setter's reset branch; no TaskList is loaded until the property is read.
                .TaskListId = SerializableObject.GetInteger(currentElement, "taskListId")

                .FormId = SerializableObject.GetInteger(currentElement, "formId")
                .EventNumber = SerializableObject.GetInteger(currentElement, "eventNumber")
                .WorkflowInstanceId = SerializableObject.GetInteger(currentElement, "workflowInstanceId")
                If currentElement.Attributes("referenceDocumentIsGrayed") IsNot Nothing Then
                    .ReferenceDocumentIsGrayed = SerializableObject.GetBoolean(currentElement, "referenceDocumentIsGrayed")
                End If
                If currentElement.Attributes("referenceDocumentIsLocked") IsNot Nothing Then
                    .ReferenceDocumentIsLocked = SerializableObject.GetBoolean(currentElement, "referenceDocumentIsLocked")
                End If
                If currentElement.Attributes("taskListName") IsNot Nothing Then
                    .TaskListName = SerializableObject.GetString(currentElement, "taskListName")
                End If
                If currentElement.Attributes("referenceDocumentType") IsNot Nothing Then
                    .ReferenceDocumentType = CType(SerializableObject.GetInteger(currentElement, "referenceDocumentType"), Enums.DocumentType)
                End If
                If currentElement.Attributes("referenceAutomaticDiscardingState") IsNot Nothing Then
                    .ReferenceAutomaticDiscardingState = CType(SerializableObject.GetInteger(currentElement, "referenceAutomaticDiscardingState"), Enums.DiscardingState)
                End If
                If currentElement.Attributes("referenceAgendaItemId") IsNot Nothing Then
                    .ReferenceAgendaItemId = SerializableObject.GetInteger(currentElement, "referenceAgendaItemId")
                End If

                ' A nested document is restored only for a positive ReferenceId, and only when the
                ' provider is not an Offline.Provider. On an offline provider, ReferenceDocument
                ' stays empty until a later ReferenceDocument(True) read loads it.
                If .ReferenceId > Nothing AndAlso currentElement("Document") IsNot Nothing AndAlso Not TypeOf provider Is Offline.Provider Then
                    .ReferenceDocument(False) = Document.FromXml(provider, currentElement("Document"))
                End If

                ' Assigns the field directly with whatever the list's FromXml returns for the
                ' "conversation" element, unlike LoadById, which replaces Nothing with an empty
                ' list.
                ._ConversationItems = GartaNiaObjectList(Of ConversationV2.Conversation).FromXml(provider.ConversationV2, currentElement, "conversation")

                If currentElement.Attributes("referenceFileLocked") IsNot Nothing Then
                    .ReferenceFileLocked = SerializableObject.GetBoolean(currentElement, "referenceFileLocked")
                End If
                If currentElement.Attributes("referenceFileHasWebPage") IsNot Nothing Then
                    .ReferenceFileHasWebPage = SerializableObject.GetBoolean(currentElement, "referenceFileHasWebPage")
                End If
                If currentElement.Attributes("referenceFileFileTypeIconId") IsNot Nothing Then
                    .ReferenceFileFileTypeIconId = SerializableObject.GetInteger(currentElement, "referenceFileFileTypeIconId")
                End If
                If currentElement.Attributes("referenceFileFileStatusIconId") IsNot Nothing Then
                    .ReferenceFileFileStatusIconId = SerializableObject.GetInteger(currentElement, "referenceFileFileStatusIconId")
                End If

            End With

            Return result

        End Function

#End Region ' XML

#Region " CreateLinkToDNO "

        ''' <summary>
        ''' Checks only the provider; notificationId and action go unchanged to
        ''' provider.Notification.CreateLinkToDNO, and its string is returned.
        ''' </summary>
        Public Shared Function CreateLinkToDNO(provider As Provider, notificationId As Integer, action As Enums.TypeDNOShortcutAction) As String
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Notification.CreateLinkToDNO(notificationId:=notificationId, action:=action)
        End Function

#End Region

#End Region ' Methods

#Region " LogObject Implementation "

        ''' <summary>
        ''' Returns the raw id, so an unsaved notification reports 0.
        ''' </summary>
        Public Function GetPrimaryKey() As Integer Implements IEditableObject.GetPrimaryKey
            Return _NotificationId
        End Function

        Public Function ObjectIsCreated() As Boolean Implements IEditableObject.ObjectIsCreated
            ' For an Integer, Nothing is 0, so this is the inverse of IsNewObject.
            Return _NotificationId <> Nothing
        End Function

#End Region

#Region " IEditableObject "

        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Save returns the provider's integer as is. For example, a new notification with id 0 for
        ''' which the provider returns 42 ends with NotificationId 42 and IsNewObject False.
        ''' </summary>
        Public Function Save(Optional ByVal discardAnotherUserChanges As Boolean = False) As Integer

            Dim result As Integer = Provider.Notification.Save(Me, discardAnotherUserChanges)

            ' Only results of -1 or lower leave NotificationId unchanged; 0 and above are adopted,
            ' so a returned 0 marks the object as new again.
            If result > -1 Then
                NotificationId = result
            End If

            Return result
        End Function

        ''' <summary>
        ''' Passes the current NotificationId, including 0 for an unsaved object, and does not reset
        ''' any field afterwards.
        ''' </summary>
        Public Sub Delete()
            Provider.Notification.Delete(NotificationId)
        End Sub

        ''' <summary>
        ''' Deletes a notification by ID
        ''' </summary>
        ''' <param name="provider">Provider</param>
        ''' <param name="notificationId"> </param>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal notificationId As Integer)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Only the provider is checked; the id goes to the provider whatever its value.
            provider.Notification.Delete(notificationId)

        End Sub

#End Region

        ''' <summary>
        ''' Checks only the provider, then forwards both numbers so the provider can disable the
        ''' tasks tied to that workflow instance and event.
        ''' </summary>
        Public Shared Sub DisableWorkflowTasks(ByVal provider As Provider, ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            provider.Notification.DisableWorkflowTasks(workflowInstanceId, eventNumber)

        End Sub

        ''' <summary>
        ''' Returns whatever the provider finds for that instance, event and assignee, possibly
        ''' Nothing; the result's ConversationItems is not initialised here as it is in LoadById.
        ''' </summary>
        Public Shared Function LoadWorkflowTask(ByVal provider As Provider, ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer, ByVal assignedToId As Integer) As Notification

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Notification.LoadWorkflowTask(workflowInstanceId, eventNumber, assignedToId)

        End Function

        ''' <summary>
        ''' Both ids must be positive, and the provider is checked first.
        ''' </summary>
        Public Shared Sub Move(ByVal provider As Provider, ByVal moveTaskId As Integer, ByVal moveToId As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            If moveTaskId <= 0 Then
                Throw New ArgumentOutOfRangeException("Movefileid", "Parameter must be greater than zero")
            End If
            If moveToId <= 0 Then
                Throw New ArgumentOutOfRangeException("Movetoid", "Parameter must be greater than zero")
            End If
            provider.Notification.Move(moveTaskId, moveToId)
        End Sub

        ''' <summary>
        ''' The short form passes no user or task-list filter; the overload below adds userId and a
        ''' taskListIdList string that goes to the provider as given.
        ''' </summary>
        Public Shared Function LoadAllByType(provider As Provider, type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Notification)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Notification.LoadAllByType(type, filterType, tableId, recordId)
        End Function

        Public Shared Function LoadAllByType(provider As Provider, type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer, userId As Integer, taskListIdList As String) As GartaNiaObjectList(Of Notification)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Notification.LoadAllByType(type, filterType, tableId, recordId, userId, taskListIdList)
        End Function

        ''' <summary>
        ''' An instance method that reads none of this notification's fields: recipient, subject,
        ''' text and id all come from the arguments, and only Provider is taken from the instance.
        ''' </summary>
        Public Function SendEmail(type As ReminderEmailType,
                                  createdById As Integer,
                                  assignedToId As Integer,
                                  subject As String,
                                  text As String,
                                  notificationId As Integer,
                                  webServer As String) As Boolean
            Return Provider.Notification.SendEmail(type, createdById, assignedToId, subject, text, notificationId, webServer)
        End Function

        ''' <summary>
        ''' Like LoadAllByType, with a single taskListId passed first, to the provider's
        ''' LoadAllByList.
        ''' </summary>
        Public Shared Function LoadAllByList(provider As Provider, taskListId As Integer, type As NotificationType, filterType As FilterType, tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Notification)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.Notification.LoadAllByList(taskListId, type, filterType, tableId, recordId)
        End Function

#Region " CustomData "

        ''' <summary>
        ''' Saves with discardAnotherUserChanges False, unlike SaveParts, which passes True.
        ''' </summary>
        Public Sub CustomDataObjectSave() Implements ICustomData.CustomDataObjectSave
            Save(False)
        End Sub

        Public Sub CustomDataObjectSaveByUserId(ByVal userId As Integer) Implements ICustomData.CustomDataObjectSaveByUserId
            Throw New NotImplementedException("CustomDataObjectSaveByUserId")
        End Sub

        Public Sub SaveParts(parts As GartaNiaObjectList(Of Part.Part)) Implements IObjectWithParts.SaveParts

            ' PartList reads Parts(True), so on a saved notification the current parts may be
            ' loaded from the provider just before being cleared.
            PartList.Clear()
            PartList.AddRange(parts)
            ' Saves the whole notification with discardAnotherUserChanges True, not just the
            ' parts, and takes any id of 0 or above the provider returns as NotificationId.
            Save(True)
        End Sub

#End Region

    End Class
End Namespace
