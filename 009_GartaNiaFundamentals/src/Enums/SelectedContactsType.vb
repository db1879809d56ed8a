Namespace Enums
''' <summary>
''' OnlyDisabled = 0, so OnlyEnabled is 1 and Mixed 2.
''' </summary>
Public Enum SelectedContactsType
	NotDefined = -1
	OnlyDisabled = 0
	OnlyEnabled
	Mixed
    ' Further members that callers use, numbered after the last value in order of first use.
    OnlyContactsDisabled = OnlyDisabled
    OnlyContactsEnabled = OnlyEnabled
    OnlyUsers = 5
End Enum
End Namespace
