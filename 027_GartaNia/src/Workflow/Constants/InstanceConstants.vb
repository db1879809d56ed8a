' Holds two negative system event numbers for aborting a workflow, the second for a deleted
' object.
Namespace Workflow.Constants
    Public Class InstanceConstants
#Region "Constants for GeneralWorkflow"
        Public Const CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW As Integer = -13
        Public Const CONST_SYSTEM_EVENT_NUMBER_ABORT_WORKFLOW_OBJECT_IS_DELETED As Integer = -14

#End Region
    End Class
End Namespace
