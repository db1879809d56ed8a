Imports DevComponents.DotNetBar

Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomIfElse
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
        Me.WCGPanel = New DevComponents.DotNetBar.PanelEx
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.MaxLoopCountNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me.MaximumLoopCountLabel = New DevComponents.DotNetBar.LabelX
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.MaxLoopCountNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WCGPanel
        '
        Me.WCGPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WCGPanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.WCGPanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TableLayoutPanel1.SetColumnSpan(Me.WCGPanel, 2)
        Me.WCGPanel.Location = New System.Drawing.Point(10, 29)
        Me.WCGPanel.Name = "WCGPanel"
        Me.WCGPanel.Size = New System.Drawing.Size(724, 425)
        Me.WCGPanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.WCGPanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.WCGPanel.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.WCGPanel.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.WCGPanel.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.WCGPanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.WCGPanel.Style.GradientAngle = 90
        Me.WCGPanel.TabIndex = 1
        Me.WCGPanel.Text = "PanelEx1"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 122.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.MaxLoopCountNumericUpDown, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.MaximumLoopCountLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.WCGPanel, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 70)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(7, 0, 7, 0)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(744, 457)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'MaxLoopCountNumericUpDown
        '
        Me.MaxLoopCountNumericUpDown.Location = New System.Drawing.Point(132, 3)
        Me.MaxLoopCountNumericUpDown.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxLoopCountNumericUpDown.Name = "MaxLoopCountNumericUpDown"
        Me.MaxLoopCountNumericUpDown.Size = New System.Drawing.Size(68, 20)
        Me.MaxLoopCountNumericUpDown.TabIndex = 6
        Me.MaxLoopCountNumericUpDown.Visible = False
        '
        'MaximumLoopCountLabel
        '
        Me.MaximumLoopCountLabel.AutoSize = True
        Me.MaximumLoopCountLabel.BackgroundStyle.Class = ""
        Me.MaximumLoopCountLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MaximumLoopCountLabel.Location = New System.Drawing.Point(10, 3)
        Me.MaximumLoopCountLabel.Name = "MaximumLoopCountLabel"
        Me.MaximumLoopCountLabel.Size = New System.Drawing.Size(104, 15)
        Me.MaximumLoopCountLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MaximumLoopCountLabel.TabIndex = 5
        Me.MaximumLoopCountLabel.Text = "Maximum loop count"
        Me.MaximumLoopCountLabel.Visible = False
        '
        'CustomIfElse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(744, 575)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CustomIfElse"
        Me.Text = "TaggedTextEditor"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.MaxLoopCountNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WCGPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents MaximumLoopCountLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents MaxLoopCountNumericUpDown As System.Windows.Forms.NumericUpDown
End Class
End Namespace
