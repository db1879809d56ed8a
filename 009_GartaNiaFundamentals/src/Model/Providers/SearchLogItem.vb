' Abstract search log provider: FromXml delegates to the model's FromXml with Provider, and
' derived classes implement LoadLog, which returns log items for a SearchQuery.
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers

   Public MustInherit Class SearchLogItem
      Inherits ProviderBase(Of Model.SearchLogItem)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.SearchLogItem
         Return Model.SearchLogItem.FromXml(Provider, currentElement)
      End Function

      Public MustOverride Function LoadLog(searchQuery As SearchQuery) As GartaNiaObjectList(Of Model.SearchLogItem)

   End Class

End Namespace
