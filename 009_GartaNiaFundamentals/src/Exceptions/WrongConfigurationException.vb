' Exception nested in the partial AutomaticFileCreation class that can carry an ExceptionType
' value, a string of unknown parts and an inner exception. Both extra values are read-only and set
' by the constructors, which add one argument at a time; only the four-argument form keeps an
' inner exception.
Namespace Exceptions
Partial Public Class AutomaticFileCreation
	Public Class WrongConfigurationException
		Inherits Exception

#Region "Properties"
		''' <summary>
		''' With the message-only constructor this stays at the enum's zero value.
		''' </summary>
		Private _ExceptionType As Model.Integration.AutomaticFileCreation.ExceptionType
		Public ReadOnly Property ExceptionType() As Model.Integration.AutomaticFileCreation.ExceptionType
			Get
				Return _ExceptionType
			End Get
		End Property


		Private _UnknownParts As String = String.Empty
		Public ReadOnly Property UnknownParts() As String
			Get
				Return _UnknownParts
			End Get
		End Property
#End Region


		Public Sub New(ByVal message As String)
			MyBase.New(message)
		End Sub

		Public Sub New(ByVal message As String, ByVal exceptionType As Model.Integration.AutomaticFileCreation.ExceptionType)
			MyBase.New(message)
			Me._ExceptionType = exceptionType
		End Sub

		Public Sub New(ByVal message As String, ByVal exceptionType As Model.Integration.AutomaticFileCreation.ExceptionType, ByVal unknownParts As String)
			MyBase.New(message)
			Me._ExceptionType = exceptionType
			Me._UnknownParts = unknownParts
		End Sub

		Public Sub New(ByVal message As String, ByVal exceptionType As Model.Integration.AutomaticFileCreation.ExceptionType, ByVal unknownParts As String, ByVal innerException As Exception)
			MyBase.New(message, innerException)
			Me._ExceptionType = exceptionType
			Me._UnknownParts = unknownParts
		End Sub
	End Class

End Class
End Namespace
