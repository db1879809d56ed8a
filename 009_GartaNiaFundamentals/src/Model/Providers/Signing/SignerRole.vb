' Abstract contract for storing signer roles and querying them by id, by role type or in full,
' plus three checks. Each check receives the role's own id and its role type id, together with the
' value being tested: a name, a linked picker id or a SigningEnums.SignerRole. Subclasses
' implement storage, and the base maps XML elements to SignerRole objects.
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Signing
  Public MustInherit Class SignerRole
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Signing.SignerRole)

    Public MustOverride Function Save(ByVal signerRole As GartaNia.Fundamentals.Model.Signing.SignerRole) As Integer
    Public MustOverride Sub Delete(ByVal signerRoleId As Integer)
    Public MustOverride Function LoadById(ByVal signerRoleId As Integer) As GartaNia.Fundamentals.Model.Signing.SignerRole
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRole)
    ''' <summary>
    ''' loadOnlySigners is passed through to the implementation, which decides which roles of the
    ''' given type to leave out.
    ''' </summary>
    Public MustOverride Function LoadByRoleType(ByVal roleTypeId As Integer, ByVal loadOnlySigners As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SignerRole)
    Public MustOverride Function CheckName(ByVal signerRoleId As Integer, ByVal signerRoleTypeId As Integer, ByVal name As String) As Boolean
    Public MustOverride Function CheckLinkedPicker(ByVal signerRoleId As Integer, ByVal signerRoleTypeId As Integer, ByVal linkedPickerId As Integer) As Boolean
    Public MustOverride Function CheckRole(ByVal signerRoleId As Integer, ByVal signerRoleTypeId As Integer, ByVal signerRole As SigningEnums.SignerRole) As Boolean

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives on the model type; this override only supplies the Provider alongside the
    ''' element.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Signing.SignerRole
      Return GartaNia.Fundamentals.Model.Signing.SignerRole.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
