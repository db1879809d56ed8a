' Holds a password setting whose stored strings go through Functions.Password.DecryptData on read.
' It uses the user string when the user level is asked for and is non-empty, and otherwise the
' administrator string.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Setting
  Public Class PasswordValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As String
      Get
        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          Return Functions.Password.DecryptData(Me.Value(TypeSetting.UserSetting, False))
        Else
          Return Functions.Password.DecryptData(Me.Value(TypeSetting.AdminSetting, False))
        End If
      End Get
      Set(value As String)
        ' The setter passes value to SetValueString unchanged, while the getter decrypts whatever
        ' that level holds.
        Me.SetValueString(typeSetting) = value
      End Set
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As PasswordValue
      Return CType(MyBase.Clone, PasswordValue)
    End Function
  End Class
End Namespace
