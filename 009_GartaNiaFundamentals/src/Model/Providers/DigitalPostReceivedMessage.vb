' Abstract provider for received digital post messages. Subclasses implement saving a message with
' an import-only flag, saving and retrying message ids passed as single strings, and loading by
' system id with status, retry, count and sort options. XML is parsed through the model's shared
' FromXml.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostReceivedMessage
        Inherits ProviderBase(Of Model.DigitalPost.DigitalPostReceivedMessage)


        Public MustOverride Sub SaveMessageUUIdList(messageUUIdList As String)

        Public MustOverride Sub Save(message As Model.DigitalPost.DigitalPostReceivedMessage, importOnly As Boolean)

        ''' <summary>
        ''' Combines all filters in one call: status, inclusion of items not ready for retry, an
        ''' item count, ascending order and retry items.
        ''' </summary>
        Public MustOverride Function LoadBySystemId(systemId As Integer, status As Model.DigitalPost.DigitalPostReceivedMessage.ReceivedMessageStatus, loadNotReadyForRetry As Boolean, numberOfItems As Integer, useAscSorting As Boolean, loadRetryItems As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage)

        Public MustOverride Sub RetryFailed(messageIdList As String)


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.DigitalPostReceivedMessage
            Return Model.DigitalPost.DigitalPostReceivedMessage.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
