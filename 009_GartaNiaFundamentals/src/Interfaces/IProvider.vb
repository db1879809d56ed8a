' Exposes the web service provider an object uses.
Namespace Interfaces
Public Interface IProvider
	Property Provider As Model.Providers.WebService.Provider
End Interface
End Namespace
