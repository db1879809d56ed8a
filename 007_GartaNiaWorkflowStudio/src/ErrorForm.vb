' The error of a workflow instance, shown from the instance list (InstanceAreaManager.ShowError),
' written from that call: the instance's name and its last error in a read-only box.
Public Class ErrorForm
    Inherits DevComponents.DotNetBar.Office2007Form

    Private ReadOnly ErrorTextBox As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = True}
    Private ReadOnly CloseButton As New Button With {.Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New(workflowInstanceNode As Fundamentals.Model.Workflow.WorkflowInstanceNode)
        Me.Text = workflowInstanceNode.WorkflowName
        Me.Icon = Client.Common.MyApplication.GetGartaNiaIcon
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(600, 400)
        Me.ShowInTaskbar = False
        CloseButton.Text = Fundamentals.Label.GetLabel("@General_Close")
        ErrorTextBox.Text = workflowInstanceNode.LastError
        Me.Controls.Add(ErrorTextBox)
        Me.Controls.Add(CloseButton)
        Me.AcceptButton = CloseButton
        Me.CancelButton = CloseButton
    End Sub

End Class
