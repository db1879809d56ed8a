' Stored as a Byte; FileStore is 0 and SQLServer is 1.
Namespace Enums
Public Enum DocumentStoreType As Byte
    FileStore
    SQLServer
End Enum
End Namespace
