' Any is -1 and All is 0, ahead of the two specific kinds at 1 and 2.
Namespace Enums
Public Enum DocumentTypeAccessibility As Integer
    Any = -1
    All = 0

    RegularDocuments = 1
    DocumentRegistrations = 2
End Enum
End Namespace
