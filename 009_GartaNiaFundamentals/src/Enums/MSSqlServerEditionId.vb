' SQL Server edition ids as explicit signed 32-bit values, several negative. Only Undefined is 0,
' the default of an unset field.
Namespace Enums
Public Enum MSSqlServerEditionId
	Undefined = 0
	Enterprise = 1804890536
	Enterprise_Edition = 1872460670
	Enterprise_Evaluation = 610778273
	Business_Intelligence = 284895786
	Developer = -2117995310
	Express = -1592396055
	Express_with_Advanced_Services = -133711905
	Standard = -1534726760
	Web = 1293598313
End Enum
End Namespace
