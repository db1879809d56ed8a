Imports DevComponents.DotNetBar.Controls
Imports System.ComponentModel
Imports DevComponents.DotNetBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddPropertyForm
    Inherits DevComponents.DotNetBar.Office2007Form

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
	  Me.PropertyNameTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
	  Me.WorkflowVersionPropertyBindingSource = New System.Windows.Forms.BindingSource(Me.components)
	  Me.NameLabel = New DevComponents.DotNetBar.LabelX()
	  Me.OkButton = New DevComponents.DotNetBar.ButtonX()
	  Me.CloseButton = New DevComponents.DotNetBar.ButtonX()
	  Me.PropertyTypeComboBox = New DevComponents.DotNetBar.Controls.ComboBoxEx()
	  Me.TypeLabel = New DevComponents.DotNetBar.LabelX()
	  Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
	  CType(Me.WorkflowVersionPropertyBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
	  CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
	  Me.SuspendLayout()
	  '
	  'PropertyNameTextBox
	  '
	  '
	  '
	  '
	  Me.PropertyNameTextBox.Border.Class = "TextBoxBorder"
	  Me.PropertyNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
	  Me.PropertyNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WorkflowVersionPropertyBindingSource, "Name", True))
	  Me.PropertyNameTextBox.Location = New System.Drawing.Point(170, 14)
	  Me.PropertyNameTextBox.Name = "PropertyNameTextBox"
	  Me.PropertyNameTextBox.Size = New System.Drawing.Size(343, 23)
	  Me.PropertyNameTextBox.TabIndex = 1
	  '
	  'WorkflowVersionPropertyBindingSource
	  '
	  Me.WorkflowVersionPropertyBindingSource.DataSource = GetType(GartaNia.Fundamentals.Model.Workflow.WorkflowVersionProperty)
	  '
	  'NameLabel
	  '
	  '
	  '
	  '
	  Me.NameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
	  Me.NameLabel.Location = New System.Drawing.Point(14, 14)
	  Me.NameLabel.Name = "NameLabel"
	  Me.NameLabel.Size = New System.Drawing.Size(87, 23)
	  Me.NameLabel.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
	  Me.NameLabel.TabIndex = 0
	  Me.NameLabel.Text = "Property name"
	  '
	  'OkButton
	  '
	  Me.OkButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
	  Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
	  Me.OkButton.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
	  Me.OkButton.Location = New System.Drawing.Point(313, 77)
	  Me.OkButton.Name = "OkButton"
	  Me.OkButton.Size = New System.Drawing.Size(87, 27)
	  Me.OkButton.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
	  Me.OkButton.TabIndex = 4
	  Me.OkButton.Text = "Ok"
	  '
	  'CloseButton
	  '
	  Me.CloseButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
	  Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
	  Me.CloseButton.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
	  Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
	  Me.CloseButton.Location = New System.Drawing.Point(426, 77)
	  Me.CloseButton.Name = "CloseButton"
	  Me.CloseButton.Size = New System.Drawing.Size(87, 27)
	  Me.CloseButton.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
	  Me.CloseButton.TabIndex = 5
	  Me.CloseButton.Text = "Cancel"
	  '
	  'PropertyTypeComboBox
	  '
	  Me.PropertyTypeComboBox.DisplayMember = "Text"
	  Me.PropertyTypeComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
	  Me.PropertyTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
	  Me.PropertyTypeComboBox.FormattingEnabled = True
	  Me.PropertyTypeComboBox.ItemHeight = 18
	  Me.PropertyTypeComboBox.Location = New System.Drawing.Point(170, 44)
	  Me.PropertyTypeComboBox.Name = "PropertyTypeComboBox"
	  Me.PropertyTypeComboBox.Size = New System.Drawing.Size(342, 24)
	  Me.PropertyTypeComboBox.TabIndex = 3
	  '
	  'TypeLabel
	  '
	  '
	  '
	  '
	  Me.TypeLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
	  Me.TypeLabel.Location = New System.Drawing.Point(14, 44)
	  Me.TypeLabel.Name = "TypeLabel"
	  Me.TypeLabel.Size = New System.Drawing.Size(87, 23)
	  Me.TypeLabel.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
	  Me.TypeLabel.TabIndex = 2
	  Me.TypeLabel.Text = "Property type"
	  '
	  'ErrorProvider
	  '
	  Me.ErrorProvider.ContainerControl = Me
	  '
	  'FrmProperty
	  '
	  Me.AcceptButton = Me.OkButton
	  Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
	  Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
	  Me.CancelButton = Me.CloseButton
	  Me.ClientSize = New System.Drawing.Size(545, 118)
	  Me.Controls.Add(Me.TypeLabel)
	  Me.Controls.Add(Me.PropertyTypeComboBox)
	  Me.Controls.Add(Me.PropertyNameTextBox)
	  Me.Controls.Add(Me.NameLabel)
	  Me.Controls.Add(Me.OkButton)
	  Me.Controls.Add(Me.CloseButton)
	  Me.DoubleBuffered = True
	  Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
	  Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
	  Me.MaximizeBox = False
	  Me.MinimizeBox = False
	  Me.Name = "FrmProperty"
	  Me.ShowIcon = False
	  Me.ShowInTaskbar = False
	  Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
	  Me.Text = "Field"
	  CType(Me.WorkflowVersionPropertyBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
	  CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
	  Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PropertyNameTextBox As DevComponents.DotNetBar.Controls.TextBoxX
  Friend WithEvents NameLabel As DevComponents.DotNetBar.LabelX
  Friend WithEvents OkButton As DevComponents.DotNetBar.ButtonX
  Friend WithEvents CloseButton As DevComponents.DotNetBar.ButtonX
  Friend WithEvents PropertyTypeComboBox As DevComponents.DotNetBar.Controls.ComboBoxEx
  Friend WithEvents TypeLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents WorkflowVersionPropertyBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider

End Class
