<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrackingInfo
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.EmptyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.CancelInvisibleButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.BackButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.WorkflowDesignerPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.ActivityEventPanelEx = New DevComponents.DotNetBar.PanelEx()
        Me.ActivitiesDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ActivityIdDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActivityNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActivityStatusDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ActivitiesBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.EventsLabel = New DevComponents.DotNetBar.LabelX()
        Me.ExpandableSplitter1 = New DevComponents.DotNetBar.ExpandableSplitter()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Bar1.SuspendLayout()
        Me.ActivityEventPanelEx.SuspendLayout()
        CType(Me.ActivitiesDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ActivitiesBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'EmptyLabelX
        '
        Me.EmptyLabelX.AutoSize = True
        '
        '
        '
        Me.EmptyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EmptyLabelX.Location = New System.Drawing.Point(3, 3)
        Me.EmptyLabelX.Name = "EmptyLabelX"
        Me.EmptyLabelX.Size = New System.Drawing.Size(0, 0)
        Me.EmptyLabelX.TabIndex = 0
        Me.EmptyLabelX.Text = "No Custom Properties"
        '
        'Bar1
        '
        Me.Bar1.AntiAlias = True
        Me.Bar1.Controls.Add(Me.CancelInvisibleButtonX)
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RefreshButtonItem, Me.BackButtonItem})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(1172, 27)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabIndex = 0
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
        '
        'CancelInvisibleButtonX
        '
        Me.CancelInvisibleButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelInvisibleButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CancelInvisibleButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelInvisibleButtonX.Location = New System.Drawing.Point(279, 5)
        Me.CancelInvisibleButtonX.Name = "CancelInvisibleButtonX"
        Me.CancelInvisibleButtonX.Size = New System.Drawing.Size(128, 27)
        Me.CancelInvisibleButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelInvisibleButtonX.TabIndex = 0
        Me.CancelInvisibleButtonX.Text = "Cancel Invisible"
        Me.CancelInvisibleButtonX.Visible = False
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = My.Resources.Resources.Refresh_16x16
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
        Me.RefreshButtonItem.Text = "Refresh"
        '
        'BackButtonItem
        '
        Me.BackButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.BackButtonItem.Image = My.Resources.Resources.undo_16x16
        Me.BackButtonItem.Name = "BackButtonItem"
        Me.BackButtonItem.Text = "Back"
        '
        'WorkflowDesignerPanelEx
        '
        Me.WorkflowDesignerPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WorkflowDesignerPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.WorkflowDesignerPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkflowDesignerPanelEx.Location = New System.Drawing.Point(279, 27)
        Me.WorkflowDesignerPanelEx.Margin = New System.Windows.Forms.Padding(7, 3, 3, 3)
        Me.WorkflowDesignerPanelEx.Name = "WorkflowDesignerPanelEx"
        Me.WorkflowDesignerPanelEx.Size = New System.Drawing.Size(893, 795)
        Me.WorkflowDesignerPanelEx.TabIndex = 2
        '
        'ActivityEventPanelEx
        '
        Me.ActivityEventPanelEx.CanvasColor = System.Drawing.SystemColors.Control
        Me.ActivityEventPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ActivityEventPanelEx.Controls.Add(Me.ActivitiesDataGridViewX)
        Me.ActivityEventPanelEx.Controls.Add(Me.EventsLabel)
        Me.ActivityEventPanelEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.ActivityEventPanelEx.Dock = System.Windows.Forms.DockStyle.Left
        Me.ActivityEventPanelEx.Location = New System.Drawing.Point(0, 27)
        Me.ActivityEventPanelEx.Name = "ActivityEventPanelEx"
        Me.ActivityEventPanelEx.Padding = New System.Windows.Forms.Padding(1)
        Me.ActivityEventPanelEx.Size = New System.Drawing.Size(279, 795)
        Me.ActivityEventPanelEx.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ActivityEventPanelEx.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ActivityEventPanelEx.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ActivityEventPanelEx.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ActivityEventPanelEx.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ActivityEventPanelEx.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ActivityEventPanelEx.Style.GradientAngle = 90
        Me.ActivityEventPanelEx.TabIndex = 3
        Me.ActivityEventPanelEx.Text = "Activity List"
        '
        'ActivitiesDataGridViewX
        '
        Me.ActivitiesDataGridViewX.AllowUserToAddRows = False
        Me.ActivitiesDataGridViewX.AllowUserToDeleteRows = False
        Me.ActivitiesDataGridViewX.AllowUserToResizeRows = False
        Me.ActivitiesDataGridViewX.AutoGenerateColumns = False
        Me.ActivitiesDataGridViewX.BackgroundColor = System.Drawing.Color.White
        Me.ActivitiesDataGridViewX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ActivitiesDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.ActivitiesDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ActivitiesDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActivityIdDataGridViewTextBoxColumn, Me.ActivityNameDataGridViewTextBoxColumn, Me.ActivityStatusDataGridViewTextBoxColumn})
        Me.ActivitiesDataGridViewX.DataSource = Me.ActivitiesBindingSource
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ActivitiesDataGridViewX.DefaultCellStyle = DataGridViewCellStyle3
        Me.ActivitiesDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivitiesDataGridViewX.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.ActivitiesDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ActivitiesDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.ActivitiesDataGridViewX.Location = New System.Drawing.Point(1, 18)
        Me.ActivitiesDataGridViewX.MultiSelect = False
        Me.ActivitiesDataGridViewX.Name = "ActivitiesDataGridViewX"
        Me.ActivitiesDataGridViewX.PaintEnhancedSelection = False
        Me.ActivitiesDataGridViewX.ReadOnly = True
        Me.ActivitiesDataGridViewX.RowHeadersVisible = False
        Me.ActivitiesDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ActivitiesDataGridViewX.Size = New System.Drawing.Size(277, 776)
        Me.ActivitiesDataGridViewX.TabIndex = 1
        '
        'ActivityIdDataGridViewTextBoxColumn
        '
        Me.ActivityIdDataGridViewTextBoxColumn.DataPropertyName = "Id"
        Me.ActivityIdDataGridViewTextBoxColumn.HeaderText = "Id"
        Me.ActivityIdDataGridViewTextBoxColumn.Name = "ActivityIdDataGridViewTextBoxColumn"
        Me.ActivityIdDataGridViewTextBoxColumn.ReadOnly = True
        Me.ActivityIdDataGridViewTextBoxColumn.ToolTipText = "Id"
        Me.ActivityIdDataGridViewTextBoxColumn.Width = 41
        '
        'ActivityNameDataGridViewTextBoxColumn
        '
        Me.ActivityNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ActivityNameDataGridViewTextBoxColumn.DataPropertyName = "Name"
        Me.ActivityNameDataGridViewTextBoxColumn.FillWeight = 70.0!
        Me.ActivityNameDataGridViewTextBoxColumn.HeaderText = "Name"
        Me.ActivityNameDataGridViewTextBoxColumn.Name = "ActivityNameDataGridViewTextBoxColumn"
        Me.ActivityNameDataGridViewTextBoxColumn.ReadOnly = True
        Me.ActivityNameDataGridViewTextBoxColumn.ToolTipText = "Name"
        '
        'ActivityStatusDataGridViewTextBoxColumn
        '
        Me.ActivityStatusDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ActivityStatusDataGridViewTextBoxColumn.DataPropertyName = "Status"
        Me.ActivityStatusDataGridViewTextBoxColumn.FillWeight = 30.0!
        Me.ActivityStatusDataGridViewTextBoxColumn.HeaderText = "Status"
        Me.ActivityStatusDataGridViewTextBoxColumn.Name = "ActivityStatusDataGridViewTextBoxColumn"
        Me.ActivityStatusDataGridViewTextBoxColumn.ReadOnly = True
        Me.ActivityStatusDataGridViewTextBoxColumn.ToolTipText = "Status"
        '
        'EventsLabel
        '
        Me.EventsLabel.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.EventsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EventsLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.EventsLabel.Location = New System.Drawing.Point(1, 1)
        Me.EventsLabel.Name = "EventsLabel"
        Me.EventsLabel.PaddingLeft = 5
        Me.EventsLabel.Size = New System.Drawing.Size(277, 17)
        Me.EventsLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EventsLabel.TabIndex = 0
        Me.EventsLabel.Text = "Activities"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableSplitter1.ExpandableControl = Me.ActivityEventPanelEx
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(279, 27)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(7, 795)
        Me.ExpandableSplitter1.Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
        Me.ExpandableSplitter1.TabIndex = 4
        Me.ExpandableSplitter1.TabStop = False
        '
        'TrackingInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelInvisibleButtonX
        Me.ClientSize = New System.Drawing.Size(1172, 822)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.WorkflowDesignerPanelEx)
        Me.Controls.Add(Me.ActivityEventPanelEx)
        Me.Controls.Add(Me.Bar1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimizeBox = False
        Me.Name = "TrackingInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Workflow Instance Name"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Bar1.ResumeLayout(False)
        Me.ActivityEventPanelEx.ResumeLayout(False)
        CType(Me.ActivitiesDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ActivitiesBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EmptyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents WorkflowDesignerPanelEx As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ActivityEventPanelEx As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ActivitiesDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ActivityIdDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActivityNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ActivityStatusDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EventsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents BackButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ActivitiesBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ExpandableSplitter1 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CancelInvisibleButtonX As DevComponents.DotNetBar.ButtonX
End Class
