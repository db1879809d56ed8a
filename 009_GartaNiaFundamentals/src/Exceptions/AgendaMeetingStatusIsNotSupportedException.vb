' Nests a message-only exception in the partial Agenda class; the text goes straight to Exception.
Imports System

Namespace Exceptions
Partial Public Class Agenda
Public Class AgendaMeetingStatusIsNotSupportedException

	Inherits Exception
	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

End Class
End Class
End Namespace
