' Lists three remerge outcomes: new draft, new published, or overwriting the existing version.
Namespace Workflow.ActivitiesV1
Public Enum RemergeDocumentActionType
    CreateNewDraftVersion = 0
    CreateNewPublishedVersion = 1
    OverwriteExistingVersion = 2
End Enum
End Namespace
