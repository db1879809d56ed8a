<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelatedSynonyms
    Inherits UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.RelatedSynonymsGrid = New GartaNia.Client.UI.Controls.DataGridViewX()
        Me.WordColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MainToolStrip = New DevComponents.DotNetBar.RibbonBar()
        Me.AddButton = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButton = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.RelatedSynonymsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RelatedSynonymsGrid
        '
        Me.RelatedSynonymsGrid.AllowUserToAddRows = False
        Me.RelatedSynonymsGrid.AllowUserToDeleteRows = False
        Me.RelatedSynonymsGrid.AllowUserToResizeRows = False
        Me.RelatedSynonymsGrid.BackgroundColor = System.Drawing.Color.White
        Me.RelatedSynonymsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.RelatedSynonymsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.WordColumn})
        Me.RelatedSynonymsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RelatedSynonymsGrid.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.RelatedSynonymsGrid.Location = New System.Drawing.Point(0, 31)
        Me.RelatedSynonymsGrid.Name = "RelatedSynonymsGrid"
        Me.RelatedSynonymsGrid.RowHeadersVisible = False
        Me.RelatedSynonymsGrid.RowHeadersWidth = 40
        Me.RelatedSynonymsGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.RelatedSynonymsGrid.Size = New System.Drawing.Size(262, 290)
        Me.RelatedSynonymsGrid.TabIndex = 1
        '
        'WordColumn
        '
        Me.WordColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.WordColumn.HeaderText = "Word"
        Me.WordColumn.Name = "WordColumn"
        Me.WordColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.WordColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoOverflowEnabled = True
        Me.MainToolStrip.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.ContainerControlProcessDialogKey = True
        Me.MainToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainToolStrip.DragDropSupport = True
        Me.MainToolStrip.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButton, Me.DeleteButton})
        Me.MainToolStrip.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(262, 31)
        Me.MainToolStrip.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MainToolStrip.TabIndex = 2
        Me.MainToolStrip.Text = "RibbonBar1"
        Me.MainToolStrip.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainToolStrip.TitleVisible = False
        '
        'AddButton
        '
        Me.AddButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.AddButton.Image = Global.GartaNia.Client.My.Resources.Resources.add_16x16
        Me.AddButton.Name = "AddButton"
        Me.AddButton.SubItemsExpandWidth = 14
        Me.AddButton.Text = "Add"
        '
        'DeleteButton
        '
        Me.DeleteButton.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButton.Image = Global.GartaNia.Client.My.Resources.Resources.Delete_16x16
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.SubItemsExpandWidth = 14
        Me.DeleteButton.Text = "Delete"
        '
        'RelatedSynonyms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.RelatedSynonymsGrid)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "RelatedSynonyms"
        Me.Size = New System.Drawing.Size(262, 321)
        CType(Me.RelatedSynonymsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RelatedSynonymsGrid As UI.Controls.DataGridViewX
    Friend WithEvents WordColumn As DataGridViewTextBoxColumn
    Friend WithEvents MainToolStrip As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents AddButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DeleteButton As DevComponents.DotNetBar.ButtonItem
End Class
