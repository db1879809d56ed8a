' Copy directions between document store and home directory: three outward variants (0 to 2) and
' one inward (3).
Namespace Enums
public enum CopyValidationDirection
    FromDocumentStoreToHomeDirectory = 0
    FromDocumentStoreToHomeDirectoryReadOnly = 1
    FromDocumentStoreToHomeDirectoryCheckOut = 2
    FromHomeDirectoryToDocumentStore = 3
End Enum
End Namespace
