' Exception nested in AutomaticFileCreation, built from a message alone or together with the inner
' exception that caused it.
Namespace Exceptions
Partial Public Class AutomaticFileCreation
Public Class NotFoundAutomaticFileCreationException
        Inherits Exception

#Region "Properties"

#End Region

		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub
		Public Sub New(ByVal message As String, ByVal innerException As Exception)
			MyBase.New(message, innerException)
		End Sub

	End Class
End Class
End Namespace
