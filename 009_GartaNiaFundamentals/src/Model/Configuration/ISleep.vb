' Exposes an integer sleep setting for a configured component.
Namespace Model.Configuration
Public Interface ISleep
	Property Sleep As Integer
End Interface
End Namespace
