' Designer control for links: it supplies the Link tag, the Link field type and a caption looked
' up by label key, and adds no settings beyond the base control.
Namespace Objects.Designer.Xaml
  Public Class Link
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "Link"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Link
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@General_Link")
      End Get
    End Property
  End Class
End Namespace
