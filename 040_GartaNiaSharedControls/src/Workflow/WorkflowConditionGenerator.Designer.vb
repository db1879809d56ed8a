Namespace Workflow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowConditionGenerator
    Inherits GartaNia.Client.SetMetaFormFieldListEditor.GreedWithMenu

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
        Me.DataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ObjectTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FieldNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OperatorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ConditionColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AndOrColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.GopaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MoveUpButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.MoveDownButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.GroupButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.UngroupButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PreviewLabel = New DevComponents.DotNetBar.LabelX()
        Me.PreviewTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.FieldNameContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConditionContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OperatorMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ObjectTypeContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AndOrContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.WorkflowPropetyContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.DataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainTableLayoutPanel.SuspendLayout()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewX
        '
        Me.DataGridViewX.AllowUserToAddRows = false
        Me.DataGridViewX.AllowUserToDeleteRows = false
        Me.DataGridViewX.AllowUserToResizeRows = false
        Me.DataGridViewX.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ObjectTypeColumn, Me.FieldNameColumn, Me.OperatorColumn, Me.ConditionColumn, Me.AndOrColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewX.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewX.Location = New System.Drawing.Point(3, 29)
        Me.DataGridViewX.Name = "DataGridViewX"
        Me.DataGridViewX.RowHeadersWidth = 40
        Me.DataGridViewX.Size = New System.Drawing.Size(620, 161)
        Me.DataGridViewX.TabIndex = 0
        '
        'ObjectTypeColumn
        '
        Me.ObjectTypeColumn.HeaderText = "ObjectTypeColumn"
        Me.ObjectTypeColumn.Name = "ObjectTypeColumn"
        Me.ObjectTypeColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ObjectTypeColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FieldNameColumn
        '
        Me.FieldNameColumn.FillWeight = 200!
        Me.FieldNameColumn.HeaderText = "FieldNameColumn"
        Me.FieldNameColumn.Name = "FieldNameColumn"
        Me.FieldNameColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.FieldNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FieldNameColumn.Width = 200
        '
        'OperatorColumn
        '
        Me.OperatorColumn.HeaderText = "OperatorColumn"
        Me.OperatorColumn.Name = "OperatorColumn"
        Me.OperatorColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OperatorColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ConditionColumn
        '
        Me.ConditionColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ConditionColumn.HeaderText = "ConditionColumn"
        Me.ConditionColumn.Name = "ConditionColumn"
        Me.ConditionColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'AndOrColumn
        '
        Me.AndOrColumn.HeaderText = "AndOrColumn"
        Me.AndOrColumn.Name = "AndOrColumn"
        Me.AndOrColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.AndOrColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.AndOrColumn.Width = 78
        '
        'GridContextMenuStrip
        '
        Me.GridContextMenuStrip.Name = "ConditionContextMenuStrip"
        Me.GridContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'GopaToolStripMenuItem
        '
        Me.GopaToolStripMenuItem.Name = "GopaToolStripMenuItem"
        Me.GopaToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.GopaToolStripMenuItem.Text = "Gopa"
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.MainTableLayoutPanel.ColumnCount = 1
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.DataGridViewX, 0, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.Bar1, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.PreviewLabel, 0, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.PreviewTextBoxX, 0, 3)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 4
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 76.92308!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 23.07692!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(626, 264)
        Me.MainTableLayoutPanel.TabIndex = 1
        '
        'Bar1
        '
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Bar1.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.Bar1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.DeleteButtonItem, Me.MoveUpButtonItem, Me.MoveDownButtonItem, Me.GroupButtonItem, Me.UngroupButtonItem})
        Me.Bar1.Location = New System.Drawing.Point(3, 3)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(620, 25)
        Me.Bar1.Stretch = true
        Me.Bar1.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Bar1.TabIndex = 1
        Me.Bar1.TabStop = false
        Me.Bar1.Text = "Bar1"
        '
        'AddButtonItem
        '
        Me.AddButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddButtonItem.Name = "AddButtonItem"
        Me.AddButtonItem.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.AddButtonItem.Text = "Add"
        Me.AddButtonItem.Tooltip = "Add"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Text = "Delete"
        Me.DeleteButtonItem.Tooltip = "Delete"
        '
        'MoveUpButtonItem
        '
        Me.MoveUpButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MoveUpButtonItem.Name = "MoveUpButtonItem"
        Me.MoveUpButtonItem.Shortcuts.Add(CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Up, DevComponents.DotNetBar.eShortcut))
        Me.MoveUpButtonItem.Text = "@General_MoveUp"
        Me.MoveUpButtonItem.Tooltip = "Move up"
        '
        'MoveDownButtonItem
        '
        Me.MoveDownButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.MoveDownButtonItem.Name = "MoveDownButtonItem"
        Me.MoveDownButtonItem.Shortcuts.Add(CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Down, DevComponents.DotNetBar.eShortcut))
        Me.MoveDownButtonItem.Text = "@General_MoveDown"
        Me.MoveDownButtonItem.Tooltip = "Move down"
        '
        'GroupButtonItem
        '
        Me.GroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.GroupButtonItem.Name = "GroupButtonItem"
        Me.GroupButtonItem.Shortcuts.Add(CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G, DevComponents.DotNetBar.eShortcut))
        Me.GroupButtonItem.Text = "Group"
        '
        'UngroupButtonItem
        '
        Me.UngroupButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.UngroupButtonItem.Name = "UngroupButtonItem"
        Me.UngroupButtonItem.Shortcuts.Add(CType(System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U, DevComponents.DotNetBar.eShortcut))
        Me.UngroupButtonItem.Text = "Ungroup"
        '
        'PreviewLabel
        '
        Me.PreviewLabel.AutoSize = true
        '
        '
        '
        Me.PreviewLabel.BackgroundStyle.Class = ""
        Me.PreviewLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PreviewLabel.Location = New System.Drawing.Point(3, 196)
        Me.PreviewLabel.Name = "PreviewLabel"
        Me.PreviewLabel.Size = New System.Drawing.Size(45, 15)
        Me.PreviewLabel.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.PreviewLabel.TabIndex = 2
        Me.PreviewLabel.Text = "Preview:"
        '
        'PreviewTextBoxX
        '
        '
        '
        '
        Me.PreviewTextBoxX.Border.Class = "TextBoxBorder"
        Me.PreviewTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PreviewTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PreviewTextBoxX.Location = New System.Drawing.Point(3, 216)
        Me.PreviewTextBoxX.Multiline = true
        Me.PreviewTextBoxX.Name = "PreviewTextBoxX"
        Me.PreviewTextBoxX.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PreviewTextBoxX.Size = New System.Drawing.Size(620, 45)
        Me.PreviewTextBoxX.TabIndex = 3
        '
        'FieldNameContextMenuStrip
        '
        Me.FieldNameContextMenuStrip.Name = "FieldNameContextMenuStrip"
        Me.FieldNameContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'ConditionContextMenuStrip
        '
        Me.ConditionContextMenuStrip.Name = "ConditionContextMenuStrip"
        Me.ConditionContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'OperatorMenuStrip
        '
        Me.OperatorMenuStrip.Name = "FieldNameContextMenuStrip"
        Me.OperatorMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'ObjectTypeContextMenuStrip
        '
        Me.ObjectTypeContextMenuStrip.Name = "ConditionContextMenuStrip"
        Me.ObjectTypeContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'AndOrContextMenuStrip
        '
        Me.AndOrContextMenuStrip.Name = "ConditionContextMenuStrip"
        Me.AndOrContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'WorkflowPropetyContextMenuStrip
        '
        Me.WorkflowPropetyContextMenuStrip.Name = "WorkflowPropetyContextMenuStrip"
        Me.WorkflowPropetyContextMenuStrip.Size = New System.Drawing.Size(61, 4)
        '
        'WorkflowConditionGenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.Name = "WorkflowConditionGenerator"
        Me.Size = New System.Drawing.Size(626, 264)
        CType(Me.DataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainTableLayoutPanel.ResumeLayout(false)
        Me.MainTableLayoutPanel.PerformLayout
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents FieldNameContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GopaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Bar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MoveUpButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents MoveDownButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PreviewLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents PreviewTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents GroupButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ConditionContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OperatorMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents UngroupButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ObjectTypeContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AndOrContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ObjectTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FieldNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OperatorColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ConditionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AndOrColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents WorkflowPropetyContextMenuStrip As System.Windows.Forms.ContextMenuStrip

#Region "Fields"

    Friend WithEvents DataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents GridContextMenuStrip As ContextMenuStrip

#End Region

End Class
End Namespace
