' Lists three location kinds: hardcoded, workflow base location, and workflow base.
Namespace Workflow.ActivitiesV1
Public Enum WorkflowItemLocationType
    Hardcoded = 0
    WorkflowBaseLocation = 1
    WorkflowBase = 2
End Enum
End Namespace
