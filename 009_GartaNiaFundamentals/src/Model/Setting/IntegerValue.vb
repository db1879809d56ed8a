' Stores an integer setting as text at user and administrator levels and converts it on each
' access. The default Value getter picks the user string when the user level is asked for and that
' string is non-empty, and otherwise the administrator string. Item simply forwards to Value, and
' the setter writes value.ToString() through the base SetValueString.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Setting
  Public Class IntegerValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    ''' <summary>The value at the level typeSetting names, as the default property gives it.</summary>
    Public Property Item(typeSetting As TypeSetting) As Integer
      Get
        Return Me.Value(typeSetting)
      End Get
      Set(value As Integer)
        Me.Value(typeSetting) = value
      End Set
    End Property

    Default Public Overloads Property Value(typeSetting As TypeSetting) As Integer
      Get
        Dim settingValue As String

        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          settingValue = Me.Value(TypeSetting.UserSetting, False)
        Else
          settingValue = Me.Value(TypeSetting.AdminSetting, False)
        End If

        ' Empty and unparsable text both read as 0, so a stored 0 can't be told apart from a
        ' missing value; e.g. "42" gives 42, while "abc" or "2147483648" (beyond Integer.MaxValue)
        ' gives 0.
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

    Public Overloads Function Clone() As IntegerValue
      Return CType(MyBase.Clone, IntegerValue)
    End Function
  End Class
End Namespace
