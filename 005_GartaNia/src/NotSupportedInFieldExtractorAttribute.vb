''' <summary>
''' Marker attribute with no data; IsNotSupportedInFieldExtractor tests only for its presence.
''' </summary>
Public Class NotSupportedInFieldExtractorAttribute
    Inherits Attribute
End Class
