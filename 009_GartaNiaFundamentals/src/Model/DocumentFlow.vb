' Represents one flow run on a document: its ids, status, start data and reference fields, plus
' its list of actions. Related objects are loaded lazily through the shared Provider: the
' document, the flow type and its response types. Display summaries are built from the action list
' matched against the flow type's responses. These summaries are cached until the action list is
' replaced. Loading, saving, deleting, cancelling and approval marking are all handed to
' provider.DocumentFlow. ToXml and FromXml write and read the same attribute names so an instance
' can be rebuilt from XML.
Imports System.Text
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model
Public Class DocumentFlow
    Inherits GartaNiaObject

#Region "Constructor and destructor"

    ''' <summary>
    ''' The constructor is Friend, so code outside the assembly gets instances through Create,
    ''' FromXml or the provider loaders. A new flow starts Active with empty reference strings
    ''' rather than Nothing.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
        Status = Enums.DocumentFlowStatus.Active
        ReferenceTitle = String.Empty
        ReferenceNumber = String.Empty
    End Sub

#End Region      'Constructor and destructor

#Region "Properties"

    Public Property DocumentFlowId As Integer
    Public Property DocumentFlowTypeId As Integer
    Public Property DocumentId As Integer

    Public Const CommentMaxLength As Integer = 1000
    Public Property Comment As String
    Public Property DueDate As DateTime
    Public Property Status As Enums.DocumentFlowStatus
    Public Property StartedByUserId As Integer
    Public Property StartedByUserName As String
    Public Property Started As DateTime
    ''' <summary>
    ''' Started holds UTC. This wrapper converts to local time on read and back to UTC on write, so
    ''' callers working in local time never touch the stored value directly.
    ''' </summary>
    Public Property Started_LocalTime As DateTime
        Get
            Return Started.ToLocalTime()
        End Get
        Set(value As DateTime)
            Started = value.ToUniversalTime()
        End Set
    End Property

    Private _Document As Model.Document
    ''' <summary>
    ''' Lazily loads the document once DocumentId is positive and caches it. An unset id (0) returns
    ''' Nothing without calling the provider. If the load returns Nothing, the load is tried again
    ''' on the next access.
    ''' </summary>
    Public ReadOnly Property Document As Model.Document
        Get
            If _Document Is Nothing AndAlso DocumentId > 0 Then
                _Document = Model.Document.LoadById(Provider, DocumentId, False, False, False, False, False, False, False)
            End If
            Return _Document
        End Get
    End Property

    ''' <summary>
    ''' The document the flow runs on, as the provider hands it over while loading; with
    ''' loadIfNotLoaded a missing one is loaded as Document loads it.
    ''' </summary>
    Public Property DocumentAttachment(ByVal loadIfNotLoaded As Boolean) As Model.Document
        Get
            If loadIfNotLoaded Then Return Document
            Return _Document
        End Get
        Set(value As Model.Document)
            ' Fills the same cache that Document reads, so a later Document access returns this
            ' instance instead of loading again.
            _Document = value
        End Set
    End Property

    Private _DocumentFlowType As Model.DocumentFlowType
    ''' <summary>
    ''' Lazily loads and caches the flow type by DocumentFlowTypeId; a non-positive id yields
    ''' Nothing. GetResponseData depends on this property for response images and texts.
    ''' </summary>
    Public ReadOnly Property DocumentFlowType As Model.DocumentFlowType
        Get
            If _DocumentFlowType Is Nothing AndAlso DocumentFlowTypeId > 0 Then
                _DocumentFlowType = Model.DocumentFlowType.LoadById(Provider, DocumentFlowTypeId)
            End If
            Return _DocumentFlowType
        End Get
    End Property

    Public Property ReferenceTitle As String
    Public Property ReferenceNumber As String
    Public Property ReferenceImage As Enums.Images
    Public Property ReferenceDocumentIsGrayed As Boolean
    Public Property ReferenceLink As String
    Public Property ReferenceLinkType As GartaNia.Fundamentals.Enums.LinkType
    ''' <summary>
    ''' Reads the backing field of the auto property ReferenceLink, so it is True for any non-empty
    ''' link.
    ''' </summary>
    Public ReadOnly Property IsReferenceLinked As Boolean
        Get
            Return Not String.IsNullOrEmpty(_ReferenceLink)
        End Get
    End Property
    Private _ReferenceDocument As GartaNia.Fundamentals.Model.Document
    ''' <summary>
    ''' Loads by the same DocumentId as Document but caches in its own field. Without
    ''' loadIfNotLoaded it only returns what is already cached or was set, and may be Nothing.
    ''' </summary>
    Public Property ReferenceDocument(loadIfNotLoaded As Boolean) As GartaNia.Fundamentals.Model.Document
        Get
            If _ReferenceDocument Is Nothing AndAlso DocumentId > 0 Then
                If loadIfNotLoaded Then
                    If TypeOf Provider Is GartaNia.Fundamentals.Model.Providers.WebService.Provider Then
                        'In many threads
                        Dim newProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider = DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider).Clone()
                        ' The cloned provider serves only this one load. Finally disposes it even
                        ' when LoadById throws, and the shared Provider is never used for this
                        ' call.
                        Try
                            _ReferenceDocument = Model.Document.LoadById(newProvider, DocumentId, False, False, False, False, False, False, False)
                        Finally
                            If newProvider IsNot Nothing Then
                                newProvider.Dispose()
                            End If
                        End Try
                        newProvider = Nothing
                    Else
                        _ReferenceDocument = Model.Document.LoadById(Provider, DocumentId, False, False, False, False, False, False, False)
                    End If
                End If
            End If
            Return _ReferenceDocument
        End Get
        Set(value As GartaNia.Fundamentals.Model.Document)
            _ReferenceDocument = value
        End Set
    End Property

    ''' <summary>
    ''' New flows default to the DocumentFlow notification type; FromXml overwrites it with the
    ''' stored value.
    ''' </summary>
    Public Property TypeNotification As Enums.DocumentFlowTypeNotification = Enums.DocumentFlowTypeNotification.DocumentFlow

    Private _DocumentFlowActionList As GartaNiaObjectList(Of DocumentFlowAction)
    ''' <summary>
    ''' The getter never returns Nothing: it creates an empty list on first access. Replacing the
    ''' list clears all three cached display values, so they are rebuilt from the new actions on
    ''' their next read.
    ''' </summary>
    Public Property DocumentFlowActionList As GartaNiaObjectList(Of DocumentFlowAction)
        Get
            If _DocumentFlowActionList Is Nothing Then
                _DocumentFlowActionList = New GartaNiaObjectList(Of DocumentFlowAction)()
            End If
            Return _DocumentFlowActionList
        End Get
        Set(value As GartaNiaObjectList(Of DocumentFlowAction))
            _DocumentFlowActionList = value
            _DisplayStatus = Nothing
            _DisplayStatusForEmail = Nothing
            _DisplayStatusCountList = Nothing
        End Set
    End Property

    Private _DocumentFlowResponseType As GartaNiaObjectList(Of DocumentFlowResponseType)
    ''' <summary>
    ''' Response types are loaded once by DocumentFlowTypeId. If the provider returns Nothing, every
    ''' access retries the load, and DisplayStatusCountList returns an empty string.
    ''' </summary>
    Public ReadOnly Property DocumentFlowResponseType As GartaNiaObjectList(Of DocumentFlowResponseType)
        Get
            If _DocumentFlowResponseType Is Nothing Then
                _DocumentFlowResponseType = Model.DocumentFlowResponseType.LoadByDocumentFlowTypeId(Provider, DocumentFlowTypeId)
            End If
            Return _DocumentFlowResponseType
        End Get
    End Property

    Public _DisplayStatusCountList As String
    ''' <summary>
    ''' Builds one "text: count" line per response type, in list order, counting actions whose
    ''' ResponseText equals the type's text. For example, types Approve and Reject with actions
    ''' [Approve, Approve, Reject] give "Approve: 2" and "Reject: 1", joined by a newline.
    ''' </summary>
    Public ReadOnly Property DisplayStatusCountList As String
        Get
            If DocumentFlowResponseType Is Nothing Then Return "" 'For DocumentFlows stored before

            ' The cache counts as empty when it is Nothing or "". With no response types it stays
            ' empty and is rebuilt on every read.
            If String.IsNullOrEmpty(_DisplayStatusCountList) Then
                'display count as text responses from first ResponseType -> Last
                For Each dfrt As DocumentFlowResponseType In DocumentFlowResponseType
                    If Not dfrt Is Nothing Then
                        Dim count As Integer = 0
                        Dim acitons = From n In DocumentFlowActionList Where n.ResponseText = dfrt.Text
                        If Not acitons Is Nothing Then
                            count = acitons.Count()
                        End If

                        _DisplayStatusCountList += dfrt.Text + ": " + count.ToString() + vbNewLine
                    End If
                Next
            End If

            'Remove last empty line if exists.
            If String.IsNullOrEmpty(_DisplayStatusCountList) Then
                Return _DisplayStatusCountList
            Else
                ' TrimEnd drops the trailing carriage return and line feed characters left by the
                ' last appended line.
                Return _DisplayStatusCountList.TrimEnd(vbNewLine.ToCharArray())
            End If

        End Get
    End Property

    Private _DisplayStatus As GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)

    ''' <summary>
    ''' Built only on first read and only for Active, Completed or Cancelled; any other status
    ''' leaves it Nothing and it is re-evaluated on each read. FromXml or the setter can supply a
    ''' ready list, which is then returned as is.
    ''' </summary>
    Public Property DisplayStatus As GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)
        Get
            If _DisplayStatus Is Nothing Then
                Select Case Status
                    Case Enums.DocumentFlowStatus.Active
                        Dim count As Integer = 0
                        Dim image As Drawing.Image = Nothing
                        Dim text As String = ""
                        ' With countStopResponse False only plain Approved or Rejected actions are
                        ' counted. The label shows count over all actions: 2 approved out of 3
                        ' actions gives "text (2/3)".
                        If GetResponseData(Enums.DocumentFlowResponseType.Approved, count, image, text, False) = True Then
                            Dim n As String = String.Format("{0} ({1}/{2})", text, count.ToString(), DocumentFlowActionList.Count().ToString())
                            If _DisplayStatus Is Nothing Then
                                _DisplayStatus = New GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)()
                            End If
                            _DisplayStatus.Add(New DocumentFlowDisplayStatusItem(image, n))
                        End If

                        ' Both GetResponseData calls fail or succeed together, since they test the
                        ' same flow type. So when this branch runs, the list was already created
                        ' in the Approved branch above.
                        If GetResponseData(Enums.DocumentFlowResponseType.Rejected, count, image, text, False) = True Then
                            Dim n As String = String.Format("{0} ({1}/{2})", text, count.ToString(), DocumentFlowActionList.Count().ToString())
                            _DisplayStatus.Add(New DocumentFlowDisplayStatusItem(image, n))
                        End If

                    Case Enums.DocumentFlowStatus.Completed
                        ' Here StopApproved counts as approved too. For example, 1 Approved plus 1
                        ' StopApproved out of 3 actions gives "done-label (2/3)".
                        Dim count As Integer = (From action In DocumentFlowActionList Where action.ResponseInterpretation = Enums.DocumentFlowResponseType.Approved OrElse action.ResponseInterpretation = Enums.DocumentFlowResponseType.StopApproved).Count()
                        Dim n As String = String.Format("{0} ({1}/{2})", Label.GetLabel("@general_done", Provider), count.ToString(), DocumentFlowActionList.Count().ToString())

                        _DisplayStatus = New GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)()
                        _DisplayStatus.Add(New DocumentFlowDisplayStatusItem(My.Resources.Revision_Accept_16x16, n))

                    Case Enums.DocumentFlowStatus.Cancelled
                        _DisplayStatus = New GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)()
                        _DisplayStatus.Add(New DocumentFlowDisplayStatusItem(My.Resources.Revision_Reject_16x16, Label.GetLabel("@DocumentFlow_Cancelled", Provider)))
                End Select
            End If
            Return _DisplayStatus
        End Get
        Set(value As GartaNiaObjectList(Of DocumentFlowDisplayStatusItem))
            _DisplayStatus = value
        End Set
    End Property

    Private _DisplayStatusForEmail As GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)

    ''' <summary>
    ''' Same two lines as the Active case of DisplayStatus, but built with countStopResponse True,
    ''' so StopApproved and StopRejected actions are included in the counts. It is computed
    ''' regardless of Status.
    ''' </summary>
    Public ReadOnly Property DisplayStatusForEmail As GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)
        Get
            If _DisplayStatusForEmail Is Nothing Then
                Dim count As Integer = 0
                Dim image As Drawing.Image = Nothing
                Dim text As String = ""
                If GetResponseData(Enums.DocumentFlowResponseType.Approved, count, image, text, True) = True Then
                    Dim n As String = String.Format("{0} ({1}/{2})", text, count.ToString(), DocumentFlowActionList.Count().ToString())
                    If _DisplayStatusForEmail Is Nothing Then
                        _DisplayStatusForEmail = New GartaNiaObjectList(Of DocumentFlowDisplayStatusItem)()
                    End If
                    _DisplayStatusForEmail.Add(New DocumentFlowDisplayStatusItem(image, n))
                End If

                If GetResponseData(Enums.DocumentFlowResponseType.Rejected, count, image, text, True) = True Then
                    Dim n As String = String.Format("{0} ({1}/{2})", text, count.ToString(), DocumentFlowActionList.Count().ToString())
                    _DisplayStatusForEmail.Add(New DocumentFlowDisplayStatusItem(image, n))
                End If
            End If
            Return _DisplayStatusForEmail
        End Get
    End Property

    ''' <summary>
    ''' Fills count, image and text for one response kind and returns False only when the flow type
    ''' or its response list is missing. Resetting the ByRef outputs first keeps values from an
    ''' earlier call out of the result when the caller reuses the same variables.
    ''' </summary>
    Private Function GetResponseData(responseType As Enums.DocumentFlowResponseType, ByRef count As Integer, ByRef image As Drawing.Image, ByRef text As String, countStopResponse As Boolean) As Boolean
        count = 0
        image = Nothing
        text = ""

        If DocumentFlowType Is Nothing OrElse DocumentFlowType.DocumentFlowResponseList Is Nothing Then Return False 'For DocumentFlows stored before

        Dim responseType2 As Enums.DocumentFlowResponseType = responseType
        ' For Approved or Rejected, the count also takes the matching Stop variant. For other
        ' kinds responseType2 stays equal to responseType, so only one interpretation is counted.
        If countStopResponse = True Then
            Select Case responseType
                Case Enums.DocumentFlowResponseType.Approved
                    responseType2 = Enums.DocumentFlowResponseType.StopApproved
                Case Enums.DocumentFlowResponseType.Rejected
                    responseType2 = Enums.DocumentFlowResponseType.StopRejected
            End Select
        End If

        count = (From n In DocumentFlowActionList Where n.ResponseInterpretation = responseType OrElse n.ResponseInterpretation = responseType2).Count()

        ' Image and text come from the first response of the flow type with this interpretation.
        ' With no match they stay Nothing and "", yet the function still returns True with its
        ' count.
        Dim dfrt = (From n In DocumentFlowType.DocumentFlowResponseList Where n.Interpretation = responseType).FirstOrDefault()
        If Not dfrt Is Nothing Then
            image = dfrt.Image
            text = dfrt.Text
        End If

        Return True
    End Function

