<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodePickerBase
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.SelectButton = New DevComponents.DotNetBar.ButtonX()
        Me.NodePathTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.CaptionLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.SelectButton, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NodePathTextBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CaptionLabel, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(393, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'SelectButton
        '
        Me.SelectButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SelectButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.SelectButton.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.SelectButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SelectButton.Location = New System.Drawing.Point(358, 3)
        Me.SelectButton.MinimumSize = New System.Drawing.Size(32, 0)
        Me.SelectButton.Name = "SelectButton"
        Me.SelectButton.Size = New System.Drawing.Size(32, 23)
        Me.SelectButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SelectButton.TabIndex = 0
        Me.SelectButton.Text = "..."
        '
        'NodePathTextBox
        '
        Me.NodePathTextBox.Border.Class = "TextBoxBorder"
        Me.NodePathTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NodePathTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NodePathTextBox.Location = New System.Drawing.Point(52, 3)
        Me.NodePathTextBox.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.NodePathTextBox.Name = "NodePathTextBox"
        Me.NodePathTextBox.ReadOnly = True
        Me.NodePathTextBox.Size = New System.Drawing.Size(300, 20)
        Me.NodePathTextBox.TabIndex = 1
        '
        'CaptionLabel
        '
        Me.CaptionLabel.AutoSize = True
        '
        '
        '
        Me.CaptionLabel.BackgroundStyle.Class = ""
        Me.CaptionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CaptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CaptionLabel.Location = New System.Drawing.Point(3, 3)
        Me.CaptionLabel.Name = "CaptionLabel"
        Me.CaptionLabel.Size = New System.Drawing.Size(43, 15)
        Me.CaptionLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CaptionLabel.TabIndex = 2
        Me.CaptionLabel.Text = "LabelX1"
        '
        'NodePickerBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "NodePickerBase"
        Me.Size = New System.Drawing.Size(393, 29)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents SelectButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents NodePathTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CaptionLabel As DevComponents.DotNetBar.LabelX
End Class
