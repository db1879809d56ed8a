Namespace UserInterface.Helper
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReindexForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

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
        Me.ReindexContactsButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReindexFilesButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReindexUsersButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReindexDocumentsButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReindexGroupsButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ReindexFileFoldersButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ReindexOuFoldersButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'ReindexContactsButtonX
        '
        Me.ReindexContactsButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexContactsButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexContactsButtonX.Location = New System.Drawing.Point(73, 105)
        Me.ReindexContactsButtonX.Name = "ReindexContactsButtonX"
        Me.ReindexContactsButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexContactsButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexContactsButtonX.TabIndex = 2
        Me.ReindexContactsButtonX.Text = "Reindex contacts"
        '
        'ReindexFilesButtonX
        '
        Me.ReindexFilesButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexFilesButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexFilesButtonX.Location = New System.Drawing.Point(73, 72)
        Me.ReindexFilesButtonX.Name = "ReindexFilesButtonX"
        Me.ReindexFilesButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexFilesButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexFilesButtonX.TabIndex = 1
        Me.ReindexFilesButtonX.Text = "Reindex files"
        '
        'ReindexUsersButtonX
        '
        Me.ReindexUsersButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexUsersButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexUsersButtonX.Location = New System.Drawing.Point(73, 138)
        Me.ReindexUsersButtonX.Name = "ReindexUsersButtonX"
        Me.ReindexUsersButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexUsersButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexUsersButtonX.TabIndex = 3
        Me.ReindexUsersButtonX.Text = "Reindex users"
        '
        'ReindexDocumentsButtonX
        '
        Me.ReindexDocumentsButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexDocumentsButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexDocumentsButtonX.Location = New System.Drawing.Point(73, 38)
        Me.ReindexDocumentsButtonX.Name = "ReindexDocumentsButtonX"
        Me.ReindexDocumentsButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexDocumentsButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexDocumentsButtonX.TabIndex = 0
        Me.ReindexDocumentsButtonX.Text = "Reindex documents"
        '
        'ReindexGroupsButtonX
        '
        Me.ReindexGroupsButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexGroupsButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexGroupsButtonX.Location = New System.Drawing.Point(73, 172)
        Me.ReindexGroupsButtonX.Name = "ReindexGroupsButtonX"
        Me.ReindexGroupsButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexGroupsButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexGroupsButtonX.TabIndex = 4
        Me.ReindexGroupsButtonX.Text = "Reindex groups"
        '
        'ReindexFileFoldersButtonX
        '
        Me.ReindexFileFoldersButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexFileFoldersButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexFileFoldersButtonX.Location = New System.Drawing.Point(73, 205)
        Me.ReindexFileFoldersButtonX.Name = "ReindexFileFoldersButtonX"
        Me.ReindexFileFoldersButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexFileFoldersButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexFileFoldersButtonX.TabIndex = 5
        Me.ReindexFileFoldersButtonX.Text = "Reindex document folders"
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(0, 0)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(87, 27)
        Me.CloseButton.TabIndex = 6
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ReindexOuFoldersButtonX
        '
        Me.ReindexOuFoldersButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ReindexOuFoldersButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ReindexOuFoldersButtonX.Location = New System.Drawing.Point(73, 239)
        Me.ReindexOuFoldersButtonX.Name = "ReindexOuFoldersButtonX"
        Me.ReindexOuFoldersButtonX.Size = New System.Drawing.Size(161, 27)
        Me.ReindexOuFoldersButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ReindexOuFoldersButtonX.TabIndex = 7
        Me.ReindexOuFoldersButtonX.Text = "!Reindex ou folders"
        '
        'ReindexForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(314, 298)
        Me.Controls.Add(Me.ReindexOuFoldersButtonX)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ReindexFileFoldersButtonX)
        Me.Controls.Add(Me.ReindexGroupsButtonX)
        Me.Controls.Add(Me.ReindexDocumentsButtonX)
        Me.Controls.Add(Me.ReindexUsersButtonX)
        Me.Controls.Add(Me.ReindexFilesButtonX)
        Me.Controls.Add(Me.ReindexContactsButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReindexForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Reindex form"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReindexContactsButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ReindexFilesButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ReindexUsersButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ReindexDocumentsButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ReindexGroupsButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ReindexFileFoldersButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ReindexOuFoldersButtonX As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
