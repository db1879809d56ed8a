Namespace UserInterface.Localize
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CustomLabelForm
    Inherits GartaNia.Client.UserInterface.BaseClasses.GartaNiaBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MainRibbon = New DevComponents.DotNetBar.Bar()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ClearButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.TableLayoutPanelMain = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelItemDataGridView = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.LabelObject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.AliasLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CustomLabelItem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeLabel = New System.Windows.Forms.DataGridViewImageColumn()
        CType(Me.MainRibbon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainRibbon.SuspendLayout()
        Me.TableLayoutPanelMain.SuspendLayout()
        CType(Me.LabelItemDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainRibbon
        '
        Me.MainRibbon.Controls.Add(Me.CloseButton)
        Me.MainRibbon.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainRibbon.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MainRibbon.IsMaximized = False
        Me.MainRibbon.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ClearButtonItem, Me.EditButtonItem, Me.DeleteButtonItem})
        Me.MainRibbon.Location = New System.Drawing.Point(0, 0)
        Me.MainRibbon.Margin = New System.Windows.Forms.Padding(0)
        Me.MainRibbon.MinimumSize = New System.Drawing.Size(430, 0)
        Me.MainRibbon.Name = "MainRibbon"
        Me.MainRibbon.Padding = New System.Windows.Forms.Padding(0, 0, 0, 2)
        Me.MainRibbon.Size = New System.Drawing.Size(750, 25)
        Me.MainRibbon.Stretch = True
        Me.MainRibbon.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MainRibbon.TabIndex = 11
        Me.MainRibbon.TabStop = False
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(246, 2)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 0
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ClearButtonItem
        '
        Me.ClearButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ClearButtonItem.Image = My.Resources.Resources.Cancel_16x16
        Me.ClearButtonItem.Name = "ClearButtonItem"
        Me.ClearButtonItem.Text = "Close"
        '
        'EditButtonItem
        '
        Me.EditButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.EditButtonItem.Image = My.Resources.Resources.DocumentEdit_16x16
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
        'TableLayoutPanelMain
        '
        Me.TableLayoutPanelMain.ColumnCount = 1
        Me.TableLayoutPanelMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Controls.Add(Me.LabelItemDataGridView, 0, 0)
        Me.TableLayoutPanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMain.Location = New System.Drawing.Point(0, 25)
        Me.TableLayoutPanelMain.Name = "TableLayoutPanelMain"
        Me.TableLayoutPanelMain.RowCount = 1
        Me.TableLayoutPanelMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelMain.Size = New System.Drawing.Size(750, 606)
        Me.TableLayoutPanelMain.TabIndex = 12
        '
        'LabelItemDataGridView
        '
        Me.LabelItemDataGridView.AllowUserToAddRows = False
        Me.LabelItemDataGridView.AllowUserToDeleteRows = False
        Me.LabelItemDataGridView.AllowUserToResizeRows = False
        Me.LabelItemDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.LabelItemDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LabelItemDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LabelObject, Me.AliasLabel, Me.CustomLabelItem, Me.TypeLabel})
        DataGridViewCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle.ForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(247, Byte), Integer))
        DataGridViewCellStyle.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.LabelItemDataGridView.DefaultCellStyle = DataGridViewCellStyle
        Me.LabelItemDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelItemDataGridView.EnableHeadersVisualStyles = False
        Me.LabelItemDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.LabelItemDataGridView.HighlightSelectedColumnHeaders = False
        Me.LabelItemDataGridView.Location = New System.Drawing.Point(3, 3)
        Me.LabelItemDataGridView.MultiSelect = False
        Me.LabelItemDataGridView.Name = "LabelItemDataGridView"
        Me.LabelItemDataGridView.PaintEnhancedSelection = False
        Me.LabelItemDataGridView.RowHeadersVisible = False
        Me.LabelItemDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LabelItemDataGridView.ShowRowErrors = False
        Me.LabelItemDataGridView.Size = New System.Drawing.Size(744, 600)
        Me.LabelItemDataGridView.TabIndex = 11
        '
        'LabelObject
        '
        Me.LabelObject.HeaderText = "LabelObject"
        Me.LabelObject.Name = "LabelObject"
        Me.LabelObject.ReadOnly = True
        Me.LabelObject.Visible = False
        '
        'AliasLabel
        '
        Me.AliasLabel.HeaderText = "Alias"
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.ReadOnly = True
        Me.AliasLabel.Width = 220
        '
        'CustomLabelItem
        '
        Me.CustomLabelItem.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CustomLabelItem.HeaderText = "Custom text"
        Me.CustomLabelItem.Name = "CustomLabelItem"
        Me.CustomLabelItem.ReadOnly = True
        '
        'TypeLabel
        '
        Me.TypeLabel.HeaderText = "Type label"
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.ReadOnly = True
        Me.TypeLabel.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'CustomLabelForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(750, 631)
        Me.Controls.Add(Me.TableLayoutPanelMain)
        Me.Controls.Add(Me.MainRibbon)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "CustomLabelForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.MainRibbon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainRibbon.ResumeLayout(False)
        Me.TableLayoutPanelMain.ResumeLayout(False)
        CType(Me.LabelItemDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainRibbon As DevComponents.DotNetBar.Bar
    Friend WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ClearButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TableLayoutPanelMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelItemDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelObject As DataGridViewTextBoxColumn
    Friend WithEvents AliasLabel As DataGridViewTextBoxColumn
    Friend WithEvents CustomLabelItem As DataGridViewTextBoxColumn
    Friend WithEvents TypeLabel As DataGridViewImageColumn
    Friend WithEvents CloseButton As Button

End Class
End Namespace
