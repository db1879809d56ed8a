' Mirrors the receiver-system provider for sender systems. Subclasses implement saving, listing
' with a permission-check flag, lookup, deletion and an id-plus-name check. XML parsing goes
' through the model's shared FromXml with the construction-time Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostSenderSystem
        Inherits ProviderBase(Of Model.DigitalPost.DigitalPostSenderSystem)

        Public MustOverride Function Save(DigitalPostSenderSystem As Model.DigitalPost.DigitalPostSenderSystem) As Integer
        Public MustOverride Function LoadAll(checkPermissions As Boolean) As Model.GartaNiaObjectList(Of Model.DigitalPost.DigitalPostSenderSystem)
        Public MustOverride Function LoadById(id As Integer) As Model.DigitalPost.DigitalPostSenderSystem
        Public MustOverride Sub Delete(id As Integer)
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.DigitalPostSenderSystem
            Return Model.DigitalPost.DigitalPostSenderSystem.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
