Namespace Interfaces
''' <summary>
''' Implementers decide in CanClose whether to close, given the two save flags.
''' </summary>
Public Interface IClosable
	' need The form will be closed without cancelInput checking for an object that was created in a dialog
	Function CanClose(saveInMemoryWithoutConfirmation As Boolean, savePropertiesOnFileTypeChange As Boolean) As Boolean
End Interface
End Namespace
