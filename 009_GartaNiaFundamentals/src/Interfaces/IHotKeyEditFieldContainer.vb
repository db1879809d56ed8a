' Holds an editor container for hot keys, reports whether they were altered, and saves them.
Imports GartaNia.Fundamentals.Enums

Namespace Interfaces
Public Interface IHotKeyEditFieldContainer
	ReadOnly Property HotKeysHasBeenAltered() As Boolean
	Property HotKeysEidtorContainer() As HotKeysEidtorContainer
	Sub SaveHotKeys()
End Interface
End Namespace
