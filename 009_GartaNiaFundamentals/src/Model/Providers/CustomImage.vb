' Abstract provider for custom images. Subclasses implement delete, save and lookup by id, while
' this base reports the CustomImage node type and parses XML through the model's shared FromXml
' with the Provider given to its constructor.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class CustomImage
        Inherits ProviderBase(Of Model.CustomImage)

        Public MustOverride Sub Delete(ByVal customImageId As Integer)
        Public MustOverride Function Save(ByVal customImage As Model.CustomImage) As Integer
        Public MustOverride Function LoadById(customImageId As Integer) As Model.CustomImage

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.CustomImage
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.CustomImage
            Return Model.CustomImage.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
