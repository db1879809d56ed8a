Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExternalPublish
    Inherits AtomicActivityPropertiesBaseForm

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
        Me.TargetSiteUrlTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.TargetSiteUrlLabel = New DevComponents.DotNetBar.LabelX()
        Me.UserNameTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.UserNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.PasswordTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PublishAsNameTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.PasswordLabel = New DevComponents.DotNetBar.LabelX()
        Me.PublishAsNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.AbsolutePathTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.AbsolutePathLabel = New DevComponents.DotNetBar.LabelX()
        Me.ExternalPublishSiteLabel = New DevComponents.DotNetBar.LabelX()
        Me.ExternalPublishSiteComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.AbsolutePathLookUpButton = New DevComponents.DotNetBar.ButtonX()
        Me.TaggedContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TargetSiteUrlTextBox
        '
        '
        '
        '
        Me.TargetSiteUrlTextBox.Border.Class = "TextBoxBorder"
        Me.TargetSiteUrlTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TargetSiteUrlTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TargetSiteUrlTextBox.ErrorProviderControl = Me.TargetSiteUrlTextBox
        Me.TargetSiteUrlTextBox.Location = New System.Drawing.Point(153, 29)
        Me.TargetSiteUrlTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TargetSiteUrlTextBox.Name = "TargetSiteUrlTextBox"
        Me.TargetSiteUrlTextBox.Size = New System.Drawing.Size(263, 23)
        Me.TargetSiteUrlTextBox.TabIndex = 1
        Me.TargetSiteUrlTextBox.TrimTextAtLostFocus = True
        Me.TargetSiteUrlTextBox.UserFriendlyName = Nothing
        '
        'TargetSiteUrlLabel
        '
        Me.TargetSiteUrlLabel.AutoSize = True
        '
        '
        '
        Me.TargetSiteUrlLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TargetSiteUrlLabel.Location = New System.Drawing.Point(3, 29)
        Me.TargetSiteUrlLabel.Name = "TargetSiteUrlLabel"
        Me.TargetSiteUrlLabel.Size = New System.Drawing.Size(46, 18)
        Me.TargetSiteUrlLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.TargetSiteUrlLabel.TabIndex = 4
        Me.TargetSiteUrlLabel.Text = "Site URL"
        '
        'UserNameTextBox
        '
        '
        '
        '
        Me.UserNameTextBox.Border.Class = "TextBoxBorder"
        Me.UserNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserNameTextBox.ErrorProviderControl = Me.UserNameTextBox
        Me.UserNameTextBox.Location = New System.Drawing.Point(153, 55)
        Me.UserNameTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.UserNameTextBox.Name = "UserNameTextBox"
        Me.UserNameTextBox.Size = New System.Drawing.Size(263, 23)
        Me.UserNameTextBox.TabIndex = 2
        Me.UserNameTextBox.TrimTextAtLostFocus = True
        Me.UserNameTextBox.UserFriendlyName = Nothing
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        '
        '
        '
        Me.UserNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserNameLabel.Location = New System.Drawing.Point(3, 55)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(59, 18)
        Me.UserNameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.UserNameLabel.TabIndex = 4
        Me.UserNameLabel.Text = "User name"
        '
        'PasswordTextBox
        '
        '
        '
        '
        Me.PasswordTextBox.Border.Class = "TextBoxBorder"
        Me.PasswordTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PasswordTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PasswordTextBox.Location = New System.Drawing.Point(153, 81)
        Me.PasswordTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(263, 23)
        Me.PasswordTextBox.TabIndex = 3
        '
        'PublishAsNameTextBox
        '
        '
        '
        '
        Me.PublishAsNameTextBox.Border.Class = "TextBoxBorder"
        Me.PublishAsNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PublishAsNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublishAsNameTextBox.ErrorProviderControl = Me.PublishAsNameTextBox
        Me.PublishAsNameTextBox.Location = New System.Drawing.Point(153, 107)
        Me.PublishAsNameTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PublishAsNameTextBox.Multiline = True
        Me.PublishAsNameTextBox.Name = "PublishAsNameTextBox"
        Me.PublishAsNameTextBox.Size = New System.Drawing.Size(263, 112)
        Me.PublishAsNameTextBox.TabIndex = 4
        Me.PublishAsNameTextBox.TrimTextAtLostFocus = True
        Me.PublishAsNameTextBox.UserFriendlyName = Nothing
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        '
        '
        '
        Me.PasswordLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 81)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(52, 18)
        Me.PasswordLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "Password"
        '
        'PublishAsNameLabel
        '
        Me.PublishAsNameLabel.AutoSize = True
        '
        '
        '
        Me.PublishAsNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PublishAsNameLabel.Location = New System.Drawing.Point(3, 107)
        Me.PublishAsNameLabel.Name = "PublishAsNameLabel"
        Me.PublishAsNameLabel.Size = New System.Drawing.Size(88, 18)
        Me.PublishAsNameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PublishAsNameLabel.TabIndex = 4
        Me.PublishAsNameLabel.Text = "Publish as name"
        '
        'AbsolutePathTextBox
        '
        '
        '
        '
        Me.AbsolutePathTextBox.Border.Class = "TextBoxBorder"
        Me.AbsolutePathTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AbsolutePathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AbsolutePathTextBox.ErrorProviderControl = Me.AbsolutePathTextBox
        Me.AbsolutePathTextBox.Location = New System.Drawing.Point(3, 3)
        Me.AbsolutePathTextBox.Name = "AbsolutePathTextBox"
        Me.AbsolutePathTextBox.Size = New System.Drawing.Size(234, 23)
        Me.AbsolutePathTextBox.TabIndex = 0
        Me.AbsolutePathTextBox.TrimTextAtLostFocus = True
        Me.AbsolutePathTextBox.UserFriendlyName = Nothing
        '
        'AbsolutePathLabel
        '
        Me.AbsolutePathLabel.AutoSize = True
        '
        '
        '
        Me.AbsolutePathLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AbsolutePathLabel.Location = New System.Drawing.Point(3, 225)
        Me.AbsolutePathLabel.Name = "AbsolutePathLabel"
        Me.AbsolutePathLabel.Size = New System.Drawing.Size(77, 18)
        Me.AbsolutePathLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AbsolutePathLabel.TabIndex = 4
        Me.AbsolutePathLabel.Text = "Absolute path"
        '
        'ExternalPublishSiteLabel
        '
        Me.ExternalPublishSiteLabel.AutoSize = True
        '
        '
        '
        Me.ExternalPublishSiteLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExternalPublishSiteLabel.Location = New System.Drawing.Point(3, 3)
        Me.ExternalPublishSiteLabel.Name = "ExternalPublishSiteLabel"
        Me.ExternalPublishSiteLabel.Size = New System.Drawing.Size(108, 18)
        Me.ExternalPublishSiteLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExternalPublishSiteLabel.TabIndex = 4
        Me.ExternalPublishSiteLabel.Text = "External publish site"
        '
        'ExternalPublishSiteComboBox
        '
        Me.ExternalPublishSiteComboBox.DisplayMember = "Text"
        Me.ExternalPublishSiteComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExternalPublishSiteComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ExternalPublishSiteComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExternalPublishSiteComboBox.FormattingEnabled = True
        Me.ExternalPublishSiteComboBox.ItemHeight = 18
        Me.ExternalPublishSiteComboBox.Location = New System.Drawing.Point(153, 3)
        Me.ExternalPublishSiteComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.ExternalPublishSiteComboBox.Name = "ExternalPublishSiteComboBox"
        Me.ExternalPublishSiteComboBox.Size = New System.Drawing.Size(263, 24)
        Me.ExternalPublishSiteComboBox.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ExternalPublishSiteComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PublishAsNameTextBox, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.PublishAsNameLabel, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ExternalPublishSiteLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TargetSiteUrlTextBox, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.AbsolutePathLabel, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.PasswordTextBox, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TargetSiteUrlLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.PasswordLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UserNameTextBox, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.UserNameLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 5)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 249)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.AbsolutePathLookUpButton, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.AbsolutePathTextBox, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(150, 222)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(286, 27)
        Me.TableLayoutPanel2.TabIndex = 8
        '
        'AbsolutePathLookUpButton
        '
        Me.AbsolutePathLookUpButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AbsolutePathLookUpButton.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.AbsolutePathLookUpButton.Location = New System.Drawing.Point(243, 3)
        Me.AbsolutePathLookUpButton.Margin = New System.Windows.Forms.Padding(3, 3, 20, 0)
        Me.AbsolutePathLookUpButton.Name = "AbsolutePathLookUpButton"
        Me.AbsolutePathLookUpButton.Size = New System.Drawing.Size(23, 23)
        Me.AbsolutePathLookUpButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AbsolutePathLookUpButton.TabIndex = 1
        Me.AbsolutePathLookUpButton.Text = "..."
        '
        'TaggedContextMenu
        '
        Me.TaggedContextMenu.Name = "TaggedContextMenu"
        Me.TaggedContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'ExternalPublish
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 497)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ExternalPublish"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TargetSiteUrlTextBox As Global.GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents TargetSiteUrlLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents UserNameTextBox As Global.GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents UserNameLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents PasswordTextBox As Global.DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents PublishAsNameTextBox As Global.GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents PasswordLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents PublishAsNameLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents AbsolutePathLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents ExternalPublishSiteLabel As Global.DevComponents.DotNetBar.LabelX
    Friend WithEvents ExternalPublishSiteComboBox As Global.GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TaggedContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AbsolutePathTextBox As Global.GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents AbsolutePathLookUpButton As Global.DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
