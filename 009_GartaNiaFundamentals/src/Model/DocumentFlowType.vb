Option Strict On
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model
    ''' <summary>
    ''' Setup of one document flow: which document types and statuses it applies to, what happens at
    ''' start, during and at completion, which emails go out, and which responses are possible.
    ''' </summary>
    Public Class DocumentFlowType
        Inherits GartaNiaObject

        Public Property DocumentFlowTypeId As Integer

        Public Const NameMaxLength As Integer = 255
        Public Property Name As String

#Region "Apply on document's types and statuses"
        ''' <summary>
        ''' New flow types start with all document types selected. The same applies to statuses
        ''' below.
        ''' </summary>
        Public Property AllTypesSelected As Boolean = True

        Public Property UseOnTypes As GartaNiaObjectList(Of DocumentType)
            Get
                ' Created on first read, so the getter never returns Nothing. If Nothing is
                ' assigned, the next read gives an empty list instead.
                If _UseOnTypes Is Nothing Then
                    _UseOnTypes = New GartaNiaObjectList(Of DocumentType)
                End If
                Return _UseOnTypes
            End Get
            Set(value As GartaNiaObjectList(Of DocumentType))
                _UseOnTypes = value
            End Set
        End Property
        Private _UseOnTypes As GartaNiaObjectList(Of DocumentType)

        Public Property AllStatusesSelected As Boolean = True

        Public Property UseOnStatuses As GartaNiaObjectList(Of DocumentStatus)
            Get
                If _UseOnStatuses Is Nothing Then
                    _UseOnStatuses = New GartaNiaObjectList(Of DocumentStatus)
                End If
                Return _UseOnStatuses
            End Get
            Set(value As GartaNiaObjectList(Of DocumentStatus))
                _UseOnStatuses = value
            End Set
        End Property
        Private _UseOnStatuses As GartaNiaObjectList(Of DocumentStatus)
#End Region

#Region "Actions when flow is started"
        ''' <summary>
        ''' Indicates if the document has to be bumped to next major version (=upgraded) at start.
        ''' </summary>
        Public Property BumpToMajorAtStart As Boolean = False

        ''' <summary>
        ''' Id of the DocumentStatusId which is set when the document gets this (target) status at start. Value is 0 if no status is set.
        ''' </summary>
        Public Property SetDocumentStatusAtStart As Integer = 0

        ''' <summary>
        ''' Id of the workflowId which is started when the document flow is triggered. Value is 0 if no workflow needs to be started
        ''' </summary>
        Public Property StartWorkflowAtStart As Integer = 0

        ''' <summary>
        ''' Indicates if the document has to be checked out when the flow is started.
        ''' </summary>
        Public Property LockDocumentAtStart As Boolean = False
#End Region

