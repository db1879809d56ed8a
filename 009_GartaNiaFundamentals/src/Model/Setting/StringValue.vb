' Wraps a plain text setting kept at user and administrator levels. The default Value getter
' returns the user string only when the user level is requested and holds non-empty text, and
' otherwise the administrator string as the base gives it. Item forwards to Value, and AdminValue
' reads only the administrator level.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Setting
  Public Class StringValue
    Inherits Value

    Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub

    Default Public Overloads Property Value(typeSetting As TypeSetting) As String
      Get
        ' Unlike the e-mail type, nothing here maps a missing administrator string to
        ' String.Empty, so callers get whatever the base two-argument Value returns.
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

    ''' <summary>The value at the level typeSetting names, as the default property gives it.</summary>
    Public Property Item(typeSetting As TypeSetting) As String
      Get
        Return Me.Value(typeSetting)
      End Get
      Set(value As String)
        Me.Value(typeSetting) = value
      End Set
    End Property

    ''' <summary>The administrator's value.</summary>
    Public ReadOnly Property AdminValue As String
      Get
        Return Me.Value(TypeSetting.AdminSetting)
      End Get
    End Property

    Public Overrides Sub Reload()
      'do nothing
    End Sub

    Public Overloads Function Clone() As StringValue
      Return CType(MyBase.Clone, StringValue)
    End Function
  End Class
End Namespace
