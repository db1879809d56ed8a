Imports System.Globalization
Imports GartaNia.Fundamentals.Model


Namespace Model.Setting
''' <summary>
''' A setting value for a boolean value
''' </summary>
Public Class BooleanValue
	Inherits Value

	''' <summary>
	''' Creates a new BooleanValue object and initializes it with the given value(s)
	''' </summary><param name="provider">a reference to the provider object that was the data source of these settings</param><param name="setting">a reference to the complete setting definition with all its metadata</param><param name="valueString">the String representation of the current value; use Nothing to indicate that the user has no value for this setting</param><param name="valueUserString">the String representation of the current user value; use Nothing to indicate that the user has no user value for this setting</param>
	Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
		MyBase.New(provider, setting, valueString, valueUserString)

	End Sub
	''' <summary>
	''' Reads or writes a boolean value for one of the levels
	''' </summary><param name="typeSetting">the level for which the value is to be read or written</param><remarks></remarks>
	''' <summary>The value at the level typeSetting names, as the default property gives it.</summary>
	Public Property Item(typeSetting As TypeSetting) As Boolean
		Get
			Return Me.Value(typeSetting)
		End Get
		Set(value As Boolean)
			Me.Value(typeSetting) = value
		End Set
	End Property

	Default Public Overloads Property Value(typeSetting As TypeSetting) As Boolean
		Get
			Dim valueString As String

			' A user request gets the user value only when it is non-empty; an admin request or an
			' empty user value falls back to the admin value.
			If (typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me(TypeSetting.UserSetting, False))) Then
				valueString = Me(TypeSetting.UserSetting, False)

			Else
				valueString = Me(TypeSetting.AdminSetting, False)
			End If
			If (String.IsNullOrEmpty(valueString)) Then
				' Nothing is False for a Boolean, so an unset value reads as False.
				Return Nothing

			Else
				Dim valueNumeric As Double

				Dim valueTrimmed = valueString.Trim()
				' Numbers are tried first, in invariant culture: "1" and "0.5" give True, while
				' "0" and "0.0" give False.
				If (Double.TryParse(valueTrimmed, NumberStyles.AllowDecimalPoint Or NumberStyles.AllowExponent Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowLeadingWhite Or NumberStyles.AllowThousands Or NumberStyles.AllowTrailingWhite, CultureInfo.InvariantCulture, valueNumeric)) Then
					Return (valueNumeric <> 0)

				Else
					Dim valueBoolean As Boolean

					' Only words such as "True" or "false" reach here; any other text reads as
					' False.
					If (Boolean.TryParse(valueTrimmed, valueBoolean)) Then
						Return valueBoolean

					Else
						Return Nothing
					End If
				End If
			End If
		End Get
		Set(withValue As Boolean)
			' CInt(True) is -1 in Visual Basic, so Math.Abs makes True store "1" and False store
			' "0".
			Me.SetValueString(typeSetting) = Math.Abs(CInt(withValue)).ToString()

		End Set
	End Property

	''' <summary>
	''' Reloads all values from the source (this ensures that only the admin values are used) - this is a dummy here since boolean definitions do not need a reload
	''' </summary>
	Public Overrides Sub Reload()

	End Sub
	''' <summary>
	''' Creats a clone of this setting that isolates it from the original object
	''' </summary>
	''' <returns></returns>
	Public Shadows Function Clone() As BooleanValue
		Return DirectCast(MyBase.Clone, BooleanValue)

	End Function
End Class
End Namespace
