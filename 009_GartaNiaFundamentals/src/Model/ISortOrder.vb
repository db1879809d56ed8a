' Exposes a read-only integer sort position.
Namespace Model
Public Interface ISortOrder
	ReadOnly Property SortOrder As Integer
End Interface
End Namespace
