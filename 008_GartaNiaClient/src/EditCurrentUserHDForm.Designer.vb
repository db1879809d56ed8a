<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditCurrentUserHDForm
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
        Me.components = New System.ComponentModel.Container()
        Me.Bar = New DevComponents.DotNetBar.Bar()
        Me.SaveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.CancelButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.OldHDTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.OldHDLabel = New DevComponents.DotNetBar.LabelX()
        Me.NewHDTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.NewHDLabel = New DevComponents.DotNetBar.LabelX()
        Me.BrowseButton = New DevComponents.DotNetBar.ButtonX()
        Me.HDErrorLabel = New DevComponents.DotNetBar.LabelX()
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Bar
        '
        Me.Bar.AccessibleDescription = "DotNetBar Bar (Bar)"
        Me.Bar.AccessibleName = "DotNetBar Bar"
        Me.Bar.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar.IsMaximized = False
        Me.Bar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButtonItem, Me.CancelButtonItem})
        Me.Bar.Location = New System.Drawing.Point(0, 0)
        Me.Bar.Name = "Bar"
        Me.Bar.Size = New System.Drawing.Size(443, 25)
        Me.Bar.Stretch = True
        Me.Bar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Bar.TabIndex = 5
        Me.Bar.TabStop = False
        '
        'SaveButtonItem
        '
        Me.SaveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.SaveButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Save_16x16
        Me.SaveButtonItem.Name = "SaveButtonItem"
        Me.SaveButtonItem.Text = "!Save"
        '
        'CancelButtonItem
        '
        Me.CancelButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.CancelButtonItem.Image = Global.GartaNia.Client.My.Resources.Resources.Cancel_16x16
        Me.CancelButtonItem.Name = "CancelButtonItem"
        Me.CancelButtonItem.Text = "!Cancel"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'OldHDTextBox
        '
        Me.OldHDTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.OldHDTextBox.Border.Class = "TextBoxBorder"
        Me.OldHDTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OldHDTextBox.Location = New System.Drawing.Point(143, 80)
        Me.OldHDTextBox.MaxLength = 50
        Me.OldHDTextBox.Name = "OldHDTextBox"
        Me.OldHDTextBox.ReadOnly = True
        Me.OldHDTextBox.Size = New System.Drawing.Size(273, 23)
        Me.OldHDTextBox.TabIndex = 1
        '
        'OldHDLabel
        '
        Me.OldHDLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OldHDLabel.AutoSize = True
        Me.OldHDLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.OldHDLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OldHDLabel.Location = New System.Drawing.Point(10, 78)
        Me.OldHDLabel.Name = "OldHDLabel"
        Me.OldHDLabel.Size = New System.Drawing.Size(79, 18)
        Me.OldHDLabel.TabIndex = 0
        Me.OldHDLabel.Text = "!Old password"
        '
        'NewHDTextBox
        '
        Me.NewHDTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.NewHDTextBox.Border.Class = "TextBoxBorder"
        Me.NewHDTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NewHDTextBox.Location = New System.Drawing.Point(143, 120)
        Me.NewHDTextBox.MaxLength = 50
        Me.NewHDTextBox.Name = "NewHDTextBox"
        Me.NewHDTextBox.Size = New System.Drawing.Size(236, 23)
        Me.NewHDTextBox.TabIndex = 7
        '
        'NewHDLabel
        '
        Me.NewHDLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NewHDLabel.AutoSize = True
        Me.NewHDLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.NewHDLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NewHDLabel.Location = New System.Drawing.Point(12, 118)
        Me.NewHDLabel.Name = "NewHDLabel"
        Me.NewHDLabel.Size = New System.Drawing.Size(50, 18)
        Me.NewHDLabel.TabIndex = 6
        Me.NewHDLabel.Text = "!New HD"
        '
        'BrowseButton
        '
        Me.BrowseButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.BrowseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.BrowseButton.Location = New System.Drawing.Point(386, 120)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(30, 20)
        Me.BrowseButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BrowseButton.TabIndex = 8
        Me.BrowseButton.Text = "..."
        '
        'HDErrorLabel
        '
        Me.HDErrorLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HDErrorLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.HDErrorLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HDErrorLabel.Location = New System.Drawing.Point(16, 31)
        Me.HDErrorLabel.Name = "HDErrorLabel"
        Me.HDErrorLabel.Size = New System.Drawing.Size(400, 40)
        Me.HDErrorLabel.TabIndex = 9
        '
        'EditCurrentUserHDForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(443, 184)
        Me.Controls.Add(Me.HDErrorLabel)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.NewHDTextBox)
        Me.Controls.Add(Me.NewHDLabel)
        Me.Controls.Add(Me.OldHDTextBox)
        Me.Controls.Add(Me.OldHDLabel)
        Me.Controls.Add(Me.Bar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditCurrentUserHDForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "!Change password"
        CType(Me.Bar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Bar As DevComponents.DotNetBar.Bar
    Friend WithEvents CancelButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SaveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents OldHDTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents OldHDLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents NewHDTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents NewHDLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents BrowseButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents HDErrorLabel As DevComponents.DotNetBar.LabelX
End Class
