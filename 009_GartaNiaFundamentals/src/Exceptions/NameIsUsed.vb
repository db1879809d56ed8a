Namespace Exceptions
Public Class NameIsUsed
	Inherits Exception

	''' <summary>
	''' This form leaves Message at the framework's default text. Use the other overload for a
	''' specific message.
	''' </summary>
	Public Sub New()
		MyBase.New()
		'Navnet på dokumentet eksisterer allerede
	End Sub
	Public Sub New(ByVal message As String)
		MyBase.New(message)
	End Sub
End Class
End Namespace