#Region "Actions during flow execution"
        ''' <summary>
        ''' Value 0 of the enum is the default, whatever member carries it.
        ''' </summary>
        Public Property TaskProcessing As DocumentFlowTaskProcessing = CType(0, DocumentFlowTaskProcessing)
        Public Property SignMethod As DocumentFlowSignMethod = CType(0, DocumentFlowSignMethod)
#End Region

#Region "Actions when flow is completed"
        ''' <summary>
        ''' Indicates if the document has to be bumped to next major version (=upgraded) when the flow is completed.
        ''' </summary>
        Public Property BumpToMajorAtCompletion As Boolean = False

        ''' <summary>
        ''' Id of the DocumentStatusId which is set when the document gets this (target) status when  the flow is completed. Value is 0 if no status is set.
        ''' </summary>
        Public Property SetDocumentStatusAtCompletion As Integer = 0

        ''' <summary>
        ''' Id of the workflowId which is started when the document flow is completed. Value is 0 if no workflow needs to be started.
        ''' </summary>
        Public Property StartWorkflowAtCompletion As Integer = 0

        ''' <summary>
        ''' Indicates if the document version for which the flow is executed has to be marked as approved when the flow is completed.
        ''' </summary>
        Public Property MarkDocumentVersionAsApproved As Boolean = False
#End Region

#Region "Send email"
        ''' <summary>
        ''' By default an email goes out at completion and to the assignee, but not at each task
        ''' completion.
        ''' </summary>
        Public Property SendEmailAtCompletion As Boolean = True
        Public Property SendEmailToAssignee As Boolean = True
        Public Property SendEmailAtTaskCompletion As Boolean = False
#End Region

#Region "Responses"
        Public ReadOnly Property DocumentFlowResponseList As GartaNiaObjectList(Of DocumentFlowResponseType)
            Get
                ' Loaded once, then cached for the life of this object. A flow type read with id 0
                ' keeps that empty list even after Save gives it an id.
                If _DocumentFlowResponses Is Nothing Then
                    _DocumentFlowResponses = DocumentFlowResponseType.LoadByDocumentFlowTypeId(Provider, DocumentFlowTypeId)
                End If
                Return _DocumentFlowResponses
            End Get
        End Property
        Private _DocumentFlowResponses As GartaNiaObjectList(Of DocumentFlowResponseType)
#End Region

        Public Shared Function Create(provider As Provider) As DocumentFlowType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DocumentFlowType(provider)
        End Function

        ''' <summary>
        ''' Id -1 keeps this "none" entry apart from stored flow types. Delete and CanBeDeleted
        ''' reject it, LoadById returns Nothing for it, and its response list stays empty.
        ''' </summary>
        Public Shared Function CreateDummyDocumentFlowType(provider As Provider) As DocumentFlowType
            Dim dummyFlowType = Create(provider)
            dummyFlowType.DocumentFlowTypeId = -1
            dummyFlowType.Name = GartaNia.Fundamentals.Label.GetLabel("@custom_none")
            Return dummyFlowType
        End Function

        Public Shared Function LoadById(provider As Provider, documentFlowTypeId As Integer) As DocumentFlowType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' Ids of 0 or below give Nothing without a provider call, so callers must handle
            ' Nothing.
            If documentFlowTypeId <= 0 Then
                Return Nothing
            End If

            Return provider.DocumentFlowType.LoadByDocumentFlowTypeId(documentFlowTypeId)
        End Function

        Public Shared Function LoadAll(provider As Provider, loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of DocumentFlowType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.DocumentFlowType.LoadAll(loadOnlyAllowed)
        End Function

        Public Overrides Sub Reload()
            Throw New NotImplementedException()
        End Sub

        Public Shared Function InUse(provider As Provider, documentFlowTypeId As Integer) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.DocumentFlowType.InUse(documentFlowTypeId)
        End Function

        Public Sub Delete()
            ' An unsaved flow type (id 0) throws ArgumentOutOfRangeException here.
            Delete(Provider, DocumentFlowTypeId)
        End Sub

        Public Shared Sub Delete(provider As Provider, documentFlowTypeId As Integer)
            If documentFlowTypeId <= 0 Then Throw New ArgumentOutOfRangeException("DocumentFlowTypeId", "DocumentFlowTypeId must be greater than 0.")
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.DocumentFlowType.Delete(documentFlowTypeId)
        End Sub

        Public Function Save() As Integer
            ' The id returned by the provider replaces the current one, so a new flow type gets
            ' its id here.
            DocumentFlowTypeId = Provider.DocumentFlowType.Save(Me)
            Return DocumentFlowTypeId
        End Function

        Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.DocumentFlowType.CheckName(id, name)
        End Function

        Public Shared Function Copy(provider As Provider, originalDocumentFlowTypeId As Integer, newName As String) As DocumentFlowType
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If originalDocumentFlowTypeId <= 0 Then Throw New ArgumentOutOfRangeException("OriginalDocumentFlowTypeId", "Parameter must be greater than zero")
            ' Only Nothing and "" are rejected. A name of spaces alone passes through to the
            ' provider.
            If String.IsNullOrEmpty(newName) Then Throw New ArgumentOutOfRangeException("NewName", "Parameter mustn't be empty or nothing")

            Return provider.DocumentFlowType.Copy(originalDocumentFlowTypeId, newName)
        End Function

        ''' <summary>
        ''' Turns an email flag into the label shown to users: True gives the "always" label, False
        ''' the "never" label.
        ''' </summary>
        Public Shared Function ConvertBooleanToSend(value As Boolean) As String
            If value Then
                Return GartaNia.Fundamentals.Label.GetLabel("@general_always")
            Else
                Return GartaNia.Fundamentals.Label.GetLabel("@General_Never")
            End If
        End Function

        ''' <summary>
        ''' Returns a boolean indicating whether or not the specified DocumentFlowType can be deleted. 
        ''' This is the case only when it's not referenced by the local Provider or by other Providers connected to the database.
        ''' </summary>
        ''' <param name="provider">The provider linked to the database on which the local provider must be queried.</param>
        ''' <param name="documentFlowTypeId">The Id of the DocumentFlowType to check.</param>
        ''' <returns>A boolean indicating if the specified DocumentFlowType can be deleted.</returns>
        Public Shared Function CanBeDeleted(provider As Provider, documentFlowTypeId As Integer) As Boolean
            ' The id is checked before the provider, so a bad id fails first even when provider is
            ' Nothing.
            If documentFlowTypeId <= 0 Then Throw New ArgumentOutOfRangeException("DocumentFlowTypeId", "DocumentFlowTypeId must be greater than 0.")
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.DocumentFlowType.CanBeDeleted(documentFlowTypeId)
        End Function

