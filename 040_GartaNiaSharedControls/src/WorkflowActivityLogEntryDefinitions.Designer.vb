<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowActivityLogEntryDefinitions
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ActivityLogEntriesDataGridView = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.TrackingLevelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TextColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BindingSource = New System.Windows.Forms.BindingSource()
        Me.ActivityLogEntriesBar = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.ActivityLogEntriesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ActivityLogEntriesBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ActivityLogEntriesDataGridView
        '
        Me.ActivityLogEntriesDataGridView.AllowUserToAddRows = False
        Me.ActivityLogEntriesDataGridView.AllowUserToDeleteRows = False
        Me.ActivityLogEntriesDataGridView.AllowUserToResizeRows = False
        Me.ActivityLogEntriesDataGridView.AutoGenerateColumns = False
        Me.ActivityLogEntriesDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.ActivityLogEntriesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ActivityLogEntriesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TrackingLevelColumn, Me.TextColumn})
        Me.ActivityLogEntriesDataGridView.DataSource = Me.BindingSource
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ActivityLogEntriesDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.ActivityLogEntriesDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityLogEntriesDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ActivityLogEntriesDataGridView.HighlightSelectedColumnHeaders = False
        Me.ActivityLogEntriesDataGridView.Location = New System.Drawing.Point(0, 25)
        Me.ActivityLogEntriesDataGridView.MultiSelect = False
        Me.ActivityLogEntriesDataGridView.Name = "ActivityLogEntriesDataGridView"
        Me.ActivityLogEntriesDataGridView.ReadOnly = True
        Me.ActivityLogEntriesDataGridView.RowHeadersVisible = False
        Me.ActivityLogEntriesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ActivityLogEntriesDataGridView.Size = New System.Drawing.Size(349, 154)
        Me.ActivityLogEntriesDataGridView.TabIndex = 5
        '
        'TrackingLevelColumn
        '
        Me.TrackingLevelColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.TrackingLevelColumn.DataPropertyName = "TrackingLevel"
        Me.TrackingLevelColumn.HeaderText = "Tracking level"
        Me.TrackingLevelColumn.Name = "TrackingLevelColumn"
        Me.TrackingLevelColumn.ReadOnly = True
        Me.TrackingLevelColumn.Width = 105
        '
        'TextColumn
        '
        Me.TextColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.TextColumn.DataPropertyName = "Text"
        Me.TextColumn.HeaderText = "Text"
        Me.TextColumn.Name = "TextColumn"
        Me.TextColumn.ReadOnly = True
        Me.TextColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ActivityLogEntriesBar
        '
        Me.ActivityLogEntriesBar.AccessibleDescription = "DotNetBar Bar (ActivityLogEntriesBar)"
        Me.ActivityLogEntriesBar.AccessibleName = "DotNetBar Bar"
        Me.ActivityLogEntriesBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActivityLogEntriesBar.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActivityLogEntriesBar.IsMaximized = False
        Me.ActivityLogEntriesBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.DeleteButtonItem})
        Me.ActivityLogEntriesBar.Location = New System.Drawing.Point(0, 0)
        Me.ActivityLogEntriesBar.Name = "ActivityLogEntriesBar"
        Me.ActivityLogEntriesBar.Size = New System.Drawing.Size(349, 25)
        Me.ActivityLogEntriesBar.Stretch = True
        Me.ActivityLogEntriesBar.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ActivityLogEntriesBar.TabIndex = 4
        Me.ActivityLogEntriesBar.TabStop = False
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
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Text = "Delete"
        '
        'WorkflowActivityLogEntryDefinitions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ActivityLogEntriesDataGridView)
        Me.Controls.Add(Me.ActivityLogEntriesBar)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "WorkflowActivityLogEntryDefinitions"
        Me.Size = New System.Drawing.Size(349, 179)
        CType(Me.ActivityLogEntriesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ActivityLogEntriesBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ActivityLogEntriesDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ActivityLogEntriesBar As DevComponents.DotNetBar.Bar
    Friend WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents TrackingLevelColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextColumn As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
