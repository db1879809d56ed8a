' Holds one recorded action (a comment or document being added or changed) together with the
' comment, document, stream folder and web site it concerns, and moves it between memory, the
' provider and XML. The static members reject a Nothing provider and then delegate to
' provider.WebSubscribedAction. The instance Save instead uses the object's own Provider and
' writes the returned id back into SubscribedActionId. The six-argument Save builds a fresh object
' through Create, fills it and saves it, so Created and CreatedBy stay at their defaults on the
' object it sends. ToXml and FromXml round-trip the id, type, comment, document, folder and
' creation fields, but the web site fields are neither written nor read.
Namespace Model.Web
  Public Class WebSubscribedAction
    Inherits GartaNiaObject

#Region "Declaration"

    'Declaration
    Private _SubscribedActionId As Integer
    Private _Type As ActionType
    ''' <summary>
    ''' Zero is meaningful here: DocumentAction counts an action as a document action only when this
    ''' is 0.
    ''' </summary>
    Private _WebCommentId As Integer
    Private _DocumentId As Integer
    Private _StreamFolderId As Integer
    Private _Created As Date
    Private _CreatedBy As Integer
    ''' <summary>
    ''' This field and the next three web site fields are not part of the XML form, so an object
    ''' rebuilt by FromXml has WebSiteId 0 and Nothing for the url, title and subscription.
    ''' </summary>
    Private _WebSiteId As Integer
    Private _WebSiteUrl As String
    Private _WebSiteTitle As String
    Private _WebSiteSubscription As WebSiteSubscription

#End Region

