' Merge types start at Unknown 1, so zero has no name.
Namespace Enums
Public Enum MergeType
	Unknown = 1
	Office2003 = 2
	Office2007 = 3
End Enum
End Namespace
