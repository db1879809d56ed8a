Namespace Enums
''' <summary>
''' Unknown is 0, the value of an unset field.
''' </summary>
Public Enum ShortCutType
	Unknown
	DocumentLetterMergeSource
End Enum
End Namespace
