' Exposes an object key for telling items apart in comparisons.
Namespace Model
Public Interface IComparableItem
	ReadOnly Property GetUniqueKey As Object
End Interface
End Namespace
