''' <summary>
''' Marker attribute with no data; IsEmptyValueAllowed tests only for its presence.
''' </summary>
Public Class EmptyValueAllowedAttribute
    Inherits Attribute


End Class
