' Menu kinds, numbered implicitly from 0 to 4 in declaration order.
Namespace Enums
Public Enum ContextMenuWithMFFiels
    CustomSendTo
    ExplorerView
    UserMenu
    FileType
    DocumentType
End Enum
End Namespace
