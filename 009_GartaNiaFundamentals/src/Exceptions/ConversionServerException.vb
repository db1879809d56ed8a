' Top-level message-only exception; the single constructor hands its text to the Exception base.
Namespace Exceptions
Public Class ConversionServerException
	Inherits Exception

	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub

End Class
End Namespace
