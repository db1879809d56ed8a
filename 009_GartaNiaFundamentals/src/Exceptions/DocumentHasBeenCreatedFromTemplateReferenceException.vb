' Document-nested exception built from a message, optionally with the inner exception that
' triggered it so the cause is kept.
Namespace Exceptions
Partial Public Class Document
  Public Class DocumentHasBeenCreatedFromTemplateReferenceException
    Inherits Exception

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			MyBase.New(message, innerException)
		End Sub
	End Class
End Class
End Namespace
