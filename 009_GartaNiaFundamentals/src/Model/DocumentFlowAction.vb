' Holds one action within a document flow: the user it is assigned to, its status, the task it is
' linked to, the response given (text, icon bytes and interpretation), a comment and who completed
' it and when. Every static member except `SaveResponse` first rejects a `Nothing` provider and
' then hands the call to `provider.DocumentFlowAction`. The instance `Save` uses the base object's
' `Provider` instead and writes the returned id back onto the object. The `ResponseIcon` setter
' also rebuilds `ResponseImage`, so the image follows the icon bytes. That includes objects
' rebuilt by `FromXml`, since `ToXml` writes only the icon and never the image.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports System.Drawing

Namespace Model
Public Class DocumentFlowAction
    Inherits GartaNiaObject

#Region "Properties/Fields"
    Private _DocumentFlowActionId As Integer
    Public Property DocumentFlowActionId() As Integer
        Get
            Return _DocumentFlowActionId
        End Get
        Set(ByVal value As Integer)
            _DocumentFlowActionId = value
        End Set
    End Property

    Private _AssignedToUserId As Integer
    Public Property AssignedToUserId() As Integer
        Get
            Return _AssignedToUserId
        End Get
        Set(ByVal value As Integer)
            _AssignedToUserId = value
        End Set
    End Property

    Private _AssignedToUserName As String
    Public Property AssignedToUserName() As String
        Get
            Return _AssignedToUserName
        End Get
        Set(ByVal value As String)
            _AssignedToUserName = value
        End Set
    End Property

    Private _DocumentFlowTypeId As Integer
    Public Property DocumentFlowTypeId() As Integer
        Get
            Return _DocumentFlowTypeId
        End Get
        Set(ByVal value As Integer)
            _DocumentFlowTypeId = value
        End Set
    End Property

    Private _DocumentFlowTypeName As String
    Public Property DocumentFlowTypeName() As String
        Get
            Return _DocumentFlowTypeName
        End Get
        Set(ByVal value As String)
            _DocumentFlowTypeName = value
        End Set
    End Property

    Private _DocumentVersionName As String
    ''' <summary>
    ''' This is not the version document version name, but the version name of the document
    ''' whose document flows the DocumentFlowAction belongs to.
    ''' </summary>
    Public Property DocumentVersionName() As String
        Get
            Return _DocumentVersionName
        End Get
        Set(ByVal value As String)
            _DocumentVersionName = value
        End Set
    End Property

    Private _DocumentFlowId As Integer
    Public Property DocumentFlowId() As Integer
        Get
            Return _DocumentFlowId
        End Get
        Set(ByVal value As Integer)
            _DocumentFlowId = value
        End Set
    End Property

    Private _DocumentId As Integer
    Public Property DocumentId() As Integer
        Get
            Return _DocumentId
        End Get
        Set(ByVal value As Integer)
            _DocumentId = value
        End Set
    End Property

    Private _DocumentVersionId As Integer
    Public Property DocumentVersionId() As Integer
        Get
            Return _DocumentVersionId
        End Get
        Set(ByVal value As Integer)
            _DocumentVersionId = value
        End Set
    End Property

    ''' <summary>
    ''' New instances start as `Active`. `FromXml` then overwrites this with the stored integer.
    ''' </summary>
    Private _Status As DocumentFlowActionStatus = Enums.DocumentFlowActionStatus.Active
    Public Property Status() As Enums.DocumentFlowActionStatus
        Get
            Return _Status
        End Get
        Set(ByVal value As Enums.DocumentFlowActionStatus)
            _Status = value
        End Set
    End Property

    Private _TaskId As Integer
    Public Property TaskId() As Integer
        Get
            Return _TaskId
        End Get
        Set(ByVal value As Integer)
            _TaskId = value
        End Set
    End Property

    Private _SendEmailToActor As Boolean
    Public Property SendEmailToActor() As Boolean
        Get
            Return _SendEmailToActor
        End Get
        Set(ByVal value As Boolean)
            _SendEmailToActor = value
        End Set
    End Property

    Private _ResponseText As String
    Public Property ResponseText() As String
        Get
            Return _ResponseText
        End Get
        Set(ByVal value As String)
            _ResponseText = value
        End Set
    End Property

    ''' <summary>
    ''' Raw icon bytes are the form that gets saved. `ToXml` writes them as Base64, and the setter
    ''' derives `ResponseImage` from them.
    ''' </summary>
    Private _ResponseIcon As Byte()
    Public Property ResponseIcon() As Byte()
        Get
            Return _ResponseIcon
        End Get
        Set(ByVal value As Byte())
            _ResponseIcon = value

            ' Assigning the icon replaces any image set earlier. To keep a custom image, set
            ' `ResponseImage` after `ResponseIcon`, not before.
            ResponseImage = Icon.Icon.ConvertByteArrayToImage(value)
        End Set
    End Property

    ''' <summary>
    ''' This is a derived display copy of `ResponseIcon` and is not written by `ToXml`. After
    ''' deserialization it exists only because `FromXml` assigns `ResponseIcon` through its
    ''' property.
    ''' </summary>
    Private _ResponseImage As Image
    Public Property ResponseImage() As Image
        Get
            Return _ResponseImage
        End Get
        Set(ByVal value As Image)
            _ResponseImage = value
        End Set
    End Property

    ''' <summary>
    ''' Stays `Undefined` until a response interpretation is assigned, either directly or from XML.
    ''' </summary>
    Private _ResponseInterpretation As Enums.DocumentFlowResponseType = Enums.DocumentFlowResponseType.Undefined
    Public Property ResponseInterpretation() As Enums.DocumentFlowResponseType
        Get
            Return _ResponseInterpretation
        End Get
        Set(ByVal value As Enums.DocumentFlowResponseType)
            _ResponseInterpretation = value
        End Set
    End Property

    ''' <summary>
    ''' The `Comment` setter stores any value as given, so this 255-character limit has to be
    ''' applied by whoever fills in the comment.
    ''' </summary>
    Public Const CONST_MAX_COMMENT_LENGTH = 255
    Private _Comment As String
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property

    ''' <summary>
    ''' `Date` is a value type, so an action that was never completed carries the default date
    ''' rather than `Nothing`. `ToXml` writes that default too.
    ''' </summary>
    Private _CompletedDate As Date
    Public Property CompletedDate() As Date
        Get
            Return _CompletedDate
        End Get
        Set(ByVal value As Date)
            _CompletedDate = value
        End Set
    End Property

    Private _CompletedByUserId As Integer
    Public Property CompletedByUserId() As Integer
        Get
            Return _CompletedByUserId
        End Get
        Set(ByVal value As Integer)
            _CompletedByUserId = value
        End Set
    End Property

    Private _CompletedByUserName As String
    Public Property CompletedByUserName() As String
        Get
            Return _CompletedByUserName
        End Get
        Set(ByVal value As String)
            _CompletedByUserName = value
        End Set
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' The constructor is `Friend`, so code outside this assembly obtains new instances through
    ''' this factory, which rejects a `Nothing` provider up front.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As DocumentFlowAction
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New DocumentFlowAction(provider)
    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns the id from the provider but leaves `documentFlowAction.DocumentFlowActionId` as it
    ''' was. Use the instance `Save` if the object itself must carry the new id.
    ''' </summary>
    Public Shared Function Save(provider As Provider, documentFlowAction As DocumentFlowAction) As Integer
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.Save(documentFlowAction)
    End Function

    ''' <summary>
    ''' Stores the id returned by the provider on this object before returning it. Later calls on
    ''' this instance therefore refer to the saved record.
    ''' </summary>
    Public Function Save() As Integer
        DocumentFlowActionId = Provider.DocumentFlowAction.Save(Me)
        Return DocumentFlowActionId
    End Function

    ''' <summary>
    ''' The response is addressed by `documentFlowId`, not by an action id. The text, icon,
    ''' interpretation, comment and sign method pass unchanged to the provider, whose Boolean result
    ''' is returned as-is.
    ''' </summary>
    Public Shared Function SaveResponse(provider As Provider,
                                        documentFlowId As Integer,
                                        responseText As String,
                                        responseIcon As Byte(),
                                        responseInterpretation As Enums.DocumentFlowResponseType,
                                        comment As String,
                                        signMethod As DocumentFlowSignMethod) As Boolean
        Return provider.DocumentFlowAction.SaveResponse(documentFlowId, responseText, responseIcon, responseInterpretation, comment, signMethod)
    End Function

    ''' <summary>
    ''' Forwards the flow id, document id and new version id to the provider. No loaded
    ''' `DocumentFlowAction` instance has its `DocumentVersionId` changed by this call.
    ''' </summary>
    Public Shared Sub SaveBumpedDocumentVersionId(provider As Provider, documentFlowId As Integer, documentId As Integer, bumpedDocumentVersionId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.DocumentFlowAction.SaveBumpedDocumentVersionId(documentFlowId, documentId, bumpedDocumentVersionId)
    End Sub

    ''' <summary>
    ''' Looks up the action for one user within one flow. What comes back when no such action exists
    ''' is decided by the provider.
    ''' </summary>
    Public Shared Function LoadByDocumentFlowIdUserId(provider As Provider, documentFlowId As Integer, userId As Integer) As DocumentFlowAction
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.LoadByDocumentFlowIdUserId(documentFlowId, userId)
    End Function

    ''' <param name="recordsForMainDocumentOnly">If true, records only for the main document will be loaded, not for other documents, from which records can be turned.
    ''' Works only for OnDocument flows.
    ''' </param>
    Public Shared Function LoadByDocumentFlowId(provider As Provider, documentFlowId As Integer, recordsForMainDocumentOnly As Boolean) As GartaNiaObjectList(Of DocumentFlowAction)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.LoadByDocumentFlowId(documentFlowId, recordsForMainDocumentOnly)
    End Function

    ''' <summary>
    ''' `filterByCurrentUserId` is forwarded unchanged. Only the provider knows who the current user
    ''' is and applies the filter.
    ''' </summary>
    Public Shared Function LoadActivesListByDocumentId(provider As Provider, documentId As Integer, filterByCurrentUserId As Boolean) As GartaNiaObjectList(Of DocumentFlowAction)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.LoadActivesListByDocumentId(documentId, filterByCurrentUserId)
    End Function

    ''' <summary>
    ''' Returns the provider's list of active actions for the given document version.
    ''' </summary>
    Public Shared Function LoadActivesListByDocumentVersionId(provider As Provider, documentVersionId As Integer) As GartaNiaObjectList(Of DocumentFlowAction)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.LoadActivesListByDocumentVersionId(documentVersionId)
    End Function

    ''' <summary>
    ''' `biggerThanDocumentFlowActionId` is passed through unchanged to the provider, which performs
    ''' the actual selection.
    ''' </summary>
    Public Shared Function LoadActiveByDocumentFlowId(provider As Provider, documentFlowId As Integer, biggerThanDocumentFlowActionId As Integer) As DocumentFlowAction
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.LoadActiveByDocumentFlowId(documentFlowId, biggerThanDocumentFlowActionId)
    End Function

    ''' <summary>
    ''' Returns the provider's answer for whether the given flow still has an active action.
    ''' </summary>
    Public Shared Function IsActiveExist(provider As Provider, documentFlowId As Integer) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.DocumentFlowAction.IsActiveExist(documentFlowId)
    End Function

    ''' <summary>
    ''' Updates stored actions for the given flow and user. Instances already loaded keep their old
    ''' `TaskId` until they are loaded again.
    ''' </summary>
    Public Shared Sub SetTaskIdForActions(provider As Provider, documentFlowId As Integer, userId As Integer, taskId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.DocumentFlowAction.SetTaskIdForActions(documentFlowId, userId, taskId)
    End Sub

    ''' <summary>
    ''' Works on the stored action by id only. An instance already in memory keeps its current
    ''' `Status` value.
    ''' </summary>
    Public Shared Sub Withdraw(provider As Provider, documentFlowActionId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.DocumentFlowAction.Withdraw(documentFlowActionId)
    End Sub

    ''' <summary>
    ''' Asks the provider to send the notification again for the given action id. Nothing on any
    ''' loaded instance changes.
    ''' </summary>
    Public Shared Sub ResendEmailNotification(provider As Provider, documentFlowActionId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        provider.DocumentFlowAction.ResendEmailNotification(documentFlowActionId)
    End Sub

    ''' <summary>
    ''' Relies on the base `Clone` returning an object whose runtime type is `DocumentFlowAction`.
    ''' If it returned a plain base object, `DirectCast` would throw `InvalidCastException`.
    ''' </summary>
    Public Function Clone() As DocumentFlowAction
        Return DirectCast(MyBase.Clone(), DocumentFlowAction)
    End Function
#End Region

#Region "Construction/Destruction"
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
#End Region

#Region "Serialization"
    ''' <summary>
    ''' Starts from the element created by the base class and adds every property as an attribute.
    ''' Enums are written as their integer values, the icon as Base64, and `ResponseImage` is
    ''' skipped because it is rebuilt from the icon.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "documentFlowActionId", DocumentFlowActionId)
        SetAttribute(currentElement, "assignedToUserId", AssignedToUserId)
        SetAttribute(currentElement, "assignedToUserName", AssignedToUserName)
        SetAttribute(currentElement, "documentFlowTypeId", DocumentFlowTypeId)
        SetAttribute(currentElement, "documentFlowTypeName", DocumentFlowTypeName)
        SetAttribute(currentElement, "documentVersionName", DocumentVersionName)
        SetAttribute(currentElement, "documentFlowId", DocumentFlowId)
        SetAttribute(currentElement, "documentId", DocumentId)
        SetAttribute(currentElement, "documentVersionId", DocumentVersionId)
        SetAttribute(currentElement, "status", CInt(Status))
        SetAttribute(currentElement, "taskId", TaskId)
        SetAttribute(currentElement, "responseText", ResponseText)

        ' When there is no icon the attribute is left out, so `FromXml` finds no attribute and
        ' `ResponseIcon` and `ResponseImage` stay `Nothing`.
        If ResponseIcon IsNot Nothing Then
            SetAttribute(currentElement, "responseIcon", System.Convert.ToBase64String(ResponseIcon))
        End If

        SetAttribute(currentElement, "responseInterpretation", CInt(ResponseInterpretation))
        SetAttribute(currentElement, "comment", Comment)
        SetAttribute(currentElement, "completedDate", CompletedDate)
        SetAttribute(currentElement, "completedByUserId", CompletedByUserId)
        SetAttribute(currentElement, "completedByUserName", CompletedByUserName)
        SetAttribute(currentElement, "sendEmailToActor", SendEmailToActor)

        Return currentElement
    End Function

    ''' <summary>
    ''' The element name must equal the class name exactly. A mismatched tag raises
    ''' `ArgumentException`, and a `Nothing` element fails at the `.Name` access. The provider is
    ''' not checked here and is simply handed to the new object.
    ''' </summary>
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentFlowAction
        If currentElement.Name <> GetType(DocumentFlowAction).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", (GetType(DocumentFlowAction).Name), currentElement.Name))
        End If

        Dim result As New DocumentFlowAction(provider)

        result.DocumentFlowActionId = SerializableObject.GetInteger(currentElement, "documentFlowActionId")
        result.AssignedToUserId = SerializableObject.GetInteger(currentElement, "assignedToUserId")
        result.AssignedToUserName = SerializableObject.GetString(currentElement, "assignedToUserName")
        result.DocumentFlowTypeId = SerializableObject.GetInteger(currentElement, "documentFlowTypeId")
        result.DocumentFlowTypeName = SerializableObject.GetString(currentElement, "documentFlowTypeName")
        result.DocumentVersionName = SerializableObject.GetString(currentElement, "documentVersionName")
        result.DocumentFlowId = SerializableObject.GetInteger(currentElement, "documentFlowId")
        result.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
        result.DocumentVersionId = SerializableObject.GetInteger(currentElement, "documentVersionId")
        ' `CType` to an enum does not validate the range, so an integer with no matching member is
        ' kept as an unnamed enum value instead of causing an error.
        result.Status = CType(SerializableObject.GetInteger(currentElement, "status"), DocumentFlowActionStatus)
        result.TaskId = SerializableObject.GetInteger(currentElement, "taskId")
        result.ResponseText = SerializableObject.GetString(currentElement, "responseText")

        ' Assigning through the property rather than the field lets the setter rebuild
        ' `ResponseImage` from the decoded bytes.
        If currentElement.HasAttribute("responseIcon") Then
            result.ResponseIcon = System.Convert.FromBase64String(SerializableObject.GetString(currentElement, "responseIcon"))
        End If

        result.ResponseInterpretation = CType(SerializableObject.GetInteger(currentElement, "responseInterpretation"), Enums.DocumentFlowResponseType)
        result.Comment = SerializableObject.GetString(currentElement, "comment")
        result.CompletedDate = SerializableObject.GetDate(currentElement, "completedDate")
        result.CompletedByUserId = SerializableObject.GetInteger(currentElement, "completedByUserId")
        result.CompletedByUserName = SerializableObject.GetString(currentElement, "completedByUserName")

        ' Older XML may lack this attribute. In that case `SendEmailToActor` keeps its Boolean
        ' default of `False`.
        If currentElement.HasAttribute("sendEmailToActor") Then
            result.SendEmailToActor = SerializableObject.GetBoolean(currentElement, "sendEmailToActor")
        End If

        Return result
    End Function
#End Region

End Class
End Namespace
