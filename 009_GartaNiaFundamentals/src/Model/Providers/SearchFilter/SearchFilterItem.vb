' Abstract provider for search filter items that only converts XML, forwarding each element and
' Provider to the model's shared FromXml.
Namespace Model.Providers.SearchFilter
   Public MustInherit Class SearchFilterItem
      Inherits ProviderBase(Of Model.SearchFilter.SearchFilterItem)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchFilter.SearchFilterItem
         Return Model.SearchFilter.SearchFilterItem.FromXml(Provider, currentElement)
      End Function
   End Class


End Namespace