#End Region      'Properties

    ''' <summary>
    ''' Only Active counts as active. Every other status, including Cancelled, falls into the
    ''' completed folders, which are split by whether userId started the flow.
    ''' </summary>
    Public ReadOnly Property DocumentFlowFolderType(userId As Integer) As Notification.DocumentFlowFolder.FolderTypes
        Get
            If Status = Enums.DocumentFlowStatus.Active Then
                If StartedByUserId = userId Then Return Notification.DocumentFlowFolder.FolderTypes.ActiveStartedByMe

                Return Notification.DocumentFlowFolder.FolderTypes.Active
            Else
                If StartedByUserId = userId Then Return Notification.DocumentFlowFolder.FolderTypes.CompletedStartedByMe

                Return Notification.DocumentFlowFolder.FolderTypes.Completed
            End If
        End Get
    End Property

#Region "Create"

    Public Shared Function Create(provider As Provider) As DocumentFlow
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return New DocumentFlow(provider)
    End Function

#End Region      'Create

#Region "Load"

    Public Shared Function LoadAll(provider As Provider, filterType As DocumentFlow.FilterType, userId As Integer) As GartaNiaObjectList(Of DocumentFlow)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentFlow.LoadAll(filterType, userId)
    End Function

    Public Shared Function LoadById(provider As Provider, documentFlowId As Integer) As DocumentFlow
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        ' Ids of zero or below return Nothing without calling the provider.
        If documentFlowId <= 0 Then Return Nothing

        Return provider.DocumentFlow.LoadById(documentFlowId)
    End Function

    Public Shared Function LoadByNotificationId(provider As Provider, notificationId As Integer) As DocumentFlow
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        If notificationId <= 0 Then Return Nothing

        Return provider.DocumentFlow.LoadByNotificationId(notificationId)
    End Function


    Public Shared Function IsRunningOnDocumentOrAttachment(provider As Provider, documentId As Integer) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentFlow.IsRunningOnDocumentOrAttachment(documentId)
    End Function

