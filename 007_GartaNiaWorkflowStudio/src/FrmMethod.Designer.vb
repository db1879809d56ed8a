<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMethod
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.CloseButton = New DevComponents.DotNetBar.ButtonX()
        Me.OkButton = New DevComponents.DotNetBar.ButtonX()
        Me.MethodTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.WorkflowVersionMethodBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.NameLabel = New DevComponents.DotNetBar.LabelX()
        Me.MethodNameTextBox = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.WorkflowVersionMethodBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(751, 657)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(87, 27)
        Me.CloseButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.OkButton.Location = New System.Drawing.Point(636, 657)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(87, 27)
        Me.OkButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "Ok"
        '
        'MethodTextBox
        '
        Me.MethodTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.MethodTextBox.Border.Class = "TextBoxBorder"
        Me.MethodTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MethodTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WorkflowVersionMethodBindingSource, "Body", True))
        Me.MethodTextBox.Location = New System.Drawing.Point(14, 44)
        Me.MethodTextBox.Multiline = True
        Me.MethodTextBox.Name = "MethodTextBox"
        Me.MethodTextBox.Size = New System.Drawing.Size(825, 606)
        Me.MethodTextBox.TabIndex = 2
        '
        'WorkflowVersionMethodBindingSource
        '
        Me.WorkflowVersionMethodBindingSource.DataSource = GetType(GartaNia.Fundamentals.Model.Workflow.WorkflowVersionMethod)
        '
        'NameLabel
        '
        '
        '
        '
        Me.NameLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.NameLabel.Location = New System.Drawing.Point(14, 13)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(87, 23)
        Me.NameLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.NameLabel.TabIndex = 0
        Me.NameLabel.Text = "Method name"
        '
        'MethodNameTextBox
        '
        '
        '
        '
        Me.MethodNameTextBox.Border.Class = "TextBoxBorder"
        Me.MethodNameTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MethodNameTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.WorkflowVersionMethodBindingSource, "MethodName", True))
        Me.MethodNameTextBox.Location = New System.Drawing.Point(134, 14)
        Me.MethodNameTextBox.Name = "MethodNameTextBox"
        Me.MethodNameTextBox.Size = New System.Drawing.Size(705, 23)
        Me.MethodNameTextBox.TabIndex = 1
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'FrmMethod
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(866, 697)
        Me.Controls.Add(Me.MethodNameTextBox)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.MethodTextBox)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.CloseButton)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMethod"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Method"
        CType(Me.WorkflowVersionMethodBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents OkButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents MethodTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents NameLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents MethodNameTextBox As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents WorkflowVersionMethodBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
