' Supplies the XamlControl base with fixed metadata for the SuperGrid control, in the same shape
' as ItemSelector: a tag name, a BaseFieldType value and a display label.
Namespace Objects.Designer.Xaml
  Public Class SuperGrid
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "SuperGrid"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        ' Every read returns the same enum member, since the value does not depend on any instance
        ' state.
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SuperGrid
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' Label key @MF_SuperGrid; tag and field type both use the name SuperGrid.
        Return GartaNia.Fundamentals.Label.GetLabel("@MF_SuperGrid")
      End Get
    End Property
  End Class
End Namespace
