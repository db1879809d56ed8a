' Abstract provider for digital post shipments. Subclasses implement saving with a message-sync
' flag, lookups by id, document, status or search query, a String summary, and marking shipments
' completed. XML is parsed through the model's shared FromXml with this instance's Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostShipment
        Inherits ProviderBase(Of Model.DigitalPost.Shipment)

        Public MustOverride Function Save(shipment As Model.DigitalPost.Shipment, syncMessages As Boolean) As Integer
        Public MustOverride Function LoadById(id As Integer) As Model.DigitalPost.Shipment
        Public MustOverride Function LoadByDocumentId(documentId As Integer, options As Model.DigitalPost.Shipment.OptionsEnum) As Model.DigitalPost.Shipment
        Public MustOverride Function LoadByStatus(status As Model.DigitalPost.Shipment.StatusEnum) As Model.GartaNiaObjectList(Of Model.DigitalPost.Shipment)
        Public MustOverride Function LoadSummary(shipmentId As Integer) As String
        ''' <summary>
        ''' shipmentId is Optional with default 0, so a call with no argument passes 0 and the
        ''' subclass decides what 0 selects.
        ''' </summary>
        Public MustOverride Sub MarkShipmentsAsCompleted(Optional shipmentId As Integer = 0)
        Public MustOverride Function LoadBySearchQuery(searchQuery As Model.DigitalPost.SearchQuery) As Model.GartaNiaObjectList(Of Model.DigitalPost.Shipment)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.Shipment
            Return Model.DigitalPost.Shipment.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
