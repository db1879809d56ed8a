' Temporary license states: Requested 0, Active 1, Expired 2, Obsolete 3.
Namespace Model.LicenseManager
Public Enum TemporaryLicenseState
	Requested
	Active
	Expired
	Obsolete		'Restricted
End Enum
End Namespace
