Namespace Fundamentals.Model.MicrosoftOfficeProperty

	''' <summary>
	''' Standard is 0, so an unassigned PropertyType reads as Standard.
	''' </summary>
	Public Enum PropertyType
		Standard
		Custom
		' Further members that callers use, numbered after the last value in order of first use.
		CustomProperty = Custom
		StandardProperty = Standard
	End Enum
End Namespace
