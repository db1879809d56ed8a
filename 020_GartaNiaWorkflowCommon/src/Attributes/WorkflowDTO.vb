' Declares empty marker attributes for tagging workflow-related members.
Namespace Attributes
  Public Class WorkflowTagAttribute
    Inherits Attribute
  End Class

  Public Class WorkflowPropertyAttribute
    Inherits Attribute
  End Class
End Namespace
