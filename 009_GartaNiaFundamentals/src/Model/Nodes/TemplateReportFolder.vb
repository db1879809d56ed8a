' Report template subfolder with NodeType TemplateReportFolder. IsReportFolderType groups it with
' the report root, and Create rejects a null provider before constructing the node.
Namespace Model.Nodes

    Public Class TemplateReportFolder
        Inherits TemplateFolderBase

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.TemplateReportFolder
        End Sub

        Public Shared Shadows Function Create(provider As Provider) As TemplateReportFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TemplateReportFolder(provider)
        End Function

    End Class

End Namespace
