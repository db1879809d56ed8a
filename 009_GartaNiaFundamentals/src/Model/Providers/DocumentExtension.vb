' Declares the abstract data-access contract for document extension records. A concrete subclass
' supplies the storage work of loading, saving, deleting, usage checks and name checks. This base
' fixes how an XML element becomes a Model.DocumentExtension and which node type the provider
' reports. Because the class is MustInherit, it can only be used through a subclass that
' implements every MustOverride member.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Providers

    Public MustInherit Class DocumentExtension
        Inherits ProviderBase(Of Model.DocumentExtension)

#Region "Constructor"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Parsing stays in the model class's shared FromXml; the provider only passes along its
        ''' inherited Provider value together with the element.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentExtension
            Return Model.DocumentExtension.FromXml(Provider, currentElement)
        End Function

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentExtension
            End Get
        End Property

#End Region

#Region "Methods"

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.DocumentExtension)

        Public MustOverride Function LoadById(documentExtensionId As Integer) As Model.DocumentExtension

        Public MustOverride Function LoadByExtension(extension As String) As Model.DocumentExtension

        Public MustOverride Function Save(documentExtension As Model.DocumentExtension) As Integer

        Public MustOverride Sub Delete(documentExtensionId As Integer)

        Public MustOverride Function InUse(extension As String) As Boolean

        Public MustOverride Function CheckName(documentExtensionId As Integer, [extension] As String) As Boolean

#End Region

    End Class

End Namespace
