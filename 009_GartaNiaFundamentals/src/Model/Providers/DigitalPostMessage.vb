' Abstract provider for digital post messages. Subclasses implement saving, deleting, lookups by
' id, document, shipment or status, business-receipt updates, and retries for one message or per
' shipment. XML is parsed through the model's shared FromXml with this instance's Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostMessage
        Inherits ProviderBase(Of Model.DigitalPost.Message)

        Public MustOverride Function Save(message As Model.DigitalPost.Message) As Integer
        Public MustOverride Sub Delete(messageId As Integer)
        ''' <summary>
        ''' Takes a shipment id and returns a message list; UpdateBusinessReceipt below is the
        ''' matching write side, taking a list of receipt states.
        ''' </summary>
        Public MustOverride Function LoadByEmptyBusinessReceipts(shipmentId As Integer) As GartaNiaObjectList(Of Model.DigitalPost.Message)
        Public MustOverride Sub UpdateBusinessReceipt(receiptStates As GartaNiaObjectList(Of Model.DigitalPost.BusinessReceiptStates))
        Public MustOverride Function LoadAllByShipmentId(shipmentId As Integer) As Model.GartaNiaObjectList(Of Model.DigitalPost.Message)
        Public MustOverride Function LoadByStatus(statusPattern As Model.DigitalPost.Message.StatusEnum) As GartaNiaObjectList(Of Model.DigitalPost.Message)
        Public MustOverride Function LoadById(id As Integer) As Model.DigitalPost.Message
        Public MustOverride Sub Retry(messageId As Integer)
        ''' <summary>
        ''' RetryErrored works per shipment id, while Retry above targets a single message id.
        ''' </summary>
        Public MustOverride Sub RetryErrored(shipmentId As Integer)
        Public MustOverride Function LoadByDocumentId(documentId As Integer) As Model.DigitalPost.Message

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.Message
            Return Model.DigitalPost.Message.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
