Namespace Objects.Designer.Xaml
  Public Class GroupPicker
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "GroupPicker"
      End Get
    End Property

    ''' <summary>
    ''' Enums here resolves through the enclosing GartaNia.Fundamentals namespace, the same type the
    ''' other controls spell out in full.
    ''' </summary>
    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
      Get
        Return Enums.Designer.BaseFieldType.GroupPicker
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@General_GroupPicker")
      End Get
    End Property
  End Class
End Namespace
