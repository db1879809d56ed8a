Namespace UserInterface.OU
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OUChooseAction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonView = New System.Windows.Forms.RadioButton()
        Me.RadioButtonProperties = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLocate = New System.Windows.Forms.RadioButton()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButtonView)
        Me.GroupBox1.Controls.Add(Me.RadioButtonProperties)
        Me.GroupBox1.Controls.Add(Me.RadioButtonLocate)
        Me.GroupBox1.Location = New System.Drawing.Point(27, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(243, 160)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Choose action"
        '
        'RadioButtonView
        '
        Me.RadioButtonView.AutoSize = True
        Me.RadioButtonView.Location = New System.Drawing.Point(50, 111)
        Me.RadioButtonView.Name = "RadioButtonView"
        Me.RadioButtonView.Size = New System.Drawing.Size(98, 17)
        Me.RadioButtonView.TabIndex = 2
        Me.RadioButtonView.TabStop = True
        Me.RadioButtonView.Text = "View document"
        Me.RadioButtonView.UseVisualStyleBackColor = True
        '
        'RadioButtonProperties
        '
        Me.RadioButtonProperties.AutoSize = True
        Me.RadioButtonProperties.Location = New System.Drawing.Point(50, 75)
        Me.RadioButtonProperties.Name = "RadioButtonProperties"
        Me.RadioButtonProperties.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonProperties.TabIndex = 1
        Me.RadioButtonProperties.TabStop = True
        Me.RadioButtonProperties.Text = "Properties"
        Me.RadioButtonProperties.UseVisualStyleBackColor = True
        '
        'RadioButtonLocate
        '
        Me.RadioButtonLocate.AutoSize = True
        Me.RadioButtonLocate.Location = New System.Drawing.Point(50, 39)
        Me.RadioButtonLocate.Name = "RadioButtonLocate"
        Me.RadioButtonLocate.Size = New System.Drawing.Size(58, 17)
        Me.RadioButtonLocate.TabIndex = 0
        Me.RadioButtonLocate.TabStop = True
        Me.RadioButtonLocate.Text = "Locate"
        Me.RadioButtonLocate.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(27, 180)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(121, 25)
        Me.ButtonOK.TabIndex = 1
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(154, 180)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(115, 24)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'OUChooseAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(292, 207)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OUChooseAction"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OUChooseAction"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonLocate As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonView As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonProperties As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
End Namespace
