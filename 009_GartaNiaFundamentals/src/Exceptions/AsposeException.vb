' Message-only exception nested in the partial Document class; the constructor forwards the text
' to Exception.
Namespace Exceptions
Partial Public Class Document
Public Class AsposeException
	Inherits Exception


	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub
End Class
End Class
End Namespace
