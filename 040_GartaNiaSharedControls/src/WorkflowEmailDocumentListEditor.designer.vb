<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowEmailDocumentListEditor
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
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DocumentListPanel = New System.Windows.Forms.Panel
        Me.DocumentListDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX
        Me.DocumentIcon = New System.Windows.Forms.DataGridViewImageColumn
        Me.DocumentTitle = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DocumentLocation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SendType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DocumentListBar = New DevComponents.DotNetBar.Bar
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem
        Me.RemoveButtonItem = New DevComponents.DotNetBar.ButtonItem
        Me.DocumentListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DocumentListPanel.SuspendLayout()
        CType(Me.DocumentListDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocumentListBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocumentListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DocumentListPanel
        '
        Me.DocumentListPanel.Controls.Add(Me.DocumentListDataGridViewX)
        Me.DocumentListPanel.Controls.Add(Me.DocumentListBar)
        Me.DocumentListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentListPanel.Location = New System.Drawing.Point(0, 0)
        Me.DocumentListPanel.Name = "DocumentListPanel"
        Me.DocumentListPanel.Size = New System.Drawing.Size(337, 225)
        Me.DocumentListPanel.TabIndex = 0
        '
        'DocumentListDataGridViewX
        '
        Me.DocumentListDataGridViewX.AllowUserToAddRows = False
        Me.DocumentListDataGridViewX.AllowUserToResizeColumns = False
        Me.DocumentListDataGridViewX.AllowUserToResizeRows = False
        Me.DocumentListDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DocumentListDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DocumentListDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DocumentIcon, Me.DocumentTitle, Me.DocumentLocation, Me.SendType})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DocumentListDataGridViewX.DefaultCellStyle = DataGridViewCellStyle4
        Me.DocumentListDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentListDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DocumentListDataGridViewX.Location = New System.Drawing.Point(0, 25)
        Me.DocumentListDataGridViewX.MultiSelect = False
        Me.DocumentListDataGridViewX.Name = "DocumentListDataGridViewX"
        Me.DocumentListDataGridViewX.ReadOnly = True
        Me.DocumentListDataGridViewX.RowHeadersVisible = False
        Me.DocumentListDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DocumentListDataGridViewX.Size = New System.Drawing.Size(337, 200)
        Me.DocumentListDataGridViewX.TabIndex = 2
        '
        'DocumentIcon
        '
        Me.DocumentIcon.DataPropertyName = "ImageData"
        Me.DocumentIcon.HeaderText = ""
        Me.DocumentIcon.Name = "DocumentIcon"
        Me.DocumentIcon.ReadOnly = True
        Me.DocumentIcon.Width = 30
        '
        'DocumentTitle
        '
        Me.DocumentTitle.DataPropertyName = "Title"
        Me.DocumentTitle.HeaderText = "Title"
        Me.DocumentTitle.Name = "DocumentTitle"
        Me.DocumentTitle.ReadOnly = True
        Me.DocumentTitle.Width = 150
        '
        'DocumentLocation
        '
        Me.DocumentLocation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DocumentLocation.DataPropertyName = "Location"
        Me.DocumentLocation.HeaderText = "Location"
        Me.DocumentLocation.Name = "DocumentLocation"
        Me.DocumentLocation.ReadOnly = True
        '
        'SendType
        '
        Me.SendType.DataPropertyName = "SendType"
        Me.SendType.HeaderText = "Send type"
        Me.SendType.Name = "SendType"
        Me.SendType.ReadOnly = True
        Me.SendType.Width = 120
        '
        'DocumentListBar
        '
        Me.DocumentListBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.DocumentListBar.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.DocumentListBar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.DocumentListBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.RemoveButtonItem})
        Me.DocumentListBar.Location = New System.Drawing.Point(0, 0)
        Me.DocumentListBar.Name = "DocumentListBar"
        Me.DocumentListBar.Size = New System.Drawing.Size(337, 25)
        Me.DocumentListBar.Stretch = True
        Me.DocumentListBar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.DocumentListBar.TabIndex = 1
        Me.DocumentListBar.TabStop = False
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
        'WorkflowEmailDocumentListEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.DocumentListPanel)
        Me.Name = "WorkflowEmailDocumentListEditor"
        Me.Size = New System.Drawing.Size(337, 225)
        Me.DocumentListPanel.ResumeLayout(False)
        CType(Me.DocumentListDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocumentListBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocumentListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DocumentListPanel As System.Windows.Forms.Panel
    Friend WithEvents DocumentListBar As DevComponents.DotNetBar.Bar
    Friend WithEvents DocumentListDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents DocumentListBindingSource As System.Windows.Forms.BindingSource
    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RemoveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DocumentIcon As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DocumentTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DocumentLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SendType As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
