' Defines the serializable settings objects for individual workflow activities, each derived from
' ActivityData and carrying only the values its activity needs, such as names and locations for
' created items, SQL text, web request parts or log targets. The DataContract and DataMember
' attributes decide what DataContractSerializer writes, so only DataMember-tagged properties
' survive a round trip. Private backing fields travel only through their public properties.
' Several classes create nested objects lazily inside getters so reads never yield Nothing, while
' others rely on property initializers that run when an instance is built with New.
Imports System.Runtime.Serialization
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

#Region "Inherited Classes"

''' <summary>
''' Both attributes apply: Serializable admits formatters built on the runtime serialization model,
''' while DataContract makes DataContractSerializer write only the members tagged DataMember.
''' </summary>
<Serializable()>
<DataContract()>
Public Class AssignTaxonomyActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property JournalItemId As Integer

End Class

<Serializable()>
<DataContract()>
Public Class CreateArchiveCabinetData
    Inherits ActivityData

    ''' <summary>
    ''' Initializers like this one run only when the object is built with New; an instance read by
    ''' DataContractSerializer takes its values from the stream, because that serializer does not
    ''' call constructors.
    ''' </summary>
    <DataMember()>
    Public Property Name() As String = Nothing

    <DataMember()>
    Public Property Description() As String = Nothing

    ''' <summary>
    ''' Declared As New, so a freshly constructed object already holds an empty location to fill in
    ''' rather than Nothing.
    ''' </summary>
    <DataMember()>
    Public Property OUFolderLocation() As New WorkflowItemLocation

End Class

<Serializable()>
<DataContract()>
Public Class CreateDepartmentData
    Inherits ActivityData

    <DataMember()>
    Public Property Name() As String = Nothing

    <DataMember()>
    Public Property Description() As String = Nothing

    <DataMember()>
    Public Property DepartmentLocation() As New WorkflowItemLocation

End Class

<System.Serializable(), DataContract()>
Public Class CreateDocumentFromTemplateActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property DocumentName() As String

    <DataMember()>
    Public Property DocumentTemplateId() As Integer

    <DataMember()>
    Public Property AfterDocumentCreateWorkflowId() As Integer = 0

    <DataMember()>
    Public Property WorkflowInstanceHash() As String = ""

    ''' <summary>
    ''' This backing field is not itself a DataMember, so the location is serialized through the
    ''' DocumentLocation property.
    ''' </summary>
    Private _DocumentLocation As WorkflowItemLocation

    <DataMember()>
    Public Property DocumentLocation() As WorkflowItemLocation
        Get
            ' Created on first read, so callers get a usable object even after the setter received
            ' Nothing or deserialization left the field unset.
            If _DocumentLocation Is Nothing Then
                _DocumentLocation = New WorkflowItemLocation
            End If
            Return _DocumentLocation
        End Get
        Set(value As WorkflowItemLocation)
            _DocumentLocation = value
        End Set
    End Property

    <DataMember()>
    Public Property DocumentDescription() As String

    <DataMember()>
    Public Property DocumentStatusId() As Int32

    Private _DocumentPublisher As PublisherInformation

    <DataMember()>
    Public Property DocumentPublisher() As PublisherInformation
        Get
            ' Uses the same lazy pattern as DocumentLocation: the first read replaces Nothing with
            ' a new PublisherInformation.
            If _DocumentPublisher Is Nothing Then
                _DocumentPublisher = New PublisherInformation
            End If
            Return _DocumentPublisher
        End Get
        Set(value As PublisherInformation)
            _DocumentPublisher = value
        End Set
    End Property

    <DataMember()>
    Public Property NotificationEmail() As GartaNiaEmail

    <DataMember()>
    Public Property AddDnoLinkToNotification() As Boolean

    <DataMember()>
    Public Property AddDnoInstanceLinkToNotification() As Boolean


    Private _DocumentEmail As GartaNiaEmail

    <DataMember()>
    Public Property DocumentEmail() As GartaNiaEmail
        Get
            Return Nothing
        End Get
        Set(value As GartaNiaEmail)
            _DocumentEmail = value
        End Set
    End Property

    <DataMember()>
    Public Property SendDocumentAs() As Fundamentals.Enums.Workflow.GartaniaEmailAttachmentType

    <DataMember()>
    Public Property CreatedDocumentId() As Integer

    <DataMember()>
    Public Property DocumentFolderPath() As String

    <DataMember()>
    Public Property PublishCreatedDocument As Boolean = True          'Default is True in order to prevent breaking of existing workflows.

End Class

<Serializable(), DataContract()>
Public Class CreateFileActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property FileName() As String

    Private _FileLocation As WorkflowItemLocation

    <DataMember()>
    Public Property FileLocation() As WorkflowItemLocation
        Get
            ' Uses the same lazy creation as the document classes, so FileLocation never returns
            ' Nothing.
            If _FileLocation Is Nothing Then
                _FileLocation = New WorkflowItemLocation
            End If
            Return _FileLocation
        End Get
        Set(value As WorkflowItemLocation)
            _FileLocation = value
        End Set
    End Property

    <DataMember()>
    Public Property FileDescription() As String

    <DataMember()>
    Public Property FileTypeId() As Int32

    <DataMember()>
    Public Property NotificationEmail() As GartaNiaEmail

    <DataMember()>
    Public Property AddDnoLinkToNotification() As Boolean

    <DataMember()>
    Public Property AddDnoInstanceLinkToNotification() As Boolean

    <DataMember()>
    Public Property IsRelativePath() As Boolean

    <DataMember()>
    Public Property LevelsUpCount() As Integer

    ''' <summary>
    ''' Built As New, so path items can be added straight away on a constructed instance.
    ''' </summary>
    <DataMember()>
    Public Property PathItemList() As New PathItemList

    <DataMember()>
    Public Property RootNodeType() As Integer

    <DataMember()>
    Public Property RootRecordId() As Integer

