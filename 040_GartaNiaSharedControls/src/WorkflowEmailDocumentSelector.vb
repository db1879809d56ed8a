' Dialog for picking one document and the version type to send, producing a workflow email
' document from that choice. The second constructor pre-fills the checkboxes and the node picker
' from an existing document. The Add button builds a new document object from the picker and
' checkboxes. It closes with OK only when a node is selected. The read-only property exposes the
' field both paths write to.
Imports GartaNia.Fundamentals
Imports GartaNia.Client.Common

Public Class WorkflowEmailDocumentSelector

#Region "Class variables"
    ''' <summary>
    ''' Set by the second constructor, then replaced by a new instance on every Add click, including
    ''' clicks that fail because no node is selected.
    ''' </summary>
    Private _WorkflowEmailDocument As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocument
    Public ReadOnly Property WorkflowEmailDocument() As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocument
        Get
            Return _WorkflowEmailDocument
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Any send type other than ActiveVersion ticks the latest-version box, so the dialog opens
    ''' with exactly one box ticked.
    ''' </summary>
    Public Sub New(ByVal workflowEmailDocument As GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocument)
        Me.New()
        _WorkflowEmailDocument = workflowEmailDocument
        With _WorkflowEmailDocument
            'Set document version type to send
            If _WorkflowEmailDocument.SendType = GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType.ActiveVersion Then
                ActiveVersionCheckBox.Checked = True
            Else
                LatestVersionCheckBox.Checked = True
            End If

            'Set selected document path
            Dim selectedNode As Fundamentals.Model.Nodes.NodeBase = GartaNia.Fundamentals.Model.Nodes.Document.Create(CType(My.Application.Provider, GartaNia.Fundamentals.Model.Provider))
            selectedNode.Id = .Id
            selectedNode.NodeType = GartaNia.Fundamentals.Enums.NodeType.Document
            selectedNode.Path = .Location
            selectedNode.Name = .Title
            CType(selectedNode, Fundamentals.Model.Nodes.Document).OverridenImage = .Image
            Me.DocumentNodePicker.SelectedNode = selectedNode
        End With
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>
    ''' A new instance is assigned before the selection check, so a False result leaves the field
    ''' holding an unfilled object. If the latest-version box is ticked it wins even when both are
    ''' ticked; with neither ticked the send type is ActiveVersion.
    ''' </summary>
    Private Function CreateWorkflowEmailDocument() As Boolean
        _WorkflowEmailDocument = New GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.WorkflowEmailDocument
        With _WorkflowEmailDocument
            'Check if document path is selected
            If DocumentNodePicker.SelectedNode Is Nothing Then
                Return False
            End If

            'Set selected document path and its type
            .Id = Me.DocumentNodePicker.SelectedNode.Id
            If LatestVersionCheckBox.Checked Then
                .SendType = GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType.LatestVersion
            Else
                .SendType = GartaNia.Workflow.ActivitiesV1.DocumentVersionSendType.ActiveVersion
            End If
            .Location = Me.DocumentNodePicker.SelectedNode.Path
            .Title = Me.DocumentNodePicker.SelectedNode.Name
            ' A failing image read is swallowed, so Image keeps whatever the new instance starts
            ' with.
            Try
                .Image = Me.DocumentNodePicker.SelectedNode.Image
            Catch ex As Exception
                'DO NOTHING - used when image of document could not be obtained
            End Try
        End With

        'OK
        Return True
    End Function

    Private Sub RenderLabels()
        ' Runs from the Load handler, after the constructors, so these texts replace the
        ' designer's captions.
        Me.Text = Label.GetLabel("@Workflow_SelectDocument")
        AddButton.Text = Label.GetLabel("@General_Add")
        Cancel_Button.Text = Label.GetLabel("@General_Cancel")
        SendTypeGroupPanel.Text = Label.GetLabel("@Workflow_DocumentVersionTypeToSend")
        LatestVersionCheckBox.Text = Label.GetLabel("@Workflow_LatestVersion")
        ActiveVersionCheckBox.Text = Label.GetLabel("@General_ActiveVersion")
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub WorkflowEmailDocumentSelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Render labels
        RenderLabels()
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        'Create workflow email document
        If Not CreateWorkflowEmailDocument() Then
            ' DialogResult is not set on this path, so the dialog stays open for another try.
            MyApplication.MsgBox(Label.GetLabel("@General_PleaseSelectDocument"), MsgBoxStyle.OkOnly, Label.GetLabel("@General_GartaNia"), Nothing, "")
            Exit Sub
        End If

        'OK
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The field is left as it is, which after a failed Add is the unfilled instance rather
        ' than the constructor's document.
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region
End Class
