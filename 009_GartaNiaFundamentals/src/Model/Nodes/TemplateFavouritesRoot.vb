' Node for the favourites root (Id -3), built through CreateFavouritesRoot, which, unlike the
' other roots, links it to Parent 0 with ParentNodeType TemplateFolder. HasChildren is False and
' Image is always FavouritesRoot.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateFavouritesRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateFavouritesRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateFavouritesRoot
            Return CreateFavouritesRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.FavouritesRoot
            End Get
        End Property
    End Class

End Namespace