End Class

<Serializable()>
<DataContract()>
Public Class CreateTaskForUserActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property Subject() As String

    <DataMember()>
    Public Property Title() As String

    ''' <summary>
    ''' Unlike the two dates below, Users has no initializer or lazy getter, so it stays Nothing
    ''' until it is assigned or deserialized.
    ''' </summary>
    <DataMember()>
    Public Property Users() As PublisherInformationList

    <DataMember()>
    Public Property TaskTypeId() As Int32

    <DataMember()>
    Public Property TaskListId() As Int32

    Private _DueDate As GartaNiaDate

    <DataMember()>
    Public Property DueDate() As GartaNiaDate
        Get
            ' Both dates are created lazily, so DueDate and StartDate return a fresh GartaNiaDate
            ' when none has been set.
            If _DueDate Is Nothing Then
                _DueDate = New GartaNiaDate
            End If
            Return _DueDate
        End Get
        Set(value As GartaNiaDate)
            _DueDate = value
        End Set
    End Property

    Private _StartDate As GartaNiaDate

    <DataMember()>
    Public Property StartDate() As GartaNiaDate
        Get
            If _StartDate Is Nothing Then
                _StartDate = New GartaNiaDate
            End If
            Return _StartDate
        End Get
        Set(value As GartaNiaDate)
            _StartDate = value
        End Set
    End Property

    <DataMember()>
    Public Property SendEmail() As Boolean = False

End Class

<Serializable()>
<DataContract()>
Public Class DeleteDocumentActivityData
    Inherits ActivityData

End Class

<Serializable()>
<DataContract()>
Public Class DeleteDocumentVersionHistoryData
    Inherits ActivityData

    <DataMember()>
    Public Property ActionType As Fundamentals.Enums.ActionType = Fundamentals.Enums.ActionType.Everybody

End Class

<System.Serializable()>
<DataContract()>
Public Class ExecuteSqlActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property FormattedQuery As String

    <DataMember()>
    Public Property ConnectionString As String

    <DataMember()>
    Public Property WorkflowPropertySqlList As Activities.WorkflowPropertyList

    <DataMember()>
    Public Property ConnectionId As Integer

    <DataMember()>
    Public Property UseConnectionId As Boolean

End Class

