Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Xml
Imports System.Windows.Forms
Imports GartaNia.Workflow.ActivitiesV1.WebService
Imports System.Workflow.Runtime

''' <summary>
''' Contains information about pending Forms and Workflows.
''' </summary>
<Serializable(), DataContract()> _
Public Class PostPonedSendForm
	Inherits PostPonedCall
	Implements IInstanceRelatedCall

	Private _Guid As Guid

	''' <summary>
	''' Create and populate a new PostPonedSendForm object.
	''' </summary>
	''' <param name="eventNumber">If available, the event number for the Form.</param>
	''' <param name="qualifiedName">The complete path to the Workflow containing the Form.</param>
	''' <param name="data">Serialized data.</param>
	''' <param name="unsubscribe">Regulates if a possible future ExternalDataEventArgs should be discarded or not.</param>
	Public Sub New(ByVal guid As Guid, ByVal eventNumber As Integer, ByVal qualifiedName As String, ByVal data As String, ByVal unsubscribe As Boolean)
		MyClass.New()
		_Guid = guid
		_QualifiedName = qualifiedName
		_Data = data
		_EventNumber = eventNumber
		_IsUnsubscribe = unsubscribe
	End Sub

	''' <summary>
	''' Create a empty PostPonedSendForm. Mainly used as container for serialized data.
	''' </summary>
	Sub New()

	End Sub

	Public Overrides Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		IsPerformed = [Shared].ExecuteAtomicActivity(WorkflowInstanceId.ToString, EventNumber, Data, ExecutionResult)
		Return IsPerformed
	End Function

	Public Overrides Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		Throw New Exception("ProcessResult on PostPonedSendForm call should bever be performed")
	End Function

	<DataMember()> _
	Public Property WorkflowInstanceId() As Guid
		Get
			Return _Guid
		End Get
		Set(ByVal value As Guid)
			_Guid = value
		End Set
	End Property

	<DataMember()> _
	Public Property QualifiedName() As String

	<DataMember()> _
	Public Property Data() As String

	<DataMember()> _
	Public Property EventNumber() As Integer

	<DataMember()> _
	Public Property IsUnsubscribe() As Boolean

	Public Function GetWorkflowInstanceId() As System.Guid Implements IInstanceRelatedCall.GetWorkflowInstanceId
		Return WorkflowInstanceId
	End Function

	Public Overrides ReadOnly Property ProcessOnHost As Boolean
		Get
			Return False
		End Get
	End Property

End Class

''' <summary>
''' Hold info related to a workflow and atomic activities requesting acquaring of resolved actions.
''' </summary>
<Serializable(), DataContract()> _
Public Class PostPonedLog
	Inherits PostPonedCall

	Private _Guid As Guid
	Private _QualifiedName As String
	Private _Data As String
	Private _EventNumber As Nullable(Of Integer)

	Public Sub New(ByVal guid As Guid, ByVal eventNumber As Nullable(Of Integer), ByVal data As String, ByVal qualifiedName As String)
		MyClass.New()
		_Guid = guid
		_Data = data
		_EventNumber = eventNumber
		Me.QualifiedName = qualifiedName
	End Sub

	''' <summary>
	''' Create a empty PostPonedLog. Mainly used as container for serialized data.
	''' </summary>
	Sub New()

	End Sub

	Public Overrides Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		If [Shared].StoreActivityLog(WorkflowInstanceId.ToString, EventNumber, Data, ExecutionResult) Then
			IsPerformed = True
		End If
		Return IsPerformed
	End Function

	Public Overrides Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		If ActivityQueue.WriteToQueue(workflowRuntime, WorkflowInstanceId, QualifiedName, ExecutionResult, AttemptCount >= 10) Then
			IsProcessed = True
		Else
			AttemptCount += 1
			If AttemptCount > 10 Then
				IsInvalid = True
			End If
		End If
		Return IsProcessed
	End Function

	<DataMember()> _
	Public Property WorkflowInstanceId() As Guid
		Get
			Return _Guid
		End Get
		Set(ByVal value As Guid)
			_Guid = value
		End Set
	End Property
	<DataMember()> _
	Public Property QualifiedName() As String
		Get
			Return _QualifiedName
		End Get
		Set(ByVal value As String)
			_QualifiedName = value
		End Set
	End Property
	<DataMember()> _
	Public Property Data() As String
		Get
			Return _Data
		End Get
		Set(ByVal value As String)
			_Data = value
		End Set
	End Property
	<DataMember()> _
	Public Property EventNumber() As Nullable(Of Integer)
		Get
			Return _EventNumber
		End Get
		Set(ByVal value As Nullable(Of Integer))
			_EventNumber = value
		End Set
	End Property

End Class

<Serializable(), DataContract()> _
Public Class PostPonedWorkflowInstanceLog
	Inherits PostPonedCall
	Public Sub New(ByVal workflowInstanceLogWrapper As WorkflowInstanceLogWrapper)
		_WorkflowInstanceLogWrapper = workflowInstanceLogWrapper
	End Sub

	''' <summary>
	''' Construktor needed for serialization
	''' </summary>
	Public Sub New()

	End Sub

	Public Overrides Function PerformCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		Try
			[Shared].MarkInstanceAsCompleted(Me.WorkflowInstanceLogWrapper)
			IsPerformed = True
			IsProcessed = True
		Catch ex As Exception
			'swallow
		End Try
		Return IsPerformed
	End Function

	Public Overrides Function ProcessResult(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		Throw New Exception("ProcessResult on PostPonedWorkflowInstanceLog call should never be performed")
	End Function

	<DataMember()> _
	Public Property WorkflowInstanceLogWrapper As WorkflowInstanceLogWrapper

	Public Overrides ReadOnly Property ProcessOnHost As Boolean
		Get
			Return False
		End Get
	End Property

End Class

''' <summary>
''' List of PostPonedCalls, containing serialize functions.
''' </summary>
<Serializable(), DataContract()> _
Public Class PostPonedCallList
	Inherits List(Of IPostPonedCall)

	Public Shared Function Serialize(postPonedCallList As PostPonedCallList) As String
		Dim builder As New StringBuilder()
		Dim writer As XmlWriter = XmlWriter.Create(builder)
		Dim dcs As New NetDataContractSerializer With {.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple}
		dcs.WriteObject(writer, postPonedCallList)
		writer.Flush()
		Return builder.ToString
	End Function

	Public Shared Function Deserialize(serializedPostPonedSendForm As String) As PostPonedCallList
		Dim dcs As New NetDataContractSerializer With {.AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple}
		Return DirectCast(dcs.ReadObject(XmlReader.Create(New StringReader(serializedPostPonedSendForm))), PostPonedCallList)
	End Function

	Public Sub New()

	End Sub
End Class

''' <summary>
''' This class manages, saves, modify and execute a list of PostPonedCalls which
''' will be executed on a thread in the GartaNia.Workflow.Host.
''' </summary>
Public Class PostPonedExecutionManager
	Private Const CONST_FILE_NAME As String = "PostPonedCalls.dnwfppel"
	Private Shared PostPonedCallListLocker As Object = GetType(PostPonedExecutionManager)
	Private Shared _PostPonedCallList As New PostPonedCallList

	''' <summary>
	''' Serialize a list of PostPonedCalls to XML and save to disk.
	''' </summary>
	Private Shared Sub SaveList(ByVal postPonedSendFormList As PostPonedCallList)
		File.WriteAllText(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), CONST_FILE_NAME), PostPonedCallList.Serialize(postPonedSendFormList))
	End Sub

	''' <summary>
	''' (Re)load the saved PostPonedCallList from disk to the application cache.
	''' </summary>
	Public Shared Sub Reload()
		SyncLock PostPonedCallListLocker
			If File.Exists(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), CONST_FILE_NAME)) Then
				Dim stringPostPonedSendFormList As String = File.ReadAllText(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), CONST_FILE_NAME))
				If String.IsNullOrEmpty(stringPostPonedSendFormList) Then
					_PostPonedCallList = New PostPonedCallList
					Exit Sub
				End If
				_PostPonedCallList = PostPonedCallList.Deserialize(stringPostPonedSendFormList)
			Else
				_PostPonedCallList = New PostPonedCallList
			End If
		End SyncLock
	End Sub

	''' <summary>
	''' Registers a call for post poned execution on a host.
	''' </summary>
	Public Shared Sub RegisterForPostPonedExecution(ByVal iPostPonedCall As IPostPonedCall)
		SyncLock PostPonedCallListLocker
			_PostPonedCallList.Add(iPostPonedCall)
			SaveList(_PostPonedCallList)
		End SyncLock
	End Sub

	''' <summary>
	''' Manage next call in the PostPonedCallList.
	''' </summary>
	''' <param name="workflowRuntime">The host workflowRuntime</param>
	''' <returns>Manages to perform a call or not.</returns>
	Public Shared Function ManageNextCall(ByVal workflowRuntime As System.Workflow.Runtime.WorkflowRuntime) As Boolean
		' First lets find the next call to handle.
		Dim nextInAQueue As IPostPonedCall = Nothing
		Dim queueChanged As Boolean = False
		Dim toContinue As Boolean = True
		SyncLock PostPonedCallListLocker
			For Each postPonedCall As IPostPonedCall In _PostPonedCallList
				If postPonedCall.HasWorkOnHost Then
					nextInAQueue = postPonedCall
					Exit For
				End If
			Next
		End SyncLock
		If Not nextInAQueue Is Nothing Then
			' Is this the first phase of the call - Perform.
			If Not nextInAQueue.IsPerformed Then
				If nextInAQueue.PerformCall(workflowRuntime) Then
					nextInAQueue.AttemptCount = 0
					queueChanged = True
				Else
					toContinue = False
				End If
			End If
			' Is the call done? Then handle the response
			If toContinue AndAlso nextInAQueue.IsPerformed AndAlso nextInAQueue.ProcessOnHost AndAlso Not nextInAQueue.IsProcessed Then
				If nextInAQueue.ProcessResult(workflowRuntime) Then
					queueChanged = True
				Else
					toContinue = False
				End If
			End If
			If toContinue AndAlso nextInAQueue.IsProcessed Then
				SyncLock PostPonedCallListLocker
					_PostPonedCallList.Remove(nextInAQueue)
				End SyncLock
				queueChanged = True
			End If
			If queueChanged Then
				SyncLock PostPonedCallListLocker
					SaveList(_PostPonedCallList)
				End SyncLock
			End If
		Else
			toContinue = False
		End If
		Return toContinue
	End Function

	''' <summary>
	''' When program opens again, check for any ExternalDataEventArgs event which can be returned on the postPonedSendFormList and return it with the ProcessExecuteAtomicActivityResult.
	''' </summary>
	''' <param name="workflowInstaneId">Id of the Workflow</param>
	''' <param name="eventNumber">Event number of the Form.</param>
	''' <param name="executionResult">Possibly serialized ExternalDataEventArgs</param>
	''' <returns>True to continue processing the event. Otherwise the event should be unsubscribed.</returns>
	Public Shared Function GetPostPonedSendFormResult(ByVal workflowInstaneId As Guid, ByVal eventNumber As Nullable(Of Integer), ByRef executionResult As String) As Boolean
		Dim continueWithEvent As Boolean = False
		Dim foundSendForm As PostPonedSendForm = Nothing
		SyncLock PostPonedCallListLocker
			For Each postPonedCall As IPostPonedCall In _PostPonedCallList
				If TypeOf postPonedCall Is PostPonedSendForm Then
					If DirectCast(postPonedCall, PostPonedSendForm).WorkflowInstanceId.Equals(workflowInstaneId) Then
						If DirectCast(postPonedCall, PostPonedSendForm).EventNumber = eventNumber Then
							foundSendForm = DirectCast(postPonedCall, PostPonedSendForm)
						End If
					End If
				End If
			Next
		End SyncLock
		If foundSendForm IsNot Nothing Then
			If foundSendForm.IsProcessed Then
				Exit Function
			End If
			continueWithEvent = foundSendForm.IsPerformed
			executionResult = foundSendForm.ExecutionResult
			foundSendForm.IsProcessed = True
			SyncLock PostPonedCallListLocker
				SaveList(_PostPonedCallList)
			End SyncLock
		End If
		Return continueWithEvent
	End Function

	''' <summary>
	''' Load a PostPonedCallList from a specified path.
	''' </summary>
	''' <param name="path">Path to the PostPonedCalls file.</param>
	Public Shared Function LoadList(path As String) As PostPonedCallList
		If File.Exists(IO.Path.Combine(path, CONST_FILE_NAME)) Then
			Return PostPonedCallList.Deserialize(File.ReadAllText(IO.Path.Combine(path, CONST_FILE_NAME)))
		Else
			Return New PostPonedCallList()
		End If
	End Function

	''' <summary>
	''' Saves a PostPonedCallList to disk.
	''' </summary>
	''' <param name="path">The directoy to save it to.</param>
	''' <param name="postPonedSendFormList">The list to be saved.</param>
	Public Shared Sub SaveList(path As String, postPonedSendFormList As PostPonedCallList)
		File.WriteAllText(IO.Path.Combine(path, CONST_FILE_NAME), PostPonedCallList.Serialize(postPonedSendFormList))
	End Sub

	''' <summary>
	''' Delete any Calls which cannot reach a GartaNia return connection because no GartaNia instance exists.
	''' </summary>
	Public Shared Sub DeleteCallsRelatedToWFInstance(instanceId As Guid)
		SyncLock PostPonedCallListLocker
			_PostPonedCallList.RemoveAll(Function(postPonedCall) If(TypeOf postPonedCall Is IInstanceRelatedCall, DirectCast(postPonedCall, IInstanceRelatedCall).GetWorkflowInstanceId().Equals(instanceId), False))
			SaveList(_PostPonedCallList)
		End SyncLock
	End Sub
End Class
