' Designer control type for contact selection: it supplies the ContactSelector tag, the matching
' field type and a caption looked up by label key, with no settings of its own.
Namespace Objects.Designer.Xaml
  Public Class ContactSelector
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "ContactSelector"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.ContactSelector
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@ContactList_ContactList")
      End Get
    End Property

  End Class
End Namespace
