Namespace Enums
''' <summary>
''' Brackets allow the keywords as names; values are 0, 1 and 2.
''' </summary>
Public Enum NoteType
	[Public]
	[Private]
	[ReadOnly]
End Enum
End Namespace
