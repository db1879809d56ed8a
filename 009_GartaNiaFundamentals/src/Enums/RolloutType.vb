' Rollout kinds: DefaultRollout 0, DiscardingRollout 1, ColumnViewRollout 2.
Namespace Enums
Public Enum RolloutType
	DefaultRollout
	DiscardingRollout
	ColumnViewRollout
End Enum
End Namespace
