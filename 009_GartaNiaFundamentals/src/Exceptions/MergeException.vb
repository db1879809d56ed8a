' Document-nested exception taking a message, optionally with the exception that caused it as the
' inner exception.
Namespace Exceptions
Partial Public Class Document
	Public Class MergeException
		Inherits Exception

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal exception As Exception)
			MyBase.New(message, exception)
		End Sub

	End Class
End Class
End Namespace
