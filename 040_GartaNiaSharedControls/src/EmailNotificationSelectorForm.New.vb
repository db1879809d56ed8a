Partial Public Class EmailNotificationSelectorForm
    ''' <summary>
    ''' A form for a new notification of the table tableId, whose tags may name the workflow
    ''' properties given.
    ''' </summary>
    Sub New(tableId As Fundamentals.Enums.TableId, workflowVersionProperties As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty))
        InitializeComponent()
        _TableId = tableId
        _WorkflowVersionProperties = workflowVersionProperties
    End Sub
End Class
