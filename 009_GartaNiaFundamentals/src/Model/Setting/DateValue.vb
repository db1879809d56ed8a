Imports System.Globalization
Imports GartaNia.Fundamentals.Model


Namespace Model.Setting
''' <summary>
''' A setting value for a Date value
''' </summary>
Public Class DateValue
	Inherits Value

	''' <summary>
	''' Creates a new DateValue object and initializes it with the given value(s)
	''' </summary><param name="provider">a reference to the provider object that was the data source of these settings</param><param name="setting">a reference to the complete setting definition with all its metadata</param><param name="valueString">the String representation of the current value; use Nothing to indicate that the user has no value for this setting</param><param name="valueUserString">the String representation of the current user value; use Nothing to indicate that the user has no user value for this setting</param>
	Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
		MyBase.New(provider, setting, valueString, valueUserString)

	End Sub

	''' <summary>The value at the level typeSetting names, as the default property gives it.</summary>
	Public Property Item(typeSetting As TypeSetting) As Date
		Get
			Return Me.Value(typeSetting)
		End Get
		Set(value As Date)
			Me.Value(typeSetting) = value
		End Set
	End Property

	''' <summary>
	''' Reads or writes a Date value for one of the levels
	''' </summary><param name="typeSetting">the level for which the value is to be read or written</param><remarks></remarks>
	Default Public Overloads Property Value(typeSetting As TypeSetting) As Date
		Get
			Dim valueString As String

			' The user value applies only to a user request and only when it is non-empty;
			' otherwise the admin value is used.
			If (typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me(TypeSetting.UserSetting, False))) Then
				valueString = Me(TypeSetting.UserSetting, False)

			Else
				valueString = Me(TypeSetting.AdminSetting, False)
			End If
			' Unset or unparsable text reads as Date.MinValue.
			If (String.IsNullOrEmpty(valueString)) Then
				Return Nothing

			Else
				Dim valueDate As Date

				' Text is read with the current culture, so it must match the culture that wrote
				' it; text carrying an offset is converted to UTC.
				If (Date.TryParse(valueString, CultureInfo.CurrentCulture, DateTimeStyles.AdjustToUniversal, valueDate)) Then
					Return valueDate

				Else
					Return Nothing
				End If
			End If
		End Get
		Set(withValue As Date)
			' The current culture's general format drops fractions of a second, so the value read
			' back can differ from the value written.
			Me.SetValueString(typeSetting) = withValue.ToString()

		End Set
	End Property

	''' <summary>
	''' Reloads all values from the source (this ensures that only the admin values are used) - this is a dummy here since date definitions do not need a reload
	''' </summary>
	Public Overrides Sub Reload()

	End Sub
	''' <summary>
	''' Creats a clone of this setting that isolates it from the original object
	''' </summary>
	''' <returns></returns>
	Public Shadows Function Clone() As DateValue
		Return DirectCast(MyBase.Clone, DateValue)

	End Function
End Class
End Namespace
