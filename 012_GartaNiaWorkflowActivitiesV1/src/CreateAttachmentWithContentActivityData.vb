Imports System.Runtime.Serialization
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

''' <summary>
''' The data of the activity that creates an attachment with the content given (040's edit dialog
''' CreateAttachmentWithContentActivity reads and writes it): the attachment's name, content, file
''' name and description, its MIME subtype, where it is made and who stands as its creator. Written
''' from that dialog, the one caller.
''' </summary>
<Serializable()>
<DataContract()>
Public Class CreateAttachmentWithContentActivityData
    Inherits ActivityData

    <DataMember()>
    Public Property AttachmentName() As String

    <DataMember()>
    Public Property AttachmentContent() As String

    <DataMember()>
    Public Property AttachmentDescription() As String

    <DataMember()>
    Public Property FileName() As String

    ''' <summary>The MIME subtype of the attachment (the text of the subtype chosen in the dialog).</summary>
    <DataMember()>
    Public Property AttachmentMimeType() As String

    ''' <summary>
    ''' Lazy, as the locations of the other activity data, so the dialog can show a new activity's
    ''' location.
    ''' </summary>
    Private _AttachmentLocation As WorkflowItemLocation

    <DataMember()>
    Public Property AttachmentLocation() As WorkflowItemLocation
        Get
            If _AttachmentLocation Is Nothing Then
                _AttachmentLocation = New WorkflowItemLocation
            End If
            Return _AttachmentLocation
        End Get
        Set(value As WorkflowItemLocation)
            _AttachmentLocation = value
        End Set
    End Property

    Private _AttachmentPublisher As PublisherInformation

    <DataMember()>
    Public Property AttachmentPublisher() As PublisherInformation
        Get
            If _AttachmentPublisher Is Nothing Then
                _AttachmentPublisher = New PublisherInformation
            End If
            Return _AttachmentPublisher
        End Get
        Set(value As PublisherInformation)
            _AttachmentPublisher = value
        End Set
    End Property

End Class
