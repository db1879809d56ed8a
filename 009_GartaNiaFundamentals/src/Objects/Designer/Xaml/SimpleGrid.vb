' Designer control for a simple grid: it supplies the SimpleGrid tag, the matching field type and
' a caption looked up by the grid label key, with no extra settings.
Namespace Objects.Designer.Xaml
  Public Class SimpleGrid
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "SimpleGrid"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.SimpleGrid
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@Grid_Grid")
      End Get
    End Property
  End Class
End Namespace
