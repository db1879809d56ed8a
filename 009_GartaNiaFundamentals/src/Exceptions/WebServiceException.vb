Namespace Exceptions
Partial Public Class Document
''' <summary>
''' Raised for a web service failure. No inner exception is kept with it.
''' </summary>
Public Class WebServiceException
	Inherits Exception


	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub
End Class
End Class
End Namespace
