Partial Class TrackingInfoSimple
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
    Me.components = New System.ComponentModel.Container()
    Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
    Me.EmptyLabelX = New DevComponents.DotNetBar.LabelX()
    Me.Bar1 = New DevComponents.DotNetBar.Bar()
    Me.CancelInvisibleButtonX = New DevComponents.DotNetBar.ButtonX()
    Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
    Me.BackButtonItem = New DevComponents.DotNetBar.ButtonItem()
    Me.ActivityEventPanelEx = New DevComponents.DotNetBar.PanelEx()
    Me.ActivitiesGrid = New DevComponents.DotNetBar.Controls.DataGridViewX()
    Me.EventsLabel = New DevComponents.DotNetBar.LabelX()
    Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.IdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.OccurredColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.StatusColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.DurationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
    CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.Bar1.SuspendLayout()
    Me.ActivityEventPanelEx.SuspendLayout()
    CType(Me.ActivitiesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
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
    Me.EmptyLabelX.Size = New System.Drawing.Size(111, 15)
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
    Me.Bar1.Size = New System.Drawing.Size(541, 25)
    Me.Bar1.Stretch = True
    Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
    Me.Bar1.TabIndex = 0
    Me.Bar1.TabStop = False
    Me.Bar1.Text = "Bar1"
    '
    'CancelInvisibleButtonX
    '
    Me.CancelInvisibleButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
    Me.CancelInvisibleButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
    Me.CancelInvisibleButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.CancelInvisibleButtonX.Location = New System.Drawing.Point(279, 5)
    Me.CancelInvisibleButtonX.Name = "CancelInvisibleButtonX"
    Me.CancelInvisibleButtonX.Size = New System.Drawing.Size(128, 27)
    Me.CancelInvisibleButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
    Me.CancelInvisibleButtonX.TabIndex = 0
    Me.CancelInvisibleButtonX.Text = "Cancel Invisible"
    Me.CancelInvisibleButtonX.Visible = False
    '
    'RefreshButtonItem
    '
    Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
    Me.RefreshButtonItem.Image = Global.GartaNia.Workflow.Studio.My.Resources.Resources.Refresh_16x16
    Me.RefreshButtonItem.Name = "RefreshButtonItem"
    Me.RefreshButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlR)
    Me.RefreshButtonItem.Text = "Refresh"
    '
    'BackButtonItem
    '
    Me.BackButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
    Me.BackButtonItem.Image = Global.GartaNia.Workflow.Studio.My.Resources.Resources.undo_16x16
    Me.BackButtonItem.Name = "BackButtonItem"
    Me.BackButtonItem.Text = "Back"
    '
    'ActivityEventPanelEx
    '
    Me.ActivityEventPanelEx.CanvasColor = System.Drawing.SystemColors.Control
    Me.ActivityEventPanelEx.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
    Me.ActivityEventPanelEx.Controls.Add(Me.ActivitiesGrid)
    Me.ActivityEventPanelEx.Controls.Add(Me.EventsLabel)
    Me.ActivityEventPanelEx.DisabledBackColor = System.Drawing.Color.Empty
    Me.ActivityEventPanelEx.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ActivityEventPanelEx.Location = New System.Drawing.Point(0, 25)
    Me.ActivityEventPanelEx.Name = "ActivityEventPanelEx"
    Me.ActivityEventPanelEx.Padding = New System.Windows.Forms.Padding(1)
    Me.ActivityEventPanelEx.Size = New System.Drawing.Size(541, 598)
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
    'ActivitiesGrid
    '
    Me.ActivitiesGrid.AllowUserToAddRows = False
    Me.ActivitiesGrid.AllowUserToDeleteRows = False
    Me.ActivitiesGrid.AllowUserToResizeRows = False
    Me.ActivitiesGrid.BackgroundColor = System.Drawing.Color.White
    Me.ActivitiesGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.ActivitiesGrid.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
    Me.ActivitiesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.ActivitiesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IdColumn, Me.OccurredColumn, Me.NameColumn, Me.StatusColumn, Me.DurationColumn})
    DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle12.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
    DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle12.SelectionForeColor = System.Drawing.Color.White
    DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.ActivitiesGrid.DefaultCellStyle = DataGridViewCellStyle12
    Me.ActivitiesGrid.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ActivitiesGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.ActivitiesGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
    Me.ActivitiesGrid.HighlightSelectedColumnHeaders = False
    Me.ActivitiesGrid.Location = New System.Drawing.Point(1, 18)
    Me.ActivitiesGrid.MultiSelect = False
    Me.ActivitiesGrid.Name = "ActivitiesGrid"
    Me.ActivitiesGrid.PaintEnhancedSelection = False
    Me.ActivitiesGrid.ReadOnly = True
    Me.ActivitiesGrid.RowHeadersVisible = False
    Me.ActivitiesGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.ActivitiesGrid.Size = New System.Drawing.Size(539, 579)
    Me.ActivitiesGrid.TabIndex = 1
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
    Me.EventsLabel.Size = New System.Drawing.Size(539, 17)
    Me.EventsLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
    Me.EventsLabel.TabIndex = 0
    Me.EventsLabel.Text = "Activities"
    '
    'DataGridViewTextBoxColumn1
    '
    Me.DataGridViewTextBoxColumn1.DataPropertyName = "Id"
    Me.DataGridViewTextBoxColumn1.HeaderText = "!Id"
    Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
    Me.DataGridViewTextBoxColumn1.ToolTipText = "!Id"
    Me.DataGridViewTextBoxColumn1.Width = 41
    '
    'DataGridViewTextBoxColumn2
    '
    Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.DataGridViewTextBoxColumn2.DataPropertyName = "Name"
    Me.DataGridViewTextBoxColumn2.FillWeight = 70.0!
    Me.DataGridViewTextBoxColumn2.HeaderText = "!Name"
    Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
    Me.DataGridViewTextBoxColumn2.ToolTipText = "!Name"
    '
    'DataGridViewTextBoxColumn3
    '
    Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.DataGridViewTextBoxColumn3.DataPropertyName = "Status"
    Me.DataGridViewTextBoxColumn3.FillWeight = 30.0!
    Me.DataGridViewTextBoxColumn3.HeaderText = "!Status"
    Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
    Me.DataGridViewTextBoxColumn3.ToolTipText = "!Status"
    '
    'IdColumn
    '
    Me.IdColumn.DataPropertyName = "Id"
    Me.IdColumn.HeaderText = "!Id"
    Me.IdColumn.Name = "IdColumn"
    Me.IdColumn.ReadOnly = True
    Me.IdColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.IdColumn.ToolTipText = "!Id"
    Me.IdColumn.Width = 41
    '
    'OccurredColumn
    '
    Me.OccurredColumn.DataPropertyName = "OccurredLocal"
    Me.OccurredColumn.HeaderText = "!Occurred"
    Me.OccurredColumn.Name = "OccurredColumn"
    Me.OccurredColumn.ReadOnly = True
    Me.OccurredColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.OccurredColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    Me.OccurredColumn.Width = 150
    '
    'NameColumn
    '
    Me.NameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.NameColumn.DataPropertyName = "Name"
    Me.NameColumn.FillWeight = 70.0!
    Me.NameColumn.HeaderText = "!Name"
    Me.NameColumn.Name = "NameColumn"
    Me.NameColumn.ReadOnly = True
    Me.NameColumn.ToolTipText = "!Name"
    '
    'StatusColumn
    '
    Me.StatusColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.StatusColumn.DataPropertyName = "Status"
    Me.StatusColumn.FillWeight = 30.0!
    Me.StatusColumn.HeaderText = "!Status"
    Me.StatusColumn.Name = "StatusColumn"
    Me.StatusColumn.ReadOnly = True
    Me.StatusColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.StatusColumn.ToolTipText = "!Status"
    '
    'DurationColumn
    '
    Me.DurationColumn.HeaderText = "!Duration"
    Me.DurationColumn.Name = "DurationColumn"
    Me.DurationColumn.ReadOnly = True
    Me.DurationColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    '
    'TrackingInfoSimple
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.CancelButton = Me.CancelInvisibleButtonX
    Me.ClientSize = New System.Drawing.Size(541, 623)
    Me.Controls.Add(Me.ActivityEventPanelEx)
    Me.Controls.Add(Me.Bar1)
    Me.DoubleBuffered = True
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.MinimizeBox = False
    Me.Name = "TrackingInfoSimple"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Workflow Instance Name"
    CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.Bar1.ResumeLayout(False)
    Me.ActivityEventPanelEx.ResumeLayout(False)
    CType(Me.ActivitiesGrid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
  Friend WithEvents ActivitiesGrid As DevComponents.DotNetBar.Controls.DataGridViewX
  Private WithEvents EmptyLabelX As DevComponents.DotNetBar.LabelX
  Private WithEvents Bar1 As DevComponents.DotNetBar.Bar
  Private WithEvents ActivityEventPanelEx As DevComponents.DotNetBar.PanelEx
  Private WithEvents EventsLabel As DevComponents.DotNetBar.LabelX
  Private WithEvents BackButtonItem As DevComponents.DotNetBar.ButtonItem
  Private WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
  Private WithEvents CancelInvisibleButtonX As DevComponents.DotNetBar.ButtonX
  Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents IdColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents OccurredColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents StatusColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents DurationColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
