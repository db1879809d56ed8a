Imports System.Drawing
Imports GartaNia.Fundamentals.Model


Namespace Model.Setting
''' <summary>
''' A setting value for a Color value
''' </summary>
Public Class ColourValue
	Inherits Value

	''' <summary>
	''' Creates a new ColourValue object and initializes it with the given value(s)
	''' </summary><param name="provider">a reference to the provider object that was the data source of these settings</param><param name="setting">a reference to the complete setting definition with all its metadata</param><param name="valueString">the String representation of the current value; use Nothing to indicate that the user has no value for this setting</param><param name="valueUserString">the String representation of the current user value; use Nothing to indicate that the user has no user value for this setting</param>
	Friend Sub New(provider As Provider, setting As SettingEnum, valueString As String, valueUserString As String)
		MyBase.New(provider, setting, valueString, valueUserString)

	End Sub

	''' <summary>
	''' Reads or writes a Int32 value for one of the levels
	''' </summary><param name="typeSetting">the level for which the value is to be read or written</param><remarks></remarks>
	Default Public Overloads Property Value(typeSetting As TypeSetting) As Integer
		Get
			Dim valueString As String

			' The user value is used only for a user request and only when it is non-empty;
			' otherwise the admin value is used.
			If (typeSetting = TypeSetting.UserSetting AndAlso Not String.IsNullOrEmpty(Me(TypeSetting.UserSetting, False))) Then
				valueString = Me(TypeSetting.UserSetting, False)

			Else
				valueString = Me(TypeSetting.AdminSetting, False)
			End If
			' Unset or unparsable text reads as 0, which Color turns into fully transparent black.
			If (String.IsNullOrEmpty(valueString)) Then
				Return Nothing

			Else
				Dim valueNumeric As Integer

				' Parsing uses the current culture and accepts only whole numbers with an optional
				' sign and surrounding white space.
				If (Integer.TryParse(valueString, valueNumeric)) Then
					Return valueNumeric

				Else
					Return Nothing
				End If
			End If
		End Get
		Set(withValue As Integer)
			Me.SetValueString(typeSetting) = withValue.ToString()

		End Set
	End Property
	''' <summary>
	''' Reads or writes a Color value for one of the levels
	''' </summary><param name="typeSetting">the level for which the value is to be read or written</param><remarks></remarks>
	Public Property Color(typeSetting As TypeSetting) As Color
		Get
			' The number is a packed ARGB value, and the Color returned has no known-colour name,
			' so compare colours by ToArgb.
			Return System.Drawing.Color.FromArgb(Me(typeSetting))
		End Get
		Set(withValue As Color)
			' Opaque colours store negative numbers: Color.White is stored as -1 and Color.Red as
			' -65536.
			Me(typeSetting) = withValue.ToArgb()

		End Set
	End Property

	''' <summary>
	''' Reloads all values from the source (this ensures that only the admin values are used) - this is a dummy here since colour definitions do not need a reload
	''' </summary>
	Public Overrides Sub Reload()

	End Sub
	''' <summary>
	''' Creats a clone of this setting that isolates it from the original object
	''' </summary>
	''' <returns></returns>
	Public Shadows Function Clone() As ColourValue
		Return DirectCast(MyBase.Clone, ColourValue)

	End Function
End Class
End Namespace
