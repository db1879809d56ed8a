<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DistributionPane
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
        Me.CheckWebServerBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.RefreshToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MainListViewEx = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.NameColumnHeader = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.MainToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStrip
        '
        Me.MainToolStrip.BackColor = System.Drawing.Color.Transparent
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshToolStripButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(317, 25)
        Me.MainToolStrip.TabIndex = 3
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'RefreshToolStripButton
        '
        Me.RefreshToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.RefreshToolStripButton.Image = My.Resources.Resources.Refresh_16x16
        Me.RefreshToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshToolStripButton.Name = "RefreshToolStripButton"
        Me.RefreshToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.RefreshToolStripButton.ToolTipText = "Refresh"
        '
        'MainListViewEx
        '
        '
        '
        '
        Me.MainListViewEx.Border.Class = "ListViewBorder"
        Me.MainListViewEx.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainListViewEx.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumnHeader})
        Me.MainListViewEx.DisabledBackColor = System.Drawing.Color.Empty
        Me.MainListViewEx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainListViewEx.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.MainListViewEx.Location = New System.Drawing.Point(0, 25)
        Me.MainListViewEx.MultiSelect = False
        Me.MainListViewEx.Name = "MainListViewEx"
        Me.MainListViewEx.Size = New System.Drawing.Size(317, 407)
        Me.MainListViewEx.TabIndex = 4
        Me.MainListViewEx.UseCompatibleStateImageBehavior = False
        Me.MainListViewEx.View = System.Windows.Forms.View.Details
        '
        'NameColumnHeader
        '
        Me.NameColumnHeader.Text = "NameColumnHeader"
        Me.NameColumnHeader.Width = 219
        '
        'DistributionPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.MainListViewEx)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "DistributionPane"
        Me.Size = New System.Drawing.Size(317, 432)
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckWebServerBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MainToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents RefreshToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents MainListViewEx As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents NameColumnHeader As System.Windows.Forms.ColumnHeader

End Class
