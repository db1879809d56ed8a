' Designer control for picking users: it supplies the UserPicker tag, field type and a caption
' looked up by label key, and keeps one setting, CopyDocumentPartsToParent. This class does not
' override FromXml or ToXml.
Namespace Objects.Designer.Xaml
  ''' <summary>
  ''' Temporal storage for metaform designer.
  ''' </summary>
  Public Class UserPicker

    Inherits XamlControl

    Public Overrides ReadOnly Property TagName As String
      Get
        Return "UserPicker"
      End Get
    End Property

    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
      Get
        Return GartaNia.Fundamentals.Enums.Designer.BaseFieldType.UserPicker
      End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel("@designer_userpicker")
      End Get
    End Property

    ''' <summary>
    ''' Starts at No until the designer assigns another value.
    ''' </summary>
    Private _CopyDocumentPartsToParent As Model.Setting.SettingDropDownItemNew = Model.Setting.SettingDropDownItemNew.No

    Public Property CopyDocumentPartsToParent As Model.Setting.SettingDropDownItemNew
      Get
        Return _CopyDocumentPartsToParent
      End Get
      Set(value As Model.Setting.SettingDropDownItemNew)
        _CopyDocumentPartsToParent = value
      End Set
    End Property
  End Class

End Namespace
