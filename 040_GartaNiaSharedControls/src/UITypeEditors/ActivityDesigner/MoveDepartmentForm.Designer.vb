Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MoveDepartmentForm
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
        Me.ItemToMoveSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.ItemToMoveLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TargetLocationLabelX = New DevComponents.DotNetBar.LabelX()
        Me.TargetLocationSelector = New GartaNia.SharedControls.WorkflowItemLocationSelector()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ItemToMoveSelector
        '
        Me.ItemToMoveSelector.BackColor = System.Drawing.Color.Transparent
        Me.ItemToMoveSelector.Location = New System.Drawing.Point(153, 3)
        Me.ItemToMoveSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.ItemToMoveSelector.Name = "ItemToMoveSelector"
        Me.ItemToMoveSelector.ObjectToLocate = GartaNia.Fundamentals.Enums.TableId.OU
        Me.ItemToMoveSelector.Size = New System.Drawing.Size(263, 28)
        Me.ItemToMoveSelector.TabIndex = 8
        '
        'ItemToMoveLabelX
        '
        Me.ItemToMoveLabelX.AutoSize = True
        Me.ItemToMoveLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemToMoveLabelX.Location = New System.Drawing.Point(3, 3)
        Me.ItemToMoveLabelX.Name = "ItemToMoveLabelX"
        Me.ItemToMoveLabelX.Size = New System.Drawing.Size(73, 18)
        Me.ItemToMoveLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ItemToMoveLabelX.TabIndex = 9
        Me.ItemToMoveLabelX.Text = "Item to move"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TargetLocationLabelX, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ItemToMoveLabelX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ItemToMoveSelector, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TargetLocationSelector, 1, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 304)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'TargetLocationLabelX
        '
        Me.TargetLocationLabelX.AutoSize = True
        Me.TargetLocationLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TargetLocationLabelX.Location = New System.Drawing.Point(3, 37)
        Me.TargetLocationLabelX.Name = "TargetLocationLabelX"
        Me.TargetLocationLabelX.Size = New System.Drawing.Size(82, 18)
        Me.TargetLocationLabelX.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TargetLocationLabelX.TabIndex = 10
        Me.TargetLocationLabelX.Text = "Target location"
        '
        'TargetLocationSelector
        '
        Me.TargetLocationSelector.BackColor = System.Drawing.Color.Transparent
        Me.TargetLocationSelector.Location = New System.Drawing.Point(153, 37)
        Me.TargetLocationSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TargetLocationSelector.Name = "TargetLocationSelector"
        Me.TargetLocationSelector.ObjectToLocate = GartaNia.Fundamentals.Enums.TableId.OU
        Me.TargetLocationSelector.Size = New System.Drawing.Size(263, 28)
        Me.TargetLocationSelector.TabIndex = 11
        '
        'MoveDepartmentForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 551)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "MoveDepartmentForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ItemToMoveSelector As WorkflowItemLocationSelector
    Friend WithEvents ItemToMoveLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TargetLocationLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents TargetLocationSelector As WorkflowItemLocationSelector
End Class
End Namespace
