Namespace Model.Providers.WebService.ConversationV2
    ''' <summary>
    ''' Members of the abstract provider that this storage does not serve: each throws
    ''' NotImplementedException, as the provider's other unsupported members do.
    ''' </summary>
    Partial Public Class Conversation

        Public Overrides Sub SaveListForObject(provider As GartaNia.Fundamentals.Model.Provider, recordId As Integer, tableId As GartaNia.Fundamentals.Enums.TableId, ConversationItems As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of GartaNia.Fundamentals.Model.ConversationV2.Conversation), parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer)
            Throw New NotImplementedException("SaveListForObject is not implemented in WebServiceProvider")
        End Sub

        Public Overrides Function Delete(conversationId As Integer, parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer) As Integer
            Throw New NotImplementedException("Delete is not implemented in WebServiceProvider")
        End Function

    End Class
End Namespace
