' Object that holds a list of parts and saves a given list.
Imports GartaNia.Fundamentals.Model.Part

Namespace Interfaces
Public Interface IObjectWithParts
	Sub SaveParts(parts As Model.GartaNiaObjectList(Of Part))
	Property PartList As Model.GartaNiaObjectList(Of Part)

End Interface
End Namespace
