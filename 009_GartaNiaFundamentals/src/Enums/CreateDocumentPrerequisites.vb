' Two document-creation prerequisites, numbered implicitly 0 and 1 in declaration order.
Namespace Enums
Public Enum CreateDocumentPrerequisites
    CreateSingleDocument
    CreateZIPFromFolderWhereDocumentIsLocated
End Enum
End Namespace
