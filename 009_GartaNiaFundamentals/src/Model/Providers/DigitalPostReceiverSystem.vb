' Abstract provider for digital post receiver systems. Subclasses implement saving, listing with a
' permission-check flag, lookup, deleting and a name check that also takes an id. XML is parsed
' through the model's shared FromXml with this Provider.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class DigitalPostReceiverSystem
        Inherits ProviderBase(Of Model.DigitalPost.DigitalPostReceiverSystem)

        Public MustOverride Function Save(DigitalPostReceiverSystem As Model.DigitalPost.DigitalPostReceiverSystem) As Integer
        Public MustOverride Function LoadAll(checkPermissions As Boolean) As Model.GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceiverSystem)
        Public MustOverride Function LoadById(id As Integer) As Model.DigitalPost.DigitalPostReceiverSystem
        Public MustOverride Sub Delete(id As Integer)
        ''' <summary>
        ''' Receives the id along with the name, so a subclass can leave the record's own name out
        ''' of the check.
        ''' </summary>
        Public MustOverride Function CheckName(id As Integer, name As String) As Boolean


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.DigitalPostReceiverSystem
            Return Model.DigitalPost.DigitalPostReceiverSystem.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
