' Designer control for the part picker: besides tag, field type and caption looked up by label
' key, it holds a filter and a related-to value.
Namespace Objects.Designer.Xaml
  Public Class PartPicker
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "PartPicker"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.PartPicker
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@Partpicker_Partpicker")
      End Get
    End Property

    ''' <summary>
    ''' Filter and RelatedTo are plain auto-properties, and this class adds no XML handling for
    ''' them.
    ''' </summary>
    Public Property Filter As XamlControl.FilterType

    Public Property RelatedTo As String

  End Class
End Namespace
