' Lists the request kinds: CVR, PUnit, their names, and server info.
Namespace CVR
	Public Enum RequestType
		CVR
		PUnit
		ServerInfo
		CVRName
		PUnitName
	End Enum

End Namespace
