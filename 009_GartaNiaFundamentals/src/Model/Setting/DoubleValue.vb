' Presents a text-stored setting as a Double. The getter reads the user-level string when one is
' set and otherwise the admin-level string, and the setter writes the number back through the base
' class's SetValueString. Empty or unparsable text reads as 0.
Imports System.Globalization
Namespace Model.Setting
  Public Class DoubleValue
    Inherits GartaNia.Fundamentals.Model.Setting.Value

#Region "constructor"
    Friend Sub New(ByVal provider As Model.Provider, ByVal setting As GartaNia.Fundamentals.Model.Setting.SettingEnum, valueString As String, valueUserString As String)
      MyBase.New(provider, setting, valueString, valueUserString)
    End Sub
#End Region

#Region "public properties"
    Default Public Overloads Property Value(ByVal typeSetting As GartaNia.Fundamentals.Model.Setting.TypeSetting) As Double
      Get
        Dim v As Double

        Dim tmpString As String
        ' A UserSetting request with an empty user string falls back to the admin string, while an
        ' AdminSetting request never reads the user string.
        If typeSetting = GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting, False)) Then
          tmpString = ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting, False)
        Else
          tmpString = ValueString(GartaNia.Fundamentals.Model.Setting.TypeSetting.AdminSetting, False)
        End If

        If String.IsNullOrEmpty(tmpString) Then
          v = 0
        Else
          Dim tmpValue As Double
          ' Both '.' and ',' become the current culture's decimal separator, so "1,5" and "1.5"
          ' both parse to 1.5.
          If Double.TryParse(tmpString.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator).Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), tmpValue) Then
            v = tmpValue
          Else
            v = 0
          End If
        End If
        Return v
      End Get
      Set(ByVal value As Double)
        ' ToString formats with the current culture, and the getter accepts either separator.
        SetValueString(typeSetting) = value.ToString
      End Set
    End Property
#End Region

#Region "public functions"
    Public Overrides Sub Reload()
    End Sub

    Public Shadows Function Clone() As DoubleValue
      ' DirectCast throws InvalidCastException if the base Clone does not return a DoubleValue.
      Return DirectCast(MyBase.Clone, DoubleValue)
    End Function

#End Region

  End Class
End Namespace
