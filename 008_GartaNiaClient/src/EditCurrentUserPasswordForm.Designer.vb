<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCurrentUserPasswordForm
    Inherits UserInterface.BaseClasses.GartaNiaBaseForm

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
        Me.components = New System.ComponentModel.Container
        Me.Bar = New DevComponents.DotNetBar.Bar
        Me.SaveButtonItem = New DevComponents.DotNetBar.ButtonItem
        Me.CancelButtonItem = New DevComponents.DotNetBar.ButtonItem
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OldPasswordLabel = New DevComponents.DotNetBar.LabelX
        Me.OldPasswordTextBox = New GartaNia.Client.Controls.TextBoxTrim
        Me.PasswordControl1 = New GartaNia.Client.Designer.BuildInControls.PasswordControl
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar
        '
        Me.Bar.AccessibleDescription = "DotNetBar Bar (Bar)"
        Me.Bar.AccessibleName = "DotNetBar Bar"
        Me.Bar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Bar.IsMaximized = False
        Me.Bar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButtonItem, Me.CancelButtonItem})
        Me.Bar.Location = New System.Drawing.Point(0, 0)
        Me.Bar.Name = "Bar"
        Me.Bar.Size = New System.Drawing.Size(353, 25)
        Me.Bar.Stretch = True
        Me.Bar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar.TabIndex = 5
        Me.Bar.TabStop = False
        '
        'SaveButtonItem
        '
        Me.SaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButtonItem.Image = My.Resources.Resources.Save_16x16
        Me.SaveButtonItem.Name = "SaveButtonItem"
        Me.SaveButtonItem.Text = "!Save"
        '
        'CancelButtonItem
        '
        Me.CancelButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CancelButtonItem.Image = My.Resources.Resources.Cancel_16x16
        Me.CancelButtonItem.Name = "CancelButtonItem"
        Me.CancelButtonItem.Text = "!Cancel"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'OldPasswordLabel
        '
        Me.OldPasswordLabel.AutoSize = True
        Me.OldPasswordLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.OldPasswordLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OldPasswordLabel.Location = New System.Drawing.Point(12, 45)
        Me.OldPasswordLabel.Name = "OldPasswordLabel"
        Me.OldPasswordLabel.Size = New System.Drawing.Size(79, 18)
        Me.OldPasswordLabel.TabIndex = 0
        Me.OldPasswordLabel.Text = "!Old password"
        '
        'OldPasswordTextBox
        '
        '
        '
        '
        Me.OldPasswordTextBox.Border.Class = "TextBoxBorder"
        Me.OldPasswordTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OldPasswordTextBox.ErrorProviderControl = Me.OldPasswordTextBox
        Me.OldPasswordTextBox.Location = New System.Drawing.Point(162, 43)
        Me.OldPasswordTextBox.MaxLength = 50
        Me.OldPasswordTextBox.Name = "OldPasswordTextBox"
        Me.OldPasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.OldPasswordTextBox.ProcessOnPressF12 = False
        Me.OldPasswordTextBox.Size = New System.Drawing.Size(176, 23)
        Me.OldPasswordTextBox.TabIndex = 1
        Me.OldPasswordTextBox.TrimTextAtLostFocus = True
        Me.OldPasswordTextBox.UserFriendlyName = Nothing
        '
        'PasswordControl1
        '
        Me.PasswordControl1.IgnoreTemporaryPassword = False
        Me.PasswordControl1.IsOpenedFromChangePasswordForm = False
        Me.PasswordControl1.LeftPanelShift = 0
        Me.PasswordControl1.Location = New System.Drawing.Point(4, 88)
        Me.PasswordControl1.MaskMarksNumber = 8
        Me.PasswordControl1.Name = "PasswordControl1"
        Me.PasswordControl1.ParentTabControlPanel = Nothing
        Me.PasswordControl1.Password = Nothing
        Me.PasswordControl1.PasswordIsTemporary = False
        Me.PasswordControl1.PasswordIsTemporaryWasChanged = False
        Me.PasswordControl1.ReadOnly = False
        Me.PasswordControl1.Size = New System.Drawing.Size(346, 99)
        Me.PasswordControl1.TabIndex = 2
        '
        'EditCurrentUserPasswordForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(353, 188)
        Me.Controls.Add(Me.OldPasswordTextBox)
        Me.Controls.Add(Me.OldPasswordLabel)
        Me.Controls.Add(Me.Bar)
        Me.Controls.Add(Me.PasswordControl1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditCurrentUserPasswordForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "!Change password"
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PasswordControl1 As Client.Designer.BuildInControls.PasswordControl
    Friend WithEvents Bar As DevComponents.DotNetBar.Bar
    Friend WithEvents CancelButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents OldPasswordTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents OldPasswordLabel As DevComponents.DotNetBar.LabelX
End Class