#Region "XML"
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        'create a new XmlElement representing the current Object
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' The response list is not written here. Responses are serialized on their own as
            ' DocumentFlowResponseType.
            Dim el As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(el, "documentFlowTypeId", DocumentFlowTypeId)
            SetAttribute(el, "name", Name)
            SetAttribute(el, "allTypesSelected", AllTypesSelected)
            ' The fields are read, not the properties, so a list that was never touched is not
            ' created just to be written out as empty.
            If _UseOnTypes IsNot Nothing Then
                _UseOnTypes.ToXml(el, "useOnTypes")
            End If
            SetAttribute(el, "allStatusesSelected", AllStatusesSelected)
            If _UseOnStatuses IsNot Nothing Then
                _UseOnStatuses.ToXml(el, "useOnStatuses")
            End If
            SetAttribute(el, "bumpToMajorAtStart", BumpToMajorAtStart)
            SetAttribute(el, "setDocumentStatusAtStart", SetDocumentStatusAtStart)
            SetAttribute(el, "startWorkflowAtStart", StartWorkflowAtStart)
            SetAttribute(el, "lockDocumentAtStart", LockDocumentAtStart)
            SetAttribute(el, "taskProcessing", CType(TaskProcessing, Integer))
            SetAttribute(el, "signMethod", CType(SignMethod, Integer))
            SetAttribute(el, "bumpToMajorAtCompletion", BumpToMajorAtCompletion)
            SetAttribute(el, "setDocumentStatusAtCompletion", SetDocumentStatusAtCompletion)
            SetAttribute(el, "startWorkflowAtCompletion", StartWorkflowAtCompletion)
            SetAttribute(el, "markDocumentVersionAsApproved", MarkDocumentVersionAsApproved)
            SetAttribute(el, "sendEmailAtCompletion", SendEmailAtCompletion)
            SetAttribute(el, "sendEmailToAssignee", SendEmailToAssignee)
            SetAttribute(el, "sendEmailAtTaskCompletion", SendEmailAtTaskCompletion)

            Return el
        End Function

        ''' <summary>
        ''' Version 1.0 of the user-friendly format is the same as the plain XML.
        ''' </summary>
        Protected Overrides Function ToUserFriendlyXmlVersion1_0(parentElement As XmlElement) As XmlElement
            Return ToXml(parentElement)
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As DocumentFlowType
            If currentElement.Name <> GetType(DocumentFlowType).Name Then
                Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(DocumentFlowType).Name}. Was {currentElement.Name}.")
            End If

            ' provider is dereferenced for the type and status lists, so Nothing throws
            ' NullReferenceException here.
            Dim flowType As New DocumentFlowType(provider) With {
                .DocumentFlowTypeId = SerializableObject.GetInteger(currentElement, "documentFlowTypeId"),
                .Name = SerializableObject.GetString(currentElement, "name"),
                .AllTypesSelected = SerializableObject.GetBoolean(currentElement, "allTypesSelected"),
                .UseOnTypes = GartaNiaObjectList(Of DocumentType).FromXml(provider.DocumentType, currentElement, "useOnTypes"),
                .AllStatusesSelected = SerializableObject.GetBoolean(currentElement, "allStatusesSelected"),
                .UseOnStatuses = GartaNiaObjectList(Of DocumentStatus).FromXml(provider.DocumentStatus, currentElement, "useOnStatuses"),
                .BumpToMajorAtStart = SerializableObject.GetBoolean(currentElement, "bumpToMajorAtStart"),
                .SetDocumentStatusAtStart = SerializableObject.GetInteger(currentElement, "setDocumentStatusAtStart"),
                .StartWorkflowAtStart = SerializableObject.GetInteger(currentElement, "startWorkflowAtStart"),
                .LockDocumentAtStart = SerializableObject.GetBoolean(currentElement, "lockDocumentAtStart"),
                .TaskProcessing = CType(SerializableObject.GetInteger(currentElement, "taskProcessing"), DocumentFlowTaskProcessing),
                .SignMethod = CType(SerializableObject.GetInteger(currentElement, "signMethod"), DocumentFlowSignMethod),
                .BumpToMajorAtCompletion = SerializableObject.GetBoolean(currentElement, "bumpToMajorAtCompletion"),
                .SetDocumentStatusAtCompletion = SerializableObject.GetInteger(currentElement, "setDocumentStatusAtCompletion"),
                .StartWorkflowAtCompletion = SerializableObject.GetInteger(currentElement, "startWorkflowAtCompletion"),
                .MarkDocumentVersionAsApproved = SerializableObject.GetBoolean(currentElement, "markDocumentVersionAsApproved"),
                .SendEmailAtCompletion = SerializableObject.GetBoolean(currentElement, "sendEmailAtCompletion"),
                .SendEmailToAssignee = SerializableObject.GetBoolean(currentElement, "sendEmailToAssignee"),
                .SendEmailAtTaskCompletion = SerializableObject.GetBoolean(currentElement, "sendEmailAtTaskCompletion")
             }

            Return flowType
        End Function

#End Region

    End Class
End Namespace
