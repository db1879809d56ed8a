<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PublisherListEditor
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
        Me.PublisherListPanel = New System.Windows.Forms.Panel()
        Me.PublisherListDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.PublisherTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PublisherListBar = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RemoveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.PublisherListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.PublisherListPanel.SuspendLayout()
        CType(Me.PublisherListDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PublisherListBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PublisherListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PublisherListPanel
        '
        Me.PublisherListPanel.Controls.Add(Me.PublisherListDataGridViewX)
        Me.PublisherListPanel.Controls.Add(Me.PublisherListBar)
        Me.PublisherListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherListPanel.Location = New System.Drawing.Point(0, 0)
        Me.PublisherListPanel.Name = "PublisherListPanel"
        Me.PublisherListPanel.Size = New System.Drawing.Size(337, 225)
        Me.PublisherListPanel.TabIndex = 0
        '
        'PublisherListDataGridViewX
        '
        Me.PublisherListDataGridViewX.AllowUserToAddRows = False
        Me.PublisherListDataGridViewX.AllowUserToResizeColumns = False
        Me.PublisherListDataGridViewX.AllowUserToResizeRows = False
        Me.PublisherListDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.PublisherListDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PublisherListDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PublisherTextBoxColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PublisherListDataGridViewX.DefaultCellStyle = DataGridViewCellStyle1
        Me.PublisherListDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherListDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.PublisherListDataGridViewX.Location = New System.Drawing.Point(0, 25)
        Me.PublisherListDataGridViewX.MultiSelect = False
        Me.PublisherListDataGridViewX.Name = "PublisherListDataGridViewX"
        Me.PublisherListDataGridViewX.RowHeadersVisible = False
        Me.PublisherListDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.PublisherListDataGridViewX.Size = New System.Drawing.Size(337, 200)
        Me.PublisherListDataGridViewX.TabIndex = 2
        '
        'PublisherTextBoxColumn
        '
        Me.PublisherTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PublisherTextBoxColumn.DataPropertyName = "DisplayName"
        Me.PublisherTextBoxColumn.HeaderText = "Publisher"
        Me.PublisherTextBoxColumn.Name = "PublisherTextBoxColumn"
        Me.PublisherTextBoxColumn.ReadOnly = True
        '
        'PublisherListBar
        '
        Me.PublisherListBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PublisherListBar.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.PublisherListBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PublisherListBar.IsMaximized = False
        Me.PublisherListBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.RemoveButtonItem})
        Me.PublisherListBar.Location = New System.Drawing.Point(0, 0)
        Me.PublisherListBar.Name = "PublisherListBar"
        Me.PublisherListBar.Size = New System.Drawing.Size(337, 25)
        Me.PublisherListBar.Stretch = True
        Me.PublisherListBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PublisherListBar.TabIndex = 1
        Me.PublisherListBar.TabStop = False
        '
        'AddButtonItem
        '
        Me.AddButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddButtonItem.Image = My.Resources.Resources.add_16x16
        Me.AddButtonItem.Name = "AddButtonItem"
        Me.AddButtonItem.Text = "Add"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit"
        '
        'RemoveButtonItem
        '
        Me.RemoveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RemoveButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.RemoveButtonItem.Name = "RemoveButtonItem"
        Me.RemoveButtonItem.Text = "Remove"
        '
        'PublisherListEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PublisherListPanel)
        Me.Name = "PublisherListEditor"
        Me.Size = New System.Drawing.Size(337, 225)
        Me.PublisherListPanel.ResumeLayout(False)
        CType(Me.PublisherListDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PublisherListBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PublisherListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PublisherListPanel As System.Windows.Forms.Panel
    Friend WithEvents PublisherListBar As DevComponents.DotNetBar.Bar
    Friend WithEvents PublisherListDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents PublisherListBindingSource As System.Windows.Forms.BindingSource
    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RemoveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PublisherTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
