Namespace Model.LicenseManager
''' <summary>
''' Both = 3 equals GartaNia 1 plus TelleRa 2; zero names no application.
''' </summary>
Public Enum ApplicationType
	GartaNia			=	1
	TelleRa			=	2
	Both				=	3
End Enum
End Namespace
