' Sets up the tree-based selection form from SelectTreeBased to pick a taxonomy node. It fixes the
' tree type and shows every node. It also supplies the error text and captions from labels.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Nodes

Namespace UITypeEditors.ActivityDesigner
Public Class AssignTaxonomy
    Inherits SelectTreeBased

    Public Sub New(ByVal workflowVersion As Model.Workflow.WorkflowVersion)
        MyBase.New(workflowVersion)
    End Sub

    Protected Overrides ReadOnly Property TreeType() As Enums.TreeType
        Get
            Return Enums.TreeType.Taxonomy
        End Get
    End Property

    ''' <summary>
    ''' No filtering is done here, so every taxonomy node is offered for selection.
    ''' </summary>
    Protected Overrides Function IsNeedShowNode(ByVal dataNode As NodeBase) As Boolean
        Return True
    End Function

    Protected Overrides ReadOnly Property SelectTreeNodeErrorText() As String
        Get
            Return Label.GetLabel("@Taxonomy_ItemMustBeSet")
        End Get
    End Property

    Protected Overrides Sub FillLabels()
        MyBase.FillLabels()
        Me.FormCaption = Label.GetLabel("@Workflow_AssignTaxonomyActivity")
        Me.LabelCaption = Label.GetLabel("@JournalItem_Select")
    End Sub

    Private Sub AssigneJournalItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Validation runs as soon as the form loads, passing False to the base class's
        ' ValidateAll.
        Me.ValidateAll(False)
    End Sub

End Class
End Namespace
