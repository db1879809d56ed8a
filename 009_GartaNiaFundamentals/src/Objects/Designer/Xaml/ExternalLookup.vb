' Designer control that writes the ExternalLookup tag but reports the ExternalList field type, so
' code that matches on field type must use ExternalList; its caption comes from a label key.
Namespace Objects.Designer.Xaml
  Public Class ExternalLookup
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "ExternalLookup"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.ExternalList
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@General_ExternalLookup")
      End Get
    End Property
  End Class
End Namespace
