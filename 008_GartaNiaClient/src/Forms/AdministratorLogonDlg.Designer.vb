Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministratorLogonDlg
    Inherits Global.GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New DevComponents.DotNetBar.ButtonX()
        Me.Cancel_Button = New DevComponents.DotNetBar.ButtonX()
        Me.ChangePwd_Button = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.InputPasswordLabel = New System.Windows.Forms.Label()
        Me.NewPasswordLabel = New System.Windows.Forms.Label()
        Me.RepeatPasswordLabel = New System.Windows.Forms.Label()
        Me.InputPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.NewPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.RepeatPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.CommentLabel = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel2.SetColumnSpan(Me.TableLayoutPanel1, 1)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ChangePwd_Button, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(67, 108)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(254, 28)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.AutoSize = True
        Me.OK_Button.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.AutoSize = True
        Me.Cancel_Button.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(184, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        '
        'ChangePwd_Button
        '
        Me.ChangePwd_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ChangePwd_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ChangePwd_Button.AutoSize = True
        Me.ChangePwd_Button.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ChangePwd_Button.Location = New System.Drawing.Point(76, 3)
        Me.ChangePwd_Button.Name = "ChangePwd_Button"
        Me.ChangePwd_Button.Size = New System.Drawing.Size(102, 23)
        Me.ChangePwd_Button.TabIndex = 1
        Me.ChangePwd_Button.Text = "Change password"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 1, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.InputPasswordLabel, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.NewPasswordLabel, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.RepeatPasswordLabel, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.InputPasswordTextBox, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.NewPasswordTextBox, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.RepeatPasswordTextBox, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.CommentLabel, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Padding = New System.Windows.Forms.Padding(3)
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(327, 142)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'InputPasswordLabel
        '
        Me.InputPasswordLabel.AutoSize = True
        Me.InputPasswordLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputPasswordLabel.Location = New System.Drawing.Point(6, 18)
        Me.InputPasswordLabel.Name = "InputPasswordLabel"
        Me.InputPasswordLabel.Size = New System.Drawing.Size(104, 29)
        Me.InputPasswordLabel.TabIndex = 1
        Me.InputPasswordLabel.Text = "Input password"
        Me.InputPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NewPasswordLabel
        '
        Me.NewPasswordLabel.AutoSize = True
        Me.NewPasswordLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewPasswordLabel.Location = New System.Drawing.Point(6, 47)
        Me.NewPasswordLabel.Name = "NewPasswordLabel"
        Me.NewPasswordLabel.Size = New System.Drawing.Size(104, 29)
        Me.NewPasswordLabel.TabIndex = 3
        Me.NewPasswordLabel.Text = "New password"
        Me.NewPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RepeatPasswordLabel
        '
        Me.RepeatPasswordLabel.AutoSize = True
        Me.RepeatPasswordLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepeatPasswordLabel.Location = New System.Drawing.Point(6, 76)
        Me.RepeatPasswordLabel.Name = "RepeatPasswordLabel"
        Me.RepeatPasswordLabel.Size = New System.Drawing.Size(104, 29)
        Me.RepeatPasswordLabel.TabIndex = 5
        Me.RepeatPasswordLabel.Text = "Repeat password"
        Me.RepeatPasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'InputPasswordTextBox
        '
        Me.InputPasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputPasswordTextBox.Location = New System.Drawing.Point(133, 21)
        Me.InputPasswordTextBox.Margin = New System.Windows.Forms.Padding(20, 3, 50, 3)
        Me.InputPasswordTextBox.Name = "InputPasswordTextBox"
        Me.InputPasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.InputPasswordTextBox.Size = New System.Drawing.Size(141, 23)
        Me.InputPasswordTextBox.TabIndex = 2
        '
        'NewPasswordTextBox
        '
        Me.NewPasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NewPasswordTextBox.Location = New System.Drawing.Point(133, 50)
        Me.NewPasswordTextBox.Margin = New System.Windows.Forms.Padding(20, 3, 50, 3)
        Me.NewPasswordTextBox.Name = "NewPasswordTextBox"
        Me.NewPasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.NewPasswordTextBox.Size = New System.Drawing.Size(141, 23)
        Me.NewPasswordTextBox.TabIndex = 4
        '
        'RepeatPasswordTextBox
        '
        Me.RepeatPasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepeatPasswordTextBox.Location = New System.Drawing.Point(133, 79)
        Me.RepeatPasswordTextBox.Margin = New System.Windows.Forms.Padding(20, 3, 50, 3)
        Me.RepeatPasswordTextBox.Name = "RepeatPasswordTextBox"
        Me.RepeatPasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.RepeatPasswordTextBox.Size = New System.Drawing.Size(141, 23)
        Me.RepeatPasswordTextBox.TabIndex = 6
        '
        'CommentLabel
        '
        Me.CommentLabel.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.CommentLabel, 2)
        Me.CommentLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommentLabel.Location = New System.Drawing.Point(6, 3)
        Me.CommentLabel.Name = "CommentLabel"
        Me.CommentLabel.Size = New System.Drawing.Size(315, 15)
        Me.CommentLabel.TabIndex = 0
        Me.CommentLabel.Text = "Comment"
        '
        'AdministratorLogonDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(327, 154)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdministratorLogonDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Administration mode"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InputPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents RepeatPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents NewPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents NewPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InputPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RepeatPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CommentLabel As System.Windows.Forms.Label
    Private WithEvents OK_Button As DevComponents.DotNetBar.ButtonX
    Private WithEvents Cancel_Button As DevComponents.DotNetBar.ButtonX
    Private WithEvents ChangePwd_Button As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
