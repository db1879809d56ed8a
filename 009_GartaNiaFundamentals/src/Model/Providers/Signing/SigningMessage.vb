' Abstract contract for signing messages: save, load all or by id, delete, a usage test and a
' title check, with XML parsing delegated to SigningMessage.FromXml. Unlike the other signing
' providers, it overrides NodeType to report a fixed value.
Imports System.Xml

Namespace Model.Providers.Signing
  Public MustInherit Class SigningMessage
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Signing.SigningMessage)

    Public Overrides ReadOnly Property NodeType() As Enums.NodeType
      Get
        Return GartaNia.Fundamentals.Enums.NodeType.SigningMessage
      End Get
    End Property

    Public MustOverride Function Save(ByVal message As GartaNia.Fundamentals.Model.Signing.SigningMessage) As Integer
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Signing.SigningMessage)
    Public MustOverride Sub Delete(ByVal messageId As Integer)
    Public MustOverride Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.Signing.SigningMessage
    Public MustOverride Function IsUsed(ByVal id As Integer) As Boolean
    ''' <summary>
    ''' Takes the title first and the id second, the reverse of every other CheckName in these
    ''' providers, so argument order must be checked when calling it.
    ''' </summary>
    Public MustOverride Function CheckName(ByVal title As String, ByVal messageId As Integer) As Boolean

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Signing.SigningMessage
      Return GartaNia.Fundamentals.Model.Signing.SigningMessage.FromXml(Provider, currentElement)
    End Function
  End Class
End Namespace
