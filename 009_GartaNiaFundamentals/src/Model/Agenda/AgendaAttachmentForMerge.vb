' Holds an agenda attachment's ids, title, extension, document path, number, description, sort
' position and publish flags as a standalone object with no provider. Instances come from the
' provider.AgendaItemForMerge loaders, from FromXml, or from ConvertFromAgendaAttachment.
' ExternalFileName builds a file name from the title, document id and extension. The four loaders
' differ only in the provider method they call: all attachments of an item, internal ones,
' external ones, or external ones by meeting and agenda type.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Agenda

#Region "AgendaAttachmentForMerge"
  Public Class AgendaAttachmentForMerge
    Inherits GartaNiaObject

#Region "Constructor"
    ''' <summary>
    ''' Passes Nothing to the base constructor, so the object holds no provider. Every shared loader
    ''' below therefore takes the provider as an argument.
    ''' </summary>
    Public Sub New()
      MyBase.New(Nothing)
    End Sub

#End Region

#Region "Properties"
    Private _AgendaAttachmentId As Integer
    Public Property AgendaAttachmentId As Integer
      Get
        Return _AgendaAttachmentId
      End Get
      Set(ByVal value As Integer)
        _AgendaAttachmentId = value
      End Set
    End Property
    Private _AgendaItemId As Integer
    Public Property AgendaItemId As Integer
      Get
        Return _AgendaItemId
      End Get
      Set(ByVal value As Integer)
        _AgendaItemId = value
      End Set
    End Property
    Private _DocumentId As Integer
    Public Property DocumentId As Integer
      Get
        Return _DocumentId
      End Get
      Set(ByVal value As Integer)
        _DocumentId = value
      End Set
    End Property
    ''' <summary>
    ''' The Title, Extension and DocumentNumber getters turn a stored Nothing into an empty string.
    ''' DocumentFullPath and Description return whatever was assigned, including Nothing.
    ''' </summary>
    Private _Title As String = String.Empty

    Public Property Title As String
      Get
        If _Title Is Nothing Then _Title = String.Empty
        Return _Title
      End Get
      Set(ByVal value As String)
        _Title = value
      End Set
    End Property
    Private _Extension As String = String.Empty

    Public Property Extension As String
      Get
        If _Extension Is Nothing Then _Extension = String.Empty
        Return _Extension
      End Get
      Set(ByVal value As String)
        _Extension = value
      End Set
    End Property

    Private _DocumentFullPath As String = String.Empty

    Public Property DocumentFullPath() As String
      Get
        Return _DocumentFullPath
      End Get
      Set(ByVal value As String)
        _DocumentFullPath = value
      End Set
    End Property

    Private _DocumentNumber As String = String.Empty
    Public Property DocumentNumber() As String
      Get
        If _DocumentNumber Is Nothing Then _DocumentNumber = String.Empty
        Return _DocumentNumber
      End Get
      Set(ByVal value As String)
        _DocumentNumber = value
      End Set
    End Property

    Private _Description As String = String.Empty
    Public Property Description() As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property

    Private _Sorting As Integer
    Public Property Sorting As Integer
      Get
        Return _Sorting
      End Get
      Set(ByVal value As Integer)
        _Sorting = value
      End Set
    End Property

    ''' <summary>
    ''' Unlike AgendaAttachment, InternalPublish defaults to False here. FromXml on an element
    ''' without an internalPublish attribute therefore gives False.
    ''' </summary>
    Private _InternalPublish As Boolean
    Public Property InternalPublish As Boolean
      Get
        Return _InternalPublish
      End Get
      Set(ByVal value As Boolean)
        _InternalPublish = value
      End Set
    End Property

    Public Property ExternalPublish As Boolean

    ''' <summary>
    ''' Builds the name as the cleaned title, an underscore, the DocumentId and the Extension, with
    ''' no dot added, so Extension must include its own dot. Example: if FixFileName returns
    ''' "Budget", then DocumentId 42 and Extension ".pdf" give "Budget_42.pdf". Because of the id
    ''' suffix, two attachments with the same title and extension still get different names.
    ''' </summary>
    Public ReadOnly Property ExternalFileName As String
      Get
        Dim Title = Me.Title
        Dim fileName = Gartania.StringHelperFunctions.String.FixFileName(Title, True)
        Me.Title = Title
        Return fileName & "_" & Me.DocumentId.ToString & Me.Extension
      End Get
    End Property

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim current = MyBase.ToXml(parentElement)
      Me.SetAttribute(current, "agendaAttachmentId", Me.AgendaAttachmentId)
      Me.SetAttribute(current, "agendaItemId", Me.AgendaItemId)
      Me.SetAttribute(current, "documentId", Me.DocumentId)
      Me.SetAttribute(current, "title", Me.Title)
      Me.SetAttribute(current, "extension", Me.Extension)
      Me.SetAttribute(current, "documentFullPath", Me.DocumentFullPath)
      Me.SetAttribute(current, "documentNumber", Me.DocumentNumber)
      Me.SetAttribute(current, "description", Me.Description)
      Me.SetAttribute(current, "sorting", Me.Sorting)
      Me.SetAttribute(current, "internalPublish", Me.InternalPublish)
      Me.SetAttribute(current, "externalPublish", Me.ExternalPublish)
      Return current
    End Function

    ''' <summary>
    ''' Takes no provider because the object never holds one. The attribute names must match those
    ''' that ToXml writes.
    ''' </summary>
    Public Shared Function FromXml(ByVal currentElement As System.Xml.XmlElement) As AgendaAttachmentForMerge
      Dim returnValue = New AgendaAttachmentForMerge
      With returnValue
        .AgendaAttachmentId = Fundamentals.SerializableObject.GetInteger(currentElement, "agendaAttachmentId")
        .AgendaItemId = Fundamentals.SerializableObject.GetInteger(currentElement, "agendaItemId")
        .DocumentId = Fundamentals.SerializableObject.GetInteger(currentElement, "documentId")
        .Title = Fundamentals.SerializableObject.GetString(currentElement, "title")
        .Extension = Fundamentals.SerializableObject.GetString(currentElement, "extension")
        .DocumentFullPath = Fundamentals.SerializableObject.GetString(currentElement, "documentFullPath")
        .DocumentNumber = Fundamentals.SerializableObject.GetString(currentElement, "documentNumber")
        .Description = Fundamentals.SerializableObject.GetString(currentElement, "description")
        .Sorting = Fundamentals.SerializableObject.GetInteger(currentElement, "sorting")
        ' The publish flags are set only when their attributes exist, so a missing attribute
        ' leaves the default False.
        If Not currentElement.Attributes("internalPublish") Is Nothing Then .InternalPublish = Fundamentals.SerializableObject.GetBoolean(currentElement, "internalPublish")
        If Not currentElement.Attributes("externalPublish") Is Nothing Then .ExternalPublish = Fundamentals.SerializableObject.GetBoolean(currentElement, "externalPublish")
      End With
      Return returnValue
    End Function

