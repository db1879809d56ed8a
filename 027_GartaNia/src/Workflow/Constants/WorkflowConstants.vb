' Name prefixes, a disable flag value and queue-name format patterns for workflows.
Namespace Workflow.Constants
    Public Class WorkflowConstants
        Public Const CONST_WORKFLOW_STARTER_PREFIX = "workflowStarter"
        Public Const CONST_WORKFLOW_STARTER_MANAGER_PREFIX = "workflowStarterManager"

        Public Const CONST_WORKFLOW_ACTIVITY_SENDFORM_DISABLE As String = "disable"

        ''' <summary>
        ''' Index 7 gives SendMessage007; D3 pads to three digits but never truncates, so 1234 gives
        ''' SendMessage1234.
        ''' </summary>
        Public Const SENDFORM_QUEUE_NAME_PATTERN As String = "SendMessage{0:D3}"
        Public Const POSTPONED_QUEUE_NAME_PATTERN As String = "{0}_{1}_PostPoned"
    End Class
End Namespace
