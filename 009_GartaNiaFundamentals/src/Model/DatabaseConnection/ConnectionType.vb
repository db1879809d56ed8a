' Database connection types; MSSQL is 1 and zero has no name.
Namespace Model.DatabaseConnection
Public Enum ConnectionType
	MSSQL = 1
End Enum
End Namespace
