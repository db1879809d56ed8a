Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateArchiveCabinetForm
	Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.AtomicActivityPropertiesBaseForm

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
        Me.OUFolderNameTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.OUFolderNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.OUFolderDescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LocationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.OUFolderDescriptionTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.OUFolderLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OUFolderNameTextBox
        '
        '
        '
        '
        Me.OUFolderNameTextBox.Border.Class = "TextBoxBorder"
        Me.OUFolderNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OUFolderNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OUFolderNameTextBox.Location = New System.Drawing.Point(153, 3)
        Me.OUFolderNameTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.OUFolderNameTextBox.Name = "OUFolderNameTextBox"
        Me.OUFolderNameTextBox.Size = New System.Drawing.Size(263, 20)
        Me.OUFolderNameTextBox.TabIndex = 0
        '
        'OUFolderNameLabel
        '
        Me.OUFolderNameLabel.AutoSize = True
        '
        '
        '
        Me.OUFolderNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OUFolderNameLabel.Location = New System.Drawing.Point(3, 3)
        Me.OUFolderNameLabel.Name = "OUFolderNameLabel"
        Me.OUFolderNameLabel.Size = New System.Drawing.Size(115, 15)
        Me.OUFolderNameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OUFolderNameLabel.TabIndex = 4
        Me.OUFolderNameLabel.Text = "Archive Cabinet  Name"
        '
        'OUFolderDescriptionLabel
        '
        Me.OUFolderDescriptionLabel.AutoSize = True
        '
        '
        '
        Me.OUFolderDescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.OUFolderDescriptionLabel.Location = New System.Drawing.Point(3, 29)
        Me.OUFolderDescriptionLabel.Name = "OUFolderDescriptionLabel"
        Me.OUFolderDescriptionLabel.Size = New System.Drawing.Size(138, 15)
        Me.OUFolderDescriptionLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OUFolderDescriptionLabel.TabIndex = 4
        Me.OUFolderDescriptionLabel.Text = "Archive Cabinet Description"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OUFolderNameTextBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OUFolderNameLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OUFolderDescriptionLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LocationLabelX, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.OUFolderDescriptionTextEditor, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.OUFolderLocationSelector, 1, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 304)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'LocationLabelX
        '
        Me.LocationLabelX.AutoSize = True
        '
        '
        '
        Me.LocationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LocationLabelX.Location = New System.Drawing.Point(3, 109)
        Me.LocationLabelX.Name = "LocationLabelX"
        Me.LocationLabelX.Size = New System.Drawing.Size(44, 15)
        Me.LocationLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LocationLabelX.TabIndex = 9
        Me.LocationLabelX.Text = "Location"
        '
        'OUFolderDescriptionTextEditor
        '
        Me.OUFolderDescriptionTextEditor.AutoSize = True
        Me.OUFolderDescriptionTextEditor.BrowseButtonVisible = False
        Me.OUFolderDescriptionTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.OUFolderDescriptionTextEditor.DnoLinkAllowed = False
        Me.OUFolderDescriptionTextEditor.DnoLinkTaskAllowed = False
        Me.OUFolderDescriptionTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OUFolderDescriptionTextEditor.Location = New System.Drawing.Point(153, 29)
        Me.OUFolderDescriptionTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.OUFolderDescriptionTextEditor.Multiline = True
        Me.OUFolderDescriptionTextEditor.Name = "OUFolderDescriptionTextEditor"
        Me.OUFolderDescriptionTextEditor.RecordId = 0
        Me.OUFolderDescriptionTextEditor.Size = New System.Drawing.Size(263, 74)
        Me.OUFolderDescriptionTextEditor.TabIndex = 5
        Me.OUFolderDescriptionTextEditor.TaggedText = ""
        Me.OUFolderDescriptionTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'OUFolderLocationSelector
        '
        Me.OUFolderLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.OUFolderLocationSelector.Location = New System.Drawing.Point(153, 109)
        Me.OUFolderLocationSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.OUFolderLocationSelector.Name = "OUFolderLocationSelector"
        Me.OUFolderLocationSelector.ObjectToLocate = GartaNia.Fundamentals.Enums.TableId.OUFolder
        Me.OUFolderLocationSelector.Size = New System.Drawing.Size(263, 28)
        Me.OUFolderLocationSelector.TabIndex = 8
        '
        'CreateArchiveCabinetForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CreateArchiveCabinetForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents OUFolderNameTextBox As DevComponents.DotNetBar.Controls.TextBoxX
	Friend WithEvents OUFolderNameLabel As DevComponents.DotNetBar.LabelX
	Friend WithEvents OUFolderDescriptionLabel As DevComponents.DotNetBar.LabelX
	Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents OUFolderDescriptionTextEditor As UserInterface.TaggedTextEditor
	Friend WithEvents LocationLabelX As DevComponents.DotNetBar.LabelX
	Friend WithEvents OUFolderLocationSelector As WorkflowItemLocationSelector
End Class
End Namespace
