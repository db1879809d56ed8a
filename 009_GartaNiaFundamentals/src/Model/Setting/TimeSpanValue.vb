' Keeps a time span setting as text at user and administrator levels, accepting either a TimeSpan
' or a string at construction. The TimeSpan form is turned into text with ToString before it
' reaches the base. Reads pick the user text when it is asked for and non-empty, else the
' administrator text, and parse it with TimeSpan.TryParse, while writes store value.ToString.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Setting
  Public Class TimeSpanValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, value As TimeSpan, valueUserString As String)
      MyBase.New(provider, setting, value.ToString(), valueUserString)
    End Sub

    Friend Sub New(provider As Provider, setting As SettingEnum, value As String, valueUserString As String)
      MyBase.New(provider, setting, value.ToString(), valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As TimeSpan
      Get
        Dim settingValue As String

        If typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me.Value(TypeSetting.UserSetting, False)) Then
          settingValue = Me.Value(TypeSetting.UserSetting, False)
        Else
          settingValue = Me.Value(TypeSetting.AdminSetting, False)
        End If

        ' Nothing for a TimeSpan is its default, TimeSpan.Zero, so an empty or unparsable string
        ' reads as zero; e.g. "01:30:00" parses to one and a half hours.
        If String.IsNullOrEmpty(settingValue) Then
          Return Nothing
        Else
          Dim parsedValue As TimeSpan

          If TimeSpan.TryParse(settingValue, parsedValue) Then
            Return parsedValue
          Else
            Return Nothing
          End If
        End If
      End Get
      Set(value As TimeSpan)
        Me.SetValueString(typeSetting) = value.ToString
      End Set
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As TimeSpanValue
      Return CType(MyBase.Clone, TimeSpanValue)
    End Function
  End Class
End Namespace