#End Region

#Region "Methods"


    ''' <summary>
    ''' Goes through provider.AgendaItemForMerge, not provider.AgendaAttachment, as do the three
    ''' loaders below.
    ''' </summary>
    Public Shared Function LoadAgendaAttachmentsForMerge(provider As Provider, ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaItemForMerge.LoadAgendaAttachmentsForMerge(agendaItemId)
    End Function

    Public Shared Function LoadAgendaAttachmentsForMerge_Internal(provider As Provider, ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaItemForMerge.LoadAgendaAttachmentsForMerge_Internal(agendaItemId)
    End Function

    Public Shared Function LoadAgendaAttachmentsForMerge_External(provider As Provider, ByVal agendaItemId As Integer) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaItemForMerge.LoadAgendaAttachmentsForMerge_External(agendaItemId)
    End Function

    Public Shared Function LoadAgendaAttachmentsByMeetingId_External(provider As Provider, ByVal meetingId As Integer, ByVal agendaType As AgendaItemType) As GartaNiaObjectList(Of AgendaAttachmentForMerge)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.AgendaItemForMerge.LoadAgendaAttachmentsByMeetingId_External(meetingId, agendaType)
    End Function

    ''' <summary>
    ''' Returns Nothing for a null input. It copies eight fields and maps DocumentTitle to Title.
    ''' DocumentFullPath, DocumentNumber and Description stay empty strings. The original document
    ''' ids, version strings, document type and Outlook item kind are not carried over.
    ''' </summary>
    Public Shared Function ConvertFromAgendaAttachment(ByVal agendaAttachment As AgendaAttachment) As AgendaAttachmentForMerge
      If (agendaAttachment Is Nothing) Then
        Return Nothing
      End If

      Dim mergeObject As New AgendaAttachmentForMerge() With {
        .AgendaAttachmentId = agendaAttachment.AgendaAttachmentId,
        .AgendaItemId = agendaAttachment.AgendaItemId,
        .DocumentId = agendaAttachment.DocumentId,
        .Extension = agendaAttachment.Extension,
        .Title = agendaAttachment.DocumentTitle,
        .Sorting = agendaAttachment.Sorting,
        .InternalPublish = agendaAttachment.InternalPublish,
        .ExternalPublish = agendaAttachment.ExternalPublish
      }

      Return mergeObject
    End Function

#End Region

  End Class
#End Region
End Namespace
