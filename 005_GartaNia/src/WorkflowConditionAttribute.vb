''' <summary>
''' Marker attribute with no members; only its presence carries meaning.
''' </summary>
Public Class WorkflowConditionAttribute
    Inherits Attribute


End Class
