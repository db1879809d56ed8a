Namespace Model.LicenseManager
''' <summary>
''' Stages are numbered 0 to 6 in listed order; Created is the unset default.
''' </summary>
Public Enum CustomerUpgradeStage
	Created = 0						' order is created
	ProductSelected = 1				' a specific product is selected by Customer
	InstallationSelected = 2		' at First installation the code is generated
	TimeSlotSpecified = 3			' Slot of TimeSlots is selected by User
	UserSelected = 4
	OrderCheckedOut = 5				' manager pressed Checkout button
	OrderCompleted = 6
End Enum
End Namespace
