' Document directions numbered 0 to 4, each tagged through a Label attribute with its own
' @-prefixed key.
Namespace Enums
public enum DocumentDirection
    <Label("@custom_none")> None = 0
    <Label("@General_Ingoing")> Ingoing = 1
    <Label("@General_Outgoing")> Outgoing = 2
    <Label("@General_Internal")> Internal = 3
    <Label("@EnumValueToLabel_WorkingDocument")> Working_document = 4
End Enum
End Namespace