#End Region      'Load

#Region "Delete"

    Public Sub Delete()
        ' Uses the stored DocumentFlowId, so an unsaved flow (id 0) makes the shared overload
        ' throw ArgumentOutOfRangeException.
        Delete(Provider, DocumentFlowId)
    End Sub

    Public Shared Sub Delete(provider As Provider, documentFlowId As Integer)
        ' The id is checked before the provider, so a bad id is reported even when provider is
        ' also Nothing.
        If documentFlowId <= 0 Then Throw New ArgumentOutOfRangeException("documentFlowId", "documentFlowId must be greater than 0.")
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.DocumentFlow.Delete(documentFlowId)
    End Sub

#End Region      'Delete

#Region "Save"

    Public Function Save() As Integer
        ' The provider's return value replaces DocumentFlowId, so a newly saved flow receives its
        ' id here and later Delete or Cancel calls on this instance use it.
        DocumentFlowId = Provider.DocumentFlow.Save(Me)
        Return DocumentFlowId
    End Function

#End Region      'Save

#Region "Enums"
    ''' <summary>
    ''' Each value is a distinct bit (1, 2, 4 ... 256), so values can be OR-ed into one integer
    ''' without overlapping.
    ''' </summary>
    Enum FilterType
        All = 1
        Completed = 2
        Uncompleted = 4
        Overdue = 8
        SevenDays = 16
        GartaniaItem = 32
        AssignedToMe = 64
        AssignedByMe = 128
        Unassigned = 256
    End Enum
