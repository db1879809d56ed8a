' Reserved user ids: Unknown 0, AdminUser 1, and negative ids from -2 to -10 with gaps.
Namespace Enums
Public Enum SpecialUserId
	Unknown = 0
	AdminUser = 1
	<Obsolete("Seems like obsolete with no references. Please avoide to use it", False)>
	Workflow = -2
	ADSyncService = -3
	DiscardingService = -4
	CheckUpgrade = -8
	NotExistsed_Envelope_Creator = -9
	SSMS_Seance_LoginUser = -10
End Enum
End Namespace
