' Template folder in the organization hierarchy; instances come from Create, which rejects a
' missing provider, and convert to a Nodes.TemplateFolder node.
Namespace Model.HierachyItems.Organization

    Public NotInheritable Class TemplateFolder
        Inherits OrganizationItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Static Methods"

        Public Overloads Shared Function Create(provider As Provider) As TemplateFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim res As New TemplateFolder(provider)

            Return res

        End Function

#End Region

        Public Shadows Function ToNodeBase() As Nodes.NodeBase
            ' Shadows rather than overrides, so this version runs only through a
            ' TemplateFolder-typed reference; ParentType goes into NodeType.
            Return New Nodes.TemplateFolder(Me.Provider) With {.Id = Me.Id, .Name = Me.DisplayName, .Description = Me.Description, .Parent = Me.ParentId, .NodeType = Me.ParentType}
        End Function

    End Class
End Namespace
