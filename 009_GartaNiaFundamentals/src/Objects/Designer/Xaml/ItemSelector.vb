' Supplies the XamlControl base with fixed metadata for the ItemSelector control: its XAML tag
' name, its BaseFieldType value and a display label looked up by key.
Namespace Objects.Designer.Xaml
  Public Class ItemSelector
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "ItemSelector"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        ' Tag and field type share the name ItemSelector; the label key is
        ' @ItemSelector_ItemSelector.
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.ItemSelector
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' Label.GetLabel is called on every read of this property, because no field holds the
        ' result between reads.
        Return GartaNia.Fundamentals.Label.GetLabel("@ItemSelector_ItemSelector")
      End Get
    End Property
  End Class
End Namespace
