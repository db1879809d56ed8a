<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CompilerOutput
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Me.TextBoxX1 = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.SuspendLayout()
    '
    'TextBoxX1
    '
    Me.TextBoxX1.BackColor = System.Drawing.Color.White
    '
    '
    '
    Me.TextBoxX1.Border.Class = "TextBoxBorder"
    Me.TextBoxX1.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxX1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TextBoxX1.Location = New System.Drawing.Point(0, 0)
    Me.TextBoxX1.Multiline = True
    Me.TextBoxX1.Name = "TextBoxX1"
    Me.TextBoxX1.ReadOnly = True
    Me.TextBoxX1.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TextBoxX1.Size = New System.Drawing.Size(560, 213)
    Me.TextBoxX1.TabIndex = 0
    Me.TextBoxX1.WordWrap = False
    '
    'CompilerOutput
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.Controls.Add(Me.TextBoxX1)
    Me.Name = "CompilerOutput"
    Me.Size = New System.Drawing.Size(560, 213)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TextBoxX1 As DevComponents.DotNetBar.Controls.TextBoxX

End Class
