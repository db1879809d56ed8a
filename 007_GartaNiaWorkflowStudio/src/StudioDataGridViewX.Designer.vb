<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StudioDataGridViewX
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
        Me.WorkflowGridIncrementalSearch = New GartaNia.Client.UserInterface.General.GridIncrementalSearch(Me.components)
        Me.CustomDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ItemImageColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PermissionsColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EventManagerColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.ManualStartColumn = New System.Windows.Forms.DataGridViewImageColumn()
        Me.LastEditedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CreatedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PublishedColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.CustomDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WorkflowGridIncrementalSearch
        '
        Me.WorkflowGridIncrementalSearch.ColumnName = "NameColumn"
        Me.WorkflowGridIncrementalSearch.Grid = Me.CustomDataGridViewX
        '
        'CustomDataGridViewX
        '
        Me.CustomDataGridViewX.AllowUserToAddRows = False
        Me.CustomDataGridViewX.AllowUserToDeleteRows = False
        Me.CustomDataGridViewX.AllowUserToResizeRows = False
        Me.CustomDataGridViewX.AutoGenerateColumns = False
        Me.CustomDataGridViewX.BackgroundColor = System.Drawing.Color.White
        Me.CustomDataGridViewX.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CustomDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.CustomDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CustomDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ItemImageColumn, Me.NameColumn, Me.PermissionsColumn, Me.EventManagerColumn, Me.ManualStartColumn, Me.LastEditedColumn, Me.CreatedColumn, Me.PublishedColumn})
        Me.CustomDataGridViewX.DataSource = Me.BindingSource
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CustomDataGridViewX.DefaultCellStyle = DataGridViewCellStyle1
        Me.CustomDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CustomDataGridViewX.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.CustomDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.CustomDataGridViewX.HighlightSelectedColumnHeaders = False
        Me.CustomDataGridViewX.Location = New System.Drawing.Point(0, 0)
        Me.CustomDataGridViewX.MultiSelect = False
        Me.CustomDataGridViewX.Name = "CustomDataGridViewX"
        Me.CustomDataGridViewX.PaintEnhancedSelection = False
        Me.CustomDataGridViewX.ReadOnly = True
        Me.CustomDataGridViewX.RowHeadersVisible = False
        Me.CustomDataGridViewX.RowTemplate.Height = 42
        Me.CustomDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CustomDataGridViewX.Size = New System.Drawing.Size(1141, 700)
        Me.CustomDataGridViewX.TabIndex = 1
        '
        'ItemImageColumn
        '
        Me.ItemImageColumn.DataPropertyName = "ItemImage"
        Me.ItemImageColumn.HeaderText = ""
        Me.ItemImageColumn.MinimumWidth = 24
        Me.ItemImageColumn.Name = "ItemImageColumn"
        Me.ItemImageColumn.ReadOnly = True
        Me.ItemImageColumn.Width = 40
        '
        'NameColumn
        '
        Me.NameColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.NameColumn.DataPropertyName = "Name"
        Me.NameColumn.HeaderText = "Name"
        Me.NameColumn.Name = "NameColumn"
        Me.NameColumn.ReadOnly = True
        '
        'PermissionsColumn
        '
        Me.PermissionsColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PermissionsColumn.DataPropertyName = "Permissions"
        Me.PermissionsColumn.FillWeight = 50.0!
        Me.PermissionsColumn.HeaderText = "Permissions"
        Me.PermissionsColumn.Name = "PermissionsColumn"
        Me.PermissionsColumn.ReadOnly = True
        '
        'EventManagerColumn
        '
        Me.EventManagerColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.EventManagerColumn.DataPropertyName = "EventManagerImage"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventManagerColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.EventManagerColumn.HeaderText = "Event manager"
        Me.EventManagerColumn.Name = "EventManagerColumn"
        Me.EventManagerColumn.ReadOnly = True
        Me.EventManagerColumn.Width = 77
        '
        'ManualStartColumn
        '
        Me.ManualStartColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.ManualStartColumn.DataPropertyName = "ManualStartImage"
        Me.ManualStartColumn.HeaderText = "Manual start"
        Me.ManualStartColumn.Name = "ManualStartColumn"
        Me.ManualStartColumn.ReadOnly = True
        Me.ManualStartColumn.Width = 64
        '
        'LastEditedColumn
        '
        Me.LastEditedColumn.DataPropertyName = "LastEdited"
        Me.LastEditedColumn.HeaderText = "Last edited"
        Me.LastEditedColumn.Name = "LastEditedColumn"
        Me.LastEditedColumn.ReadOnly = True
        Me.LastEditedColumn.ToolTipText = "Last edited"
        Me.LastEditedColumn.Width = 120
        '
        'CreatedColumn
        '
        Me.CreatedColumn.DataPropertyName = "Created"
        Me.CreatedColumn.HeaderText = "Created"
        Me.CreatedColumn.Name = "CreatedColumn"
        Me.CreatedColumn.ReadOnly = True
        Me.CreatedColumn.ToolTipText = "Created"
        Me.CreatedColumn.Width = 120
        '
        'PublishedColumn
        '
        Me.PublishedColumn.DataPropertyName = "Published"
        Me.PublishedColumn.HeaderText = "Published"
        Me.PublishedColumn.Name = "PublishedColumn"
        Me.PublishedColumn.ReadOnly = True
        Me.PublishedColumn.ToolTipText = "Published"
        Me.PublishedColumn.Width = 120
        '
        'WorkflowDataGridViewX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.CustomDataGridViewX)
        Me.Name = "WorkflowDataGridViewX"
        Me.Size = New System.Drawing.Size(1141, 700)
        CType(Me.CustomDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents WorkflowGridIncrementalSearch As Client.UserInterface.General.GridIncrementalSearch
    Friend WithEvents BindingSource As BindingSource
    Friend WithEvents CustomDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ItemImageColumn As DataGridViewImageColumn
    Friend WithEvents NameColumn As DataGridViewTextBoxColumn
    Friend WithEvents PermissionsColumn As DataGridViewTextBoxColumn
    Friend WithEvents EventManagerColumn As DataGridViewImageColumn
    Friend WithEvents ManualStartColumn As DataGridViewImageColumn
    Friend WithEvents LastEditedColumn As DataGridViewTextBoxColumn
    Friend WithEvents CreatedColumn As DataGridViewTextBoxColumn
    Friend WithEvents PublishedColumn As DataGridViewTextBoxColumn
End Class
