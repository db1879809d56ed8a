Namespace Interfaces
''' <summary>
''' Exposes the conversations an object holds as a GartaNiaObjectList.
''' </summary>
Public Interface IObjectWithConversations
	Property ConversationItems As Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
End Interface
End Namespace
