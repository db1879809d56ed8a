Imports GartaNia.SharedControls.UITypeEditors
Imports GartaNia.Fundamentals.Model
Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveBaseForm
    Inherits ActivityDesigner.AtomicActivityPropertiesBaseForm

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RelativeCheckBoxX = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.AbsolutePathTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.AbsolutePathButtonX = New DevComponents.DotNetBar.ButtonX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SelectLocationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.RelativePath = New GartaNia.SharedControls.RelativePath()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RelativeCheckBoxX
        '
        Me.RelativeCheckBoxX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.RelativeCheckBoxX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RelativeCheckBoxX.FocusCuesEnabled = False
        Me.RelativeCheckBoxX.Location = New System.Drawing.Point(152, 29)
        Me.RelativeCheckBoxX.Name = "RelativeCheckBoxX"
        Me.RelativeCheckBoxX.Size = New System.Drawing.Size(21, 20)
        Me.RelativeCheckBoxX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RelativeCheckBoxX.TabIndex = 5
        '
        'AbsolutePathTextBoxX
        '
        Me.AbsolutePathTextBoxX.Border.Class = "TextBoxBorder"
        Me.AbsolutePathTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AbsolutePathTextBoxX.Location = New System.Drawing.Point(152, 3)
        Me.AbsolutePathTextBoxX.Name = "AbsolutePathTextBoxX"
        Me.AbsolutePathTextBoxX.ReadOnly = True
        Me.AbsolutePathTextBoxX.Size = New System.Drawing.Size(229, 20)
        Me.AbsolutePathTextBoxX.TabIndex = 7
        '
        'AbsolutePathButtonX
        '
        Me.AbsolutePathButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.AbsolutePathButtonX.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.AbsolutePathButtonX.Location = New System.Drawing.Point(387, 3)
        Me.AbsolutePathButtonX.Name = "AbsolutePathButtonX"
        Me.AbsolutePathButtonX.Size = New System.Drawing.Size(23, 20)
        Me.AbsolutePathButtonX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.AbsolutePathButtonX.TabIndex = 8
        Me.AbsolutePathButtonX.Text = "..."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.75969!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 61.24031!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 51.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.SelectLocationLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AbsolutePathTextBoxX, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.AbsolutePathButtonX, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelX1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.RelativeCheckBoxX, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 92)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 53)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'SelectLocationLabelX
        '
        Me.SelectLocationLabelX.AutoSize = True
        Me.SelectLocationLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SelectLocationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SelectLocationLabelX.Location = New System.Drawing.Point(3, 3)
        Me.SelectLocationLabelX.Name = "SelectLocationLabelX"
        Me.SelectLocationLabelX.Size = New System.Drawing.Size(125, 15)
        Me.SelectLocationLabelX.TabIndex = 9
        Me.SelectLocationLabelX.Text = "Select document location"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(3, 29)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(90, 15)
        Me.LabelX1.TabIndex = 10
        Me.LabelX1.Text = "Use Relative Path"
        '
        'RelativePath
        '
        Me.RelativePath.BackColor = System.Drawing.Color.Transparent
        Me.RelativePath.Enabled = False
        Me.RelativePath.Location = New System.Drawing.Point(9, 151)
        Me.RelativePath.Name = "RelativePath"
        Me.RelativePath.Size = New System.Drawing.Size(436, 296)
        Me.RelativePath.TabIndex = 20
        '
        'MoveBaseForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.ClientSize = New System.Drawing.Size(454, 626)
        Me.Controls.Add(Me.RelativePath)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "MoveBaseForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.RelativePath, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AbsolutePathButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents AbsolutePathTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SelectLocationLabelX As DevComponents.DotNetBar.LabelX
    Private components As System.ComponentModel.IContainer
    Friend WithEvents RelativeCheckBoxX As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents RelativePath As SharedControls.RelativePath
End Class
End Namespace
