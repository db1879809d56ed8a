' Tree node for a template archive folder that carries a template count and a folder type and
' writes both as extra XML attributes.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateArchiveFolderNode
        Inherits NodeBase

        Public Property TemplateCount As Integer
        Public Property FolderType As TemplateArchiveFolder.FolderTypes

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateArchiveFolder
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' Base attributes are written first. folderType is stored as its integer value, so
            ' renumbering TemplateArchiveFolder.FolderTypes changes what ends up in the XML.
            Dim e As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(e, "templateCount", Me.TemplateCount)
            SetAttribute(e, "folderType", CInt(Me.FolderType))
            Return e
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.ArchiveFolder
            End Get
        End Property
    End Class

End Namespace