#Region "Properties"

    ' Properties
    Public Property SubscribedActionId() As Integer
      Get
        Return _SubscribedActionId
      End Get
      Set(ByVal value As Integer)
        _SubscribedActionId = value
      End Set
    End Property

    Public Property Type() As ActionType
      Get
        Return _Type
      End Get
      Set(ByVal value As ActionType)
        _Type = value
      End Set
    End Property

    Public Property WebCommentId() As Integer
      Get
        Return _WebCommentId
      End Get
      Set(ByVal value As Integer)
        _WebCommentId = value
      End Set
    End Property

    Public Property DocumentId() As Integer
      Get
        Return _DocumentId
      End Get
      Set(ByVal value As Integer)
        _DocumentId = value
      End Set
    End Property

    Public Property StreamFolderId() As Integer
      Get
        Return _StreamFolderId
      End Get
      Set(ByVal value As Integer)
        _StreamFolderId = value
      End Set
    End Property

    Public Property Created() As Date
      Get
        Return _Created
      End Get
      Set(ByVal value As Date)
        _Created = value
      End Set
    End Property

    Public Property CreatedBy() As Integer
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As Integer)
        _CreatedBy = value
      End Set
    End Property

    Public ReadOnly Property DocumentAction As Boolean
      Get
        ' True only for DocumentAdded or DocumentChanged with no comment attached. Type 2 with
        ' WebCommentId 0 gives True, Type 2 with WebCommentId 15 gives False, and CommentAdded
        ' gives False whatever the id.
        Return {ActionType.DocumentAdded, ActionType.DocumentChanged}.Contains(Type) AndAlso WebCommentId = 0
      End Get
    End Property


    Public Property WebSiteId() As Integer
      Get
        Return _WebSiteId
      End Get
      Set(ByVal value As Integer)
        _WebSiteId = value
      End Set
    End Property

    ''' <summary>
    ''' The explicit numbers matter because FromXml rebuilds Type with CType from the stored
    ''' integer. Renumbering the members would change the meaning of saved XML, and an integer
    ''' outside 0 to 3 is cast without error.
    ''' </summary>
    Public Enum ActionType
      CommentAdded = 0
      CommentChanged = 1
      DocumentAdded = 2
      DocumentChanged = 3
    End Enum


    Public Property WebSiteUrl() As String
      Get
        Return _WebSiteUrl
      End Get
      Set(ByVal value As String)
        _WebSiteUrl = value
      End Set
    End Property

    Public Property WebSiteTitle() As String
      Get
        Return _WebSiteTitle
      End Get
      Set(ByVal value As String)
        _WebSiteTitle = value
      End Set
    End Property

    Public Property WebSiteSubscription() As WebSiteSubscription
      Get
        Return _WebSiteSubscription
      End Get
      Set(ByVal value As WebSiteSubscription)
        _WebSiteSubscription = value
      End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Friend, so code outside the assembly must go through Create, which rejects a Nothing
    ''' provider.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Operational"

    '' Optional
    Public Shared Function Create(ByVal provider As Provider) As WebSubscribedAction
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New WebSubscribedAction(provider)
    End Function


    Public Overrides Sub Reload()

    End Sub

    Public Shared Function LoadById(ByVal provider As Provider, ByVal WebSubscribedActionId As Integer) As WebSubscribedAction
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Whatever the provider returns for an unknown id is passed straight back; nothing is
      ' checked here.
      Return provider.WebSubscribedAction.LoadById(WebSubscribedActionId)
    End Function

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of WebSiteSubscription)
      Throw New NotImplementedException("Exception Occured")
    End Function

    Public Shared Function LoadAvailable(ByVal provider As Provider) As GartaNiaObjectList(Of WebSubscribedAction)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Which actions count as available is decided entirely by the provider.
      Return provider.WebSubscribedAction.LoadAvailable()
    End Function


    Public Shared Sub Delete(ByVal provider As Provider, ByVal WebSubscribedActionId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.WebSubscribedAction.Delete(WebSubscribedActionId)
    End Sub

    Public Shared Overloads Function Save(ByVal provider As Provider, ByVal WebSubscribedAction As WebSubscribedAction) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' Returns the provider's result without storing it in the passed object, unlike the instance
      ' Save below.
      Return provider.WebSubscribedAction.Save(WebSubscribedAction)
    End Function

    Public Overloads Sub Save()
      ' Uses the inherited Provider with no Nothing check and overwrites SubscribedActionId with
      ' the id the provider returns.
      SubscribedActionId = Provider.WebSubscribedAction.Save(Me)
    End Sub

    Public Shared Overloads Function Save(ByVal provider As Provider,
                                ByVal webCommentId As Integer,
                                ByVal documentId As Integer,
                                ByVal streamFolderId As Integer,
                                ByVal actionType As ActionType,
                                ByVal webSiteId As Integer) As Integer

      ' Create throws ArgumentNullException for a Nothing provider before any field is set.
      Dim subscribedAction As WebSubscribedAction = WebSubscribedAction.Create(provider)

      subscribedAction.Type = actionType
      subscribedAction.WebCommentId = webCommentId
      subscribedAction.DocumentId = documentId
      subscribedAction.StreamFolderId = streamFolderId
      subscribedAction.WebSiteId = webSiteId

      ' The instance Save writes the returned id into the object, which is why it can be read back
      ' on the next line.
      subscribedAction.Save()

      Return subscribedAction.SubscribedActionId
    End Function


#End Region

#Region "Xml"

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(currentElement, "subscribedActionId", SubscribedActionId)
      SetAttribute(currentElement, "type", Type)
      SetAttribute(currentElement, "webCommentId", WebCommentId)
      SetAttribute(currentElement, "documentId", DocumentId)
      SetAttribute(currentElement, "streamFolderId", StreamFolderId)
      SetAttribute(currentElement, "created", Created)
      SetAttribute(currentElement, "createdBy", CreatedBy)

      Return currentElement

    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As WebSubscribedAction
      ' The element name must be exactly WebSubscribedAction; any other tag throws
      ' ArgumentException before any attribute is read.
      If currentElement.Name <> GetType(WebSubscribedAction).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(WebSubscribedAction).Name, currentElement.Name))

      ' Built with the constructor directly, so a Nothing provider is not rejected on this path as
      ' it is in Create.
      Dim subscribedAction As WebSubscribedAction = New WebSubscribedAction(provider)
      subscribedAction.SubscribedActionId = GetInteger(currentElement, "subscribedActionId")
      subscribedAction.Type = CType(GetInteger(currentElement, "type"), ActionType)
      subscribedAction.WebCommentId = GetInteger(currentElement, "webCommentId")
      subscribedAction.DocumentId = GetInteger(currentElement, "documentId")
      subscribedAction.StreamFolderId = GetInteger(currentElement, "streamFolderId")
      subscribedAction.Created = GetDate(currentElement, "created")
      subscribedAction.CreatedBy = GetInteger(currentElement, "createdBy")


      Return subscribedAction
    End Function


#End Region

  End Class
End Namespace
