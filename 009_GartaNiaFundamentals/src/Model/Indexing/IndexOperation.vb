' Index operations: AddToIndex 0, Failed 1, MarkAsIndexed 2, Skipped 3.
Namespace Model.Indexing
Public Enum IndexOperation
	AddToIndex		= 0
	Failed			= 1
	MarkAsIndexed	= 2
	Skipped			= 3
End Enum
End Namespace
