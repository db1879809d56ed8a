Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Delay
    Inherits GartaNia.SharedControls.UITypeEditors.ActivityDesigner.ActivityPropertiesBaseForm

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
        Me.HoursLabel = New DevComponents.DotNetBar.LabelX()
        Me.MinutesLabel = New DevComponents.DotNetBar.LabelX()
        Me.SecondsLabel = New DevComponents.DotNetBar.LabelX()
        Me.DaysLabel = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.SecondsNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.MinutesNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.HoursNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.DaysNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.SecondsNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MinutesNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HoursNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DaysNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'HoursLabel
        '
        Me.HoursLabel.AutoSize = True
        '
        '
        '
        Me.HoursLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HoursLabel.Location = New System.Drawing.Point(3, 29)
        Me.HoursLabel.Name = "HoursLabel"
        Me.HoursLabel.Size = New System.Drawing.Size(34, 18)
        Me.HoursLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.HoursLabel.TabIndex = 4
        Me.HoursLabel.Text = "Hours"
        '
        'MinutesLabel
        '
        Me.MinutesLabel.AutoSize = True
        '
        '
        '
        Me.MinutesLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MinutesLabel.Location = New System.Drawing.Point(3, 55)
        Me.MinutesLabel.Name = "MinutesLabel"
        Me.MinutesLabel.Size = New System.Drawing.Size(45, 18)
        Me.MinutesLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.MinutesLabel.TabIndex = 4
        Me.MinutesLabel.Text = "Minutes"
        '
        'SecondsLabel
        '
        Me.SecondsLabel.AutoSize = True
        '
        '
        '
        Me.SecondsLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SecondsLabel.Location = New System.Drawing.Point(3, 81)
        Me.SecondsLabel.Name = "SecondsLabel"
        Me.SecondsLabel.Size = New System.Drawing.Size(47, 18)
        Me.SecondsLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.SecondsLabel.TabIndex = 4
        Me.SecondsLabel.Text = "Seconds"
        '
        'DaysLabel
        '
        Me.DaysLabel.AutoSize = True
        '
        '
        '
        Me.DaysLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DaysLabel.Location = New System.Drawing.Point(3, 3)
        Me.DaysLabel.Name = "DaysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(28, 18)
        Me.DaysLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.DaysLabel.TabIndex = 4
        Me.DaysLabel.Text = "Days"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.SecondsNumericUpDown, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.MinutesNumericUpDown, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.HoursNumericUpDown, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DaysLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.HoursLabel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.SecondsLabel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.MinutesLabel, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.DaysNumericUpDown, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 106)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'SecondsNumericUpDown
        '
        Me.SecondsNumericUpDown.Location = New System.Drawing.Point(153, 81)
        Me.SecondsNumericUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.SecondsNumericUpDown.Name = "SecondsNumericUpDown"
        Me.SecondsNumericUpDown.Size = New System.Drawing.Size(51, 23)
        Me.SecondsNumericUpDown.TabIndex = 8
        '
        'MinutesNumericUpDown
        '
        Me.MinutesNumericUpDown.Location = New System.Drawing.Point(153, 55)
        Me.MinutesNumericUpDown.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.MinutesNumericUpDown.Name = "MinutesNumericUpDown"
        Me.MinutesNumericUpDown.Size = New System.Drawing.Size(51, 23)
        Me.MinutesNumericUpDown.TabIndex = 7
        '
        'HoursNumericUpDown
        '
        Me.HoursNumericUpDown.Location = New System.Drawing.Point(153, 29)
        Me.HoursNumericUpDown.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.HoursNumericUpDown.Name = "HoursNumericUpDown"
        Me.HoursNumericUpDown.Size = New System.Drawing.Size(51, 23)
        Me.HoursNumericUpDown.TabIndex = 6
        '
        'DaysNumericUpDown
        '
        Me.DaysNumericUpDown.Location = New System.Drawing.Point(153, 3)
        Me.DaysNumericUpDown.Maximum = New Decimal(New Integer() {365, 0, 0, 0})
        Me.DaysNumericUpDown.Name = "DaysNumericUpDown"
        Me.DaysNumericUpDown.Size = New System.Drawing.Size(51, 23)
        Me.DaysNumericUpDown.TabIndex = 5
        '
        'Delay
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 425)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.LableWidth = 150.0!
        Me.Name = "Delay"
        Me.Text = "Activity properties"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.SecondsNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MinutesNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HoursNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DaysNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HoursLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents MinutesLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents SecondsLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents DaysLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DaysNumericUpDown As NumericUpDown
    Friend WithEvents SecondsNumericUpDown As NumericUpDown
    Friend WithEvents MinutesNumericUpDown As NumericUpDown
    Friend WithEvents HoursNumericUpDown As NumericUpDown
End Class
End Namespace
