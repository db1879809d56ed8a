' Common base for the four template folder kinds. All of them show the Folder icon, because none
' of the shown subclasses overrides Image. Create maps a NodeType to the matching subclass, and
' IsTemplateFolderType tests for the same four types, so adding a kind means extending both Select
' Case blocks.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

    Public Class TemplateFolderBase
        Inherits TemplateBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Throws ArgumentNullException for a missing provider, and a plain Exception naming the
        ''' type for anything else, such as TemplateMailRoot or TemplateArchiveFolder.
        ''' </summary>
        Public Shared Function Create(provider As Provider, nodeType As NodeType) As TemplateFolderBase
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Select Case nodeType
                Case NodeType.TemplateFolder
                    Return New TemplateFolder(provider)
                Case NodeType.TemplateMailFolder
                    Return New TemplateMailFolder(provider)
                Case NodeType.TemplateReportFolder
                    Return New TemplateReportFolder(provider)
                Case NodeType.TemplatePhraseLibraryFolder
                    Return New TemplatePhraseLibraryFolder(provider)

                Case Else
                    Throw New Exception("Node type " & nodeType.ToString & " is not supported for creating template folder!")
            End Select
        End Function


        Public Overrides ReadOnly Property Image As Images
            Get
                Return Images.Folder
            End Get
        End Property

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Return MyBase.ToXml(parentElement)
        End Function

        ''' <summary>
        ''' Narrower than TemplateBase.IsTempleteFolderType: every root type and
        ''' TemplateArchiveFolder return False here.
        ''' </summary>
        Public Shared Function IsTemplateFolderType(type As NodeType) As Boolean

            Select Case type
                Case NodeType.TemplateFolder, NodeType.TemplateMailFolder, NodeType.TemplateReportFolder, NodeType.TemplatePhraseLibraryFolder
                    Return True
            End Select
            Return False

        End Function
    End Class

End Namespace