#End Region      'Enums

    Public Shared Sub MarkDocumentVersionsAsApproved(provider As Provider, documentFlowId As Integer)
        ' Same validation order as Delete: the id first, then the provider.
        If documentFlowId <= 0 Then Throw New ArgumentOutOfRangeException("documentFlowId", "documentFlowId must be greater than 0.")
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        provider.DocumentFlow.MarkDocumentVersionsAsApproved(documentFlowId)
    End Sub

    Public Shared Function LoadUnsendedNotificationList(ByVal provider As Provider) As GartaNiaObjectList(Of DocumentFlow)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentFlow.LoadUnsendedNotificationList()
    End Function


    Public Function Cancel() As Boolean
        ' Unlike the shared overload, this uses the instance's Provider without a null check and
        ' passes DocumentFlowId even if it is still 0.
        Return Provider.DocumentFlow.Cancel(DocumentFlowId)
    End Function

    Public Shared Function Cancel(provider As Provider, documentFlowId As Integer) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.DocumentFlow.Cancel(documentFlowId)
    End Function

    Public Function GetInfoForLogException() As String
        Dim sb As New StringBuilder()
        ' The header line reports DocumentFlowId under the label NotificationId, followed by one
        ' indented line per non-null action.
        sb.AppendLine(String.Format("NotificationId: {0}, TypeNotification: {1}, Status: {2}, StartedByUserId: {3}", DocumentFlowId.ToString(), TypeNotification.ToString(), Status, StartedByUserId))
        ' Reading DocumentFlowActionList here creates an empty list if none existed, so the
        ' Nothing test never fails and an empty flow yields just the header.
        If Not DocumentFlowActionList Is Nothing AndAlso DocumentFlowActionList.Count > 0 Then
            For Each n In DocumentFlowActionList
                If Not n Is Nothing Then
                    sb.AppendLine(String.Format("   DocumentFlowActionId: {0}, Status: {1}, AssignedToUserName: {2}", n.DocumentFlowActionId.ToString(), n.Status, n.AssignedToUserName))
                End If
            Next
        End If
        Return sb.ToString()
    End Function

