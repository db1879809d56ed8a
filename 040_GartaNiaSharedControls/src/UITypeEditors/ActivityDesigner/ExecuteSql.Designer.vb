Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExecuteSql
    Inherits ActivityPropertiesBaseForm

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
        Me.ConnectionStringLabelX = New DevComponents.DotNetBar.LabelX()
        Me.QueryLabelX = New DevComponents.DotNetBar.LabelX()
        Me.EmailNotificationTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SqlEditControl = New GartaNia.SharedControls.SqlEditControl()
        Me.ConnectionGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.AddConnectionButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.EditConnectionButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.NewConnectionCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.OldConnectionCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx()
        Me.DatabaseLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ServerLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ConnectionTypeLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ConnectionsComboBoxEx = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ConnectionStringConnectionEditor = New GartaNia.SharedControls.UserInterface.Controls.ConnectionEditor()
        Me.EmailNotificationTableLayoutPanel.SuspendLayout()
        Me.ConnectionGroupPanel.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ConnectionStringLabelX
        '
        Me.ConnectionStringLabelX.AutoSize = True
        Me.ConnectionStringLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.ConnectionStringLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ConnectionStringLabelX.Location = New System.Drawing.Point(58, 177)
        Me.ConnectionStringLabelX.Name = "ConnectionStringLabelX"
        Me.ConnectionStringLabelX.Size = New System.Drawing.Size(97, 18)
        Me.ConnectionStringLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ConnectionStringLabelX.TabIndex = 1
        Me.ConnectionStringLabelX.Text = "Connection string"
        Me.ConnectionStringLabelX.Visible = False
        '
        'QueryLabelX
        '
        Me.QueryLabelX.AutoSize = True
        '
        '
        '
        Me.QueryLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.QueryLabelX.Location = New System.Drawing.Point(3, 278)
        Me.QueryLabelX.Name = "QueryLabelX"
        Me.QueryLabelX.Size = New System.Drawing.Size(35, 18)
        Me.QueryLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.QueryLabelX.TabIndex = 5
        Me.QueryLabelX.Text = "Query"
        '
        'EmailNotificationTableLayoutPanel
        '
        Me.EmailNotificationTableLayoutPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EmailNotificationTableLayoutPanel.ColumnCount = 2
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.EmailNotificationTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.SqlEditControl, 0, 4)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.QueryLabelX, 0, 3)
        Me.EmailNotificationTableLayoutPanel.Controls.Add(Me.ConnectionGroupPanel, 0, 0)
        Me.EmailNotificationTableLayoutPanel.Location = New System.Drawing.Point(9, 73)
        Me.EmailNotificationTableLayoutPanel.Name = "EmailNotificationTableLayoutPanel"
        Me.EmailNotificationTableLayoutPanel.RowCount = 5
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 240.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 5.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.EmailNotificationTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.EmailNotificationTableLayoutPanel.Size = New System.Drawing.Size(726, 564)
        Me.EmailNotificationTableLayoutPanel.TabIndex = 1
        '
        'SqlEditControl
        '
        Me.SqlEditControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.SqlEditControl, 2)
        Me.SqlEditControl.CursorPosition = New System.Drawing.Point(0, 0)
        Me.SqlEditControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SqlEditControl.Location = New System.Drawing.Point(3, 298)
        Me.SqlEditControl.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.SqlEditControl.Name = "SqlEditControl"
        Me.SqlEditControl.RecordId = 0
        Me.SqlEditControl.Size = New System.Drawing.Size(703, 263)
        Me.SqlEditControl.SqlQueryText = ""
        Me.SqlEditControl.TabIndex = 17
        Me.SqlEditControl.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'ConnectionGroupPanel
        '
        Me.ConnectionGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ConnectionGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.EmailNotificationTableLayoutPanel.SetColumnSpan(Me.ConnectionGroupPanel, 2)
        Me.ConnectionGroupPanel.Controls.Add(Me.AddConnectionButtonX)
        Me.ConnectionGroupPanel.Controls.Add(Me.EditConnectionButtonX)
        Me.ConnectionGroupPanel.Controls.Add(Me.NewConnectionCheckBoxX)
        Me.ConnectionGroupPanel.Controls.Add(Me.OldConnectionCheckBoxX)
        Me.ConnectionGroupPanel.Controls.Add(Me.PanelEx1)
        Me.ConnectionGroupPanel.Controls.Add(Me.ConnectionsComboBoxEx)
        Me.ConnectionGroupPanel.Controls.Add(Me.ConnectionStringConnectionEditor)
        Me.ConnectionGroupPanel.Controls.Add(Me.ConnectionStringLabelX)
        Me.ConnectionGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.ConnectionGroupPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ConnectionGroupPanel.Location = New System.Drawing.Point(3, 3)
        Me.ConnectionGroupPanel.Name = "ConnectionGroupPanel"
        Me.EmailNotificationTableLayoutPanel.SetRowSpan(Me.ConnectionGroupPanel, 2)
        Me.ConnectionGroupPanel.Size = New System.Drawing.Size(720, 264)
        '
        '
        '
        Me.ConnectionGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ConnectionGroupPanel.Style.BackColorGradientAngle = 90
        Me.ConnectionGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ConnectionGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ConnectionGroupPanel.Style.BorderBottomWidth = 1
        Me.ConnectionGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ConnectionGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ConnectionGroupPanel.Style.BorderLeftWidth = 1
        Me.ConnectionGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ConnectionGroupPanel.Style.BorderRightWidth = 1
        Me.ConnectionGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ConnectionGroupPanel.Style.BorderTopWidth = 1
        Me.ConnectionGroupPanel.Style.CornerDiameter = 4
        Me.ConnectionGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.ConnectionGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.ConnectionGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ConnectionGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.ConnectionGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.ConnectionGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ConnectionGroupPanel.TabIndex = 18
        Me.ConnectionGroupPanel.Text = "!Connection"
        '
        'AddConnectionButtonX
        '
        Me.AddConnectionButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AddConnectionButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AddConnectionButtonX.Location = New System.Drawing.Point(610, 43)
        Me.AddConnectionButtonX.Name = "AddConnectionButtonX"
        Me.AddConnectionButtonX.Size = New System.Drawing.Size(56, 23)
        Me.AddConnectionButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AddConnectionButtonX.TabIndex = 28
        Me.AddConnectionButtonX.Text = "!Add"
        '
        'EditConnectionButtonX
        '
        Me.EditConnectionButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.EditConnectionButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.EditConnectionButtonX.Location = New System.Drawing.Point(546, 43)
        Me.EditConnectionButtonX.Name = "EditConnectionButtonX"
        Me.EditConnectionButtonX.Size = New System.Drawing.Size(56, 23)
        Me.EditConnectionButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.EditConnectionButtonX.TabIndex = 27
        Me.EditConnectionButtonX.Text = "!Edit"
        '
        'NewConnectionCheckBoxX
        '
        Me.NewConnectionCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.NewConnectionCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NewConnectionCheckBoxX.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.NewConnectionCheckBoxX.Location = New System.Drawing.Point(22, 43)
        Me.NewConnectionCheckBoxX.Name = "NewConnectionCheckBoxX"
        Me.NewConnectionCheckBoxX.Size = New System.Drawing.Size(148, 23)
        Me.NewConnectionCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NewConnectionCheckBoxX.TabIndex = 23
        Me.NewConnectionCheckBoxX.Text = "! Predefined connection"
        '
        'OldConnectionCheckBoxX
        '
        Me.OldConnectionCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.OldConnectionCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OldConnectionCheckBoxX.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.OldConnectionCheckBoxX.Location = New System.Drawing.Point(22, 3)
        Me.OldConnectionCheckBoxX.Name = "OldConnectionCheckBoxX"
        Me.OldConnectionCheckBoxX.Size = New System.Drawing.Size(166, 23)
        Me.OldConnectionCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OldConnectionCheckBoxX.TabIndex = 22
        Me.OldConnectionCheckBoxX.Text = "!Connection string"
        '
        'PanelEx1
        '
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.PanelEx1.Controls.Add(Me.DatabaseLabelX)
        Me.PanelEx1.Controls.Add(Me.ServerLabelX)
        Me.PanelEx1.Controls.Add(Me.ConnectionTypeLabelX)
        Me.PanelEx1.DisabledBackColor = System.Drawing.Color.Empty
        Me.PanelEx1.Location = New System.Drawing.Point(224, 86)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(314, 124)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 18
        '
        'DatabaseLabelX
        '
        '
        '
        '
        Me.DatabaseLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DatabaseLabelX.Location = New System.Drawing.Point(12, 81)
        Me.DatabaseLabelX.Name = "DatabaseLabelX"
        Me.DatabaseLabelX.Size = New System.Drawing.Size(290, 23)
        Me.DatabaseLabelX.TabIndex = 2
        Me.DatabaseLabelX.Text = "!Database:"
        '
        'ServerLabelX
        '
        '
        '
        '
        Me.ServerLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ServerLabelX.Location = New System.Drawing.Point(12, 46)
        Me.ServerLabelX.Name = "ServerLabelX"
        Me.ServerLabelX.Size = New System.Drawing.Size(287, 23)
        Me.ServerLabelX.TabIndex = 1
        Me.ServerLabelX.Text = "!Server:"
        '
        'ConnectionTypeLabelX
        '
        '
        '
        '
        Me.ConnectionTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ConnectionTypeLabelX.Location = New System.Drawing.Point(12, 11)
        Me.ConnectionTypeLabelX.Name = "ConnectionTypeLabelX"
        Me.ConnectionTypeLabelX.Size = New System.Drawing.Size(287, 23)
        Me.ConnectionTypeLabelX.TabIndex = 0
        Me.ConnectionTypeLabelX.Text = "!Connection type:"
        '
        'ConnectionsComboBoxEx
        '
        Me.ConnectionsComboBoxEx.DisplayMember = "Text"
        Me.ConnectionsComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ConnectionsComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ConnectionsComboBoxEx.FormattingEnabled = True
        Me.ConnectionsComboBoxEx.ItemHeight = 18
        Me.ConnectionsComboBoxEx.Location = New System.Drawing.Point(224, 43)
        Me.ConnectionsComboBoxEx.Name = "ConnectionsComboBoxEx"
        Me.ConnectionsComboBoxEx.Size = New System.Drawing.Size(314, 24)
        Me.ConnectionsComboBoxEx.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ConnectionsComboBoxEx.TabIndex = 17
        '
        'ConnectionStringConnectionEditor
        '
        Me.ConnectionStringConnectionEditor.AutoSize = True
        Me.ConnectionStringConnectionEditor.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ConnectionStringConnectionEditor.Connection = ""
        Me.ConnectionStringConnectionEditor.Location = New System.Drawing.Point(224, 3)
        Me.ConnectionStringConnectionEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.ConnectionStringConnectionEditor.Name = "ConnectionStringConnectionEditor"
        Me.ConnectionStringConnectionEditor.Size = New System.Drawing.Size(194, 23)
        Me.ConnectionStringConnectionEditor.TabIndex = 16
        '
        'ExecuteSql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 688)
        Me.Controls.Add(Me.EmailNotificationTableLayoutPanel)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.LableWidth = 150.0!
        Me.MaximizeBox = True
        Me.Name = "ExecuteSql"
        Me.Text = "EmailNotificationOptions"
        Me.Controls.SetChildIndex(Me.EmailNotificationTableLayoutPanel, 0)
        Me.EmailNotificationTableLayoutPanel.ResumeLayout(False)
        Me.EmailNotificationTableLayoutPanel.PerformLayout()
        Me.ConnectionGroupPanel.ResumeLayout(False)
        Me.ConnectionGroupPanel.PerformLayout()
        Me.PanelEx1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ConnectionStringLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents QueryLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents EmailNotificationTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ConnectionStringConnectionEditor As GartaNia.SharedControls.UserInterface.Controls.ConnectionEditor
    Friend WithEvents SqlEditControl As GartaNia.SharedControls.SqlEditControl
    Friend WithEvents ConnectionGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents ConnectionsComboBoxEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents ConnectionTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ServerLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DatabaseLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents NewConnectionCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents OldConnectionCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents AddConnectionButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents EditConnectionButtonX As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
