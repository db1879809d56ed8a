<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WorkflowItemLocationSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.WorkflowBaseLocationRadioButton = New System.Windows.Forms.RadioButton()
        Me.WorkflowBaseRadioButton = New System.Windows.Forms.RadioButton()
        Me.HardcodedRadioButton = New System.Windows.Forms.RadioButton()
        Me.HardcodedLocationPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.HardcodedLocationTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.HardcodedLocationButton = New DevComponents.DotNetBar.ButtonX()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.HardcodedLocationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.FlowLayoutPanel1.Controls.Add(Me.WorkflowBaseLocationRadioButton)
        Me.FlowLayoutPanel1.Controls.Add(Me.WorkflowBaseRadioButton)
        Me.FlowLayoutPanel1.Controls.Add(Me.HardcodedRadioButton)
        Me.FlowLayoutPanel1.Controls.Add(Me.HardcodedLocationPanel)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(279, 99)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'WorkflowBaseLocationRadioButton
        '
        Me.WorkflowBaseLocationRadioButton.AutoSize = True
        Me.WorkflowBaseLocationRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.WorkflowBaseLocationRadioButton.Name = "WorkflowBaseLocationRadioButton"
        Me.WorkflowBaseLocationRadioButton.Size = New System.Drawing.Size(162, 17)
        Me.WorkflowBaseLocationRadioButton.TabIndex = 0
        Me.WorkflowBaseLocationRadioButton.TabStop = True
        Me.WorkflowBaseLocationRadioButton.Text = "The same as the original item"
        Me.WorkflowBaseLocationRadioButton.UseVisualStyleBackColor = True
        '
        'WorkflowBaseRadioButton
        '
        Me.WorkflowBaseRadioButton.AutoSize = True
        Me.WorkflowBaseRadioButton.Location = New System.Drawing.Point(3, 26)
        Me.WorkflowBaseRadioButton.Name = "WorkflowBaseRadioButton"
        Me.WorkflowBaseRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.WorkflowBaseRadioButton.TabIndex = 0
        Me.WorkflowBaseRadioButton.TabStop = True
        Me.WorkflowBaseRadioButton.Text = "Current item"
        Me.WorkflowBaseRadioButton.UseVisualStyleBackColor = True
        '
        'HardcodedRadioButton
        '
        Me.HardcodedRadioButton.AutoSize = True
        Me.HardcodedRadioButton.Location = New System.Drawing.Point(3, 49)
        Me.HardcodedRadioButton.Name = "HardcodedRadioButton"
        Me.HardcodedRadioButton.Size = New System.Drawing.Size(102, 17)
        Me.HardcodedRadioButton.TabIndex = 0
        Me.HardcodedRadioButton.TabStop = True
        Me.HardcodedRadioButton.Text = "Defined location"
        Me.HardcodedRadioButton.UseVisualStyleBackColor = True
        '
        'HardcodedLocationPanel
        '
        Me.HardcodedLocationPanel.AutoSize = True
        Me.HardcodedLocationPanel.ColumnCount = 2
        Me.HardcodedLocationPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HardcodedLocationPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.HardcodedLocationPanel.Controls.Add(Me.HardcodedLocationTextBox, 0, 0)
        Me.HardcodedLocationPanel.Controls.Add(Me.HardcodedLocationButton, 1, 0)
        Me.HardcodedLocationPanel.Location = New System.Drawing.Point(0, 69)
        Me.HardcodedLocationPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.HardcodedLocationPanel.Name = "HardcodedLocationPanel"
        Me.HardcodedLocationPanel.RowCount = 1
        Me.HardcodedLocationPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HardcodedLocationPanel.Size = New System.Drawing.Size(279, 29)
        Me.HardcodedLocationPanel.TabIndex = 11
        '
        'HardcodedLocationTextBox
        '
        Me.HardcodedLocationTextBox.Border.Class = "TextBoxBorder"
        Me.HardcodedLocationTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.HardcodedLocationTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HardcodedLocationTextBox.ErrorProviderControl = Me.HardcodedLocationTextBox
        Me.HardcodedLocationTextBox.Location = New System.Drawing.Point(3, 3)
        Me.HardcodedLocationTextBox.Name = "HardcodedLocationTextBox"
        Me.HardcodedLocationTextBox.ProcessOnPressF12 = False
        Me.HardcodedLocationTextBox.ReadOnly = True
        Me.HardcodedLocationTextBox.Size = New System.Drawing.Size(245, 20)
        Me.HardcodedLocationTextBox.TabIndex = 0
        Me.HardcodedLocationTextBox.TrimTextAtLostFocus = True
        Me.HardcodedLocationTextBox.UserFriendlyName = Nothing
        '
        'HardcodedLocationButton
        '
        Me.HardcodedLocationButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.HardcodedLocationButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.HardcodedLocationButton.Location = New System.Drawing.Point(254, 3)
        Me.HardcodedLocationButton.Name = "HardcodedLocationButton"
        Me.HardcodedLocationButton.Size = New System.Drawing.Size(22, 23)
        Me.HardcodedLocationButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.HardcodedLocationButton.TabIndex = 9
        Me.HardcodedLocationButton.Text = "..."
        '
        'WorkflowItemLocationSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "WorkflowItemLocationSelector"
        Me.Size = New System.Drawing.Size(279, 99)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.HardcodedLocationPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents WorkflowBaseLocationRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents WorkflowBaseRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HardcodedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents HardcodedLocationPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents HardcodedLocationTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents HardcodedLocationButton As DevComponents.DotNetBar.ButtonX
End Class