#Region "XML"
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "documentFlowId", DocumentFlowId)
        SetAttribute(currentElement, "documentFlowTypeId", DocumentFlowTypeId)
        SetAttribute(currentElement, "documentId", DocumentId)
        SetAttribute(currentElement, "comment", Comment)
        SetAttribute(currentElement, "dueDate", DueDate)
        ' Enums are written as integers, and FromXml reads them back with GetInteger and assigns
        ' them to the enum properties.
        SetAttribute(currentElement, "status", CInt(Status))
        SetAttribute(currentElement, "startedByUserId", StartedByUserId)
        SetAttribute(currentElement, "startedByUserName", StartedByUserName)
        SetAttribute(currentElement, "started", Started)
        SetAttribute(currentElement, "referenceImage", CInt(ReferenceImage))
        SetAttribute(currentElement, "referenceNumber", ReferenceNumber)
        SetAttribute(currentElement, "referenceTitle", ReferenceTitle)
        SetAttribute(currentElement, "referenceDocumentIsGrayed", ReferenceDocumentIsGrayed)
        SetAttribute(currentElement, "referenceLink", ReferenceLink)
        SetAttribute(currentElement, "referenceLinkType", CInt(ReferenceLinkType))
        SetAttribute(currentElement, "typeNotification", CInt(TypeNotification))

        'Object values
        If Not DisplayStatus Is Nothing Then DisplayStatus.ToXml(currentElement, "displayStatus")
        ' The backing field is used, so no empty action list is created just to serialise it. For
        ' an Offline provider the actions are left out of the XML.
        If Not TypeOf Provider Is Providers.Offline.Provider Then
            'Not send to WebService and store in InternalDB
            If Not _DocumentFlowActionList Is Nothing Then _DocumentFlowActionList.ToXml(currentElement, "documentFlowActionList")
        End If

        Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentFlow
        Dim tagName As String = GetType(DocumentFlow).Name
        ' The element must be named after this class, matching what ToXml produces through the
        ' base class; any other tag is rejected before anything is read.
        If currentElement.Name <> tagName Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", tagName, currentElement.Name))

        Dim documentFlow As DocumentFlow = New DocumentFlow(provider)
        documentFlow.DocumentFlowId = GetInteger(currentElement, "documentFlowId")
        documentFlow.DocumentFlowTypeId = GetInteger(currentElement, "documentFlowTypeId")
        documentFlow.DocumentId = GetInteger(currentElement, "documentId")
        documentFlow.Comment = GetString(currentElement, "comment")
        documentFlow.DueDate = GetDate(currentElement, "dueDate")
        documentFlow.Status = GetInteger(currentElement, "status")
        documentFlow.StartedByUserId = GetInteger(currentElement, "startedByUserId")
        documentFlow.StartedByUserName = GetString(currentElement, "startedByUserName")
        documentFlow.Started = GetDate(currentElement, "started")
        documentFlow.ReferenceImage = GetInteger(currentElement, "referenceImage")
        documentFlow.ReferenceNumber = GetString(currentElement, "referenceNumber")
        documentFlow.ReferenceTitle = GetString(currentElement, "referenceTitle")
        documentFlow.ReferenceDocumentIsGrayed = GetBoolean(currentElement, "referenceDocumentIsGrayed")
        documentFlow.ReferenceLink = GetString(currentElement, "referenceLink")
        documentFlow.ReferenceLinkType = GetInteger(currentElement, "referenceLinkType")
        documentFlow.TypeNotification = GetInteger(currentElement, "typeNotification")

        'Object values
        If Not currentElement("displayStatus") Is Nothing Then documentFlow.DisplayStatus = GartaNiaObjectList(Of DocumentFlowDisplayStatusItem).FromXml(provider.DocumentFlowDisplayStatusItem, currentElement, "displayStatus")
        ' Actions are restored only when the element exists and the provider is not Offline,
        ' mirroring ToXml. Otherwise the list stays empty until set or first read.
        If Not currentElement("documentFlowActionList") Is Nothing AndAlso Not TypeOf provider Is Providers.Offline.Provider Then
            'Not send to WebService and store in InternalDB
            documentFlow._DocumentFlowActionList = GartaNiaObjectList(Of DocumentFlowAction).FromXml(provider.DocumentFlowAction, currentElement, "documentFlowActionList")
        End If

        Return documentFlow
    End Function
#End Region      'XML

End Class
End Namespace