<System.Serializable()>
<DataContract()>
Public Class ExecuteWebRequestActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property Url As String

    ''' <summary>
    ''' RequestMethod uses this explicit field. Method values start at 1, so a field that was never
    ''' assigned holds 0, which matches no named member.
    ''' </summary>
    Private _Method As Method

    <DataMember()>
    Public Property RequestMethod As Method
        Get
            Return _Method
        End Get
        Set(value As Method)
            _Method = value
        End Set
    End Property

    <DataMember()>
    Public Property Body As String

    <DataMember()>
    Public Property Headers As Dictionary(Of String, String)

    <DataMember()>
    Public Property PropertyPaths As Dictionary(Of String, String)

    <DataMember()>
    Public Property ResponceType As ResponseType = ResponseType.Value

    Public Enum Method
        MethodGet = 1
        MethodPost = 2
        MethodPut = 3
        MethodDelete = 4
    End Enum

    Public Enum ResponseType
        Value = 1
        JSON = 2
        XML = 3
    End Enum

    ''' <summary>
    ''' The constructor fills the auto-property backing fields _Headers and _PropertyPaths directly,
    ''' so both dictionaries are empty rather than Nothing on a constructed instance. Their keys
    ''' compare with the default case-sensitive string comparer.
    ''' </summary>
    Public Sub New()
        _Headers = New Dictionary(Of String, String)
        _PropertyPaths = New Dictionary(Of String, String)
    End Sub

End Class

<Serializable()>
<DataContract()>
Public Class ExternalProgramActivityData
    Inherits ActivityData

    ''' <summary>
    ''' New instances start with UseCurrentUser set to True and both credential strings empty rather
    ''' than Nothing.
    ''' </summary>
    <DataMember()>
    Public Property UseCurrentUser() As Boolean = True

    <DataMember()>
    Public Property UserName() As String = String.Empty

    <DataMember()>
    Public Property UserPassword() As String = String.Empty

    <DataMember()>
    Public Property ExternalExecutionList As ExternalExecutionList

End Class

<Serializable()>
<DataContract()>
Public Class ExternalPublishActivityData
    Inherits ActivityData

    ''' <summary>
    ''' None is 0, so an ActionType that was never assigned reads as None.
    ''' </summary>
    Public Enum ExternalPublishActionType
        None = 0
        Publish = 1
        Unpublish = 2
    End Enum

    <DataMember()>
    Public Property ActionType() As ExternalPublishActionType

    <DataMember()>
    Public Property ExternalPublishSiteId() As Integer

    ''' <summary>
    ''' Starts at None on a new instance, which matches the None default of ActionType.
    ''' </summary>
    <DataMember()>
    Public Property ExternalPublishSiteType() As Fundamentals.Model.ExternalPublish.ExternalPublishSiteType = Fundamentals.Model.ExternalPublish.ExternalPublishSiteType.None

    <DataMember()>
    Public Property TargetSiteUrl() As String

    <DataMember()>
    Public Property UserName() As String

    <DataMember()>
    Public Property Password() As String

    <DataMember()>
    Public Property PublishAsName() As String

    <DataMember()>
    Public Property AbsolutePath() As String

    ''' <summary>
    ''' AbsolutePath and ResolvedAbsolutePath are independent DataMembers, and nothing in this class
    ''' sets one from the other.
    ''' </summary>
    <DataMember()>
    Public Property ResolvedAbsolutePath() As String

End Class

<Serializable()>
<DataContract()>
Public Class LogEventActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property TextMessage As String

    <DataMember()>
    Public Property FilePath As String

End Class

<Serializable()>
<DataContract()>
Public Class LogEventOnServerActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property Body As String

    <DataMember()>
    Public Property PathToFile As String

    <DataMember()>
    Public Property EventLogSource As String
End Class

<Serializable()>
<DataContract()>
Public Class MoveArchiveCabinetData
    Inherits ActivityData

    <DataMember()>
    Public Property TargetLocation() As New WorkflowItemLocation

    <DataMember()>
    Public Property ItemToMove() As New WorkflowItemLocation
End Class

<Serializable()>
<DataContract()>
Public Class MoveDepartmentData
    Inherits ActivityData

    ''' <summary>
    ''' These are the same two locations as in MoveArchiveCabinetData, declared in the opposite
    ''' order. Without an Order setting, DataContractSerializer writes members alphabetically, so
    ''' the XML layout is the same for both classes.
    ''' </summary>
    <DataMember()>
    Public Property ItemToMove() As New WorkflowItemLocation

    <DataMember()>
    Public Property TargetLocation() As New WorkflowItemLocation

End Class

#End Region
