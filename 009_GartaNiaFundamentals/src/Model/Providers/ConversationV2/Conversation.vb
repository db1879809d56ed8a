' Abstract provider for conversation entries attached to a parent record identified by a record id
' and TableId. Subclasses implement saving one entry or a whole list, deleting, updating
' mentioned-user ids, and loading by parent either fully or page by page. Save, SaveListForObject
' and Delete all carry a parent log entry id and a log entry data id. XML is parsed through the
' model's shared FromXml with this instance's Provider.
Namespace Model.Providers.ConversationV2

    Public MustInherit Class Conversation
        Inherits Model.Providers.ProviderBase(Of Model.ConversationV2.Conversation)

        Public MustOverride Function Save(conversation As Model.ConversationV2.Conversation, parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer) As Integer
        Public MustOverride Sub SaveListForObject(provider As Model.Provider, recordId As Integer, tableId As Enums.TableId, ConversationItems As Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation), parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer)
        Public MustOverride Sub UpdateMentionedUsersIDs(recordId As Integer, IDs As String)
        Public MustOverride Function LoadByParent(recordId As Integer, tableId As Enums.TableId) As Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
        Public MustOverride Function Delete(conversationId As Integer, parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer) As Integer
        ''' <summary>
        ''' conversationLoadingInfo is ByRef, so the subclass can replace the caller's object as
        ''' well as returning the page.
        ''' </summary>
        Public MustOverride Function LoadByParentAndPaging(recordId As Integer, tableId As Enums.TableId, amountPerPage As Integer, previousLoadedPageMinDate As Date, ByRef conversationLoadingInfo As Model.ConversationV2.ConversationLoadingInfo) As Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.ConversationV2.Conversation
            Return Model.ConversationV2.Conversation.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
