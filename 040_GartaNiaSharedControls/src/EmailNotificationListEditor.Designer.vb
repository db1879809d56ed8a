<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EmailNotificationListEditor
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseControl

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.EmailNotificationListPanel = New System.Windows.Forms.Panel()
        Me.EmailNotificationListDataGridViewX = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.SubjectTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BodyTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EmailNotificationListBar = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RemoveButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EmailNotificationListBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.EmailNotificationListPanel.SuspendLayout()
        CType(Me.EmailNotificationListDataGridViewX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailNotificationListBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailNotificationListBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'EmailNotificationListPanel
        '
        Me.EmailNotificationListPanel.Controls.Add(Me.EmailNotificationListDataGridViewX)
        Me.EmailNotificationListPanel.Controls.Add(Me.EmailNotificationListBar)
        Me.EmailNotificationListPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailNotificationListPanel.Location = New System.Drawing.Point(0, 0)
        Me.EmailNotificationListPanel.Name = "EmailNotificationListPanel"
        Me.EmailNotificationListPanel.Size = New System.Drawing.Size(400, 225)
        Me.EmailNotificationListPanel.TabIndex = 0
        '
        'EmailNotificationListDataGridViewX
        '
        Me.EmailNotificationListDataGridViewX.AllowUserToAddRows = False
        Me.EmailNotificationListDataGridViewX.AllowUserToResizeColumns = False
        Me.EmailNotificationListDataGridViewX.AllowUserToResizeRows = False
        Me.EmailNotificationListDataGridViewX.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.EmailNotificationListDataGridViewX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EmailNotificationListDataGridViewX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SubjectTextBoxColumn, Me.BodyTextBoxColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EmailNotificationListDataGridViewX.DefaultCellStyle = DataGridViewCellStyle2
        Me.EmailNotificationListDataGridViewX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EmailNotificationListDataGridViewX.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.EmailNotificationListDataGridViewX.Location = New System.Drawing.Point(0, 25)
        Me.EmailNotificationListDataGridViewX.MultiSelect = False
        Me.EmailNotificationListDataGridViewX.Name = "EmailNotificationListDataGridViewX"
        Me.EmailNotificationListDataGridViewX.RowHeadersVisible = False
        Me.EmailNotificationListDataGridViewX.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EmailNotificationListDataGridViewX.Size = New System.Drawing.Size(400, 200)
        Me.EmailNotificationListDataGridViewX.TabIndex = 0
        '
        'SubjectTextBoxColumn
        '
        Me.SubjectTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SubjectTextBoxColumn.DataPropertyName = "Subject"
        Me.SubjectTextBoxColumn.FillWeight = 131.9797!
        Me.SubjectTextBoxColumn.HeaderText = "Subject"
        Me.SubjectTextBoxColumn.Name = "SubjectTextBoxColumn"
        Me.SubjectTextBoxColumn.ReadOnly = True
        Me.SubjectTextBoxColumn.ToolTipText = "Subject"
        '
        'BodyTextBoxColumn
        '
        Me.BodyTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.BodyTextBoxColumn.DataPropertyName = "Body"
        Me.BodyTextBoxColumn.FillWeight = 68.02031!
        Me.BodyTextBoxColumn.HeaderText = "Body"
        Me.BodyTextBoxColumn.Name = "BodyTextBoxColumn"
        Me.BodyTextBoxColumn.ReadOnly = True
        '
        'EmailNotificationListBar
        '
        Me.EmailNotificationListBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.EmailNotificationListBar.DockSide = DevComponents.DotNetBar.eDockSide.Document
        Me.EmailNotificationListBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmailNotificationListBar.IsMaximized = False
        Me.EmailNotificationListBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.RemoveButtonItem})
        Me.EmailNotificationListBar.Location = New System.Drawing.Point(0, 0)
        Me.EmailNotificationListBar.Name = "EmailNotificationListBar"
        Me.EmailNotificationListBar.Size = New System.Drawing.Size(400, 25)
        Me.EmailNotificationListBar.Stretch = True
        Me.EmailNotificationListBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.EmailNotificationListBar.TabIndex = 1
        Me.EmailNotificationListBar.TabStop = False
        '
        'AddButtonItem
        '
        Me.AddButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddButtonItem.Image = Global.GartaNia.SharedControls.My.Resources.Resources.add_16x16
        Me.AddButtonItem.Name = "AddButtonItem"
        Me.AddButtonItem.Text = "Add"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = Global.GartaNia.SharedControls.My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit"
        '
        'RemoveButtonItem
        '
        Me.RemoveButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RemoveButtonItem.Image = Global.GartaNia.SharedControls.My.Resources.Resources.Delete_16x16
        Me.RemoveButtonItem.Name = "RemoveButtonItem"
        Me.RemoveButtonItem.Text = "Remove"
        '
        'EmailNotificationListEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.EmailNotificationListPanel)
        Me.Name = "EmailNotificationListEditor"
        Me.Size = New System.Drawing.Size(400, 225)
        Me.EmailNotificationListPanel.ResumeLayout(False)
        CType(Me.EmailNotificationListDataGridViewX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailNotificationListBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailNotificationListBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EmailNotificationListPanel As System.Windows.Forms.Panel
    Friend WithEvents EmailNotificationListBar As DevComponents.DotNetBar.Bar
    Friend WithEvents EmailNotificationListDataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents EmailNotificationListBindingSource As System.Windows.Forms.BindingSource
    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RemoveButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SubjectTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BodyTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
