' Declares one read-write integer FileId property for implementing nodes.
Namespace Fundamentals.Interfaces
Public Interface INodeWithFilePermissions
    Property FileId As Integer
End Interface
End Namespace
