<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EventsToBeSentForm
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MainBar = New DevComponents.DotNetBar.Bar()
        Me.CloseInvisibleButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.BackButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.RefreshButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EventsGrid = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.EventIdColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EventWfInstanceColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EventNumberColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EventLastErrorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.MainBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainBar.SuspendLayout()
        CType(Me.EventsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainBar
        '
        Me.MainBar.AntiAlias = True
        Me.MainBar.Controls.Add(Me.CloseInvisibleButtonX)
        Me.MainBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainBar.IsMaximized = False
        Me.MainBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.BackButtonItem, Me.RefreshButtonItem})
        Me.MainBar.Location = New System.Drawing.Point(0, 0)
        Me.MainBar.Name = "MainBar"
        Me.MainBar.Size = New System.Drawing.Size(1005, 25)
        Me.MainBar.Stretch = True
        Me.MainBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.MainBar.TabIndex = 0
        Me.MainBar.TabStop = False
        '
        'CloseInvisibleButtonX
        '
        Me.CloseInvisibleButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CloseInvisibleButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        Me.CloseInvisibleButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseInvisibleButtonX.Location = New System.Drawing.Point(266, 1)
        Me.CloseInvisibleButtonX.Name = "CloseInvisibleButtonX"
        Me.CloseInvisibleButtonX.Size = New System.Drawing.Size(103, 23)
        Me.CloseInvisibleButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.CloseInvisibleButtonX.TabIndex = 0
        Me.CloseInvisibleButtonX.Text = "Cancel Invisible"
        Me.CloseInvisibleButtonX.Visible = False
        '
        'BackButtonItem
        '
        Me.BackButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.BackButtonItem.Image = Global.GartaNia.Workflow.Studio.My.Resources.Resources.undo_16x16
        Me.BackButtonItem.Name = "BackButtonItem"
        Me.BackButtonItem.Text = "Back"
        '
        'RefreshButtonItem
        '
        Me.RefreshButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.RefreshButtonItem.Image = Global.GartaNia.Workflow.Studio.My.Resources.Resources.Refresh_16x16
        Me.RefreshButtonItem.Name = "RefreshButtonItem"
        Me.RefreshButtonItem.Text = "Refresh"
        '
        'EventsGrid
        '
        Me.EventsGrid.AllowUserToAddRows = False
        Me.EventsGrid.AllowUserToDeleteRows = False
        Me.EventsGrid.AllowUserToResizeRows = False
        Me.EventsGrid.BackgroundColor = System.Drawing.Color.White
        Me.EventsGrid.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.EventsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EventsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EventIdColumn, Me.EventWfInstanceColumn, Me.EventNumberColumn, Me.EventLastErrorColumn})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventsGrid.DefaultCellStyle = DataGridViewCellStyle1
        Me.EventsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EventsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.EventsGrid.HighlightSelectedColumnHeaders = False
        Me.EventsGrid.Location = New System.Drawing.Point(0, 25)
        Me.EventsGrid.MultiSelect = False
        Me.EventsGrid.Name = "EventsGrid"
        Me.EventsGrid.ReadOnly = True
        Me.EventsGrid.RowHeadersVisible = False
        Me.EventsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EventsGrid.Size = New System.Drawing.Size(1005, 687)
        Me.EventsGrid.TabIndex = 6
        '
        'EventIdColumn
        '
        Me.EventIdColumn.DataPropertyName = "WorkflowSendEventId"
        Me.EventIdColumn.HeaderText = ""
        Me.EventIdColumn.Name = "EventIdColumn"
        Me.EventIdColumn.ReadOnly = True
        Me.EventIdColumn.Visible = False
        '
        'EventWfInstanceColumn
        '
        Me.EventWfInstanceColumn.DataPropertyName = "WorkflowInstance"
        Me.EventWfInstanceColumn.HeaderText = "WorkflowInstance"
        Me.EventWfInstanceColumn.Name = "EventWfInstanceColumn"
        Me.EventWfInstanceColumn.ReadOnly = True
        Me.EventWfInstanceColumn.Width = 271
        '
        'EventNumberColumn
        '
        Me.EventNumberColumn.DataPropertyName = "EventNumber"
        Me.EventNumberColumn.HeaderText = "EventNumber"
        Me.EventNumberColumn.Name = "EventNumberColumn"
        Me.EventNumberColumn.ReadOnly = True
        Me.EventNumberColumn.Width = 80
        '
        'EventLastErrorColumn
        '
        Me.EventLastErrorColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.EventLastErrorColumn.DataPropertyName = "LastError"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.EventLastErrorColumn.DefaultCellStyle = DataGridViewCellStyle2
        Me.EventLastErrorColumn.HeaderText = "LastError"
        Me.EventLastErrorColumn.Name = "EventLastErrorColumn"
        Me.EventLastErrorColumn.ReadOnly = True
        '
        'EventsToBeSentForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseInvisibleButtonX
        Me.ClientSize = New System.Drawing.Size(1005, 712)
        Me.Controls.Add(Me.EventsGrid)
        Me.Controls.Add(Me.MainBar)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EventsToBeSentForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Workflow Instance Name"
        CType(Me.MainBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainBar.ResumeLayout(False)
        CType(Me.EventsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainBar As DevComponents.DotNetBar.Bar
    Friend WithEvents BackButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EventsGrid As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents EventIdColumn As DataGridViewTextBoxColumn
    Friend WithEvents EventWfInstanceColumn As DataGridViewTextBoxColumn
    Friend WithEvents EventNumberColumn As DataGridViewTextBoxColumn
    Friend WithEvents EventLastErrorColumn As DataGridViewTextBoxColumn
    Friend WithEvents RefreshButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents CloseInvisibleButtonX As DevComponents.DotNetBar.ButtonX
End Class
