' Adds an application name and a source id to log entries.
Namespace Interfaces
Public Interface IAddigionalLogArgumentsSupport
	Property ApplicationName As String
	Property SourceId As Integer
End Interface
End Namespace
