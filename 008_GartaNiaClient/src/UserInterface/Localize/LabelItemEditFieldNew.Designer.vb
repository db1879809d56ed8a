Namespace UserInterface.Localize
    Partial Class LabelItemEditFieldNew
        Inherits UserInterface.BaseClasses.GartaNiaObjectDocumentBase

        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
            Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
            Me.AliasTextBox = New System.Windows.Forms.TextBox()
            Me.AliasLabel = New System.Windows.Forms.Label()
            Me.LanguageTextDGV = New DevComponents.DotNetBar.Controls.DataGridViewX()
            Me.DGVTBCLanguageEnum = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DGVTBCLanguageName = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DGVTBCOriginalLabelItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.DGVTBCCustomlLabelItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
            Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar()
            Me.SaveButton = New DevComponents.DotNetBar.ButtonItem()
            Me.ExitButton = New DevComponents.DotNetBar.ButtonItem()
            Me.DeleteCustomButton = New DevComponents.DotNetBar.ButtonItem()
            Me.LabelItemBindingSource = New System.Windows.Forms.BindingSource(Me.components)
            Me.EditTextButtonItem = New DevComponents.DotNetBar.ButtonItem()
            Me.MainTableLayoutPanel.SuspendLayout()
            CType(Me.LanguageTextDGV, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.LabelItemBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'DocumentBaseTopPanel
            '
            Me.DocumentBaseTopPanel.Caption = "Override Property TopPanelTitle"
            Me.DocumentBaseTopPanel.Image = Nothing
            Me.DocumentBaseTopPanel.SubCaption = "Override Property TopPanelSubTitle"
            '
            'MainTableLayoutPanel
            '
            Me.MainTableLayoutPanel.ColumnCount = 2
            Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
            Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.MainTableLayoutPanel.Controls.Add(Me.AliasTextBox, 1, 1)
            Me.MainTableLayoutPanel.Controls.Add(Me.AliasLabel, 0, 1)
            Me.MainTableLayoutPanel.Controls.Add(Me.LanguageTextDGV, 0, 2)
            Me.MainTableLayoutPanel.Controls.Add(Me.RibbonBar1, 0, 0)
            Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 67)
            Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
            Me.MainTableLayoutPanel.RowCount = 3
            Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.MainTableLayoutPanel.Size = New System.Drawing.Size(558, 339)
            Me.MainTableLayoutPanel.TabIndex = 4
            '
            'AliasTextBox
            '
            Me.AliasTextBox.Location = New System.Drawing.Point(44, 36)
            Me.AliasTextBox.MaxLength = 255
            Me.AliasTextBox.Name = "AliasTextBox"
            Me.AliasTextBox.Size = New System.Drawing.Size(255, 20)
            Me.AliasTextBox.TabIndex = 4
            '
            'AliasLabel
            '
            Me.AliasLabel.Anchor = System.Windows.Forms.AnchorStyles.None
            Me.AliasLabel.AutoSize = True
            Me.AliasLabel.Location = New System.Drawing.Point(3, 39)
            Me.AliasLabel.Name = "AliasLabel"
            Me.AliasLabel.Size = New System.Drawing.Size(35, 13)
            Me.AliasLabel.TabIndex = 5
            Me.AliasLabel.Text = "Name"
            '
            'LanguageTextDGV
            '
            Me.LanguageTextDGV.AllowUserToAddRows = False
            Me.LanguageTextDGV.AllowUserToDeleteRows = False
            Me.LanguageTextDGV.AllowUserToResizeRows = False
            Me.LanguageTextDGV.BackgroundColor = System.Drawing.Color.White
            Me.LanguageTextDGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
            Me.LanguageTextDGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGVTBCLanguageEnum, Me.DGVTBCLanguageName, Me.DGVTBCOriginalLabelItem, Me.DGVTBCCustomlLabelItem})
            Me.MainTableLayoutPanel.SetColumnSpan(Me.LanguageTextDGV, 2)
            DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
            DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
            DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
            DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
            DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
            Me.LanguageTextDGV.DefaultCellStyle = DataGridViewCellStyle1
            Me.LanguageTextDGV.Dock = System.Windows.Forms.DockStyle.Fill
            Me.LanguageTextDGV.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
            Me.LanguageTextDGV.HighlightSelectedColumnHeaders = False
            Me.LanguageTextDGV.Location = New System.Drawing.Point(3, 62)
            Me.LanguageTextDGV.Name = "LanguageTextDGV"
            Me.LanguageTextDGV.RowHeadersVisible = False
            Me.LanguageTextDGV.Size = New System.Drawing.Size(552, 282)
            Me.LanguageTextDGV.TabIndex = 6
            '
            'DGVTBCLanguageEnum
            '
            Me.DGVTBCLanguageEnum.DataPropertyName = "LanguageEnum"
            Me.DGVTBCLanguageEnum.HeaderText = "LanguageEnum"
            Me.DGVTBCLanguageEnum.Name = "DGVTBCLanguageEnum"
            Me.DGVTBCLanguageEnum.ReadOnly = True
            Me.DGVTBCLanguageEnum.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.DGVTBCLanguageEnum.Visible = False
            Me.DGVTBCLanguageEnum.Width = 5
            '
            'DGVTBCLanguageName
            '
            Me.DGVTBCLanguageName.DataPropertyName = "LanguageName"
            Me.DGVTBCLanguageName.HeaderText = "Language"
            Me.DGVTBCLanguageName.MinimumWidth = 100
            Me.DGVTBCLanguageName.Name = "DGVTBCLanguageName"
            Me.DGVTBCLanguageName.ReadOnly = True
            Me.DGVTBCLanguageName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
            Me.DGVTBCLanguageName.Width = 150
            '
            'DGVTBCOriginalLabelItem
            '
            Me.DGVTBCOriginalLabelItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
            Me.DGVTBCOriginalLabelItem.DataPropertyName = "OriginalText"
            Me.DGVTBCOriginalLabelItem.HeaderText = "Original label item"
            Me.DGVTBCOriginalLabelItem.Name = "DGVTBCOriginalLabelItem"
            Me.DGVTBCOriginalLabelItem.ReadOnly = True
            '
            'DGVTBCCustomlLabelItem
            '
            Me.DGVTBCCustomlLabelItem.DataPropertyName = "CustomText"
            Me.DGVTBCCustomlLabelItem.HeaderText = "Custom label item"
            Me.DGVTBCCustomlLabelItem.Name = "DGVTBCCustomlLabelItem"
            Me.DGVTBCCustomlLabelItem.Width = 200
            '
            'RibbonBar1
            '
            Me.RibbonBar1.AutoOverflowEnabled = True
            Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.MainTableLayoutPanel.SetColumnSpan(Me.RibbonBar1, 2)
            Me.RibbonBar1.ContainerControlProcessDialogKey = True
            Me.RibbonBar1.Dock = System.Windows.Forms.DockStyle.Top
            Me.RibbonBar1.DragDropSupport = True
            Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SaveButton, Me.ExitButton, Me.EditTextButtonItem, Me.DeleteCustomButton})
            Me.RibbonBar1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
            Me.RibbonBar1.Location = New System.Drawing.Point(3, 3)
            Me.RibbonBar1.Name = "RibbonBar1"
            Me.RibbonBar1.Size = New System.Drawing.Size(552, 27)
            Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
            Me.RibbonBar1.TabIndex = 8
            Me.RibbonBar1.Text = "RibbonBar1"
            Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
            Me.RibbonBar1.TitleVisible = False
            '
            'SaveButton
            '
            Me.SaveButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.SaveButton.Image = My.Resources.Save_16x16
            Me.SaveButton.Name = "SaveButton"
            Me.SaveButton.SubItemsExpandWidth = 14
            Me.SaveButton.Text = "!Save"
            '
            'ExitButton
            '
            Me.ExitButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.ExitButton.Image = My.Resources.Cancel_16x16
            Me.ExitButton.Name = "ExitButton"
            Me.ExitButton.SubItemsExpandWidth = 14
            Me.ExitButton.Text = "!Cancel"
            '
            'DeleteCustomButton
            '
            Me.DeleteCustomButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.DeleteCustomButton.Image = My.Resources.Delete_16x16
            Me.DeleteCustomButton.Name = "DeleteCustomButton"
            Me.DeleteCustomButton.SubItemsExpandWidth = 14
            Me.DeleteCustomButton.Text = "!Remove custom labels"
            '
            'EditTextButtonItem
            '
            Me.EditTextButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
            Me.EditTextButtonItem.Image = My.Resources.DocumentCheckOut_16x16
            Me.EditTextButtonItem.Name = "EditTextButtonItem"
            Me.EditTextButtonItem.SubItemsExpandWidth = 14
            Me.EditTextButtonItem.Text = "Edit text"
            '
            'LabelItemEditFieldNew
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.AutoScroll = True
            Me.Controls.Add(Me.MainTableLayoutPanel)
            Me.Name = "LabelItemEditFieldNew"
            Me.Controls.SetChildIndex(Me.DocumentBaseTopPanel, 0)
            Me.Controls.SetChildIndex(Me.MainTableLayoutPanel, 0)
            Me.MainTableLayoutPanel.ResumeLayout(False)
            Me.MainTableLayoutPanel.PerformLayout()
            CType(Me.LanguageTextDGV, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.LabelItemBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents MainTableLayoutPanel As TableLayoutPanel
        Friend WithEvents AliasTextBox As TextBox
        Friend WithEvents AliasLabel As System.Windows.Forms.Label
        Friend WithEvents LanguageTextDGV As DevComponents.DotNetBar.Controls.DataGridViewX
        Friend WithEvents LabelItemBindingSource As System.Windows.Forms.BindingSource
        Friend WithEvents DGVTBCLanguageEnum As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DGVTBCLanguageName As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents DGVTBCOriginalLabelItem As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
        Friend WithEvents ExitButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents SaveButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents DeleteCustomButton As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents EditTextButtonItem As DevComponents.DotNetBar.ButtonItem
        Friend WithEvents DGVTBCCustomlLabelItem As DataGridViewTextBoxColumn
    End Class
End Namespace
