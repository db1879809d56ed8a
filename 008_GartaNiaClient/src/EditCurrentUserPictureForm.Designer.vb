<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCurrentUserPictureForm
    Inherits Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LinkedPictureEditor = New GartaNia.Client.Designer.BuildInControls.LinkedPicture
        Me.SuspendLayout()
        '
        'LinkedPictureEditor
        '
        Me.LinkedPictureEditor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LinkedPictureEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LinkedPictureEditor.Location = New System.Drawing.Point(0, 0)
        Me.LinkedPictureEditor.Name = "LinkedPictureEditor"
        Me.LinkedPictureEditor.ParentTabControlPanel = Nothing
        Me.LinkedPictureEditor.ReadOnly = False
        Me.LinkedPictureEditor.Size = New System.Drawing.Size(372, 302)
        Me.LinkedPictureEditor.TabIndex = 0
        '
        'EditCurrentUserPictureForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(372, 302)
        Me.Controls.Add(Me.LinkedPictureEditor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditCurrentUserPictureForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "!Change picture "
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LinkedPictureEditor As GartaNia.Client.Designer.BuildInControls.LinkedPicture
End Class
