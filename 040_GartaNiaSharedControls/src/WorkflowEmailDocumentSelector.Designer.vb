<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowEmailDocumentSelector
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
        Me.DocumentNodePicker = New GartaNia.SharedControls.DocumentNodePicker()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SendTypeGroupPanel = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.ActiveVersionCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.LatestVersionCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New DevComponents.DotNetBar.ButtonX()
        Me.AddButton = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SendTypeGroupPanel.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DocumentNodePicker
        '
        Me.DocumentNodePicker.Caption = "@General_DocumentPath"
        Me.DocumentNodePicker.CaptionVisible = True
        Me.DocumentNodePicker.Location = New System.Drawing.Point(3, 3)
        Me.DocumentNodePicker.Name = "DocumentNodePicker"
        Me.DocumentNodePicker.SelectButtonCaption = "..."
        Me.DocumentNodePicker.SelectedNode = Nothing
        Me.DocumentNodePicker.Size = New System.Drawing.Size(393, 29)
        Me.DocumentNodePicker.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.SendTypeGroupPanel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentNodePicker, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(401, 119)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'SendTypeGroupPanel
        '
        Me.SendTypeGroupPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.SendTypeGroupPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SendTypeGroupPanel.Controls.Add(Me.ActiveVersionCheckBox)
        Me.SendTypeGroupPanel.Controls.Add(Me.LatestVersionCheckBox)
        Me.SendTypeGroupPanel.DisabledBackColor = System.Drawing.Color.Empty
        Me.SendTypeGroupPanel.Location = New System.Drawing.Point(3, 38)
        Me.SendTypeGroupPanel.Name = "SendTypeGroupPanel"
        Me.SendTypeGroupPanel.Size = New System.Drawing.Size(393, 78)
        '
        '
        '
        Me.SendTypeGroupPanel.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.SendTypeGroupPanel.Style.BackColorGradientAngle = 90
        Me.SendTypeGroupPanel.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.SendTypeGroupPanel.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.SendTypeGroupPanel.Style.BorderBottomWidth = 1
        Me.SendTypeGroupPanel.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.SendTypeGroupPanel.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.SendTypeGroupPanel.Style.BorderLeftWidth = 1
        Me.SendTypeGroupPanel.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.SendTypeGroupPanel.Style.BorderRightWidth = 1
        Me.SendTypeGroupPanel.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.SendTypeGroupPanel.Style.BorderTopWidth = 1
        Me.SendTypeGroupPanel.Style.CornerDiameter = 4
        Me.SendTypeGroupPanel.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.SendTypeGroupPanel.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.SendTypeGroupPanel.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.SendTypeGroupPanel.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.[Near]
        '
        '
        '
        Me.SendTypeGroupPanel.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.SendTypeGroupPanel.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SendTypeGroupPanel.TabIndex = 0
        Me.SendTypeGroupPanel.Text = "Type of the document version to send"
        '
        'ActiveVersionCheckBox
        '
        Me.ActiveVersionCheckBox.AutoSize = True
        '
        '
        '
        Me.ActiveVersionCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActiveVersionCheckBox.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.ActiveVersionCheckBox.Checked = True
        Me.ActiveVersionCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ActiveVersionCheckBox.CheckValue = "Y"
        Me.ActiveVersionCheckBox.Location = New System.Drawing.Point(6, 31)
        Me.ActiveVersionCheckBox.Name = "ActiveVersionCheckBox"
        Me.ActiveVersionCheckBox.Size = New System.Drawing.Size(96, 18)
        Me.ActiveVersionCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ActiveVersionCheckBox.TabIndex = 1
        Me.ActiveVersionCheckBox.Text = "Active version"
        '
        'LatestVersionCheckBox
        '
        Me.LatestVersionCheckBox.AutoSize = True
        '
        '
        '
        Me.LatestVersionCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LatestVersionCheckBox.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.LatestVersionCheckBox.Location = New System.Drawing.Point(6, 3)
        Me.LatestVersionCheckBox.Name = "LatestVersionCheckBox"
        Me.LatestVersionCheckBox.Size = New System.Drawing.Size(95, 18)
        Me.LatestVersionCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LatestVersionCheckBox.TabIndex = 0
        Me.LatestVersionCheckBox.Text = "Latest version"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.AddButton, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(234, 127)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(167, 29)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Cancel_Button.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.Cancel_Button.Location = New System.Drawing.Point(89, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Cancel_Button.TabIndex = 0
        Me.Cancel_Button.Text = "Cancel"
        '
        'AddButton
        '
        Me.AddButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AddButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AddButton.Location = New System.Drawing.Point(3, 3)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(80, 22)
        Me.AddButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.AddButton.TabIndex = 1
        Me.AddButton.Text = "Add"
        '
        'WorkflowEmailDocumentSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(401, 159)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WorkflowEmailDocumentSelector"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WorkflowEmailDocumentSelector"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SendTypeGroupPanel.ResumeLayout(False)
        Me.SendTypeGroupPanel.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SendTypeGroupPanel As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents DocumentNodePicker As GartaNia.SharedControls.DocumentNodePicker
    Friend WithEvents ActiveVersionCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LatestVersionCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents AddButton As DevComponents.DotNetBar.ButtonX
End Class
