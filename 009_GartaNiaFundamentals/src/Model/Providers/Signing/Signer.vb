' Abstract persistence contract for signers: save, status update, delete, load by internal id and
' load all signers of an envelope. The base only passes on the Provider and maps XML elements to
' Signer objects.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Signing
  Public MustInherit Class Signer
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Signing.Signer)

    Public MustOverride Function Save(ByVal signer As Model.Signing.Signer) As Integer
    ''' <summary>
    ''' Sets the status and the rejection reason in one call, separate from the full Save, so a
    ''' status change need not resend the whole signer.
    ''' </summary>
    Public MustOverride Sub SaveStatus(ByVal internalSignerId As Integer, ByVal status As SigningEnums.SignerStatus, ByVal rejectedReason As String)
    Public MustOverride Sub Delete(ByVal internalSignerId As Integer)
    Public MustOverride Function LoadById(ByVal internalSignerId As Integer) As GartaNia.Fundamentals.Model.Signing.Signer


    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) _
            As GartaNia.Fundamentals.Model.Signing.Signer
      Return GartaNia.Fundamentals.Model.Signing.Signer.FromXml(Provider, currentElement)
    End Function
    Public MustOverride Function LoadByEnvelope(ByVal internalEnvelopeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.Signer)
  End Class
End Namespace
