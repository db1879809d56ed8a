<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberEditorDialog
    Inherits DevComponents.DotNetBar.Office2007Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.LayoutPanel_Buttons = New System.Windows.Forms.TableLayoutPanel()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.LayoutPanel_Decimals = New System.Windows.Forms.TableLayoutPanel()
        Me.DecimalPlacesNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DecimalPlacesLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ExampleTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ExampleLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PatternLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CurrencyGroupBox = New System.Windows.Forms.GroupBox()
        Me.CurrencySuffixRadioButton = New System.Windows.Forms.RadioButton()
        Me.CurrencyPrefixRadioButton = New System.Windows.Forms.RadioButton()
        Me.DecimalMandatoryCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.Use1000SeparatorCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LayoutPanel.SuspendLayout()
        Me.LayoutPanel_Buttons.SuspendLayout()
        Me.LayoutPanel_Decimals.SuspendLayout()
        CType(Me.DecimalPlacesNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CurrencyGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'LayoutPanel
        '
        Me.LayoutPanel.AutoSize = True
        Me.LayoutPanel.ColumnCount = 3
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.LayoutPanel.Controls.Add(Me.LayoutPanel_Buttons, 1, 7)
        Me.LayoutPanel.Controls.Add(Me.LayoutPanel_Decimals, 1, 2)
        Me.LayoutPanel.Controls.Add(Me.ExampleTextBoxX, 1, 6)
        Me.LayoutPanel.Controls.Add(Me.ExampleLabelX, 1, 5)
        Me.LayoutPanel.Controls.Add(Me.PatternLabelX, 1, 4)
        Me.LayoutPanel.Controls.Add(Me.CurrencyGroupBox, 1, 3)
        Me.LayoutPanel.Controls.Add(Me.DecimalMandatoryCheckBoxX, 1, 1)
        Me.LayoutPanel.Controls.Add(Me.Use1000SeparatorCheckBoxX, 1, 0)
        Me.LayoutPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.LayoutPanel.Name = "LayoutPanel"
        Me.LayoutPanel.RowCount = 8
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LayoutPanel.Size = New System.Drawing.Size(271, 279)
        Me.LayoutPanel.TabIndex = 9
        '
        'LayoutPanel_Buttons
        '
        Me.LayoutPanel_Buttons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LayoutPanel_Buttons.ColumnCount = 2
        Me.LayoutPanel_Buttons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel_Buttons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel_Buttons.Controls.Add(Me.OKButtonX, 0, 0)
        Me.LayoutPanel_Buttons.Controls.Add(Me.CancelButtonX, 1, 0)
        Me.LayoutPanel_Buttons.Location = New System.Drawing.Point(112, 247)
        Me.LayoutPanel_Buttons.Name = "LayoutPanel_Buttons"
        Me.LayoutPanel_Buttons.RowCount = 1
        Me.LayoutPanel_Buttons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.LayoutPanel_Buttons.Size = New System.Drawing.Size(146, 29)
        Me.LayoutPanel_Buttons.TabIndex = 14
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(3, 3)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(67, 23)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.OKButtonX.TabIndex = 0
        Me.OKButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(76, 3)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(67, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "Cancel"
        '
        'LayoutPanel_Decimals
        '
        Me.LayoutPanel_Decimals.ColumnCount = 2
        Me.LayoutPanel_Decimals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayoutPanel_Decimals.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LayoutPanel_Decimals.Controls.Add(Me.DecimalPlacesNumericUpDown, 0, 0)
        Me.LayoutPanel_Decimals.Controls.Add(Me.DecimalPlacesLabelX, 0, 0)
        Me.LayoutPanel_Decimals.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutPanel_Decimals.Location = New System.Drawing.Point(13, 51)
        Me.LayoutPanel_Decimals.Name = "LayoutPanel_Decimals"
        Me.LayoutPanel_Decimals.RowCount = 1
        Me.LayoutPanel_Decimals.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LayoutPanel_Decimals.Size = New System.Drawing.Size(245, 29)
        Me.LayoutPanel_Decimals.TabIndex = 13
        '
        'DecimalPlacesNumericUpDown
        '
        Me.DecimalPlacesNumericUpDown.Location = New System.Drawing.Point(90, 3)
        Me.DecimalPlacesNumericUpDown.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.DecimalPlacesNumericUpDown.Name = "DecimalPlacesNumericUpDown"
        Me.DecimalPlacesNumericUpDown.Size = New System.Drawing.Size(39, 23)
        Me.DecimalPlacesNumericUpDown.TabIndex = 5
        Me.DecimalPlacesNumericUpDown.Visible = False
        '
        'DecimalPlacesLabelX
        '
        Me.DecimalPlacesLabelX.AutoSize = True
        '
        '
        '
        Me.DecimalPlacesLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DecimalPlacesLabelX.Location = New System.Drawing.Point(3, 3)
        Me.DecimalPlacesLabelX.Name = "DecimalPlacesLabelX"
        Me.DecimalPlacesLabelX.Size = New System.Drawing.Size(81, 18)
        Me.DecimalPlacesLabelX.TabIndex = 4
        Me.DecimalPlacesLabelX.Text = "Decimal places"
        Me.DecimalPlacesLabelX.Visible = False
        '
        'ExampleTextBoxX
        '
        Me.ExampleTextBoxX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExampleTextBoxX.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.ExampleTextBoxX.Border.Class = "TextBoxBorder"
        Me.ExampleTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExampleTextBoxX.Location = New System.Drawing.Point(13, 201)
        Me.ExampleTextBoxX.Multiline = True
        Me.ExampleTextBoxX.Name = "ExampleTextBoxX"
        Me.ExampleTextBoxX.ReadOnly = True
        Me.ExampleTextBoxX.Size = New System.Drawing.Size(245, 40)
        Me.ExampleTextBoxX.TabIndex = 12
        Me.ExampleTextBoxX.WatermarkEnabled = False
        '
        'ExampleLabelX
        '
        Me.ExampleLabelX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExampleLabelX.AutoSize = True
        '
        '
        '
        Me.ExampleLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ExampleLabelX.Location = New System.Drawing.Point(13, 177)
        Me.ExampleLabelX.Name = "ExampleLabelX"
        Me.ExampleLabelX.Size = New System.Drawing.Size(47, 18)
        Me.ExampleLabelX.TabIndex = 11
        Me.ExampleLabelX.Text = "Example"
        '
        'PatternLabelX
        '
        Me.PatternLabelX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PatternLabelX.AutoSize = True
        '
        '
        '
        Me.PatternLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PatternLabelX.Location = New System.Drawing.Point(13, 153)
        Me.PatternLabelX.Name = "PatternLabelX"
        Me.PatternLabelX.Size = New System.Drawing.Size(43, 18)
        Me.PatternLabelX.TabIndex = 10
        Me.PatternLabelX.Text = "Pattern:"
        '
        'CurrencyGroupBox
        '
        Me.CurrencyGroupBox.Controls.Add(Me.CurrencySuffixRadioButton)
        Me.CurrencyGroupBox.Controls.Add(Me.CurrencyPrefixRadioButton)
        Me.CurrencyGroupBox.Location = New System.Drawing.Point(13, 86)
        Me.CurrencyGroupBox.Name = "CurrencyGroupBox"
        Me.CurrencyGroupBox.Size = New System.Drawing.Size(126, 61)
        Me.CurrencyGroupBox.TabIndex = 9
        Me.CurrencyGroupBox.TabStop = False
        Me.CurrencyGroupBox.Text = "!Currency"
        Me.CurrencyGroupBox.Visible = False
        '
        'CurrencySuffixRadioButton
        '
        Me.CurrencySuffixRadioButton.AutoSize = True
        Me.CurrencySuffixRadioButton.Location = New System.Drawing.Point(6, 38)
        Me.CurrencySuffixRadioButton.Name = "CurrencySuffixRadioButton"
        Me.CurrencySuffixRadioButton.Size = New System.Drawing.Size(103, 19)
        Me.CurrencySuffixRadioButton.TabIndex = 1
        Me.CurrencySuffixRadioButton.TabStop = True
        Me.CurrencySuffixRadioButton.Text = "!Suffix w. Code"
        Me.CurrencySuffixRadioButton.UseVisualStyleBackColor = True
        '
        'CurrencyPrefixRadioButton
        '
        Me.CurrencyPrefixRadioButton.AutoSize = True
        Me.CurrencyPrefixRadioButton.Location = New System.Drawing.Point(7, 15)
        Me.CurrencyPrefixRadioButton.Name = "CurrencyPrefixRadioButton"
        Me.CurrencyPrefixRadioButton.Size = New System.Drawing.Size(103, 19)
        Me.CurrencyPrefixRadioButton.TabIndex = 0
        Me.CurrencyPrefixRadioButton.TabStop = True
        Me.CurrencyPrefixRadioButton.Text = "!Prefix w. Code"
        Me.CurrencyPrefixRadioButton.UseVisualStyleBackColor = True
        '
        'DecimalMandatoryCheckBoxX
        '
        Me.DecimalMandatoryCheckBoxX.AutoSize = True
        '
        '
        '
        Me.DecimalMandatoryCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DecimalMandatoryCheckBoxX.Location = New System.Drawing.Point(13, 27)
        Me.DecimalMandatoryCheckBoxX.Name = "DecimalMandatoryCheckBoxX"
        Me.DecimalMandatoryCheckBoxX.Size = New System.Drawing.Size(126, 18)
        Me.DecimalMandatoryCheckBoxX.TabIndex = 2
        Me.DecimalMandatoryCheckBoxX.Text = "Decimal mandatory"
        Me.DecimalMandatoryCheckBoxX.Visible = False
        '
        'Use1000SeparatorCheckBoxX
        '
        Me.Use1000SeparatorCheckBoxX.AutoSize = True
        '
        '
        '
        Me.Use1000SeparatorCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Use1000SeparatorCheckBoxX.Location = New System.Drawing.Point(13, 3)
        Me.Use1000SeparatorCheckBoxX.Name = "Use1000SeparatorCheckBoxX"
        Me.Use1000SeparatorCheckBoxX.Size = New System.Drawing.Size(125, 18)
        Me.Use1000SeparatorCheckBoxX.TabIndex = 1
        Me.Use1000SeparatorCheckBoxX.Text = "Use 1000 separator"
        '
        'NumberEditorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(271, 286)
        Me.Controls.Add(Me.LayoutPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NumberEditorDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Number Editor"
        Me.LayoutPanel.ResumeLayout(False)
        Me.LayoutPanel.PerformLayout()
        Me.LayoutPanel_Buttons.ResumeLayout(False)
        Me.LayoutPanel_Decimals.ResumeLayout(False)
        Me.LayoutPanel_Decimals.PerformLayout()
        CType(Me.DecimalPlacesNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CurrencyGroupBox.ResumeLayout(False)
        Me.CurrencyGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LayoutPanel_Decimals As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DecimalPlacesNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents DecimalPlacesLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ExampleTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ExampleLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents PatternLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents CurrencyGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents CurrencySuffixRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CurrencyPrefixRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DecimalMandatoryCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents Use1000SeparatorCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LayoutPanel_Buttons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX

End Class
