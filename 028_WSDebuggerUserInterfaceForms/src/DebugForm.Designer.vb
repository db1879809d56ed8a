<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DebugForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DebugForm))
        Me.MessageListBox = New System.Windows.Forms.ListView()
        Me.Job = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Length = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ServiceLength = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ServerLength = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Network = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Request = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Responce = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ResponseLength = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MainContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyJobNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearButton = New DevComponents.DotNetBar.ButtonX()
        Me.ServiceTraceTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ParamsTextBox = New System.Windows.Forms.TextBox()
        Me.MarkButton = New DevComponents.DotNetBar.ButtonX()
        Me.ErrorMessageTextBox = New System.Windows.Forms.TextBox()
        Me.OpacityNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.OpacityLabel = New System.Windows.Forms.Label()
        Me.HighlightEqualJobsCheckBox = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl()
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
        Me.TabItem2 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.OnTopCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClipboardCheckBox = New System.Windows.Forms.CheckBox()
        Me.ClipboardGroupBox = New System.Windows.Forms.GroupBox()
        Me.JobEnumCopyToClipboardButton = New System.Windows.Forms.Button()
        Me.ClipboardEnumLabel = New System.Windows.Forms.Label()
        Me.ClipboardLabel = New System.Windows.Forms.Label()
        Me.ToExcelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SplitBatchesCheckBox = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.StopRunButton = New DevComponents.DotNetBar.ButtonX()
        Me.MainContextMenuStrip.SuspendLayout()
        CType(Me.OpacityNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.ClipboardGroupBox.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MessageListBox
        '
        Me.MessageListBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageListBox.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Job, Me.Length, Me.ServiceLength, Me.ServerLength, Me.Network, Me.Request, Me.Responce, Me.ResponseLength})
        Me.MessageListBox.ContextMenuStrip = Me.MainContextMenuStrip
        Me.MessageListBox.FullRowSelect = True
        Me.MessageListBox.Location = New System.Drawing.Point(3, 3)
        Me.MessageListBox.MultiSelect = False
        Me.MessageListBox.Name = "MessageListBox"
        Me.MessageListBox.ShowItemToolTips = True
        Me.MessageListBox.Size = New System.Drawing.Size(722, 357)
        Me.MessageListBox.TabIndex = 0
        Me.MessageListBox.UseCompatibleStateImageBehavior = False
        Me.MessageListBox.View = System.Windows.Forms.View.Details
        '
        'Job
        '
        Me.Job.Text = "Job"
        Me.Job.Width = 200
        '
        'Length
        '
        Me.Length.Text = "Length"
        Me.Length.Width = 50
        '
        'ServiceLength
        '
        Me.ServiceLength.DisplayIndex = 3
        Me.ServiceLength.Text = "Service duration(ms)"
        Me.ServiceLength.Width = 100
        '
        'ServerLength
        '
        Me.ServerLength.DisplayIndex = 4
        Me.ServerLength.Text = "Server duration (ms)"
        Me.ServerLength.Width = 100
        '
        'Network
        '
        Me.Network.DisplayIndex = 5
        Me.Network.Text = "Network"
        '
        'Request
        '
        Me.Request.DisplayIndex = 6
        Me.Request.Text = "Request"
        Me.Request.Width = 244
        '
        'Responce
        '
        Me.Responce.DisplayIndex = 7
        Me.Responce.Text = "Response"
        Me.Responce.Width = 100
        '
        'ResponseLength
        '
        Me.ResponseLength.DisplayIndex = 2
        Me.ResponseLength.Text = "Response Length"
        Me.ResponseLength.Width = 110
        '
        'MainContextMenuStrip
        '
        Me.MainContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyJobNameToolStripMenuItem, Me.CopyAllToolStripMenuItem})
        Me.MainContextMenuStrip.Name = "MainContextMenuStrip"
        Me.MainContextMenuStrip.Size = New System.Drawing.Size(156, 48)
        '
        'CopyJobNameToolStripMenuItem
        '
        Me.CopyJobNameToolStripMenuItem.Image = My.Resources.Resources.Copy_16x16
        Me.CopyJobNameToolStripMenuItem.Name = "CopyJobNameToolStripMenuItem"
        Me.CopyJobNameToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.CopyJobNameToolStripMenuItem.Text = "Copy job name"
        '
        'CopyAllToolStripMenuItem
        '
        Me.CopyAllToolStripMenuItem.Image = My.Resources.Resources.Copy_16x16
        Me.CopyAllToolStripMenuItem.Name = "CopyAllToolStripMenuItem"
        Me.CopyAllToolStripMenuItem.Size = New System.Drawing.Size(155, 22)
        Me.CopyAllToolStripMenuItem.Text = "Copy all"
        '
        'ClearButton
        '
        Me.ClearButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ClearButton.Location = New System.Drawing.Point(7, 36)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.ClearButton.Size = New System.Drawing.Size(126, 23)
        Me.ClearButton.TabIndex = 1
        Me.ClearButton.Text = "&Clear"
        Me.ClearButton.Tooltip = "Del"
        '
        'ServiceTraceTimer
        '
        Me.ServiceTraceTimer.Interval = 500
        '
        'ParamsTextBox
        '
        Me.ParamsTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParamsTextBox.Location = New System.Drawing.Point(1, 1)
        Me.ParamsTextBox.Multiline = True
        Me.ParamsTextBox.Name = "ParamsTextBox"
        Me.ParamsTextBox.ReadOnly = True
        Me.ParamsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ParamsTextBox.Size = New System.Drawing.Size(876, 125)
        Me.ParamsTextBox.TabIndex = 3
        '
        'MarkButton
        '
        Me.MarkButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.MarkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarkButton.Location = New System.Drawing.Point(7, 66)
        Me.MarkButton.Name = "MarkButton"
        Me.MarkButton.Size = New System.Drawing.Size(126, 23)
        Me.MarkButton.TabIndex = 4
        Me.MarkButton.Text = "Mark"
        '
        'ErrorMessageTextBox
        '
        Me.ErrorMessageTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ErrorMessageTextBox.Location = New System.Drawing.Point(1, 1)
        Me.ErrorMessageTextBox.Multiline = True
        Me.ErrorMessageTextBox.Name = "ErrorMessageTextBox"
        Me.ErrorMessageTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ErrorMessageTextBox.Size = New System.Drawing.Size(876, 125)
        Me.ErrorMessageTextBox.TabIndex = 6
        '
        'OpacityNumericUpDown
        '
        Me.OpacityNumericUpDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpacityNumericUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.OpacityNumericUpDown.Location = New System.Drawing.Point(8, 135)
        Me.OpacityNumericUpDown.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.OpacityNumericUpDown.Name = "OpacityNumericUpDown"
        Me.OpacityNumericUpDown.Size = New System.Drawing.Size(42, 20)
        Me.OpacityNumericUpDown.TabIndex = 7
        Me.OpacityNumericUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'OpacityLabel
        '
        Me.OpacityLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpacityLabel.AutoSize = True
        Me.OpacityLabel.Location = New System.Drawing.Point(58, 137)
        Me.OpacityLabel.Name = "OpacityLabel"
        Me.OpacityLabel.Size = New System.Drawing.Size(43, 13)
        Me.OpacityLabel.TabIndex = 8
        Me.OpacityLabel.Text = "Opacity"
        '
        'HighlightEqualJobsCheckBox
        '
        Me.HighlightEqualJobsCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HighlightEqualJobsCheckBox.AutoSize = True
        Me.HighlightEqualJobsCheckBox.Checked = True
        Me.HighlightEqualJobsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HighlightEqualJobsCheckBox.Location = New System.Drawing.Point(9, 190)
        Me.HighlightEqualJobsCheckBox.Name = "HighlightEqualJobsCheckBox"
        Me.HighlightEqualJobsCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.HighlightEqualJobsCheckBox.TabIndex = 9
        Me.HighlightEqualJobsCheckBox.Text = "&Highlight equal jobs"
        Me.HighlightEqualJobsCheckBox.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.TabControl1.CanReorderTabs = True
        Me.TabControl1.Controls.Add(Me.TabControlPanel2)
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(3, 372)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(878, 153)
        Me.TabControl1.TabIndex = 10
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.TabItem1)
        Me.TabControl1.Tabs.Add(Me.TabItem2)
        Me.TabControl1.Text = "TabControl1"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.ParamsTextBox)
        Me.TabControlPanel1.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(878, 127)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.TabItem1
        '
        'TabItem1
        '
        Me.TabItem1.AttachedControl = Me.TabControlPanel1
        Me.TabItem1.Name = "TabItem1"
        Me.TabItem1.Text = "Request"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.ErrorMessageTextBox)
        Me.TabControlPanel2.DisabledBackColor = System.Drawing.Color.Empty
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 26)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(878, 127)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(142, Byte), Integer), CType(CType(179, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(237, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.TabItem2
        '
        'TabItem2
        '
        Me.TabItem2.AttachedControl = Me.TabControlPanel2
        Me.TabItem2.Name = "TabItem2"
        Me.TabItem2.Text = "Response"
        '
        'OnTopCheckBox
        '
        Me.OnTopCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OnTopCheckBox.AutoSize = True
        Me.OnTopCheckBox.Checked = True
        Me.OnTopCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OnTopCheckBox.Location = New System.Drawing.Point(9, 213)
        Me.OnTopCheckBox.Name = "OnTopCheckBox"
        Me.OnTopCheckBox.Size = New System.Drawing.Size(80, 17)
        Me.OnTopCheckBox.TabIndex = 11
        Me.OnTopCheckBox.Text = "&Stay on top"
        Me.OnTopCheckBox.UseVisualStyleBackColor = True
        '
        'ClipboardCheckBox
        '
        Me.ClipboardCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClipboardCheckBox.AutoSize = True
        Me.ClipboardCheckBox.Location = New System.Drawing.Point(7, 19)
        Me.ClipboardCheckBox.Name = "ClipboardCheckBox"
        Me.ClipboardCheckBox.Size = New System.Drawing.Size(119, 17)
        Me.ClipboardCheckBox.TabIndex = 12
        Me.ClipboardCheckBox.Text = "&Paste into clipboard"
        Me.ClipboardCheckBox.UseVisualStyleBackColor = True
        '
        'ClipboardGroupBox
        '
        Me.ClipboardGroupBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClipboardGroupBox.Controls.Add(Me.JobEnumCopyToClipboardButton)
        Me.ClipboardGroupBox.Controls.Add(Me.ClipboardEnumLabel)
        Me.ClipboardGroupBox.Controls.Add(Me.ClipboardLabel)
        Me.ClipboardGroupBox.Controls.Add(Me.ClipboardCheckBox)
        Me.ClipboardGroupBox.Location = New System.Drawing.Point(7, 251)
        Me.ClipboardGroupBox.Name = "ClipboardGroupBox"
        Me.ClipboardGroupBox.Size = New System.Drawing.Size(131, 79)
        Me.ClipboardGroupBox.TabIndex = 13
        Me.ClipboardGroupBox.TabStop = False
        Me.ClipboardGroupBox.Text = "Clipboard"
        '
        'JobEnumCopyToClipboardButton
        '
        Me.JobEnumCopyToClipboardButton.Image = My.Resources.Resources.clipboard_addNew_16x16
        Me.JobEnumCopyToClipboardButton.Location = New System.Drawing.Point(88, 45)
        Me.JobEnumCopyToClipboardButton.Name = "JobEnumCopyToClipboardButton"
        Me.JobEnumCopyToClipboardButton.Size = New System.Drawing.Size(26, 26)
        Me.JobEnumCopyToClipboardButton.TabIndex = 15
        Me.JobEnumCopyToClipboardButton.UseVisualStyleBackColor = True
        Me.JobEnumCopyToClipboardButton.Visible = False
        '
        'ClipboardEnumLabel
        '
        Me.ClipboardEnumLabel.AutoSize = True
        Me.ClipboardEnumLabel.Location = New System.Drawing.Point(2, 56)
        Me.ClipboardEnumLabel.Name = "ClipboardEnumLabel"
        Me.ClipboardEnumLabel.Size = New System.Drawing.Size(51, 13)
        Me.ClipboardEnumLabel.TabIndex = 14
        Me.ClipboardEnumLabel.Text = "Clipboard"
        Me.ClipboardEnumLabel.Visible = False
        '
        'ClipboardLabel
        '
        Me.ClipboardLabel.AutoSize = True
        Me.ClipboardLabel.Location = New System.Drawing.Point(2, 39)
        Me.ClipboardLabel.Name = "ClipboardLabel"
        Me.ClipboardLabel.Size = New System.Drawing.Size(51, 13)
        Me.ClipboardLabel.TabIndex = 13
        Me.ClipboardLabel.Text = "Clipboard"
        Me.ClipboardLabel.Visible = False
        '
        'ToExcelButtonX
        '
        Me.ToExcelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ToExcelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToExcelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ToExcelButtonX.Location = New System.Drawing.Point(7, 96)
        Me.ToExcelButtonX.Name = "ToExcelButtonX"
        Me.ToExcelButtonX.Size = New System.Drawing.Size(126, 23)
        Me.ToExcelButtonX.TabIndex = 14
        Me.ToExcelButtonX.Text = "To Excel"
        Me.ToExcelButtonX.Tooltip = "Save log to Excel"
        '
        'SplitBatchesCheckBox
        '
        Me.SplitBatchesCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitBatchesCheckBox.AutoSize = True
        Me.SplitBatchesCheckBox.Location = New System.Drawing.Point(9, 167)
        Me.SplitBatchesCheckBox.Name = "SplitBatchesCheckBox"
        Me.SplitBatchesCheckBox.Size = New System.Drawing.Size(87, 17)
        Me.SplitBatchesCheckBox.TabIndex = 15
        Me.SplitBatchesCheckBox.Text = "Split batches"
        Me.SplitBatchesCheckBox.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(884, 528)
        Me.TableLayoutPanel1.TabIndex = 16
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.PanelEx1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.MessageListBox, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(878, 363)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.ClearButton)
        Me.PanelEx1.Controls.Add(Me.MarkButton)
        Me.PanelEx1.Controls.Add(Me.StopRunButton)
        Me.PanelEx1.Controls.Add(Me.SplitBatchesCheckBox)
        Me.PanelEx1.Controls.Add(Me.OpacityNumericUpDown)
        Me.PanelEx1.Controls.Add(Me.ToExcelButtonX)
        Me.PanelEx1.Controls.Add(Me.HighlightEqualJobsCheckBox)
        Me.PanelEx1.Controls.Add(Me.ClipboardGroupBox)
        Me.PanelEx1.Controls.Add(Me.OpacityLabel)
        Me.PanelEx1.Controls.Add(Me.OnTopCheckBox)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(731, 3)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(144, 357)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        '
        'StopRunButton
        '
        Me.StopRunButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.StopRunButton.Location = New System.Drawing.Point(7, 6)
        Me.StopRunButton.Name = "StopRunButton"
        Me.StopRunButton.Size = New System.Drawing.Size(126, 23)
        Me.StopRunButton.TabIndex = 1
        Me.StopRunButton.Text = "&Stop"
        '
        'DebugForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(884, 528)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(900, 500)
        Me.Name = "DebugForm"
        Me.Opacity = 0.9R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DebugForm"
        Me.TopMost = True
        Me.MainContextMenuStrip.ResumeLayout(False)
        CType(Me.OpacityNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel1.PerformLayout()
        Me.TabControlPanel2.ResumeLayout(False)
        Me.TabControlPanel2.PerformLayout()
        Me.ClipboardGroupBox.ResumeLayout(False)
        Me.ClipboardGroupBox.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MessageListBox As System.Windows.Forms.ListView
    Friend WithEvents ServiceTraceTimer As System.Windows.Forms.Timer
    Friend WithEvents Job As System.Windows.Forms.ColumnHeader
    Friend WithEvents Length As System.Windows.Forms.ColumnHeader
    Friend WithEvents ServiceLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents ServerLength As System.Windows.Forms.ColumnHeader
    Friend WithEvents Request As System.Windows.Forms.ColumnHeader
    Friend WithEvents ParamsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Network As System.Windows.Forms.ColumnHeader
    Friend WithEvents ErrorMessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OpacityNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents OpacityLabel As System.Windows.Forms.Label
    Friend WithEvents MainContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyJobNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HighlightEqualJobsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OnTopCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ClipboardCheckBox As System.Windows.Forms.CheckBox
    Private WithEvents ClearButton As DevComponents.DotNetBar.ButtonX
    Private WithEvents MarkButton As DevComponents.DotNetBar.ButtonX
    Private WithEvents TabControl1 As DevComponents.DotNetBar.TabControl
    Private WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Private WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Private WithEvents TabItem2 As DevComponents.DotNetBar.TabItem
    Friend WithEvents ClipboardGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ClipboardLabel As System.Windows.Forms.Label
    Friend WithEvents ClipboardEnumLabel As System.Windows.Forms.Label
    Friend WithEvents JobEnumCopyToClipboardButton As System.Windows.Forms.Button
    Private WithEvents ToExcelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SplitBatchesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Private WithEvents StopRunButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Responce As System.Windows.Forms.ColumnHeader
    Friend WithEvents ResponseLength As System.Windows.Forms.ColumnHeader

End Class
