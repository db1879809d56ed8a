' Declares an attribute with no properties, so only its presence carries meaning.
Namespace Model.Web

  Public Class WebPartDesignAreaTypeAttribute
    Inherits Attribute

    Public Sub New()
    End Sub

  End Class

End Namespace
