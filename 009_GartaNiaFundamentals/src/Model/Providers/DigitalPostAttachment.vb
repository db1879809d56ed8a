' Abstract provider for digital post attachments. Subclasses implement saving one attachment and
' loading a shipment's attachments by its id, and XML is parsed through the model's shared FromXml
' with this instance's Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostAttachment
        Inherits ProviderBase(Of Model.DigitalPost.Attachment)

        Public MustOverride Sub Save(attachment As Model.DigitalPost.Attachment)
        Public MustOverride Function LoadByShipmentId(shipmentId As Integer) As Model.GartaNiaObjectList(Of Model.DigitalPost.Attachment)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.Attachment
            Return Model.DigitalPost.Attachment.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
