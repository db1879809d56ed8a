' Counts the workflow instances shown in an InstanceDataGridViewX per state and turns the counts
' into LabelItems. The constructor stores the grid and calls RefreshInfo. RefreshInfo clears the
' dictionary, walks the grid rows and passes each row's state to AddItem, which creates an
' InfoCountWorkflowInstanceStates the first time a state is seen and then increments it.
' GetListLabelItem only reads the finished counts, so RefreshInfo must run again after the grid's
' rows change.
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Client.CommonFunctionality

Friend Class DictionaryInfoCountWFInstances
  Inherits Dictionary(Of WorkflowInstanceState, InfoCountWorkflowInstanceStates)

  Private InstanceDataGridViewX As InstanceDataGridViewX

  ''' <summary>
  ''' Fixes the display order of the per-state labels; states outside this array still add to
  ''' TotalCount but get no label of their own.
  ''' </summary>
  Private Shared _StateList As WorkflowInstanceState() = New WorkflowInstanceState() {WorkflowInstanceState.NotStarted, WorkflowInstanceState.Executing, WorkflowInstanceState.Suspended, WorkflowInstanceState.Aborted, WorkflowInstanceState.Completed}

  Private ReadOnly Property WorkflowInstanceStateList As WorkflowInstanceState()
    Get
      Return _StateList
    End Get
  End Property

  Private Overloads ReadOnly Property Count(ByVal state As WorkflowInstanceState) As Integer
    Get
      If ContainsKey(state) Then
        Return Me(state).Count
      End If
      Return 0
    End Get
  End Property

  Private ReadOnly Property TotalCount As Integer
    Get
      Dim cnt As Integer = 0
      For Each item As InfoCountWorkflowInstanceStates In Values
        cnt += item.Count
      Next
      Return cnt
    End Get
  End Property

  Public Sub New(gridView As InstanceDataGridViewX)
    Me.InstanceDataGridViewX = gridView
    RefreshInfo()
  End Sub


  Public Function GetListLabelItem() As List(Of LabelItem)
    Dim lstLbIt As New List(Of LabelItem)

    ' This is the dictionary's own Count (the number of distinct states present), so an empty grid
    ' yields an empty list. Example: states Executing, Executing and Completed give a total label
    ' of 3, then " 2 " for Executing and " 1 " for Completed, in _StateList order.
    If Count > 0 Then
      With lstLbIt
        .Add(New LabelItem With {.BackColor = Color.Transparent, .Image = My.Resources.Resources.gears_16x16, .Text = Fundamentals.Label.GetLabel("@Workflow_AllInstances", TotalCount.ToString), .TextAlignment = StringAlignment.Center, .PaddingRight = 7})
      End With
      For Each state As WorkflowInstanceState In WorkflowInstanceStateList
        If ContainsKey(state) Then
          If Me(state).Count > 0 Then
            lstLbIt.Add(New LabelItem With {.BackColor = Color.Transparent, .Image = CommonMethods.EnumToImage16x16(state), .Text = " " & Me(state).Count.ToString & " " & CommonMethods.EnumToLabel(state), .TextAlignment = StringAlignment.Center, .PaddingRight = 7})
          End If
        End If
      Next
    End If

    Return lstLbIt
  End Function

  Public Sub RefreshInfo()
    Clear()

    If InstanceDataGridViewX.BindingSource IsNot Nothing Then
      With InstanceDataGridViewX
        For Each row As DataGridViewRow In .CustomDataGridViewX.Rows
          ' Each grid row is mapped to the binding-source item at the same index.
          Dim itm As InstanceSearchResultItem = .BindingSource.Item(row.Index)
          AddItem(itm.WorkflowInstanceNode.State)
        Next
      End With
    End If
  End Sub

  Protected Sub AddItem(workflowInstanceState As WorkflowInstanceState)
    ' Every key present therefore has a count of at least 1.
    If Not ContainsKey(workflowInstanceState) Then
      Add(workflowInstanceState, New InfoCountWorkflowInstanceStates(workflowInstanceState))
    End If
    Me(workflowInstanceState).AddItem()
  End Sub

End Class
