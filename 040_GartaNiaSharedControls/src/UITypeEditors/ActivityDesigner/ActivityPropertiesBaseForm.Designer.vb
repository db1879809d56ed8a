Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityPropertiesBaseForm
    Inherits FormWithValidation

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
        Me.SystemPropertiesTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.NameLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ActivityNameTextBoxX = New GartaNia.SharedControls.UserInterface.Controls.EnglishLetterOnlyTextBoxX()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DescriptionLabelX = New DevComponents.DotNetBar.LabelX()
        Me.ActivityDescriptionTextBoxX = New GartaNia.Client.Controls.TextBoxTrim()
        Me.EmptyLabelX = New DevComponents.DotNetBar.LabelX()
        Me.OkButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.SystemButtonsPanel = New System.Windows.Forms.Panel()
        Me.SystemPropertiesPanel = New System.Windows.Forms.Panel()
        Me.SystemPropertiesTableLayoutPanel.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SystemButtonsPanel.SuspendLayout()
        Me.SystemPropertiesPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SystemPropertiesTableLayoutPanel
        '
        Me.SystemPropertiesTableLayoutPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SystemPropertiesTableLayoutPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SystemPropertiesTableLayoutPanel.ColumnCount = 2
        Me.SystemPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.SystemPropertiesTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SystemPropertiesTableLayoutPanel.Controls.Add(Me.NameLabelX, 0, 0)
        Me.SystemPropertiesTableLayoutPanel.Controls.Add(Me.ActivityNameTextBoxX, 1, 0)
        Me.SystemPropertiesTableLayoutPanel.Controls.Add(Me.DescriptionLabelX, 0, 1)
        Me.SystemPropertiesTableLayoutPanel.Controls.Add(Me.ActivityDescriptionTextBoxX, 1, 1)
        Me.SystemPropertiesTableLayoutPanel.Location = New System.Drawing.Point(9, 9)
        Me.SystemPropertiesTableLayoutPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.SystemPropertiesTableLayoutPanel.Name = "SystemPropertiesTableLayoutPanel"
        Me.SystemPropertiesTableLayoutPanel.RowCount = 2
        Me.SystemPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SystemPropertiesTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.SystemPropertiesTableLayoutPanel.Size = New System.Drawing.Size(444, 60)
        Me.SystemPropertiesTableLayoutPanel.TabIndex = 0
        '
        'NameLabelX
        '
        Me.NameLabelX.AutoSize = True
        '
        '
        '
        Me.NameLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameLabelX.Location = New System.Drawing.Point(3, 3)
        Me.NameLabelX.Name = "NameLabelX"
        Me.NameLabelX.Size = New System.Drawing.Size(34, 18)
        Me.NameLabelX.TabIndex = 0
        Me.NameLabelX.Text = "Name"
        '
        'ActivityNameTextBoxX
        '
        '
        '
        '
        Me.ActivityNameTextBoxX.Border.Class = "TextBoxBorder"
        Me.ActivityNameTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityNameTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityNameTextBoxX.ErrorProvider = Me.ErrorProvider
        Me.ActivityNameTextBoxX.ErrorProviderControl = Me.ActivityNameTextBoxX
        Me.ActivityNameTextBoxX.Expression = ""
        Me.ActivityNameTextBoxX.ExpressionSample = ""
        Me.ActivityNameTextBoxX.IsMandatory = True
        Me.ActivityNameTextBoxX.Location = New System.Drawing.Point(123, 3)
        Me.ActivityNameTextBoxX.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.ActivityNameTextBoxX.Name = "ActivityNameTextBoxX"
        Me.ActivityNameTextBoxX.Size = New System.Drawing.Size(301, 23)
        Me.ActivityNameTextBoxX.TabIndex = 1
        Me.ActivityNameTextBoxX.UserFriendlyName = Nothing
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'DescriptionLabelX
        '
        Me.DescriptionLabelX.AutoSize = True
        '
        '
        '
        Me.DescriptionLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DescriptionLabelX.Location = New System.Drawing.Point(3, 32)
        Me.DescriptionLabelX.Name = "DescriptionLabelX"
        Me.DescriptionLabelX.Size = New System.Drawing.Size(63, 18)
        Me.DescriptionLabelX.TabIndex = 2
        Me.DescriptionLabelX.Text = "Description"
        '
        'ActivityDescriptionTextBoxX
        '
        '
        '
        '
        Me.ActivityDescriptionTextBoxX.Border.Class = "TextBoxBorder"
        Me.ActivityDescriptionTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ActivityDescriptionTextBoxX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActivityDescriptionTextBoxX.ErrorProviderControl = Me.ActivityDescriptionTextBoxX
        Me.ActivityDescriptionTextBoxX.Location = New System.Drawing.Point(123, 32)
        Me.ActivityDescriptionTextBoxX.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.ActivityDescriptionTextBoxX.Name = "ActivityDescriptionTextBoxX"
        Me.ActivityDescriptionTextBoxX.Size = New System.Drawing.Size(301, 23)
        Me.ActivityDescriptionTextBoxX.TabIndex = 3
        Me.ActivityDescriptionTextBoxX.TrimTextAtLostFocus = True
        Me.ActivityDescriptionTextBoxX.UserFriendlyName = Nothing
        '
        'EmptyLabelX
        '
        Me.EmptyLabelX.AutoSize = True
        '
        '
        '
        Me.EmptyLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EmptyLabelX.Location = New System.Drawing.Point(3, 3)
        Me.EmptyLabelX.Name = "EmptyLabelX"
        Me.EmptyLabelX.Size = New System.Drawing.Size(0, 0)
        Me.EmptyLabelX.TabIndex = 0
        Me.EmptyLabelX.Text = "No Custom Properties"
        '
        'OkButtonX
        '
        Me.OkButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.OkButtonX.Location = New System.Drawing.Point(313, 13)
        Me.OkButtonX.Name = "OkButtonX"
        Me.OkButtonX.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlS)
        Me.OkButtonX.Size = New System.Drawing.Size(67, 23)
        Me.OkButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OkButtonX.TabIndex = 0
        Me.OkButtonX.Text = "OK"
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(386, 13)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(67, 23)
        Me.CancelButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelButtonX.TabIndex = 1
        Me.CancelButtonX.Text = "Cancel"
        '
        'SystemButtonsPanel
        '
        Me.SystemButtonsPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SystemButtonsPanel.Controls.Add(Me.OkButtonX)
        Me.SystemButtonsPanel.Controls.Add(Me.CancelButtonX)
        Me.SystemButtonsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SystemButtonsPanel.Location = New System.Drawing.Point(0, 70)
        Me.SystemButtonsPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.SystemButtonsPanel.Name = "SystemButtonsPanel"
        Me.SystemButtonsPanel.Size = New System.Drawing.Size(462, 48)
        Me.SystemButtonsPanel.TabIndex = 19
        '
        'SystemPropertiesPanel
        '
        Me.SystemPropertiesPanel.Controls.Add(Me.SystemPropertiesTableLayoutPanel)
        Me.SystemPropertiesPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SystemPropertiesPanel.Location = New System.Drawing.Point(0, 0)
        Me.SystemPropertiesPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.SystemPropertiesPanel.Name = "SystemPropertiesPanel"
        Me.SystemPropertiesPanel.Size = New System.Drawing.Size(462, 70)
        Me.SystemPropertiesPanel.TabIndex = 0
        '
        'ActivityPropertiesBaseForm
        '
        Me.AcceptButton = Me.OkButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(462, 118)
        Me.Controls.Add(Me.SystemPropertiesPanel)
        Me.Controls.Add(Me.SystemButtonsPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ActivityPropertiesBaseForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.SystemPropertiesTableLayoutPanel.ResumeLayout(False)
        Me.SystemPropertiesTableLayoutPanel.PerformLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SystemButtonsPanel.ResumeLayout(False)
        Me.SystemPropertiesPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SystemPropertiesTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NameLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ActivityNameTextBoxX As UserInterface.Controls.EnglishLetterOnlyTextBoxX
    Friend WithEvents DescriptionLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents ActivityDescriptionTextBoxX As Client.Controls.TextBoxTrim
    Friend WithEvents EmptyLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents OkButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SystemButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents SystemPropertiesPanel As System.Windows.Forms.Panel

End Class
End Namespace
