Namespace UITypeEditors.ActivityDesigner
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SignDocument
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
        Me.MessageTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.SigningTypeLabelX = New DevComponents.DotNetBar.LabelX
        Me.MessageLabelX = New DevComponents.DotNetBar.LabelX
        Me.SigningTypeComboBoxEx = New GartaNia.Client.UI.Controls.ComboBox
        Me.SuspendLayout()
        '
        'MessageTextBoxX
        '
        '
        '
        '
        Me.MessageTextBoxX.Border.Class = "TextBoxBorder"
        Me.MessageTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MessageTextBoxX.Location = New System.Drawing.Point(162, 131)
        Me.MessageTextBoxX.MaxLength = 1000
        Me.MessageTextBoxX.Multiline = True
        Me.MessageTextBoxX.Name = "MessageTextBoxX"
        Me.MessageTextBoxX.PreventEnterBeep = True
        Me.MessageTextBoxX.Size = New System.Drawing.Size(263, 110)
        Me.MessageTextBoxX.TabIndex = 22
        '
        'SigningTypeLabelX
        '
        Me.SigningTypeLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.SigningTypeLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.SigningTypeLabelX.Location = New System.Drawing.Point(12, 86)
        Me.SigningTypeLabelX.Name = "SigningTypeLabelX"
        Me.SigningTypeLabelX.Size = New System.Drawing.Size(132, 23)
        Me.SigningTypeLabelX.TabIndex = 24
        Me.SigningTypeLabelX.Text = "!Signing type"
        '
        'MessageLabelX
        '
        Me.MessageLabelX.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.MessageLabelX.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.MessageLabelX.Location = New System.Drawing.Point(12, 129)
        Me.MessageLabelX.Name = "MessageLabelX"
        Me.MessageLabelX.Size = New System.Drawing.Size(132, 23)
        Me.MessageLabelX.TabIndex = 25
        Me.MessageLabelX.Text = "!Message"
        '
        'SigningTypeComboBoxEx
        '
        Me.SigningTypeComboBoxEx.DisplayMember = "Text"
        Me.SigningTypeComboBoxEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SigningTypeComboBoxEx.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SigningTypeComboBoxEx.FormattingEnabled = True
        Me.SigningTypeComboBoxEx.ItemHeight = 18
        Me.SigningTypeComboBoxEx.Location = New System.Drawing.Point(162, 86)
        Me.SigningTypeComboBoxEx.Name = "SigningTypeComboBoxEx"
        Me.SigningTypeComboBoxEx.Size = New System.Drawing.Size(263, 24)
        Me.SigningTypeComboBoxEx.TabIndex = 26
        '
        'SignDocument
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(454, 334)
        Me.Controls.Add(Me.SigningTypeComboBoxEx)
        Me.Controls.Add(Me.MessageLabelX)
        Me.Controls.Add(Me.SigningTypeLabelX)
        Me.Controls.Add(Me.MessageTextBoxX)
        Me.Name = "SignDocument"
        Me.Text = "SignDocument"
        Me.Controls.SetChildIndex(Me.MessageTextBoxX, 0)
        Me.Controls.SetChildIndex(Me.SigningTypeLabelX, 0)
        Me.Controls.SetChildIndex(Me.MessageLabelX, 0)
        Me.Controls.SetChildIndex(Me.SigningTypeComboBoxEx, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MessageTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents SigningTypeLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents MessageLabelX As DevComponents.DotNetBar.LabelX
    Friend WithEvents SigningTypeComboBoxEx As GartaNia.Client.UI.Controls.ComboBox

End Class
End Namespace
