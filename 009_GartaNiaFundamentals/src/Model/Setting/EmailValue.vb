' Exposes an e-mail setting as a string kept at user and administrator levels. The getter reads
' the user-level raw string through the base two-argument Value, and falls back to the
' administrator-level string when the user one is empty. The setter passes the string unchanged to
' the base SetValueString for the requested level.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Setting

  Public Class EmailValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As String
      Get
        ' A request for the administrator level, or for a user level with no value, goes to the
        ' administrator string; empty or Nothing there comes back as String.Empty.
        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          Dim userValue As String = Me.Value(TypeSetting.UserSetting, False)

          If Not String.IsNullOrEmpty(userValue) Then
            Return userValue
          Else
            Return String.Empty
          End If
        End If

        Dim settingValue As String = Me.Value(TypeSetting.AdminSetting, False)

        If Not String.IsNullOrEmpty(settingValue) Then
          Return settingValue
        Else
          Return String.Empty
        End If
      End Get
      Set(value As String)
        Me.SetValueString(typeSetting) = value
      End Set
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As EmailValue
      Return CType(MyBase.Clone, EmailValue)
    End Function

  End Class
End Namespace
