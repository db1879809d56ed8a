' Plain data pair linking an explorer column descriptor id to a string value, with no validation
' or behavior.
Namespace Model.Explorers
Public Class ExplorerColumnDescriptorResponse

	Private _ExplorerColumnDescriptorId As Integer
	Private _Value As String

	Public Property ExplorerColumnDescriptorId As Integer
		Get
			Return _ExplorerColumnDescriptorId
		End Get
		Set(value As Integer)
			_ExplorerColumnDescriptorId = value
		End Set
	End Property

	Public Property Value As String
		Get
			Return _Value
		End Get
		Set(value As String)
			_Value = value
		End Set
	End Property
End Class
End Namespace
