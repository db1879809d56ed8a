Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateDepartmentForm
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
        Me.DepartmentNameTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.DepartmentNameLabel = New DevComponents.DotNetBar.LabelX()
        Me.DepartmentDescriptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DepartmentLocationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.DepartmentDescriptionTextEditor = New GartaNia.SharedControls.UserInterface.TaggedTextEditor()
        Me.DepartmentLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DepartmentNameTextBox
        '
        '
        '
        '
        Me.DepartmentNameTextBox.Border.Class = "TextBoxBorder"
        Me.DepartmentNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DepartmentNameTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DepartmentNameTextBox.Location = New System.Drawing.Point(153, 3)
        Me.DepartmentNameTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DepartmentNameTextBox.Name = "DepartmentNameTextBox"
        Me.DepartmentNameTextBox.Size = New System.Drawing.Size(263, 23)
        Me.DepartmentNameTextBox.TabIndex = 0
        '
        'DepartmentNameLabel
        '
        Me.DepartmentNameLabel.AutoSize = True
        '
        '
        '
        Me.DepartmentNameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DepartmentNameLabel.Location = New System.Drawing.Point(3, 3)
        Me.DepartmentNameLabel.Name = "DepartmentNameLabel"
        Me.DepartmentNameLabel.Size = New System.Drawing.Size(104, 18)
        Me.DepartmentNameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.DepartmentNameLabel.TabIndex = 4
        Me.DepartmentNameLabel.Text = "Department  Name"
        '
        'DepartmentDescriptionLabel
        '
        Me.DepartmentDescriptionLabel.AutoSize = True
        '
        '
        '
        Me.DepartmentDescriptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DepartmentDescriptionLabel.Location = New System.Drawing.Point(3, 29)
        Me.DepartmentDescriptionLabel.Name = "DepartmentDescriptionLabel"
        Me.DepartmentDescriptionLabel.Size = New System.Drawing.Size(130, 18)
        Me.DepartmentDescriptionLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.DepartmentDescriptionLabel.TabIndex = 4
        Me.DepartmentDescriptionLabel.Text = "Department Description"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentNameTextBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentNameLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentDescriptionLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentLocationLabelX, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentDescriptionTextEditor, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DepartmentLocationSelector, 1, 2)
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
        'DepartmentLocationLabelX
        '
        Me.DepartmentLocationLabelX.AutoSize = True
        '
        '
        '
        Me.DepartmentLocationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DepartmentLocationLabelX.Location = New System.Drawing.Point(3, 109)
        Me.DepartmentLocationLabelX.Name = "DepartmentLocationLabelX"
        Me.DepartmentLocationLabelX.Size = New System.Drawing.Size(48, 18)
        Me.DepartmentLocationLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.DepartmentLocationLabelX.TabIndex = 9
        Me.DepartmentLocationLabelX.Text = "Location"
        '
        'DepartmentDescriptionTextEditor
        '
        Me.DepartmentDescriptionTextEditor.AutoSize = True
        Me.DepartmentDescriptionTextEditor.BrowseButtonVisible = False
        Me.DepartmentDescriptionTextEditor.CursorPosition = New System.Drawing.Point(0, 0)
        Me.DepartmentDescriptionTextEditor.DnoLinkAllowed = False
        Me.DepartmentDescriptionTextEditor.DnoLinkTaskAllowed = False
        Me.DepartmentDescriptionTextEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DepartmentDescriptionTextEditor.Location = New System.Drawing.Point(153, 29)
        Me.DepartmentDescriptionTextEditor.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DepartmentDescriptionTextEditor.Multiline = True
        Me.DepartmentDescriptionTextEditor.Name = "DepartmentDescriptionTextEditor"
        Me.DepartmentDescriptionTextEditor.RecordId = 0
        Me.DepartmentDescriptionTextEditor.Size = New System.Drawing.Size(263, 74)
        Me.DepartmentDescriptionTextEditor.TabIndex = 5
        Me.DepartmentDescriptionTextEditor.TaggedText = ""
        Me.DepartmentDescriptionTextEditor.WindowsCursorPosition = New System.Drawing.Point(0, 0)
        '
        'DepartmentLocationSelector
        '
        Me.DepartmentLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.DepartmentLocationSelector.Location = New System.Drawing.Point(153, 109)
        Me.DepartmentLocationSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DepartmentLocationSelector.Name = "DepartmentLocationSelector"
        Me.DepartmentLocationSelector.ObjectToLocate = GartaNia.Fundamentals.Enums.TableId.DnoDepartments
        Me.DepartmentLocationSelector.Size = New System.Drawing.Size(263, 28)
        Me.DepartmentLocationSelector.TabIndex = 8
        '
        'CreateDepartmentForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CreateDepartmentForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DepartmentNameTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents DepartmentNameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DepartmentDescriptionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DepartmentDescriptionTextEditor As GartaNia.SharedControls.UserInterface.TaggedTextEditor
    Friend WithEvents DepartmentLocationLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents DepartmentLocationSelector As GartaNia.SharedControls.WorkflowItemLocationSelector
End Class
End Namespace
