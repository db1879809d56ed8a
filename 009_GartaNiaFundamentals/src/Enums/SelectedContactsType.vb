Namespace Enums
''' <summary>
''' OnlyDisabled = 0, so OnlyEnabled is 1 and Mixed 2.
''' </summary>
Public Enum SelectedContactsType
	NotDefined = -1
	OnlyDisabled = 0
	OnlyEnabled
	Mixed
End Enum
End Namespace
