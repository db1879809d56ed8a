' Optional link from a XAML control to an information field, by name.
Namespace Interfaces
Public Interface IXamlLinkedToInfoField
	Property SupportLinkToInformationField As Boolean
	Property InfoFieldSystemName As String
	Property InfoFieldText As String
End Interface
End Namespace
