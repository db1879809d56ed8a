Namespace Fundamentals.Model.MicrosoftOfficeProperty

	''' <summary>
	''' Standard is 0, so an unassigned PropertyType reads as Standard.
	''' </summary>
	Public Enum PropertyType
		Standard
		Custom
	End Enum
End Namespace
