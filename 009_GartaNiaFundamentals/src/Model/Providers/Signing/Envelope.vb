' Abstract provider for signing envelopes: FromXml delegates to the model's FromXml with Provider.
' Derived classes implement saving, status updates, deletion and several ways of loading
' envelopes.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Signing

   Public MustInherit Class Envelope
      Inherits ProviderBase(Of Model.Signing.Envelope)

      Public Sub New(ByVal provider As Provider)
         MyBase.New(provider)
      End Sub

      Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Signing.Envelope
         Return Model.Signing.Envelope.FromXml(Provider, currentElement)
      End Function


      Public MustOverride Function Save(ByVal envelope As Model.Signing.Envelope) As Integer

      ''' <summary>
      ''' Takes status, sub-status, status text and status time for one internal envelope id;
      ''' signExpireDate is nullable, so Nothing may be passed for it.
      ''' </summary>
      Public MustOverride Function SaveStatus(ByVal internalEnvelopeId As Integer,
                                              ByVal status As SigningEnums.EnvelopeStatus,
                                              ByVal statusDateTime As Date,
                                              ByVal statusText As String,
                                              ByVal subStatus As SigningEnums.EnvelopeSubStatus,
                                              ByVal signExpireDate As DateTime?) As Integer


      Public MustOverride Sub Delete(ByVal internalEnvelopeId As Integer)

      ''' <summary>
      ''' Takes no arguments and returns an Integer, unlike Delete, which is a Sub keyed by internal
      ''' envelope id.
      ''' </summary>
      Public MustOverride Function DeleteObsolete() As Integer

      Public MustOverride Function LoadById(ByVal internalEnvelopeId As Integer) As Model.Signing.Envelope

      Public MustOverride Function LoadActive() As GartaNiaObjectList(Of Model.Signing.Envelope)

      Public MustOverride Function LoadByDocumentId(ByVal documentId As Integer, ByVal loadSigners As Boolean) As GartaNiaObjectList(Of Model.Signing.Envelope)

      Public MustOverride Function LoadBySearchQuery(ByVal searchQuery As Model.Signing.SearchQuery) As GartaNiaObjectList(Of Model.Signing.Envelope)

      Public MustOverride Function LoadBySimpleSearch(ByVal searchText As String, ByVal recordIdString As String) As GartaNiaObjectList(Of Model.Signing.Envelope)

   End Class

End Namespace
