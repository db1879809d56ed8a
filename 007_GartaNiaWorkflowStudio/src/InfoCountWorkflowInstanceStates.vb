' Holds a running count of instances for one workflow state. The count starts at 0 and only
' AddItem changes it, by one. There is no reset, so RefreshInfo builds fresh objects each time.
Imports GartaNia.Fundamentals.Enums.Workflow

Friend Class InfoCountWorkflowInstanceStates
  Private _WorkflowInstanceState As WorkflowInstanceState
  Private _Count As Integer = 0

  Public Sub New(state As WorkflowInstanceState)
    WorkflowInstanceState = state
  End Sub

  Public Property WorkflowInstanceState As WorkflowInstanceState
    Get
      Return _WorkflowInstanceState
    End Get
    Set(ByVal value As WorkflowInstanceState)
      _WorkflowInstanceState = value
    End Set
  End Property

  Public ReadOnly Property Count As Integer
    Get
      Return _Count
    End Get
  End Property

  Public Sub AddItem()
    _Count += 1
  End Sub
End Class
