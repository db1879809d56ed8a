Namespace Enums
''' <summary>
''' Brackets allow the keywords as names; values are 0, 1 and 2; Favourite
''' (3), which the notes report gives its own icon, follows them.
''' </summary>
Public Enum NoteType
	[Public]
	[Private]
	[ReadOnly]
	Favourite
End Enum
End Namespace
