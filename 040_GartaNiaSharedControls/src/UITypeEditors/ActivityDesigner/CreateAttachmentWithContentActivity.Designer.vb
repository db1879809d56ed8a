Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateAttachmentWithContentActivity
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
        Me.AttachmentNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.AttachmentContentLabel = New DevComponents.DotNetBar.LabelX()
        Me.AttachmentDescriptionTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.AttachmentDescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.AttachmentStatusLabel = New DevComponents.DotNetBar.LabelX()
        Me.FileNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.AttachmentLocationLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.AttachmentContentEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.AttachmentLocationSelectorPanel = New DevComponents.DotNetBar.PanelEx()
        Me.AttachmentLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.PublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector()
        Me.FileNameEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.AttachmentNameEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.MimeTypeComboBox = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.MimeTypeLabel = New DevComponents.DotNetBar.LabelX()
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.GeneralTabItem = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.AttachmentLocationSelectorPanel.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GartaNiaLabelAvailableAttributes
        '
        '
        'GartaNiaLabelOutputPath
        '
        '
        'GartaNiaLabelResult
        '
        '
        'OkButtonX
        '
        Me.OkButtonX.Location = New System.Drawing.Point(3, 714)
        Me.OkButtonX.Size = New System.Drawing.Size(331, 23)
        '
        'CancelButtonX
        '
        Me.CancelButtonX.Location = New System.Drawing.Point(357, 714)
        Me.CancelButtonX.Size = New System.Drawing.Size(334, 23)
        '
        'AttachmentNameLabel
        '
        Me.AttachmentNameLabel.AutoSize = True
        '
        '
        '
        Me.AttachmentNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentNameLabel.Location = New System.Drawing.Point(3, 29)
        Me.AttachmentNameLabel.Name = "AttachmentNameLabel"
        Me.AttachmentNameLabel.Size = New System.Drawing.Size(98, 18)
        Me.AttachmentNameLabel.TabIndex = 4
        Me.AttachmentNameLabel.Text = "Attachment name"
        '
        'AttachmentContentLabel
        '
        Me.AttachmentContentLabel.AutoSize = True
        '
        '
        '
        Me.AttachmentContentLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentContentLabel.Location = New System.Drawing.Point(3, 487)
        Me.AttachmentContentLabel.Name = "AttachmentContentLabel"
        Me.AttachmentContentLabel.Size = New System.Drawing.Size(105, 18)
        Me.AttachmentContentLabel.TabIndex = 4
        Me.AttachmentContentLabel.Text = "Attachment content"
        '
        'AttachmentDescriptionTextBox
        '
        '
        '
        '
        Me.AttachmentDescriptionTextBox.Border.Class = "TextBoxBorder"
        Me.AttachmentDescriptionTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentDescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentDescriptionTextBox.Location = New System.Drawing.Point(113, 113)
        Me.AttachmentDescriptionTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.AttachmentDescriptionTextBox.Name = "AttachmentDescriptionTextBox"
        Me.AttachmentDescriptionTextBox.Size = New System.Drawing.Size(592, 20)
        Me.AttachmentDescriptionTextBox.TabIndex = 4
        '
        'AttachmentDescriptionLabel
        '
        Me.AttachmentDescriptionLabel.AutoSize = True
        '
        '
        '
        Me.AttachmentDescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentDescriptionLabel.Location = New System.Drawing.Point(3, 113)
        Me.AttachmentDescriptionLabel.Name = "AttachmentDescriptionLabel"
        Me.AttachmentDescriptionLabel.Size = New System.Drawing.Size(103, 18)
        Me.AttachmentDescriptionLabel.TabIndex = 4
        Me.AttachmentDescriptionLabel.Text = "Description (TXT)"
        '
        'AttachmentStatusLabel
        '
        Me.AttachmentStatusLabel.AutoSize = True
        '
        '
        '
        Me.AttachmentStatusLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentStatusLabel.Location = New System.Drawing.Point(3, 58)
        Me.AttachmentStatusLabel.Name = "AttachmentStatusLabel"
        Me.AttachmentStatusLabel.Size = New System.Drawing.Size(88, 18)
        Me.AttachmentStatusLabel.TabIndex = 4
        Me.AttachmentStatusLabel.Text = "Mime (subtype)"
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        '
        '
        '
        Me.FileNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.FileNameLabel.Location = New System.Drawing.Point(3, 89)
        Me.FileNameLabel.Name = "FileNameLabel"
        Me.FileNameLabel.Size = New System.Drawing.Size(57, 18)
        Me.FileNameLabel.TabIndex = 4
        Me.FileNameLabel.Text = "File name"
        '
        'AttachmentLocationLabel
        '
        Me.AttachmentLocationLabel.AutoSize = True
        '
        '
        '
        Me.AttachmentLocationLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachmentLocationLabel.Location = New System.Drawing.Point(3, 142)
        Me.AttachmentLocationLabel.Name = "AttachmentLocationLabel"
        Me.AttachmentLocationLabel.Size = New System.Drawing.Size(100, 18)
        Me.AttachmentLocationLabel.TabIndex = 4
        Me.AttachmentLocationLabel.Text = "Attachment folder"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentContentEditor, 1, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentNameLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentContentLabel, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentLocationLabel, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentLocationSelectorPanel, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.PublisherSelector, 0, 10)
        Me.TableLayoutPanel1.Controls.Add(Me.FileNameLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentStatusLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentDescriptionLabel, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentDescriptionTextBox, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.FileNameEditor, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.AttachmentNameEditor, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 11
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(715, 691)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'AttachmentContentEditor
        '
        Me.AttachmentContentEditor.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.AttachmentContentEditor, 2)
        Me.AttachmentContentEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentContentEditor.Location = New System.Drawing.Point(113, 490)
        Me.AttachmentContentEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.AttachmentContentEditor.Name = "AttachmentContentEditor"
        Me.AttachmentContentEditor.RecordId = 0
        Me.AttachmentContentEditor.Size = New System.Drawing.Size(592, 191)
        Me.AttachmentContentEditor.TabIndex = 7
        Me.AttachmentContentEditor.TaggedText = Nothing
        '
        'AttachmentLocationSelectorPanel
        '
        Me.AttachmentLocationSelectorPanel.AutoSize = True
        Me.AttachmentLocationSelectorPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AttachmentLocationSelectorPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.AttachmentLocationSelectorPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AttachmentLocationSelectorPanel.Controls.Add(Me.AttachmentLocationSelector)
        Me.AttachmentLocationSelectorPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.AttachmentLocationSelectorPanel.Location = New System.Drawing.Point(113, 142)
        Me.AttachmentLocationSelectorPanel.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.AttachmentLocationSelectorPanel.Name = "AttachmentLocationSelectorPanel"
        Me.AttachmentLocationSelectorPanel.Size = New System.Drawing.Size(322, 93)
        Me.AttachmentLocationSelectorPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.AttachmentLocationSelectorPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.AttachmentLocationSelectorPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.AttachmentLocationSelectorPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.AttachmentLocationSelectorPanel.Style.GradientAngle = 90
        Me.AttachmentLocationSelectorPanel.TabIndex = 2
        '
        'AttachmentLocationSelector
        '
        Me.AttachmentLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.AttachmentLocationSelector.Location = New System.Drawing.Point(21, 10)
        Me.AttachmentLocationSelector.Name = "AttachmentLocationSelector"
        Me.AttachmentLocationSelector.Size = New System.Drawing.Size(281, 73)
        Me.AttachmentLocationSelector.TabIndex = 0
        '
        'PublisherSelector
        '
        Me.PublisherSelector.AllowNoneItem = False
        Me.TableLayoutPanel1.SetColumnSpan(Me.PublisherSelector, 2)
        Me.PublisherSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherSelector.LabelText = "Get publisher as"
        Me.PublisherSelector.Location = New System.Drawing.Point(3, 621)
        Me.PublisherSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PublisherSelector.Name = "PublisherSelector"
        Me.PublisherSelector.PublisherSelectorMode = GartaNia.SharedControls.UserInterface.Controls.PublisherSelectorMode.AttachmentCreator
        Me.PublisherSelector.Size = New System.Drawing.Size(702, 64)
        Me.PublisherSelector.TabIndex = 6
        Me.PublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.[Modal]
        Me.PublisherSelector.UserShouldHavePrimaryEmail = False
        '
        'FileNameEditor
        '
        Me.FileNameEditor.AutoSize = True
        Me.FileNameEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.FileNameEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameEditor.Location = New System.Drawing.Point(113, 86)
        Me.FileNameEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.FileNameEditor.Multiline = False
        Me.FileNameEditor.Name = "FileNameEditor"
        Me.FileNameEditor.RecordId = 0
        Me.FileNameEditor.Size = New System.Drawing.Size(592, 20)
        Me.FileNameEditor.TabIndex = 3
        Me.FileNameEditor.TaggedText = ""
        Me.FileNameEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'AttachmentNameEditor
        '
        Me.AttachmentNameEditor.AutoSize = True
        Me.AttachmentNameEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.AttachmentNameEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AttachmentNameEditor.Location = New System.Drawing.Point(113, 3)
        Me.AttachmentNameEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.AttachmentNameEditor.Multiline = False
        Me.AttachmentNameEditor.Name = "AttachmentNameEditor"
        Me.AttachmentNameEditor.RecordId = 0
        Me.AttachmentNameEditor.Size = New System.Drawing.Size(592, 20)
        Me.AttachmentNameEditor.TabIndex = 0
        Me.AttachmentNameEditor.TaggedText = ""
        Me.AttachmentNameEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.MimeTypeComboBox, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.MimeTypeLabel, 1, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(110, 52)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(605, 26)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'MimeTypeComboBox
        '
        Me.MimeTypeComboBox.DisplayMember = "Text"
        Me.MimeTypeComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MimeTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.MimeTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MimeTypeComboBox.ItemHeight = 18
        Me.MimeTypeComboBox.Location = New System.Drawing.Point(3, 3)
        Me.MimeTypeComboBox.Name = "MimeTypeComboBox"
        Me.MimeTypeComboBox.Size = New System.Drawing.Size(583, 24)
        Me.MimeTypeComboBox.TabIndex = 0
        '
        'MimeTypeLabel
        '
        Me.MimeTypeLabel.AutoSize = True
        '
        '
        '
        Me.MimeTypeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MimeTypeLabel.Location = New System.Drawing.Point(592, 3)
        Me.MimeTypeLabel.Name = "MimeTypeLabel"
        Me.MimeTypeLabel.Size = New System.Drawing.Size(2, 18)
        Me.MimeTypeLabel.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.BackColor = System.Drawing.Color.Transparent
        Me.TabControl1.CanReorderTabs = True
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Location = New System.Drawing.Point(9, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(717, 700)
        Me.TabControl1.TabIndex = 1
        Me.TabControl1.Tabs.Add(Me.GeneralTabItem)
        Me.TabControl1.Text = "TabControl1"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.TableLayoutPanel1)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(717, 674)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
            Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.GeneralTabItem
        '
        'GeneralTabItem
        '
        Me.GeneralTabItem.AttachedControl = Me.TabControlPanel1
        Me.GeneralTabItem.Name = "GeneralTabItem"
        Me.GeneralTabItem.Text = "General"
        '
        'CreateAttachmentWithContentActivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(745, 743)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.Name = "CreateAttachmentWithContentActivity"
        Me.Controls.SetChildIndex(Me.TabControl1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.AttachmentLocationSelectorPanel.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AttachmentNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachmentContentLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachmentDescriptionTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents AttachmentDescriptionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachmentStatusLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents FileNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachmentLocationLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MimeTypeComboBox As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents MimeTypeLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents PublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
    Friend WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents GeneralTabItem As DevComponents.DotNetBar.TabItem
    Friend WithEvents AttachmentContentEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents AttachmentLocationSelector As GartaNia.SharedControls.WorkflowItemLocationSelector
    Friend WithEvents AttachmentNameEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents FileNameEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents AttachmentLocationSelectorPanel As DevComponents.DotNetBar.PanelEx
End Class
End Namespace
