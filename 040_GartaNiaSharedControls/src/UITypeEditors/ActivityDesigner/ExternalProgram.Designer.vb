Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExternalProgram
    Inherits AtomicActivityPropertiesBaseForm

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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ActivityLogGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.OkButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CurrentCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.SpecialCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.UserOptionsGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.UserNameTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PasswordTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.PasswordLabelX = New DevComponents.DotNetBar.LabelX()
        Me.UserNameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.CommandListGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.CommandsDataGridView = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ColumnCommand = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnParameters = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.Bar1 = New DevComponents.DotNetBar.Bar()
        Me.AddButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.EditButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.DeleteButtonItem = New DevComponents.DotNetBar.ButtonItem()
        Me.UserOptionsGroupPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.CommandListGroupPanel.SuspendLayout()
        CType(Me.CommandsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ActivityLogGroupPanel
        '
        Me.ActivityLogGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ActivityLogGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ActivityLogGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ActivityLogGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityLogGroupPanel.Location = New System.Drawing.Point(9, 0)
        Me.ActivityLogGroupPanel.Name = "ActivityLogGroupPanel"
        Me.ActivityLogGroupPanel.Size = New System.Drawing.Size(346, 125)
        '
        '
        '
        Me.ActivityLogGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ActivityLogGroupPanel.Style.BackColorGradientAngle = 90
        Me.ActivityLogGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ActivityLogGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderBottomWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ActivityLogGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderLeftWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderRightWidth = 1
        Me.ActivityLogGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ActivityLogGroupPanel.Style.BorderTopWidth = 1
        Me.ActivityLogGroupPanel.Style.CornerDiameter = 4
        Me.ActivityLogGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ActivityLogGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ActivityLogGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ActivityLogGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.ActivityLogGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ActivityLogGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityLogGroupPanel.TabIndex = 2
        Me.ActivityLogGroupPanel.Text = "Activity log"
        '
        'OkButtonX
        '
        Me.OkButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.OkButtonX.Location = New System.Drawing.Point(215, 13)
        Me.OkButtonX.Name = "OkButtonX"
        Me.OkButtonX.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.OkButtonX.Size = New System.Drawing.Size(67, 23)
        Me.OkButtonX.TabIndex = 0
        Me.OkButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(288, 13)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(67, 23)
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "Cancel"
        '
        'CurrentCheckBoxX
        '
        Me.CurrentCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.CurrentCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CurrentCheckBoxX.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.CurrentCheckBoxX.Checked = True
        Me.CurrentCheckBoxX.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CurrentCheckBoxX.CheckValue = "Y"
        Me.CurrentCheckBoxX.Location = New System.Drawing.Point(3, 3)
        Me.CurrentCheckBoxX.Name = "CurrentCheckBoxX"
        Me.CurrentCheckBoxX.Size = New System.Drawing.Size(100, 19)
        Me.CurrentCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CurrentCheckBoxX.TabIndex = 5
        Me.CurrentCheckBoxX.Text = "Curent user"
        '
        'SpecialCheckBoxX
        '
        Me.SpecialCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SpecialCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SpecialCheckBoxX.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.SpecialCheckBoxX.Location = New System.Drawing.Point(3, 28)
        Me.SpecialCheckBoxX.Name = "SpecialCheckBoxX"
        Me.SpecialCheckBoxX.Size = New System.Drawing.Size(100, 19)
        Me.SpecialCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SpecialCheckBoxX.TabIndex = 6
        Me.SpecialCheckBoxX.Text = "Special user"
        '
        'UserOptionsGroupPanel
        '
        Me.UserOptionsGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.UserOptionsGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.UserOptionsGroupPanel.Controls.Add(Me.TableLayoutPanel1)
        Me.UserOptionsGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.UserOptionsGroupPanel.Location = New System.Drawing.Point(0, 85)
        Me.UserOptionsGroupPanel.Name = "UserOptionsGroupPanel"
        Me.UserOptionsGroupPanel.Size = New System.Drawing.Size(364, 134)
        '
        '
        '
        Me.UserOptionsGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.UserOptionsGroupPanel.Style.BackColorGradientAngle = 90
        Me.UserOptionsGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.UserOptionsGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.UserOptionsGroupPanel.Style.BorderBottomWidth = 1
        Me.UserOptionsGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.UserOptionsGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.UserOptionsGroupPanel.Style.BorderLeftWidth = 1
        Me.UserOptionsGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.UserOptionsGroupPanel.Style.BorderRightWidth = 1
        Me.UserOptionsGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.UserOptionsGroupPanel.Style.BorderTopWidth = 1
        Me.UserOptionsGroupPanel.Style.CornerDiameter = 4
        Me.UserOptionsGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.UserOptionsGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.UserOptionsGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.UserOptionsGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.UserOptionsGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.UserOptionsGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserOptionsGroupPanel.TabIndex = 7
        Me.UserOptionsGroupPanel.Text = "User options"
        Me.UserOptionsGroupPanel.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 44.44444!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.55556!))
        Me.TableLayoutPanel1.Controls.Add(Me.SpecialCheckBoxX, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CurrentCheckBoxX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.UserNameTextBoxX, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PasswordTextBoxX, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.PasswordLabelX, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.UserNameLabelX, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(358, 110)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'UserNameTextBoxX
        '
        Me.UserNameTextBoxX.Border.Class = "TextBoxBorder"
        Me.UserNameTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserNameTextBoxX.Enabled = False
        Me.UserNameTextBoxX.Location = New System.Drawing.Point(162, 53)
        Me.UserNameTextBoxX.Name = "UserNameTextBoxX"
        Me.UserNameTextBoxX.Size = New System.Drawing.Size(170, 23)
        Me.UserNameTextBoxX.TabIndex = 7
        '
        'PasswordTextBoxX
        '
        Me.PasswordTextBoxX.Border.Class = "TextBoxBorder"
        Me.PasswordTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PasswordTextBoxX.Enabled = False
        Me.PasswordTextBoxX.Location = New System.Drawing.Point(162, 78)
        Me.PasswordTextBoxX.Name = "PasswordTextBoxX"
        Me.PasswordTextBoxX.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBoxX.Size = New System.Drawing.Size(170, 23)
        Me.PasswordTextBoxX.TabIndex = 8
        '
        'PasswordLabelX
        '
        Me.PasswordLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.PasswordLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PasswordLabelX.Location = New System.Drawing.Point(3, 78)
        Me.PasswordLabelX.Name = "PasswordLabelX"
        Me.PasswordLabelX.Size = New System.Drawing.Size(75, 23)
        Me.PasswordLabelX.TabIndex = 10
        Me.PasswordLabelX.Text = "Password"
        '
        'UserNameLabelX
        '
        Me.UserNameLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.UserNameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.UserNameLabelX.Location = New System.Drawing.Point(3, 53)
        Me.UserNameLabelX.Name = "UserNameLabelX"
        Me.UserNameLabelX.Size = New System.Drawing.Size(142, 19)
        Me.UserNameLabelX.TabIndex = 9
        Me.UserNameLabelX.Text = "User name"
        '
        'CommandListGroupPanel
        '
        Me.CommandListGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.CommandListGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CommandListGroupPanel.Controls.Add(Me.CommandsDataGridView)
        Me.CommandListGroupPanel.Controls.Add(Me.Bar1)
        Me.CommandListGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.CommandListGroupPanel.Location = New System.Drawing.Point(9, 239)
        Me.CommandListGroupPanel.Name = "CommandListGroupPanel"
        Me.CommandListGroupPanel.Size = New System.Drawing.Size(346, 136)
        '
        '
        '
        Me.CommandListGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.CommandListGroupPanel.Style.BackColorGradientAngle = 90
        Me.CommandListGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.CommandListGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CommandListGroupPanel.Style.BorderBottomWidth = 1
        Me.CommandListGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.CommandListGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CommandListGroupPanel.Style.BorderLeftWidth = 1
        Me.CommandListGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CommandListGroupPanel.Style.BorderRightWidth = 1
        Me.CommandListGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CommandListGroupPanel.Style.BorderTopWidth = 1
        Me.CommandListGroupPanel.Style.CornerDiameter = 4
        Me.CommandListGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.CommandListGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.CommandListGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.CommandListGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.CommandListGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.CommandListGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CommandListGroupPanel.TabIndex = 8
        Me.CommandListGroupPanel.Text = "Commands list"
        '
        'CommandsDataGridView
        '
        Me.CommandsDataGridView.AllowUserToAddRows = False
        Me.CommandsDataGridView.AllowUserToDeleteRows = False
        Me.CommandsDataGridView.AllowUserToResizeRows = False
        Me.CommandsDataGridView.AutoGenerateColumns = False
        Me.CommandsDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.CommandsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CommandsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnCommand, Me.ColumnParameters})
        Me.CommandsDataGridView.DataSource = Me.BindingSource
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CommandsDataGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.CommandsDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommandsDataGridView.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.CommandsDataGridView.HighlightSelectedColumnHeaders = False
        Me.CommandsDataGridView.Location = New System.Drawing.Point(0, 25)
        Me.CommandsDataGridView.MultiSelect = False
        Me.CommandsDataGridView.Name = "CommandsDataGridView"
        Me.CommandsDataGridView.ReadOnly = True
        Me.CommandsDataGridView.RowHeadersVisible = False
        Me.CommandsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CommandsDataGridView.Size = New System.Drawing.Size(340, 87)
        Me.CommandsDataGridView.TabIndex = 5
        '
        'ColumnCommand
        '
        Me.ColumnCommand.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnCommand.DataPropertyName = "Command"
        Me.ColumnCommand.HeaderText = "Command"
        Me.ColumnCommand.Name = "ColumnCommand"
        Me.ColumnCommand.ReadOnly = True
        '
        'ColumnParameters
        '
        Me.ColumnParameters.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnParameters.DataPropertyName = "Parameters"
        Me.ColumnParameters.HeaderText = "Parameters"
        Me.ColumnParameters.Name = "ColumnParameters"
        Me.ColumnParameters.ReadOnly = True
        '
        'Bar1
        '
        Me.Bar1.AccessibleDescription = "DotNetBar Bar (Bar1)"
        Me.Bar1.AccessibleName = "DotNetBar Bar"
        Me.Bar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Bar1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.Bar1.IsMaximized = False
        Me.Bar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.AddButtonItem, Me.EditButtonItem, Me.DeleteButtonItem})
        Me.Bar1.Location = New System.Drawing.Point(0, 0)
        Me.Bar1.Name = "Bar1"
        Me.Bar1.Size = New System.Drawing.Size(340, 25)
        Me.Bar1.Stretch = True
        Me.Bar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Bar1.TabIndex = 0
        Me.Bar1.TabStop = False
        Me.Bar1.Text = "Bar1"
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
        Me.EditButtonItem.Enabled = False
        Me.EditButtonItem.Image = My.Resources.Resources.Properties_16x16
        Me.EditButtonItem.Name = "EditButtonItem"
        Me.EditButtonItem.Text = "Edit"
        '
        'DeleteButtonItem
        '
        Me.DeleteButtonItem.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.DeleteButtonItem.Enabled = False
        Me.DeleteButtonItem.Image = My.Resources.Resources.Delete_16x16
        Me.DeleteButtonItem.Name = "DeleteButtonItem"
        Me.DeleteButtonItem.Text = "Delete"
        '
        'ExternalProgram
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(364, 554)
        Me.Controls.Add(Me.CommandListGroupPanel)
        Me.Controls.Add(Me.UserOptionsGroupPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ExternalProgram"
        Me.Text = "ExternalProgramActivity"
        Me.Controls.SetChildIndex(Me.UserOptionsGroupPanel, 0)
        Me.Controls.SetChildIndex(Me.CommandListGroupPanel, 0)
        Me.UserOptionsGroupPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.CommandListGroupPanel.ResumeLayout(False)
        CType(Me.CommandsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CommandsDataGridView As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents BindingSource As System.Windows.Forms.BindingSource

    Friend WithEvents ColumnCommand As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnParameters As System.Windows.Forms.DataGridViewTextBoxColumn

    Private WithEvents ActivityLogGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel

    Private WithEvents OkButtonX As DevComponents.DotNetBar.ButtonX

    Private WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX

    Private WithEvents CurrentCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX

    Private WithEvents SpecialCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX

    Private WithEvents UserOptionsGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel

    Private WithEvents UserNameTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX

    Private WithEvents PasswordTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX

    Private WithEvents CommandListGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel

    Private WithEvents Bar1 As DevComponents.DotNetBar.Bar

    Private WithEvents AddButtonItem As DevComponents.DotNetBar.ButtonItem

    Private WithEvents EditButtonItem As DevComponents.DotNetBar.ButtonItem

    Private WithEvents DeleteButtonItem As DevComponents.DotNetBar.ButtonItem

    Private WithEvents UserNameLabelX As DevComponents.DotNetBar.LabelX

    Private WithEvents PasswordLabelX As DevComponents.DotNetBar.LabelX

End Class
End Namespace
