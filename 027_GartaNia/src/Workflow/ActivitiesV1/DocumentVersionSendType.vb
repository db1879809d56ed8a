' Lists two document version choices: the latest version or the active version.
Namespace Workflow.ActivitiesV1
Public Enum DocumentVersionSendType
    LatestVersion
    ActiveVersion
End Enum
End Namespace
