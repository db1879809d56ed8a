<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PathItemForm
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.NameTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.typeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.ProjectTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox()
        Me.ItemNameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ItemTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ProjectTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 117.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 364.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.NameTextBoxX, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.typeComboBoxEx, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ProjectTypeComboBoxEx, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ItemNameLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ItemTypeLabelX, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ProjectTypeLabelX, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(481, 121)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'NameTextBoxX
        '
        Me.NameTextBoxX.Border.Class = "TextBoxBorder"
        Me.NameTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameTextBoxX.Location = New System.Drawing.Point(120, 3)
        Me.NameTextBoxX.Name = "NameTextBoxX"
        Me.NameTextBoxX.Size = New System.Drawing.Size(328, 23)
        Me.NameTextBoxX.TabIndex = 0
        '
        'typeComboBoxEx
        '
        Me.typeComboBoxEx.DisplayMember = "Text"
        Me.typeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.typeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.typeComboBoxEx.FormattingEnabled = True
        Me.typeComboBoxEx.ItemHeight = 18
        Me.typeComboBoxEx.Location = New System.Drawing.Point(120, 33)
        Me.typeComboBoxEx.Name = "typeComboBoxEx"
        Me.typeComboBoxEx.Size = New System.Drawing.Size(327, 24)
        Me.typeComboBoxEx.TabIndex = 1
        '
        'ProjectTypeComboBoxEx
        '
        Me.ProjectTypeComboBoxEx.DisplayMember = "Name"
        Me.ProjectTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ProjectTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProjectTypeComboBoxEx.Enabled = False
        Me.ProjectTypeComboBoxEx.FormattingEnabled = True
        Me.ProjectTypeComboBoxEx.ItemHeight = 18
        Me.ProjectTypeComboBoxEx.Location = New System.Drawing.Point(120, 63)
        Me.ProjectTypeComboBoxEx.Name = "ProjectTypeComboBoxEx"
        Me.ProjectTypeComboBoxEx.Size = New System.Drawing.Size(327, 24)
        Me.ProjectTypeComboBoxEx.TabIndex = 2
        Me.ProjectTypeComboBoxEx.ValueMember = "FileTypeId"
        '
        'ItemNameLabelX
        '
        Me.ItemNameLabelX.BackColor = System.Drawing.Color.Transparent
        Me.ItemNameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemNameLabelX.Location = New System.Drawing.Point(3, 3)
        Me.ItemNameLabelX.Name = "ItemNameLabelX"
        Me.ItemNameLabelX.Size = New System.Drawing.Size(87, 23)
        Me.ItemNameLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ItemNameLabelX.TabIndex = 3
        Me.ItemNameLabelX.Text = "Item name"
        '
        'ItemTypeLabelX
        '
        Me.ItemTypeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.ItemTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemTypeLabelX.Location = New System.Drawing.Point(3, 33)
        Me.ItemTypeLabelX.Name = "ItemTypeLabelX"
        Me.ItemTypeLabelX.Size = New System.Drawing.Size(87, 23)
        Me.ItemTypeLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ItemTypeLabelX.TabIndex = 4
        Me.ItemTypeLabelX.Text = "Item type"
        '
        'ProjectTypeLabelX
        '
        Me.ProjectTypeLabelX.BackColor = System.Drawing.Color.Transparent
        Me.ProjectTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProjectTypeLabelX.Location = New System.Drawing.Point(3, 63)
        Me.ProjectTypeLabelX.Name = "ProjectTypeLabelX"
        Me.ProjectTypeLabelX.Size = New System.Drawing.Size(87, 23)
        Me.ProjectTypeLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.ProjectTypeLabelX.TabIndex = 5
        Me.ProjectTypeLabelX.Text = "Project type"
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OKButtonX.Location = New System.Drawing.Point(255, 128)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.OKButtonX.TabIndex = 6
        Me.OKButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(360, 128)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.CancelButtonX.TabIndex = 7
        Me.CancelButtonX.Text = "Cancel"
        '
        'PathItemForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(481, 162)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PathItemForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PathItemForm"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NameTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents typeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents ProjectTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents ItemNameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ItemTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ProjectTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
End Class
