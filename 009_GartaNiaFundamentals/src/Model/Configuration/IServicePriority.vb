' Exposes an integer priority for a configured service.
Namespace Model.Configuration
Public Interface IServicePriority
	Property ServicePriority As Integer
End Interface
End Namespace
