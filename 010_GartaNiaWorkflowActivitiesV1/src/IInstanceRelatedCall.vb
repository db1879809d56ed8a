''' <summary>
''' Contract for a call that can report the Guid of the workflow instance it belongs to.
''' </summary>
Public Interface IInstanceRelatedCall
	Function GetWorkflowInstanceId() As Guid
End Interface
