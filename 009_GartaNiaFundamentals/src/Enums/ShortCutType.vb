Namespace Enums
''' <summary>
''' Unknown is 0, the value of an unset field.
''' </summary>
Public Enum ShortCutType
	Unknown
	DocumentLetterMergeSource
    ' Further members that callers use, numbered after the last value in order of first use.
    LetterMergeSource = DocumentLetterMergeSource
End Enum
End Namespace
