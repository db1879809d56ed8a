' A value type that bundles a node type, a record id and a user id, set together by its
' constructor. Because it is a structure, each copy is independent, so changing a property on a
' copy leaves the original unchanged.
Namespace Structures

	Public Structure DependenceEntry

		Private _Type As Enums.NodeType
		Public Property [Type]() As Enums.NodeType
			Get
				Return _Type
			End Get
			Set(ByVal value As Enums.NodeType)
				_Type = value
			End Set
		End Property

		Private _RecordId As Integer
		Public Property RecordId() As Integer
			Get
				Return _RecordId
			End Get
			Set(ByVal value As Integer)
				_RecordId = value
			End Set
		End Property

		Private _UserId As Integer
		Public Property UserID() As Integer
			Get
				Return _UserId
			End Get
			Set(ByVal value As Integer)
				_UserId = value
			End Set
		End Property

		Public Sub New(ByVal type As Enums.NodeType, ByVal recordId As Integer, ByVal userId As Integer)
			Me.Type = type
			Me.RecordId = recordId
			Me.UserID = userId
		End Sub

	End Structure

End Namespace
