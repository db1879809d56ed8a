''' <summary>
''' Wraps a list view ItemCheckedEventArgs for workflow check events. ClickedWorkflow reads the
''' checked item's Tag as a Workflow, IsChecked reads its Checked flag, and Cancel is a settable
''' flag that starts False for handlers to set.
''' </summary>
Public Class WorkflowCheckedEventArguments
  Private _ItemCheckedEventArgs As ItemCheckedEventArgs
  Sub New(ByVal e As ItemCheckedEventArgs)
    _ItemCheckedEventArgs = e
  End Sub
  Public Property Cancel As Boolean = False
  Public ReadOnly Property ClickedWorkflow As Fundamentals.Model.Workflow.Workflow
    Get
      Return _ItemCheckedEventArgs.Item.Tag
    End Get
  End Property
  Public ReadOnly Property IsChecked As Boolean
    Get
      Return _ItemCheckedEventArgs.Item.Checked
    End Get
  End Property
End Class
''' <summary>
''' Same wrapper for object-type items, whose Tag is read as an Integer type id.
''' </summary>
Public Class ObjectTypeCheckedEventArguments
  Private _ItemCheckedEventArgs As ItemCheckedEventArgs
  Sub New(ByVal e As ItemCheckedEventArgs)
    _ItemCheckedEventArgs = e
  End Sub
  Public ReadOnly Property TypeId As Integer
    Get
      Return _ItemCheckedEventArgs.Item.Tag
    End Get
  End Property
  Public ReadOnly Property IsChecked As Boolean
    Get
      Return _ItemCheckedEventArgs.Item.Checked
    End Get
  End Property
  Public Property Cancel As Boolean = False
End Class
