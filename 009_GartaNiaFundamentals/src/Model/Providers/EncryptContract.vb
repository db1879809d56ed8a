' Abstract provider for encrypt contracts with a read-only storage contract: implementations load
' one contract by id or all contracts, and no save or delete is declared. The base fixes XML
' mapping through Model.EncryptContract.FromXml and reports NodeType.EncryptContract.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Namespace Model.Providers

    Public MustInherit Class EncryptContract
        Inherits ProviderBase(Of Model.EncryptContract)

#Region "Constructors"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.EncryptContract
            Return Model.EncryptContract.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.EncryptContract
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadById(encryptContractId As Integer) As Model.EncryptContract

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.EncryptContract)

#End Region

    End Class

End Namespace
