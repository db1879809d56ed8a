Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartWorkflow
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
        Me.LabelXWorkflow = New DevComponents.DotNetBar.LabelX()
        Me.ComboBoxExWorkflows = New GartaNia.Client.UI.Controls.ComboBox()
        Me.ComboBoxExTarget = New GartaNia.Client.UI.Controls.ComboBox()
        Me.LabelXTarget = New DevComponents.DotNetBar.LabelX()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelXWorkflow
        '
        Me.LabelXWorkflow.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelXWorkflow.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXWorkflow.Location = New System.Drawing.Point(3, 33)
        Me.LabelXWorkflow.Name = "LabelXWorkflow"
        Me.LabelXWorkflow.Size = New System.Drawing.Size(114, 23)
        Me.LabelXWorkflow.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelXWorkflow.TabIndex = 5
        Me.LabelXWorkflow.Text = "Workflow Id"
        '
        'ComboBoxExWorkflows
        '
        Me.ComboBoxExWorkflows.DisplayMember = "Name"
        Me.ComboBoxExWorkflows.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExWorkflows.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExWorkflows.FormattingEnabled = True
        Me.ComboBoxExWorkflows.ItemHeight = 18
        Me.ComboBoxExWorkflows.Location = New System.Drawing.Point(156, 33)
        Me.ComboBoxExWorkflows.Name = "ComboBoxExWorkflows"
        Me.ComboBoxExWorkflows.Size = New System.Drawing.Size(263, 24)
        Me.ComboBoxExWorkflows.TabIndex = 50
        Me.ComboBoxExWorkflows.ValueMember = "WorkflowId"
        '
        'ComboBoxExTarget
        '
        Me.ComboBoxExTarget.DisplayMember = "Display"
        Me.ComboBoxExTarget.ValueMember = "Value"
        Me.ComboBoxExTarget.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExTarget.FormattingEnabled = True
        Me.ComboBoxExTarget.ItemHeight = 18
        Me.ComboBoxExTarget.Location = New System.Drawing.Point(156, 3)
        Me.ComboBoxExTarget.Name = "ComboBoxExTarget"
        Me.ComboBoxExTarget.Size = New System.Drawing.Size(263, 24)
        Me.ComboBoxExTarget.TabIndex = 25
        '
        'LabelXTarget
        '
        Me.LabelXTarget.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelXTarget.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXTarget.Location = New System.Drawing.Point(3, 3)
        Me.LabelXTarget.Name = "LabelXTarget"
        Me.LabelXTarget.Size = New System.Drawing.Size(117, 23)
        Me.LabelXTarget.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelXTarget.TabIndex = 8
        Me.LabelXTarget.Text = "Target object"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.52941!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 64.47059!))
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxExWorkflows, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelXTarget, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxExTarget, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelXWorkflow, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 85)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(433, 60)
        Me.TableLayoutPanel1.TabIndex = 9
        '
        'StartWorkflow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 517)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "StartWorkflow"
        Me.Text = "StartWorkflow"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelXWorkflow As DevComponents.DotNetBar.LabelX
    Friend WithEvents ComboBoxExWorkflows As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents ComboBoxExTarget As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents LabelXTarget As DevComponents.DotNetBar.LabelX
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
