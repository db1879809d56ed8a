' Template tree node whose NodeType is TemplateFiletype and whose icon is zTemplate_FileTypeRoot.
' It has no Create factory and no reserved Id, and IsTempleteFolderType returns False for its node
' type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateFileType
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateFiletype
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.zTemplate_FileTypeRoot
            End Get
        End Property
    End Class

End Namespace
