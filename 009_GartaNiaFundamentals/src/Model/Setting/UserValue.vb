' Holds a setting whose value is an integer, stored as text at user and administrator levels.
' Reading picks the user text when that level is requested and non-empty, otherwise the
' administrator text, and parses it with Integer.TryParse. Writing stores value.ToString() through
' the base SetValueString.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Setting
  Public Class UserValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As Integer
      Get
        Dim settingValue As String

        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          settingValue = Me.Value(TypeSetting.UserSetting, False)
        Else
          settingValue = Me.Value(TypeSetting.AdminSetting, False)
        End If

        ' Empty or non-numeric text reads as 0; e.g. "17" gives 17 and "x17" gives 0.
        If String.IsNullOrEmpty(settingValue) Then
          Return 0
        Else
          Dim parsedValue As Integer
          If Integer.TryParse(settingValue, parsedValue) Then
            Return parsedValue
          Else
            Return 0
          End If
        End If
      End Get
      Set(value As Integer)
        Me.SetValueString(typeSetting) = value.ToString()
      End Set
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As UserValue
      Return CType(MyBase.Clone, UserValue)
    End Function
  End Class
End Namespace
