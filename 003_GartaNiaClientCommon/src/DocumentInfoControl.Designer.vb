<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocumentInfoControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.MainPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.DocumentDirectionLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentStatusComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DocumentStatusLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentDirectionComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DocumentTypeComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.EditPropertiesButton = New DevComponents.DotNetBar.ButtonX()
        Me.DocumentTitleTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.DocumentTypeLabel = New DevComponents.DotNetBar.LabelX()
        Me.DocumentTitleLabel = New DevComponents.DotNetBar.LabelX()
        Me.DescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.DescriptionTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.VersionPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.CommentTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LockCheckbox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel.SuspendLayout()
        Me.VersionPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.AutoSize = True
        Me.MainPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.MainPanel.ColumnCount = 8
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.0!))
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 38.0!))
        Me.MainPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.0!))
        Me.MainPanel.Controls.Add(Me.DocumentDirectionLabel, 4, 1)
        Me.MainPanel.Controls.Add(Me.DocumentStatusComboBox, 5, 2)
        Me.MainPanel.Controls.Add(Me.DocumentStatusLabel, 4, 2)
        Me.MainPanel.Controls.Add(Me.DocumentDirectionComboBox, 5, 1)
        Me.MainPanel.Controls.Add(Me.DocumentTypeComboBox, 5, 0)
        Me.MainPanel.Controls.Add(Me.EditPropertiesButton, 2, 0)
        Me.MainPanel.Controls.Add(Me.DocumentTitleTextBox, 1, 0)
        Me.MainPanel.Controls.Add(Me.DocumentTypeLabel, 4, 0)
        Me.MainPanel.Controls.Add(Me.DocumentTitleLabel, 0, 0)
        Me.MainPanel.Controls.Add(Me.DescriptionLabel, 0, 1)
        Me.MainPanel.Controls.Add(Me.DescriptionTextBox, 1, 1)
        Me.MainPanel.Controls.Add(Me.VersionPanel, 7, 0)
        Me.MainPanel.Controls.Add(Me.LockCheckbox, 5, 3)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.RowCount = 5
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainPanel.Size = New System.Drawing.Size(850, 147)
        Me.MainPanel.TabIndex = 18
        '
        'DocumentDirectionLabel
        '
        Me.DocumentDirectionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentDirectionLabel.AutoSize = True
        Me.DocumentDirectionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentDirectionLabel.Location = New System.Drawing.Point(391, 45)
        Me.DocumentDirectionLabel.Margin = New System.Windows.Forms.Padding(5, 8, 2, 2)
        Me.DocumentDirectionLabel.Name = "DocumentDirectionLabel"
        Me.DocumentDirectionLabel.Size = New System.Drawing.Size(35, 17)
        Me.DocumentDirectionLabel.TabIndex = 23
        Me.DocumentDirectionLabel.Text = "!Type"
        '
        'DocumentStatusComboBox
        '
        Me.DocumentStatusComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentStatusComboBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
        Me.DocumentStatusComboBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.DocumentStatusComboBox.DisplayMember = "Text"
        Me.DocumentStatusComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentStatusComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentStatusComboBox.FormattingEnabled = True
        Me.DocumentStatusComboBox.Images = Nothing
        Me.DocumentStatusComboBox.IsMirrorField = False
        Me.DocumentStatusComboBox.ItemHeight = 18
        Me.DocumentStatusComboBox.Location = New System.Drawing.Point(456, 73)
        Me.DocumentStatusComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DocumentStatusComboBox.Name = "DocumentStatusComboBox"
        Me.DocumentStatusComboBox.ParentComboBox = Nothing
        Me.DocumentStatusComboBox.ParentTabControlPanel = Nothing
        Me.DocumentStatusComboBox.ReadOnly = False
        Me.DocumentStatusComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentStatusComboBox.SelectedValueString = ""
        Me.DocumentStatusComboBox.Size = New System.Drawing.Size(140, 24)
        Me.DocumentStatusComboBox.SupportSearch = False
        Me.DocumentStatusComboBox.TabIndex = 3
        Me.DocumentStatusComboBox.TextForReadOnlyControlWithoutItems = ""
        '
        'DocumentStatusLabel
        '
        Me.DocumentStatusLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentStatusLabel.AutoSize = True
        Me.DocumentStatusLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentStatusLabel.Location = New System.Drawing.Point(391, 77)
        Me.DocumentStatusLabel.Margin = New System.Windows.Forms.Padding(5, 8, 2, 2)
        Me.DocumentStatusLabel.Name = "DocumentStatusLabel"
        Me.DocumentStatusLabel.Size = New System.Drawing.Size(43, 17)
        Me.DocumentStatusLabel.TabIndex = 17
        Me.DocumentStatusLabel.Text = "!Status"
        '
        'DocumentDirectionComboBox
        '
        Me.DocumentDirectionComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentDirectionComboBox.DisplayMember = "Text"
        Me.DocumentDirectionComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentDirectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentDirectionComboBox.FormattingEnabled = True
        Me.DocumentDirectionComboBox.Images = Nothing
        Me.DocumentDirectionComboBox.IsMirrorField = False
        Me.DocumentDirectionComboBox.ItemHeight = 18
        Me.DocumentDirectionComboBox.Location = New System.Drawing.Point(456, 41)
        Me.DocumentDirectionComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DocumentDirectionComboBox.Name = "DocumentDirectionComboBox"
        Me.DocumentDirectionComboBox.ParentComboBox = Nothing
        Me.DocumentDirectionComboBox.ParentTabControlPanel = Nothing
        Me.DocumentDirectionComboBox.ReadOnly = False
        Me.DocumentDirectionComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentDirectionComboBox.SelectedValueString = ""
        Me.DocumentDirectionComboBox.Size = New System.Drawing.Size(140, 24)
        Me.DocumentDirectionComboBox.SupportSearch = False
        Me.DocumentDirectionComboBox.TabIndex = 22
        Me.DocumentDirectionComboBox.TextForReadOnlyControlWithoutItems = ""
        '
        'DocumentTypeComboBox
        '
        Me.DocumentTypeComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentTypeComboBox.DisplayMember = "Text"
        Me.DocumentTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentTypeComboBox.FormattingEnabled = True
        Me.DocumentTypeComboBox.Images = Nothing
        Me.DocumentTypeComboBox.IsMirrorField = False
        Me.DocumentTypeComboBox.ItemHeight = 18
        Me.DocumentTypeComboBox.Location = New System.Drawing.Point(456, 4)
        Me.DocumentTypeComboBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DocumentTypeComboBox.Name = "DocumentTypeComboBox"
        Me.DocumentTypeComboBox.ParentComboBox = Nothing
        Me.DocumentTypeComboBox.ParentTabControlPanel = Nothing
        Me.DocumentTypeComboBox.ReadOnly = False
        Me.DocumentTypeComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.DocumentTypeComboBox.SelectedValueString = ""
        Me.DocumentTypeComboBox.Size = New System.Drawing.Size(140, 24)
        Me.DocumentTypeComboBox.SupportSearch = False
        Me.DocumentTypeComboBox.TabIndex = 2
        Me.DocumentTypeComboBox.TextForReadOnlyControlWithoutItems = ""
        '
        'EditPropertiesButton
        '
        Me.EditPropertiesButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.EditPropertiesButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.EditPropertiesButton.Image = My.Resources.Resources.Properties_16x16
        Me.EditPropertiesButton.Location = New System.Drawing.Point(315, 4)
        Me.EditPropertiesButton.Margin = New System.Windows.Forms.Padding(4)
        Me.EditPropertiesButton.Name = "EditPropertiesButton"
        Me.EditPropertiesButton.Size = New System.Drawing.Size(25, 25)
        Me.EditPropertiesButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.EditPropertiesButton.TabIndex = 1
        '
        'DocumentTitleTextBox
        '
        Me.DocumentTitleTextBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentTitleTextBox.Border.Class = "TextBoxBorder"
        Me.DocumentTitleTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTitleTextBox.Location = New System.Drawing.Point(105, 7)
        Me.DocumentTitleTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DocumentTitleTextBox.Name = "DocumentTitleTextBox"
        Me.DocumentTitleTextBox.PreventEnterBeep = True
        Me.DocumentTitleTextBox.Size = New System.Drawing.Size(202, 22)
        Me.DocumentTitleTextBox.TabIndex = 0
        '
        'DocumentTypeLabel
        '
        Me.DocumentTypeLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentTypeLabel.AutoSize = True
        Me.DocumentTypeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTypeLabel.Location = New System.Drawing.Point(391, 8)
        Me.DocumentTypeLabel.Margin = New System.Windows.Forms.Padding(5, 8, 2, 2)
        Me.DocumentTypeLabel.Name = "DocumentTypeLabel"
        Me.DocumentTypeLabel.Size = New System.Drawing.Size(59, 17)
        Me.DocumentTypeLabel.TabIndex = 8
        Me.DocumentTypeLabel.Text = "!Category"
        '
        'DocumentTitleLabel
        '
        Me.DocumentTitleLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DocumentTitleLabel.AutoSize = True
        Me.DocumentTitleLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentTitleLabel.Location = New System.Drawing.Point(5, 8)
        Me.DocumentTitleLabel.Margin = New System.Windows.Forms.Padding(5, 8, 2, 2)
        Me.DocumentTitleLabel.Name = "DocumentTitleLabel"
        Me.DocumentTitleLabel.Size = New System.Drawing.Size(31, 17)
        Me.DocumentTitleLabel.TabIndex = 7
        Me.DocumentTitleLabel.Text = "!Title"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DescriptionLabel.Location = New System.Drawing.Point(5, 45)
        Me.DescriptionLabel.Margin = New System.Windows.Forms.Padding(5, 8, 2, 2)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(94, 18)
        Me.DescriptionLabel.TabIndex = 27
        Me.DescriptionLabel.Text = "!Description"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Border.Class = "TextBoxBorder"
        Me.DescriptionTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionTextBox.Location = New System.Drawing.Point(105, 41)
        Me.DescriptionTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.PreventEnterBeep = True
        Me.MainPanel.SetRowSpan(Me.DescriptionTextBox, 3)
        Me.DescriptionTextBox.Size = New System.Drawing.Size(202, 105)
        Me.DescriptionTextBox.TabIndex = 26
        '
        'VersionPanel
        '
        Me.VersionPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VersionPanel.ColumnCount = 1
        Me.VersionPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.VersionPanel.Controls.Add(Me.CommentTextBox, 0, 2)
        Me.VersionPanel.Location = New System.Drawing.Point(638, 0)
        Me.VersionPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.VersionPanel.Name = "VersionPanel"
        Me.VersionPanel.RowCount = 3
        Me.MainPanel.SetRowSpan(Me.VersionPanel, 4)
        Me.VersionPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VersionPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.VersionPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.VersionPanel.Size = New System.Drawing.Size(212, 150)
        Me.VersionPanel.TabIndex = 31
        '
        'CommentTextBox
        '
        Me.CommentTextBox.Border.Class = "TextBoxBorder"
        Me.CommentTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CommentTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommentTextBox.Location = New System.Drawing.Point(4, 46)
        Me.CommentTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.CommentTextBox.Multiline = True
        Me.CommentTextBox.Name = "CommentTextBox"
        Me.CommentTextBox.PreventEnterBeep = True
        Me.CommentTextBox.Size = New System.Drawing.Size(204, 100)
        Me.CommentTextBox.TabIndex = 28
        '
        'LockCheckbox
        '
        Me.LockCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LockCheckbox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainPanel.SetColumnSpan(Me.LockCheckbox, 2)
        Me.LockCheckbox.Location = New System.Drawing.Point(456, 116)
        Me.LockCheckbox.Margin = New System.Windows.Forms.Padding(4)
        Me.LockCheckbox.Name = "LockCheckbox"
        Me.LockCheckbox.Size = New System.Drawing.Size(178, 18)
        Me.LockCheckbox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.LockCheckbox.TabIndex = 30
        Me.LockCheckbox.Text = "!Lock document"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'DocumentInfoControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "DocumentInfoControl"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.Size = New System.Drawing.Size(850, 150)
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.VersionPanel.ResumeLayout(False)
        Me.VersionPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DocumentDirectionLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents DocumentStatusComboBox As UI.Controls.ComboBox
    Private WithEvents DocumentStatusLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentDirectionComboBox As UI.Controls.ComboBox
    Friend WithEvents DocumentTypeComboBox As UI.Controls.ComboBox
    Friend WithEvents EditPropertiesButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents DocumentTitleTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents DocumentTypeLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DocumentTitleLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DescriptionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DescriptionTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents VersionPanel As TableLayoutPanel
    Friend WithEvents CommentTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LockCheckbox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ErrorProvider As ErrorProvider
End Class
