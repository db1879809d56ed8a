Namespace Objects.Designer.Xaml
  ''' <summary>
  ''' Do not rely on this!!
  ''' The fields for a metaform is stored in customdata and is only regenerated from html to Xaml when used on the client.
  ''' This object therefore only holds the properties in memory that the designer adds - it will not survive a round trip to the client and back.
  ''' </summary>
  Public Class Label
    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "Label"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Label
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        ' Fixed text rather than a GetLabel lookup, so it reads the same whatever labels are
        ' loaded.
        Return "no matter"
      End Get
    End Property
  End Class

End Namespace
