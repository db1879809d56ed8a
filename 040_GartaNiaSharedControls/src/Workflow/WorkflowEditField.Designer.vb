Namespace Workflow
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class WorkflowEditField
    Inherits FormWithValidation

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WorkflowEditField))
        Me.MainTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CreateButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.DescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.DescriptionTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.WFNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.WFBaseLabel = New DevComponents.DotNetBar.LabelX()
        Me.StartUpFormLabel = New DevComponents.DotNetBar.LabelX()
        Me.WFNameTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.WFBaseComboBox = New GartaNia.Client.UI.Controls.ComboBox()
        Me.StartUpFormTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.StartUpFormButton = New DevComponents.DotNetBar.ButtonX()
        Me.AllowManuallyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.AllowInEventManagerLabelX = New DevComponents.DotNetBar.LabelX()
        Me.AllowManuallyCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.AllowInEventManagerCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.PermissionsLabel = New DevComponents.DotNetBar.LabelX()
        Me.PermissionsButton = New DevComponents.DotNetBar.ButtonX()
        Me.NoticeLabel = New DevComponents.DotNetBar.LabelX()
        Me.NewWorkflowCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.NewWorkflowLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider()
        Me.MainTableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainTableLayoutPanel
        '
        Me.MainTableLayoutPanel.ColumnCount = 3
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 196.0!))
        Me.MainTableLayoutPanel.Controls.Add(Me.TableLayoutPanel2, 2, 8)
        Me.MainTableLayoutPanel.Controls.Add(Me.DescriptionLabel, 0, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.DescriptionTextBox, 1, 3)
        Me.MainTableLayoutPanel.Controls.Add(Me.WFNameLabel, 0, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.WFBaseLabel, 0, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.StartUpFormLabel, 0, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.WFNameTextBox, 1, 0)
        Me.MainTableLayoutPanel.Controls.Add(Me.WFBaseComboBox, 1, 1)
        Me.MainTableLayoutPanel.Controls.Add(Me.StartUpFormTextBox, 1, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.StartUpFormButton, 2, 2)
        Me.MainTableLayoutPanel.Controls.Add(Me.AllowManuallyLabelX, 0, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.AllowInEventManagerLabelX, 0, 5)
        Me.MainTableLayoutPanel.Controls.Add(Me.AllowManuallyCheckBoxX, 1, 4)
        Me.MainTableLayoutPanel.Controls.Add(Me.AllowInEventManagerCheckBoxX, 1, 5)
        Me.MainTableLayoutPanel.Controls.Add(Me.PermissionsLabel, 0, 6)
        Me.MainTableLayoutPanel.Controls.Add(Me.PermissionsButton, 1, 6)
        Me.MainTableLayoutPanel.Controls.Add(Me.NoticeLabel, 0, 7)
        Me.MainTableLayoutPanel.Controls.Add(Me.NewWorkflowCheckBoxX, 1, 8)
        Me.MainTableLayoutPanel.Controls.Add(Me.NewWorkflowLabelX, 0, 8)
        Me.MainTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainTableLayoutPanel.Name = "MainTableLayoutPanel"
        Me.MainTableLayoutPanel.RowCount = 9
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 84.0!))
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.MainTableLayoutPanel.Size = New System.Drawing.Size(615, 346)
        Me.MainTableLayoutPanel.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.AutoSize = True
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.CancelButtonX, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.CreateButtonX, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(422, 302)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(190, 41)
        Me.TableLayoutPanel2.TabIndex = 17
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.AutoSize = True
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CancelButtonX.Location = New System.Drawing.Point(81, 14)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(72, 24)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.CancelButtonX.TabIndex = 18
        Me.CancelButtonX.Text = "Cancel"
        '
        'CreateButtonX
        '
        Me.CreateButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CreateButtonX.AutoSize = True
        Me.CreateButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.CreateButtonX.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CreateButtonX.Location = New System.Drawing.Point(3, 14)
        Me.CreateButtonX.Name = "CreateButtonX"
        Me.CreateButtonX.Size = New System.Drawing.Size(72, 24)
        Me.CreateButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.CreateButtonX.TabIndex = 17
        Me.CreateButtonX.Text = "Create"
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.AutoSize = True
        '
        '
        '
        Me.DescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DescriptionLabel.Location = New System.Drawing.Point(3, 95)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(63, 18)
        Me.DescriptionLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.DescriptionLabel.TabIndex = 10
        Me.DescriptionLabel.Text = "Description"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Border.Class = "TextBoxBorder"
        Me.DescriptionTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DescriptionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionTextBox.Location = New System.Drawing.Point(155, 95)
        Me.DescriptionTextBox.MaxLength = 500
        Me.DescriptionTextBox.Multiline = True
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescriptionTextBox.Size = New System.Drawing.Size(261, 78)
        Me.DescriptionTextBox.TabIndex = 11
        '
        'WFNameLabel
        '
        Me.WFNameLabel.AutoSize = True
        '
        '
        '
        Me.WFNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WFNameLabel.Location = New System.Drawing.Point(3, 3)
        Me.WFNameLabel.Name = "WFNameLabel"
        Me.WFNameLabel.Size = New System.Drawing.Size(86, 18)
        Me.WFNameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.WFNameLabel.TabIndex = 0
        Me.WFNameLabel.Text = "Workflow name"
        '
        'WFBaseLabel
        '
        Me.WFBaseLabel.AutoSize = True
        '
        '
        '
        Me.WFBaseLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WFBaseLabel.Location = New System.Drawing.Point(3, 32)
        Me.WFBaseLabel.Name = "WFBaseLabel"
        Me.WFBaseLabel.Size = New System.Drawing.Size(78, 18)
        Me.WFBaseLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.WFBaseLabel.TabIndex = 2
        Me.WFBaseLabel.Text = "Wolrflow base"
        '
        'StartUpFormLabel
        '
        Me.StartUpFormLabel.AutoSize = True
        '
        '
        '
        Me.StartUpFormLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartUpFormLabel.Location = New System.Drawing.Point(3, 62)
        Me.StartUpFormLabel.Name = "StartUpFormLabel"
        Me.StartUpFormLabel.Size = New System.Drawing.Size(73, 18)
        Me.StartUpFormLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.StartUpFormLabel.TabIndex = 7
        Me.StartUpFormLabel.Text = "Start up form"
        '
        'WFNameTextBox
        '
        Me.WFNameTextBox.Border.Class = "TextBoxBorder"
        Me.WFNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WFNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WFNameTextBox.Location = New System.Drawing.Point(155, 3)
        Me.WFNameTextBox.MaxLength = 200
        Me.WFNameTextBox.Name = "WFNameTextBox"
        Me.WFNameTextBox.Size = New System.Drawing.Size(261, 23)
        Me.WFNameTextBox.TabIndex = 1
        '
        'WFBaseComboBox
        '
        Me.WFBaseComboBox.CanRaiseEventsOverride = False
        Me.WFBaseComboBox.DisplayMember = "Text"
        Me.WFBaseComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WFBaseComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.WFBaseComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.WFBaseComboBox.FormattingEnabled = True
        Me.WFBaseComboBox.Images = Nothing
        Me.WFBaseComboBox.IsMirrorField = False
        Me.WFBaseComboBox.ItemHeight = 18
        Me.WFBaseComboBox.Location = New System.Drawing.Point(155, 32)
        Me.WFBaseComboBox.Name = "WFBaseComboBox"
        Me.WFBaseComboBox.ParentComboBox = Nothing
        Me.WFBaseComboBox.ParentTabControlPanel = Nothing
        Me.WFBaseComboBox.ReadOnly = False
        Me.WFBaseComboBox.RestoreItemsOnSelectedIndexChanged = False
        Me.WFBaseComboBox.SelectedValueString = ""
        Me.WFBaseComboBox.Size = New System.Drawing.Size(261, 24)
        Me.WFBaseComboBox.SupportSearch = False
        Me.WFBaseComboBox.TabIndex = 3
        Me.WFBaseComboBox.TextForReadOnlyControlWithoutItems = ""
        '
        'StartUpFormTextBox
        '
        Me.StartUpFormTextBox.Border.Class = "TextBoxBorder"
        Me.StartUpFormTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.StartUpFormTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StartUpFormTextBox.Location = New System.Drawing.Point(155, 62)
        Me.StartUpFormTextBox.Name = "StartUpFormTextBox"
        Me.StartUpFormTextBox.ReadOnly = True
        Me.StartUpFormTextBox.Size = New System.Drawing.Size(261, 23)
        Me.StartUpFormTextBox.TabIndex = 8
        '
        'StartUpFormButton
        '
        Me.StartUpFormButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.StartUpFormButton.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.StartUpFormButton.Location = New System.Drawing.Point(422, 62)
        Me.StartUpFormButton.Name = "StartUpFormButton"
        Me.StartUpFormButton.Size = New System.Drawing.Size(87, 27)
        Me.StartUpFormButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.StartUpFormButton.TabIndex = 9
        Me.StartUpFormButton.Text = "Browse"
        '
        'AllowManuallyLabelX
        '
        Me.AllowManuallyLabelX.AutoSize = True
        '
        '
        '
        Me.AllowManuallyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AllowManuallyLabelX.Location = New System.Drawing.Point(3, 179)
        Me.AllowManuallyLabelX.Name = "AllowManuallyLabelX"
        Me.AllowManuallyLabelX.Size = New System.Drawing.Size(138, 18)
        Me.AllowManuallyLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AllowManuallyLabelX.TabIndex = 12
        Me.AllowManuallyLabelX.Text = "Available for manual start"
        '
        'AllowInEventManagerLabelX
        '
        Me.AllowInEventManagerLabelX.AutoSize = True
        '
        '
        '
        Me.AllowInEventManagerLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AllowInEventManagerLabelX.Location = New System.Drawing.Point(3, 212)
        Me.AllowInEventManagerLabelX.Name = "AllowInEventManagerLabelX"
        Me.AllowInEventManagerLabelX.Size = New System.Drawing.Size(146, 18)
        Me.AllowInEventManagerLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AllowInEventManagerLabelX.TabIndex = 14
        Me.AllowInEventManagerLabelX.Text = "Available in Event Manager"
        '
        'AllowManuallyCheckBoxX
        '
        '
        '
        '
        Me.AllowManuallyCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AllowManuallyCheckBoxX.Location = New System.Drawing.Point(155, 179)
        Me.AllowManuallyCheckBoxX.Name = "AllowManuallyCheckBoxX"
        Me.AllowManuallyCheckBoxX.Size = New System.Drawing.Size(22, 27)
        Me.AllowManuallyCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AllowManuallyCheckBoxX.TabIndex = 13
        '
        'AllowInEventManagerCheckBoxX
        '
        '
        '
        '
        Me.AllowInEventManagerCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AllowInEventManagerCheckBoxX.Location = New System.Drawing.Point(155, 212)
        Me.AllowInEventManagerCheckBoxX.Name = "AllowInEventManagerCheckBoxX"
        Me.AllowInEventManagerCheckBoxX.Size = New System.Drawing.Size(22, 27)
        Me.AllowInEventManagerCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.AllowInEventManagerCheckBoxX.TabIndex = 15
        '
        'PermissionsLabel
        '
        '
        '
        '
        Me.PermissionsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PermissionsLabel.Location = New System.Drawing.Point(3, 245)
        Me.PermissionsLabel.Name = "PermissionsLabel"
        Me.PermissionsLabel.Size = New System.Drawing.Size(87, 27)
        Me.PermissionsLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PermissionsLabel.TabIndex = 17
        Me.PermissionsLabel.Text = "Sharing"
        '
        'PermissionsButton
        '
        Me.PermissionsButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.PermissionsButton.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.PermissionsButton.Image = My.Resources.Resources.key_16x16
        Me.PermissionsButton.Location = New System.Drawing.Point(155, 245)
        Me.PermissionsButton.Name = "PermissionsButton"
        Me.PermissionsButton.Size = New System.Drawing.Size(30, 27)
        Me.PermissionsButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.PermissionsButton.TabIndex = 16
        '
        'NoticeLabel
        '
        Me.NoticeLabel.AutoSize = True
        '
        '
        '
        Me.NoticeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MainTableLayoutPanel.SetColumnSpan(Me.NoticeLabel, 3)
        Me.NoticeLabel.Location = New System.Drawing.Point(3, 278)
        Me.NoticeLabel.Name = "NoticeLabel"
        Me.NoticeLabel.Size = New System.Drawing.Size(40, 18)
        Me.NoticeLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.NoticeLabel.TabIndex = 19
        Me.NoticeLabel.Text = "Notice:"
        '
        'NewWorkflowCheckBoxX
        '
        Me.NewWorkflowCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.NewWorkflowCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NewWorkflowCheckBoxX.Location = New System.Drawing.Point(155, 302)
        Me.NewWorkflowCheckBoxX.Name = "NewWorkflowCheckBoxX"
        Me.NewWorkflowCheckBoxX.Size = New System.Drawing.Size(30, 23)
        Me.NewWorkflowCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.NewWorkflowCheckBoxX.TabIndex = 20
        '
        'NewWorkflowLabelX
        '
        '
        '
        '
        Me.NewWorkflowLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NewWorkflowLabelX.Location = New System.Drawing.Point(3, 302)
        Me.NewWorkflowLabelX.Name = "NewWorkflowLabelX"
        Me.NewWorkflowLabelX.Size = New System.Drawing.Size(138, 23)
        Me.NewWorkflowLabelX.TabIndex = 21
        Me.NewWorkflowLabelX.Text = "!New Workflow"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        Me.ErrorProvider.Icon = CType(resources.GetObject("ErrorProvider.Icon"), System.Drawing.Icon)
        '
        'WorkflowEditField
        '
        Me.AcceptButton = Me.CreateButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(615, 346)
        Me.Controls.Add(Me.MainTableLayoutPanel)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WorkflowEditField"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "WorkflowEditField"
        Me.MainTableLayoutPanel.ResumeLayout(False)
        Me.MainTableLayoutPanel.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents WFNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents WFBaseLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents WFNameTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents WFBaseComboBox As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DescriptionTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents DescriptionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CreateButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents AllowManuallyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents AllowInEventManagerLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents AllowManuallyCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents AllowInEventManagerCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents PermissionsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents PermissionsButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NoticeLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents StartUpFormLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents StartUpFormTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents StartUpFormButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NewWorkflowCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents NewWorkflowLabelX As DevComponents.DotNetBar.LabelX
End Class
End Namespace
