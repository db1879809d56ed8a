''' <summary>
''' Marker attribute with no data; IsNotUsedAsMsProperty tests only for its presence.
''' </summary>
Public Class NotUsedAsMsPropertyAttribute
    Inherits Attribute
End Class
