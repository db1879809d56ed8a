' Exposes a URL setting as plain text, with the user value taking precedence over the
' administrator value. The getter returns the user string only when the user level is asked for
' and it is non-empty, otherwise the administrator string. The setter stores the string through
' SetValueString without checking its form.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Setting
  Public Class UrlValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As String
      Get
        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          Return Me.Value(TypeSetting.UserSetting, False)
        Else
          Return Me.Value(TypeSetting.AdminSetting, False)
        End If
      End Get
      Set(value As String)
        Me.SetValueString(typeSetting) = value
      End Set
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As UrlValue
      Return CType(MyBase.Clone, UrlValue)
    End Function
  End Class
End Namespace
