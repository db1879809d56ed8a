' Engine editions numbered 1 to 5; Undefined is 0, the unset default.
Namespace Enums
Public Enum MSSqlServerEngineEdition
	Undefined = 0
	PersonalOrDesktop = 1
	Standart = 2
	Enterprise = 3
	Express = 4
	SQL_Azure = 5
End Enum
End Namespace
