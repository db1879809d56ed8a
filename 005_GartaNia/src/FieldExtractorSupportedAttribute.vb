''' <summary>
''' Marker attribute with no data; IsFieldExtractorSupported tests only for its presence.
''' </summary>
Public Class FieldExtractorSupportedAttribute
    Inherits Attribute


End Class
