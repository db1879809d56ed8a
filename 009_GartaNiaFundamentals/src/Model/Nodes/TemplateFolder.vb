' Ordinary template folder with NodeType TemplateFolder. Create rejects a null provider, and the
' node shows the inherited Folder icon.
Namespace Model.Nodes

    Public Class TemplateFolder
        Inherits TemplateFolderBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.TemplateFolder
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TemplateFolder(provider)
        End Function

    End Class

End Namespace
