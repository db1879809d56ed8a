' Abstract contract for signer role types: save, delete, load by id or all, an in-use test and a
' name check. Subclasses supply storage, and the base turns XML elements into SignerRoleType
' objects through the model's own FromXml.
Imports System.Xml

Namespace Model.Providers.Signing
  Public MustInherit Class SignerRoleType
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Signing.SignerRoleType)

    Public MustOverride Function Save(ByVal signerRoleType As GartaNia.Fundamentals.Model.Signing.SignerRoleType) As Integer
    Public MustOverride Sub Delete(ByVal signerRoleTypeId As Integer)
    Public MustOverride Function LoadById(ByVal signerRoleTypeId As Integer) As GartaNia.Fundamentals.Model.Signing.SignerRoleType
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRoleType)
    ''' <summary>
    ''' Answers for one type id as a Boolean, so callers can test before Delete; nothing here
    ''' enforces that order.
    ''' </summary>
    Public MustOverride Function InUse(ByVal signerRoleTypeId As Integer) As Boolean
    Public MustOverride Function CheckName(ByVal signerRoleTypeId As Integer, ByVal name As String) As Boolean

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Signing.SignerRoleType
      Return GartaNia.Fundamentals.Model.Signing.SignerRoleType.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
