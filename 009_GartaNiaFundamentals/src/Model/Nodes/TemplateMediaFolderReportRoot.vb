' Node for the media folder report root (Id -8), built as a leaf by CreateMediaFolderReportRoot.
' For its node type, IsFolderTypeWithoutPermissionCheck returns True and
' IsDeletedRefNodeTypeCanRestoreToNewLocation returns False. Image is MediaFolderReportRoot.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateMediaFolderReportRoot
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.TemplateMediaFolderReportRoot
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateMediaFolderReportRoot
            Return CreateMediaFolderReportRoot(provider)
        End Function

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.MediaFolderReportRoot
            End Get
        End Property
    End Class

End Namespace
