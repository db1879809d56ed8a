' Mail template subfolder with NodeType TemplateMailFolder. IsMailFolderType and
' IsOutlookLicensedFolderType accept its type, and Create throws on a null provider.
Namespace Model.Nodes

    Public Class TemplateMailFolder
        Inherits TemplateFolderBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.TemplateMailFolder
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateMailFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TemplateMailFolder(provider)
        End Function

    End Class

End Namespace
