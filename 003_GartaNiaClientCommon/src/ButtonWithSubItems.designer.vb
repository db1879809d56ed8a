<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ButtonWithSubItems
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.MainButton = New DevComponents.DotNetBar.ButtonX()
        Me.SubItemsButton = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'MainButton
        '
        Me.MainButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.MainButton.BackColor = System.Drawing.Color.Lime
        Me.MainButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.MainButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainButton.Location = New System.Drawing.Point(0, 0)
        Me.MainButton.Name = "MainButton"
        Me.MainButton.Size = New System.Drawing.Size(240, 30)
        Me.MainButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.MainButton.TabIndex = 3
        '
        'SubItemsButton
        '
        Me.SubItemsButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.SubItemsButton.BackColor = System.Drawing.Color.Yellow
        Me.SubItemsButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.SubItemsButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.SubItemsButton.Location = New System.Drawing.Point(240, 0)
        Me.SubItemsButton.MaximumSize = New System.Drawing.Size(10, 0)
        Me.SubItemsButton.Name = "SubItemsButton"
        Me.SubItemsButton.Size = New System.Drawing.Size(10, 30)
        Me.SubItemsButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.SubItemsButton.TabIndex = 2
        '
        'ButtonWithSubItems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainButton)
        Me.Controls.Add(Me.SubItemsButton)
        Me.Name = "ButtonWithSubItems"
        Me.Size = New System.Drawing.Size(250, 30)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainButton As DevComponents.DotNetBar.ButtonX
    Friend WithEvents SubItemsButton As DevComponents.DotNetBar.ButtonX
End Class
