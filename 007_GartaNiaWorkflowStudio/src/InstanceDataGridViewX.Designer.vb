<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstanceDataGridViewX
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.CustomDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.StateDataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.NameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BaseObjectTypeDataGridViewImageColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.BasedOnDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InitiatedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartedCompletedDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CurrentContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.StatusItemPanel = New DevComponents.DotNetBar.ItemPanel()
        Me.ItemsInformationItemContainer = New DevComponents.DotNetBar.ItemContainer()
        Me.InstanceGridIncrementalSearch = New GartaNia.Client.UserInterface.General.GridIncrementalSearch(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.CustomDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CustomDataGridViewX
        '
        Me.CustomDataGridViewX.AllowUserToAddRows = False
        Me.CustomDataGridViewX.AllowUserToDeleteRows = False
        Me.CustomDataGridViewX.AllowUserToResizeRows = False
        Me.CustomDataGridViewX.AutoGenerateColumns = False
        Me.CustomDataGridViewX.BackgroundColor = System.Drawing.Color.White
        Me.CustomDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CustomDataGridViewX.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.CustomDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CustomDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.StateDataGridViewImageColumn, Me.NameDataGridViewTextBoxColumn, Me.BaseObjectTypeDataGridViewImageColumn, Me.BasedOnDataGridViewTextBoxColumn, Me.InitiatedDataGridViewTextBoxColumn, Me.StartedCompletedDataGridViewTextBoxColumn})
        Me.CustomDataGridViewX.ContextMenuStrip = Me.CurrentContextMenu
        Me.CustomDataGridViewX.DataSource = Me.BindingSource
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CustomDataGridViewX.DefaultCellStyle = DataGridViewCellStyle2
        Me.CustomDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CustomDataGridViewX.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.CustomDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.CustomDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.CustomDataGridViewX.Location = New System.Drawing.Point(1, 1)
        Me.CustomDataGridViewX.Margin = New System.Windows.Forms.Padding(1)
        Me.CustomDataGridViewX.MultiSelect = False
        Me.CustomDataGridViewX.Name = "CustomDataGridViewX"
        Me.CustomDataGridViewX.PaintEnhancedSelection = False
        Me.CustomDataGridViewX.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CustomDataGridViewX.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.CustomDataGridViewX.RowHeadersVisible = False
        Me.CustomDataGridViewX.RowTemplate.Height = 42
        Me.CustomDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CustomDataGridViewX.Size = New System.Drawing.Size(1133, 666)
        Me.CustomDataGridViewX.TabIndex = 1
        '
        'StateDataGridViewImageColumn
        '
        Me.StateDataGridViewImageColumn.DataPropertyName = "State"
        Me.StateDataGridViewImageColumn.HeaderText = ""
        Me.StateDataGridViewImageColumn.MinimumWidth = 24
        Me.StateDataGridViewImageColumn.Name = "StateDataGridViewImageColumn"
        Me.StateDataGridViewImageColumn.ReadOnly = True
        Me.StateDataGridViewImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.StateDataGridViewImageColumn.Width = 24
        '
        'NameDataGridViewTextBoxColumn
        '
        Me.NameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NameDataGridViewTextBoxColumn.DataPropertyName = "DisplayText"
        Me.NameDataGridViewTextBoxColumn.HeaderText = "DisplayText"
        Me.NameDataGridViewTextBoxColumn.Name = "NameDataGridViewTextBoxColumn"
        Me.NameDataGridViewTextBoxColumn.ReadOnly = True
        '
        'BaseObjectTypeDataGridViewImageColumn
        '
        Me.BaseObjectTypeDataGridViewImageColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.BaseObjectTypeDataGridViewImageColumn.DataPropertyName = "BaseObjectTypeImage"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.BaseObjectTypeDataGridViewImageColumn.DefaultCellStyle = DataGridViewCellStyle4
        Me.BaseObjectTypeDataGridViewImageColumn.HeaderText = ""
        Me.BaseObjectTypeDataGridViewImageColumn.MinimumWidth = 24
        Me.BaseObjectTypeDataGridViewImageColumn.Name = "BaseObjectTypeDataGridViewImageColumn"
        Me.BaseObjectTypeDataGridViewImageColumn.ReadOnly = True
        Me.BaseObjectTypeDataGridViewImageColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.BaseObjectTypeDataGridViewImageColumn.Width = 24
        '
        'BasedOnDataGridViewTextBoxColumn
        '
        Me.BasedOnDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.BasedOnDataGridViewTextBoxColumn.DataPropertyName = "BasedOn"
        Me.BasedOnDataGridViewTextBoxColumn.FillWeight = 60.0!
        Me.BasedOnDataGridViewTextBoxColumn.HeaderText = "Based on"
        Me.BasedOnDataGridViewTextBoxColumn.Name = "BasedOnDataGridViewTextBoxColumn"
        Me.BasedOnDataGridViewTextBoxColumn.ReadOnly = True
        '
        'InitiatedDataGridViewTextBoxColumn
        '
        Me.InitiatedDataGridViewTextBoxColumn.DataPropertyName = "InitiatedTitle"
        Me.InitiatedDataGridViewTextBoxColumn.HeaderText = "Initiated"
        Me.InitiatedDataGridViewTextBoxColumn.Name = "InitiatedDataGridViewTextBoxColumn"
        Me.InitiatedDataGridViewTextBoxColumn.ReadOnly = True
        Me.InitiatedDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.InitiatedDataGridViewTextBoxColumn.ToolTipText = "Initiated"
        Me.InitiatedDataGridViewTextBoxColumn.Width = 140
        '
        'StartedCompletedDataGridViewTextBoxColumn
        '
        Me.StartedCompletedDataGridViewTextBoxColumn.DataPropertyName = "StartedTitle"
        Me.StartedCompletedDataGridViewTextBoxColumn.HeaderText = "Started/Completed"
        Me.StartedCompletedDataGridViewTextBoxColumn.Name = "StartedCompletedDataGridViewTextBoxColumn"
        Me.StartedCompletedDataGridViewTextBoxColumn.ReadOnly = True
        Me.StartedCompletedDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.StartedCompletedDataGridViewTextBoxColumn.ToolTipText = "Started/Completed"
        Me.StartedCompletedDataGridViewTextBoxColumn.Width = 140
        '
        'CurrentContextMenu
        '
        Me.CurrentContextMenu.Name = "CurrentContextMenu"
        Me.CurrentContextMenu.Size = New System.Drawing.Size(61, 4)
        Me.CurrentContextMenu.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'StatusItemPanel
        '
        Me.StatusItemPanel.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.StatusItemPanel.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(105, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.StatusItemPanel.BackgroundStyle.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(65, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.StatusItemPanel.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.StatusItemPanel.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.StatusItemPanel.BackgroundStyle.BorderTopColor = System.Drawing.Color.White
        Me.StatusItemPanel.BackgroundStyle.Class = "ItemPanel"
        Me.StatusItemPanel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StatusItemPanel.ContainerControlProcessDialogKey = True
        Me.StatusItemPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusItemPanel.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemsInformationItemContainer})
        Me.StatusItemPanel.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.StatusItemPanel.Location = New System.Drawing.Point(1, 669)
        Me.StatusItemPanel.Margin = New System.Windows.Forms.Padding(1)
        Me.StatusItemPanel.Name = "StatusItemPanel"
        Me.StatusItemPanel.Size = New System.Drawing.Size(1133, 24)
        Me.StatusItemPanel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.StatusItemPanel.TabIndex = 2
        Me.StatusItemPanel.Text = "Search result statuse"
        '
        'ItemsInformationItemContainer
        '
        '
        '
        '
        Me.ItemsInformationItemContainer.BackgroundStyle.Class = ""
        Me.ItemsInformationItemContainer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemsInformationItemContainer.MinimumSize = New System.Drawing.Size(500, 0)
        Me.ItemsInformationItemContainer.Name = "ItemsInformationItemContainer"
        Me.ItemsInformationItemContainer.ResizeItemsToFit = False
        '
        'InstanceGridIncrementalSearch
        '
        Me.InstanceGridIncrementalSearch.ColumnName = "NameDataGridViewTextBoxColumn"
        Me.InstanceGridIncrementalSearch.Grid = Me.CustomDataGridViewX
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.CustomDataGridViewX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.StatusItemPanel, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1135, 694)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'InstanceDataGridViewX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "InstanceDataGridViewX"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(1141, 700)
        CType(Me.CustomDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InstanceGridIncrementalSearch As GartaNia.Client.UserInterface.General.GridIncrementalSearch
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CustomDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents CurrentContextMenu As ContextMenuStrip
    Friend WithEvents StateDataGridViewImageColumn As DataGridViewImageColumn
    Friend WithEvents NameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents BaseObjectTypeDataGridViewImageColumn As DataGridViewImageColumn
    Friend WithEvents BasedOnDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents InitiatedDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents StartedCompletedDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents StatusItemPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ItemsInformationItemContainer As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
