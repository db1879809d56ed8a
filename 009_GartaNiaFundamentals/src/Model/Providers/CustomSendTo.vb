' Abstract provider for custom send-to entries. Subclasses implement save, delete, listing all or
' by ItemType, and a per-user load grouped into a dictionary keyed by ItemType. XML is parsed by
' the model's shared FromXml using this instance's Provider.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class CustomSendTo
        Inherits ProviderBase(Of Model.CustomSendTo)

        Public MustOverride Function Save(customSendTo As Model.CustomSendTo) As Integer
        Public MustOverride Function LoadAll() As Model.GartaNiaObjectList(Of Model.CustomSendTo)
        Public MustOverride Function LoadByTypeId(typeId As Model.CustomSendTo.ItemType) As Model.GartaNiaObjectList(Of Model.CustomSendTo)
        ''' <summary>
        ''' The result is a GartaNiaDictionary whose values are lists, one list per ItemType key.
        ''' </summary>
        Public MustOverride Function LoadAllByCurrentUserId() As Model.GartaNiaDictionary(Of Model.CustomSendTo.ItemType, Model.GartaNiaObjectList(Of Model.CustomSendTo))
        Public MustOverride Function Delete(id As Integer) As Integer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.CustomSendTo
            Return Model.CustomSendTo.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
