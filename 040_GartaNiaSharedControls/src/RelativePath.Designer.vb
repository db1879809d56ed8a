<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelativePath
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
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.RelativeGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.GoUpXLevelTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.GoUpLabelX = New DevComponents.DotNetBar.LabelX()
        Me.PathDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ProjectTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DefineRootLabelX = New DevComponents.DotNetBar.LabelX()
        Me.RootPathTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX()
        Me.DeleteRootButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonBar = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PathItemListBindingSource = New System.Windows.Forms.BindingSource()
        Me.RelativeGroupPanel.SuspendLayout()
        Me.GoUpXLevelTableLayoutPanel.SuspendLayout()
        CType(Me.PathDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LevelNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ButtonBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PathItemListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RelativeGroupPanel
        '
        Me.RelativeGroupPanel.BackColor = System.Drawing.SystemColors.Control
        Me.RelativeGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.RelativeGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RelativeGroupPanel.Controls.Add(Me.GoUpXLevelTableLayoutPanel)
        Me.RelativeGroupPanel.Controls.Add(Me.ButtonBar)
        Me.RelativeGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.RelativeGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RelativeGroupPanel.Location = New System.Drawing.Point(0, 0)
        Me.RelativeGroupPanel.Name = "RelativeGroupPanel"
        Me.RelativeGroupPanel.Size = New System.Drawing.Size(652, 242)
        '
        '
        '
        Me.RelativeGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.RelativeGroupPanel.Style.BackColorGradientAngle = 90
        Me.RelativeGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.RelativeGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RelativeGroupPanel.Style.BorderBottomWidth = 1
        Me.RelativeGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.RelativeGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RelativeGroupPanel.Style.BorderLeftWidth = 1
        Me.RelativeGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RelativeGroupPanel.Style.BorderRightWidth = 1
        Me.RelativeGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.RelativeGroupPanel.Style.BorderTopWidth = 1
        Me.RelativeGroupPanel.Style.CornerDiameter = 4
        Me.RelativeGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.RelativeGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.RelativeGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.RelativeGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.RelativeGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RelativeGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RelativeGroupPanel.TabIndex = 3
        Me.RelativeGroupPanel.Text = "Relative Path"
        '
        'GoUpXLevelTableLayoutPanel
        '
        Me.GoUpXLevelTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.GoUpXLevelTableLayoutPanel.ColumnCount = 6
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 149.0!))
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.GoUpXLevelTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.GoUpLabelX, 0, 2)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.PathDataGridViewX, 0, 0)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.LevelNumericUpDown, 1, 2)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.DefineRootLabelX, 0, 1)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.RootPathTextBoxX, 1, 1)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.ButtonX1, 3, 1)
        Me.GoUpXLevelTableLayoutPanel.Controls.Add(Me.DeleteRootButtonX, 4, 1)
        Me.GoUpXLevelTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GoUpXLevelTableLayoutPanel.Location = New System.Drawing.Point(0, 25)
        Me.GoUpXLevelTableLayoutPanel.Name = "GoUpXLevelTableLayoutPanel"
        Me.GoUpXLevelTableLayoutPanel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GoUpXLevelTableLayoutPanel.RowCount = 3
        Me.GoUpXLevelTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.GoUpXLevelTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.GoUpXLevelTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.GoUpXLevelTableLayoutPanel.Size = New System.Drawing.Size(646, 193)
        Me.GoUpXLevelTableLayoutPanel.TabIndex = 2
        '
        'GoUpLabelX
        '
        Me.GoUpLabelX.AutoSize = True
        Me.GoUpLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.GoUpLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GoUpLabelX.Location = New System.Drawing.Point(3, 169)
        Me.GoUpLabelX.Name = "GoUpLabelX"
        Me.GoUpLabelX.Size = New System.Drawing.Size(148, 18)
        Me.GoUpLabelX.TabIndex = 1
        Me.GoUpLabelX.Text = "Go up X levels before move"
        '
        'PathDataGridViewX
        '
        Me.PathDataGridViewX.AllowUserToAddRows = False
        Me.PathDataGridViewX.AllowUserToDeleteRows = False
        Me.PathDataGridViewX.AllowUserToResizeColumns = False
        Me.PathDataGridViewX.AllowUserToResizeRows = False
        Me.PathDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PathDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NameColumn, Me.TypeColumn, Me.ProjectTypeColumn})
        Me.GoUpXLevelTableLayoutPanel.SetColumnSpan(Me.PathDataGridViewX, 7)
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PathDataGridViewX.DefaultCellStyle = DataGridViewCellStyle3
        Me.PathDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PathDataGridViewX.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.PathDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PathDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.PathDataGridViewX.Location = New System.Drawing.Point(3, 6)
        Me.PathDataGridViewX.MultiSelect = False
        Me.PathDataGridViewX.Name = "PathDataGridViewX"
        Me.PathDataGridViewX.RowHeadersVisible = False
        Me.PathDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PathDataGridViewX.Size = New System.Drawing.Size(640, 130)
        Me.PathDataGridViewX.TabIndex = 1
        Me.PathDataGridViewX.VirtualMode = True
        '
        'NameColumn
        '
        Me.NameColumn.HeaderText = "Name"
        Me.NameColumn.Name = "NameColumn"
        '
        'TypeColumn
        '
        Me.TypeColumn.HeaderText = "Type"
        Me.TypeColumn.Name = "TypeColumn"
        '
        'ProjectTypeColumn
        '
        Me.ProjectTypeColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ProjectTypeColumn.HeaderText = "Project Type"
        Me.ProjectTypeColumn.Name = "ProjectTypeColumn"
        '
        'LevelNumericUpDown
        '
        Me.LevelNumericUpDown.Location = New System.Drawing.Point(157, 169)
        Me.LevelNumericUpDown.Name = "LevelNumericUpDown"
        Me.LevelNumericUpDown.Size = New System.Drawing.Size(51, 23)
        Me.LevelNumericUpDown.TabIndex = 2
        '
        'DefineRootLabelX
        '
        '
        '
        '
        Me.DefineRootLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DefineRootLabelX.Location = New System.Drawing.Point(3, 142)
        Me.DefineRootLabelX.Name = "DefineRootLabelX"
        Me.DefineRootLabelX.Size = New System.Drawing.Size(138, 21)
        Me.DefineRootLabelX.TabIndex = 3
        Me.DefineRootLabelX.Text = "Define root"
        '
        'RootPathTextBoxX
        '
        '
        '
        '
        Me.RootPathTextBoxX.Border.Class = "TextBoxBorder"
        Me.RootPathTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GoUpXLevelTableLayoutPanel.SetColumnSpan(Me.RootPathTextBoxX, 2)
        Me.RootPathTextBoxX.Enabled = False
        Me.RootPathTextBoxX.Location = New System.Drawing.Point(157, 143)
        Me.RootPathTextBoxX.Margin = New System.Windows.Forms.Padding(3, 4, 3, 3)
        Me.RootPathTextBoxX.Name = "RootPathTextBoxX"
        Me.RootPathTextBoxX.Size = New System.Drawing.Size(200, 23)
        Me.RootPathTextBoxX.TabIndex = 4
        '
        'ButtonX1
        '
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.ButtonX1.Location = New System.Drawing.Point(363, 142)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(23, 21)
        Me.ButtonX1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonX1.TabIndex = 5
        Me.ButtonX1.Text = "..."
        '
        'DeleteRootButtonX
        '
        Me.DeleteRootButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DeleteRootButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.DeleteRootButtonX.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteRootButtonX.Location = New System.Drawing.Point(392, 142)
        Me.DeleteRootButtonX.Name = "DeleteRootButtonX"
        Me.DeleteRootButtonX.Size = New System.Drawing.Size(23, 21)
        Me.DeleteRootButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DeleteRootButtonX.TabIndex = 6
        '
        'ButtonBar
        '
        Me.ButtonBar.AccessibleDescription = "DotNetBar Bar (Bar1)"
        Me.ButtonBar.AccessibleName = "DotNetBar Bar"
        Me.ButtonBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ButtonBar.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.ButtonBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonBar.IsMaximized = False
        Me.ButtonBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.DeleteButtonItem})
        Me.ButtonBar.Location = New System.Drawing.Point(0, 0)
        Me.ButtonBar.Name = "ButtonBar"
        Me.ButtonBar.Size = New System.Drawing.Size(646, 25)
        Me.ButtonBar.Stretch = True
        Me.ButtonBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonBar.TabIndex = 0
        Me.ButtonBar.TabStop = False
        Me.ButtonBar.Text = "Bar1"
        '
        'AddButtonItem
        '
        Me.AddButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddButtonItem.Image = My.Resources.Resources.DocumentNew_16x16
        Me.AddButtonItem.Name = "AddButtonItem"
        Me.AddButtonItem.Text = "Add"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Enabled = False
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Enabled = False
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Text = "Delete"
        '
        'RelativePath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.RelativeGroupPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "RelativePath"
        Me.Size = New System.Drawing.Size(652, 242)
        Me.RelativeGroupPanel.ResumeLayout(False)
        Me.GoUpXLevelTableLayoutPanel.ResumeLayout(False)
        Me.GoUpXLevelTableLayoutPanel.PerformLayout()
        CType(Me.PathDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LevelNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ButtonBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PathItemListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents RelativeGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
	Friend WithEvents PathDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
	Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents TypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents ProjectTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents ButtonBar As DevComponents.DotNetBar.Bar
	Friend WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents PathItemListBindingSource As System.Windows.Forms.BindingSource
	Friend WithEvents GoUpXLevelTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents GoUpLabelX As DevComponents.DotNetBar.LabelX
	Friend WithEvents LevelNumericUpDown As System.Windows.Forms.NumericUpDown
	Friend WithEvents DefineRootLabelX As DevComponents.DotNetBar.LabelX
	Friend WithEvents RootPathTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
	Friend WithEvents ButtonX1 As DevComponents.DotNetBar.ButtonX
	Friend WithEvents DeleteRootButtonX As DevComponents.DotNetBar.ButtonX

End Class
