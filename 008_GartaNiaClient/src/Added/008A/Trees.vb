' The trees of the meta form designer (forms, fields) and of the templates, written from their
' callers in this part (MetaFormsExplorerForm, ExplorerManager).
Namespace UI.GartaniaTreeView

    ''' <summary>The tree of the meta forms (the form designer's forms and their folders).</summary>
    Public Class Forms
        Inherits GartaniaTreeView

        Public Sub New()
        End Sub

        Public Sub New(crumbBar As DevComponents.DotNetBar.CrumbBar)
            MyBase.New(crumbBar)
            TreeType = Fundamentals.Enums.TreeType.DesignerModelForm
        End Sub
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
