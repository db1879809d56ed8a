' Top-level message-only exception forwarding its text to Exception.
Namespace Exceptions
Public Class SearchServiceException
	Inherits Exception

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub
End Class
End Namespace
