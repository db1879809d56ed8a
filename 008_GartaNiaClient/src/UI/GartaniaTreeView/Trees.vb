' The trees of the meta form designer (forms, fields) and of the templates, written from their
' callers in this part (MetaFormsExplorerForm, ExplorerManager).
Namespace UI.GartaniaTreeView

    ''' <summary>The tree of the meta forms (the form designer's forms and their folders).</summary>
    Public Class Forms
        Inherits GartaniaTreeView

        Public Sub New()
        End Sub

        ''' <summary>The tree of the forms explorer: its root (the designer's forms) is there when it is made.</summary>
        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            TreeType = Fundamentals.Enums.TreeType.DesignerModelForm
            If Provider IsNot Nothing Then Nodes.Add(CreateTreeNode(Fundamentals.Model.Nodes.DesignerModelFormNode.LoadTreeRoot(Provider)))
        End Sub

        ''' <summary>The form folders (groups) and forms under model.</summary>
        Protected Overrides Function LoadChildren(model As Fundamentals.Model.Nodes.NodeBase) As IEnumerable(Of Fundamentals.Model.Nodes.NodeBase)
            Return Fundamentals.Model.Nodes.DesignerModelFormNode.LoadTreeLevel(Provider, model.Id, model.NodeType)
        End Function
    End Class

    ''' <summary>The tree of the meta fields (the form designer's fields and their folders).</summary>
    Public Class Fields
        Inherits GartaniaTreeView

        Public Sub New()
        End Sub

        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            TreeType = Fundamentals.Enums.TreeType.DesignerField
        End Sub
    End Class

    ''' <summary>The tree of the document templates and their folders.</summary>
    Public Class Template
        Inherits GartaniaTreeView

        Public Sub New()
        End Sub

        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            TreeType = Fundamentals.Enums.TreeType.Template
        End Sub
    End Class

End Namespace
