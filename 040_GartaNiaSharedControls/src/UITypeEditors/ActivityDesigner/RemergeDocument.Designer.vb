Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RemergeDocument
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.DocumentActionComboBox = New GartaNia.Client.UI.Controls.ComboBox
        Me.DocumentActionLabel = New DevComponents.DotNetBar.LabelX()
        Me.PublisherSelector = New GartaNia.SharedControls.UserInterface.Controls.PublisherSelector()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentActionComboBox, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.DocumentActionLabel, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.PublisherSelector, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 73)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(436, 249)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'DocumentActionComboBox
        '
        '
        '
        '
        Me.DocumentActionComboBox.DisplayMember = "Name"
        Me.DocumentActionComboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocumentActionComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DocumentActionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DocumentActionComboBox.FormattingEnabled = True
        Me.DocumentActionComboBox.ItemHeight = 18
        Me.DocumentActionComboBox.Location = New System.Drawing.Point(153, 3)
        Me.DocumentActionComboBox.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.DocumentActionComboBox.Name = "DocumentActionComboBox"
        Me.DocumentActionComboBox.Size = New System.Drawing.Size(263, 20)
        Me.DocumentActionComboBox.TabIndex = 0
        Me.DocumentActionComboBox.ValueMember = "Value"
        '
        'DocumentActionLabel
        '
        Me.DocumentActionLabel.AutoSize = True
        '
        '
        '
        Me.DocumentActionLabel.BackgroundStyle.Class = ""
        Me.DocumentActionLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.DocumentActionLabel.Location = New System.Drawing.Point(3, 3)
        Me.DocumentActionLabel.Name = "DocumentActionLabel"
        Me.DocumentActionLabel.Size = New System.Drawing.Size(85, 15)
        Me.DocumentActionLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Windows7
        Me.DocumentActionLabel.TabIndex = 4
        Me.DocumentActionLabel.Text = "Document action"
        '
        'PublisherSelector
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.PublisherSelector, 2)
        Me.PublisherSelector.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PublisherSelector.LabelText = "Get publisher as"
        Me.PublisherSelector.Location = New System.Drawing.Point(3, 29)
        Me.PublisherSelector.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.PublisherSelector.Name = "PublisherSelector"
        Me.PublisherSelector.Size = New System.Drawing.Size(413, 64)
        Me.PublisherSelector.TabIndex = 5
        Me.PublisherSelector.TypeOpenParentForm = GartaNia.Client.UserInterface.Designer.NewModelFormDesignBase.OpenFormMode.None
        Me.PublisherSelector.UserShouldHavePrimaryEmail = False
        '
        'RemergeDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(454, 497)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "RemergeDocument"
        Me.Text = "RemergeDocument"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents DocumentActionComboBox As GartaNia.Client.UI.Controls.ComboBox
    Friend WithEvents DocumentActionLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents PublisherSelector As GartaNia.SharedControls.UserInterface.Controls.PublisherSelector
End Class
End Namespace
