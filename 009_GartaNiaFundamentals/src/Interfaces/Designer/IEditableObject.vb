' Editable object that reports whether it exists and gives its integer key.
Namespace Interfaces.Designer
Public Interface IEditableObject
	Function ObjectIsCreated() As Boolean
	Function GetPrimaryKey() As Integer
End Interface
End Namespace
