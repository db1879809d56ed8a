' Abstract provider for the documents of a signing envelope, keyed by internal envelope id and
' internal document id; FromXml delegates to the model's FromXml.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Signing

   Public MustInherit Class EnvelopeDocument
      Inherits ProviderBase(Of Model.Signing.EnvelopeDocument)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Signing.EnvelopeDocument
         Return Model.Signing.EnvelopeDocument.FromXml(Provider, currentElement)
      End Function


      ''' <summary>
      ''' Save is a Sub here, so unlike the Envelope provider's Save it returns nothing to the
      ''' caller.
      ''' </summary>
      Public MustOverride Sub Save(ByVal envelopeDocument As Model.Signing.EnvelopeDocument)

      Public MustOverride Sub Delete(ByVal internalEnvelopeId As Integer, ByVal internalDocumentId As Integer)

      Public MustOverride Function LoadByEnvelopeId(ByVal internalEnvelopeId As Integer, ByVal loadDocuments As Boolean) As GartaNiaObjectList(Of Model.Signing.EnvelopeDocument)

   End Class

End Namespace
