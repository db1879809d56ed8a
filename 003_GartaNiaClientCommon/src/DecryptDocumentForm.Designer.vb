<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DecryptDocumentForm
    Inherits DevComponents.DotNetBar.Office2007Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InfoLabel = New DevComponents.DotNetBar.LabelX()
        Me.EnterPasswordLabel = New DevComponents.DotNetBar.LabelX()
        Me.PasswordTextBox = New GartaNia.Client.Controls.TextBoxTrim()
        Me.ImportAsPasswordProtectedCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.OkButton = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        '
        '
        '
        Me.InfoLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.InfoLabel.Location = New System.Drawing.Point(8, 3)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(397, 56)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "!The document 'My test document with long-long name' is password protected"
        Me.InfoLabel.WordWrap = True
        '
        'EnterPasswordLabel
        '
        Me.EnterPasswordLabel.AutoSize = True
        '
        '
        '
        Me.EnterPasswordLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.EnterPasswordLabel.Location = New System.Drawing.Point(8, 65)
        Me.EnterPasswordLabel.Name = "EnterPasswordLabel"
        Me.EnterPasswordLabel.Size = New System.Drawing.Size(136, 18)
        Me.EnterPasswordLabel.TabIndex = 1
        Me.EnterPasswordLabel.Text = "!Please enter a password:"
        '
        'PasswordTextBox
        '
        '
        '
        '
        Me.PasswordTextBox.Border.Class = "TextBoxBorder"
        Me.PasswordTextBox.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.PasswordTextBox.ErrorProviderControl = Me.PasswordTextBox
        Me.PasswordTextBox.Location = New System.Drawing.Point(8, 85)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.PreventEnterBeep = True
        Me.PasswordTextBox.Size = New System.Drawing.Size(394, 23)
        Me.PasswordTextBox.TabIndex = 2
        Me.PasswordTextBox.TrimTextAtLostFocus = True
        Me.PasswordTextBox.UserFriendlyName = ""
        '
        'ImportAsPasswordProtectedCheckBox
        '
        Me.ImportAsPasswordProtectedCheckBox.AutoSize = True
        '
        '
        '
        Me.ImportAsPasswordProtectedCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ImportAsPasswordProtectedCheckBox.Location = New System.Drawing.Point(8, 119)
        Me.ImportAsPasswordProtectedCheckBox.Name = "ImportAsPasswordProtectedCheckBox"
        Me.ImportAsPasswordProtectedCheckBox.Size = New System.Drawing.Size(287, 18)
        Me.ImportAsPasswordProtectedCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ImportAsPasswordProtectedCheckBox.TabIndex = 3
        Me.ImportAsPasswordProtectedCheckBox.Text = "!Do not ask password for all other encrypted PDFs"
        '
        'OkButton
        '
        Me.OkButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.OkButton.Location = New System.Drawing.Point(318, 181)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(87, 23)
        Me.OkButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.OkButton.TabIndex = 4
        Me.OkButton.Text = "!Ok"
        '
        'DecryptDocumentForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(430, 216)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ImportAsPasswordProtectedCheckBox)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.EnterPasswordLabel)
        Me.Controls.Add(Me.InfoLabel)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DecryptDocumentForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "!Decrypt document"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents InfoLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents EnterPasswordLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents PasswordTextBox As GartaNia.Client.Controls.TextBoxTrim
    Friend WithEvents ImportAsPasswordProtectedCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents OkButton As DevComponents.DotNetBar.ButtonX

End Class
