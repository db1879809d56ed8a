' Template tree node with NodeType TemplateOU and the OU icon. It has no Create factory or
' reserved Id, and IsTempleteFolderType returns False for its type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateOU
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateOU
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.OU
            End Get
        End Property
    End Class

End Namespace
