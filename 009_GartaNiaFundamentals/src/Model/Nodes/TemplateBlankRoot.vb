' Node for the blank templates root (Id -4). Create goes through CreateBlankTemplatesRoot, so the
' reserved Id and localized name are set. The node has HasChildren False, and Image always returns
' BlankTemplatesRoot.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateBlankRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateBlankRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateBlankRoot
            Return CreateBlankTemplatesRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.BlankTemplatesRoot
            End Get
        End Property
    End Class

End Namespace
