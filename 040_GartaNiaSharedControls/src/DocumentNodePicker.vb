' Lets the user pick a document node through a selection dialog and shows its path in the picker's
' text box. The button handler seeds the dialog with the current SelectedNode when there is one.
' The Load handler fills the text box for a node supplied up front.
Imports GartaNia.Fundamentals

Public Class DocumentNodePicker
    Inherits SharedControls.NodePickerBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal initialNode As Model.Nodes.NodeBase)
        MyBase.New(initialNode)
    End Sub

    Protected Overrides Sub SelectButtonHandler()
        Dim selectedDocNote As GartaNia.Fundamentals.Model.Nodes.NodeBase
        If SelectedNode IsNot Nothing Then
            selectedDocNote = Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForDocument(SelectedNode)
        Else
            selectedDocNote = Client.UserInterface.Dialogs.SelectGartaNiaItem.PromptForDocument()
        End If

        ' Cancelling, or picking anything other than a Model.Nodes.Document, leaves SelectedNode
        ' and the text unchanged. The stored path has its leading and trailing backslashes
        ' trimmed.
        If selectedDocNote IsNot Nothing AndAlso TypeOf selectedDocNote Is Model.Nodes.Document Then
            SelectedNode = selectedDocNote
            selectedDocNote.Path = _
                 Model.PathElement.GetPathString(My.Application.Provider, SelectedNode.Id, SelectedNode.NodeType, False, False).Trim(New Char() {"\"c})
            NodePathTextBox.Text = selectedDocNote.Path
        End If
    End Sub

    Protected Overrides Sub RenderLabels()
        MyBase.RenderLabels()
        Caption = Label.GetLabel("@General_DocumentPath")
    End Sub

    Private Sub DocumentNodePicker_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If SelectedNode IsNot Nothing Then
            NodePathTextBox.Text = _
                 Model.PathElement.GetPathString(My.Application.Provider, SelectedNode.Id, SelectedNode.NodeType, False, False)
        End If
    End Sub
End Class
