<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailEditor
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Me.OkButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.AttachDnoLinkLabelX = New DevComponents.DotNetBar.LabelX()
        Me.AttachDnoLinkCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.IsBodyHtmlLabelX = New DevComponents.DotNetBar.LabelX()
        Me.IsBodyHtmlCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.SubjectLabelX = New DevComponents.DotNetBar.LabelX()
        Me.BodyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.EmailNotificationTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()    
        Me.SubjectTaggedTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.BodyTaggedTextEditor = New GartaNia.SharedControls.UserInterface.TaggedHtmlEditor()
        Me.PublisherListEditor = New PublisherListEditor()
        Me.DateTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DateSourceLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DatePickerComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
		Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DaysIntegerInput = New DevComponents.Editors.IntegerInput()
		Me.DateTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.DaysLabelX = New DevComponents.DotNetBar.LabelX()
		Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.EmailNotificationTableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DaysIntegerInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OkButtonX
        '
        Me.OkButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.OkButtonX.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButtonX.Location = New System.Drawing.Point(754, 580)
        Me.OkButtonX.Name = "OkButtonX"
        Me.OkButtonX.Size = New System.Drawing.Size(78, 27)
        Me.OkButtonX.TabIndex = 0
        Me.OkButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(839, 580)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(78, 27)
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "Cancel"
        '
        'AttachDnoLinkLabelX
        '
        Me.AttachDnoLinkLabelX.AutoSize = True
        '
        '
        '
        Me.AttachDnoLinkLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachDnoLinkLabelX.Location = New System.Drawing.Point(3, 327)
        Me.AttachDnoLinkLabelX.Name = "AttachDnoLinkLabelX"
        Me.AttachDnoLinkLabelX.Size = New System.Drawing.Size(83, 18)
        Me.AttachDnoLinkLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AttachDnoLinkLabelX.TabIndex = 7
        Me.AttachDnoLinkLabelX.Text = "Attach dno link"
        '
        'AttachDnoLinkCheckBoxX
        '
        '
        '
        '
        Me.AttachDnoLinkCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AttachDnoLinkCheckBoxX.Location = New System.Drawing.Point(178, 327)
        Me.AttachDnoLinkCheckBoxX.Name = "AttachDnoLinkCheckBoxX"
        Me.AttachDnoLinkCheckBoxX.Size = New System.Drawing.Size(87, 27)
        Me.AttachDnoLinkCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AttachDnoLinkCheckBoxX.TabIndex = 8
        '
        'IsBodyHtmlLabelX
        '
        Me.IsBodyHtmlLabelX.AutoSize = True
        '
        '
        '
        Me.IsBodyHtmlLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IsBodyHtmlLabelX.Location = New System.Drawing.Point(3, 38)
        Me.IsBodyHtmlLabelX.Name = "IsBodyHtmlLabelX"
        Me.IsBodyHtmlLabelX.Size = New System.Drawing.Size(63, 18)
        Me.IsBodyHtmlLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.IsBodyHtmlLabelX.TabIndex = 3
        Me.IsBodyHtmlLabelX.Text = "IsBodyHtml"
        '
        'IsBodyHtmlCheckBoxX
        '
        '
        '
        '
        Me.IsBodyHtmlCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.IsBodyHtmlCheckBoxX.Location = New System.Drawing.Point(178, 38)
        Me.IsBodyHtmlCheckBoxX.Name = "IsBodyHtmlCheckBoxX"
        Me.IsBodyHtmlCheckBoxX.Size = New System.Drawing.Size(87, 27)
        Me.IsBodyHtmlCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.IsBodyHtmlCheckBoxX.TabIndex = 4
        '
        'SubjectLabelX
        '
        Me.SubjectLabelX.AutoSize = True
        '
        '
        '
        Me.SubjectLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SubjectLabelX.Location = New System.Drawing.Point(3, 3)
        Me.SubjectLabelX.Name = "SubjectLabelX"
        Me.SubjectLabelX.Size = New System.Drawing.Size(42, 18)
        Me.SubjectLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SubjectLabelX.TabIndex = 1
        Me.SubjectLabelX.Text = "Subject"
        '
        'BodyLabelX
        '
        Me.BodyLabelX.AutoSize = True
        '
        '
        '
        Me.BodyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.BodyLabelX.Location = New System.Drawing.Point(3, 73)
        Me.BodyLabelX.Name = "BodyLabelX"
        Me.BodyLabelX.Size = New System.Drawing.Size(29, 18)
        Me.BodyLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BodyLabelX.TabIndex = 5
        Me.BodyLabelX.Text = "Body"
        '
        'EmailNotificationTableLayoutPanel
        '
        Me.EmailNotificationTableLayoutPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailNotificationTableLayoutPanel.ColumnCount = 2
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 175.0!))
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.AttachDnoLinkLabelX, 0, 3)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.AttachDnoLinkCheckBoxX, 1, 3)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.IsBodyHtmlLabelX, 0, 1)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.IsBodyHtmlCheckBoxX, 1, 1)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.SubjectLabelX, 0, 0)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.SubjectTaggedTextEditor, 1, 0)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.BodyLabelX, 0, 2)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.BodyTaggedTextEditor, 1, 2)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.PublisherListEditor, 0, 7)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.DateTypeLabelX, 0, 4)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.DateSourceLabelX, 0, 5)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.DatePickerComboBoxEx, 1, 5)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.TableLayoutPanel1, 1, 4)
        Me.EmailNotificationTableLayoutPanel.Location = New System.Drawing.Point(14, 14)
        Me.EmailNotificationTableLayoutPanel.Name = "EmailNotificationTableLayoutPanel"
        Me.EmailNotificationTableLayoutPanel.RowCount = 8
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 254.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.EmailNotificationTableLayoutPanel.Size = New System.Drawing.Size(903, 560)
        Me.EmailNotificationTableLayoutPanel.TabIndex = 2
        '
        'SubjectTaggedTextEditor
        '
        Me.SubjectTaggedTextEditor.AutoSize = True
        Me.SubjectTaggedTextEditor.BrowseButtonVisible = False
        Me.SubjectTaggedTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.SubjectTaggedTextEditor.DnoLinkAllowed = False
        Me.SubjectTaggedTextEditor.DnoLinkTaskAllowed = False
        Me.SubjectTaggedTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SubjectTaggedTextEditor.Location = New System.Drawing.Point(178, 3)
        Me.SubjectTaggedTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.SubjectTaggedTextEditor.Multiline = False
        Me.SubjectTaggedTextEditor.Name = "SubjectTaggedTextEditor"
        Me.SubjectTaggedTextEditor.RecordId = 0
        Me.SubjectTaggedTextEditor.Size = New System.Drawing.Size(702, 29)
        Me.SubjectTaggedTextEditor.TabIndex = 2
        Me.SubjectTaggedTextEditor.TaggedText = ""
        Me.SubjectTaggedTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'BodyTaggedTextEditor
        '
        Me.BodyTaggedTextEditor.AutoScroll = True
        Me.BodyTaggedTextEditor.AutoSize = True
        Me.BodyTaggedTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.BodyTaggedTextEditor.DnoLinkAllowed = False
        Me.BodyTaggedTextEditor.DnoLinkTaskAllowed = False
        Me.BodyTaggedTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyTaggedTextEditor.HtmlText = ""
        Me.BodyTaggedTextEditor.Location = New System.Drawing.Point(178, 73)
        Me.BodyTaggedTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.BodyTaggedTextEditor.MinimumSize = New System.Drawing.Size(700, 115)
        Me.BodyTaggedTextEditor.Name = "BodyTaggedTextEditor"
        Me.BodyTaggedTextEditor.RecordId = 0
        Me.BodyTaggedTextEditor.SimpleText = ""
        Me.BodyTaggedTextEditor.Size = New System.Drawing.Size(702, 248)
        Me.BodyTaggedTextEditor.TabIndex = 6
        Me.BodyTaggedTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'PublisherListEditor
        '
        Me.PublisherListEditor.AddEditDialogHeader = Nothing
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.PublisherListEditor, 2)
        Me.PublisherListEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherListEditor.Location = New System.Drawing.Point(3, 427)
        Me.PublisherListEditor.Margin = New System.Windows.Forms.Padding(3, 3, 23, 3)
        Me.PublisherListEditor.Name = "PublisherListEditor"
        Me.PublisherListEditor.PublisherColumnName = "@General_DocumentPublisherEditor"
        Me.PublisherListEditor.PublisherName = Nothing
        Me.PublisherListEditor.Size = New System.Drawing.Size(877, 130)
        Me.PublisherListEditor.TabIndex = 0
        '
        'DateTypeLabelX
        '
        Me.DateTypeLabelX.AutoSize = True
        '
        '
        '
        Me.DateTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DateTypeLabelX.Location = New System.Drawing.Point(3, 362)
        Me.DateTypeLabelX.Name = "DateTypeLabelX"
        Me.DateTypeLabelX.Size = New System.Drawing.Size(82, 18)
        Me.DateTypeLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DateTypeLabelX.TabIndex = 9
        Me.DateTypeLabelX.Text = "When to notify"
        '
        'DateSourceLabelX
        '
        Me.DateSourceLabelX.AutoSize = True
        '
        '
        '
        Me.DateSourceLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DateSourceLabelX.Location = New System.Drawing.Point(3, 397)
        Me.DateSourceLabelX.Name = "DateSourceLabelX"
        Me.DateSourceLabelX.Size = New System.Drawing.Size(116, 18)
        Me.DateSourceLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DateSourceLabelX.TabIndex = 11
        Me.DateSourceLabelX.Text = "Date picker metafield"
        '
        'DatePickerComboBoxEx
        '
        Me.DatePickerComboBoxEx.DisplayMember = "Display"
        Me.DatePickerComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DatePickerComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatePickerComboBoxEx.Enabled = False
        Me.DatePickerComboBoxEx.FormattingEnabled = True
        Me.DatePickerComboBoxEx.ItemHeight = 18
        Me.DatePickerComboBoxEx.Location = New System.Drawing.Point(178, 397)
        Me.DatePickerComboBoxEx.Name = "DatePickerComboBoxEx"
        Me.DatePickerComboBoxEx.Size = New System.Drawing.Size(331, 24)
        Me.DatePickerComboBoxEx.TabIndex = 12
        Me.DatePickerComboBoxEx.ValueMember = "Value"
		'
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.DaysIntegerInput, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DateTypeComboBoxEx, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DaysLabelX, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(175, 359)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 0, 23, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(705, 35)
        Me.TableLayoutPanel1.TabIndex = 15
        '
        'DaysIntegerInput
        '
        '
        '
        '
        Me.DaysIntegerInput.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.DaysIntegerInput.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DaysIntegerInput.Enabled = False
        Me.DaysIntegerInput.Location = New System.Drawing.Point(392, 3)
        Me.DaysIntegerInput.MinValue = 0
        Me.DaysIntegerInput.Name = "DaysIntegerInput"
        Me.DaysIntegerInput.ShowUpDown = True
        Me.DaysIntegerInput.Size = New System.Drawing.Size(59, 23)
        Me.DaysIntegerInput.TabIndex = 14
        '
        'DateTypeComboBoxEx
        '
        Me.DateTypeComboBoxEx.DisplayMember = "Display"
        Me.DateTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DateTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateTypeComboBoxEx.FormattingEnabled = True
        Me.DateTypeComboBoxEx.ItemHeight = 18
        Me.DateTypeComboBoxEx.Location = New System.Drawing.Point(3, 3)
        Me.DateTypeComboBoxEx.Name = "DateTypeComboBoxEx"
        Me.DateTypeComboBoxEx.Size = New System.Drawing.Size(331, 24)
        Me.DateTypeComboBoxEx.TabIndex = 10
        Me.DateTypeComboBoxEx.ValueMember = "Value"
        '
        'DaysLabelX
        '
        Me.DaysLabelX.AutoSize = True
        '
        '
        '
        Me.DaysLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DaysLabelX.Location = New System.Drawing.Point(349, 3)
        Me.DaysLabelX.Margin = New System.Windows.Forms.Padding(12, 3, 12, 3)
        Me.DaysLabelX.Name = "DaysLabelX"
        Me.DaysLabelX.Size = New System.Drawing.Size(28, 18)
        Me.DaysLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DaysLabelX.TabIndex = 15
        Me.DaysLabelX.Text = "Days"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'EmailEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(931, 621)
        Me.Controls.Add(Me.EmailNotificationTableLayoutPanel)
        Me.Controls.Add(Me.OkButtonX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EmailNotificationOptions"
        Me.EmailNotificationTableLayoutPanel.ResumeLayout(False)
        Me.EmailNotificationTableLayoutPanel.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.DaysIntegerInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents AttachDnoLinkLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents AttachDnoLinkCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents IsBodyHtmlLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents IsBodyHtmlCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents SubjectLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SubjectTaggedTextEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents BodyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents BodyTaggedTextEditor As GartaNia.SharedControls.UserInterface.TaggedHtmlEditor
    Friend WithEvents PublisherListEditor As PublisherListEditor
    Friend WithEvents EmailNotificationTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DateTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DateSourceLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DateTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DatePickerComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DaysIntegerInput As DevComponents.Editors.IntegerInput
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DaysLabelX As DevComponents.DotNetBar.LabelX
End Class
