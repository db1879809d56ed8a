<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaggedTextEditor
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
        Me.components = New System.ComponentModel.Container
        Me.CancelButtonX = New DevComponents.DotNetBar.ButtonX
        Me.OKButtonX = New DevComponents.DotNetBar.ButtonX
        Me.TaggedTextTextBoxX = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TaggedContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'CancelButtonX
        '
        Me.CancelButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.CancelButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButtonX.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.CancelButtonX.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonX.Location = New System.Drawing.Point(401, 336)
        Me.CancelButtonX.Name = "CancelButtonX"
        Me.CancelButtonX.Size = New System.Drawing.Size(87, 27)
        Me.CancelButtonX.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.CancelButtonX.TabIndex = 7
        Me.CancelButtonX.Text = "Cancel"
        '
        'OKButtonX
        '
        Me.OKButtonX.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OKButtonX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButtonX.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.OKButtonX.Location = New System.Drawing.Point(307, 336)
        Me.OKButtonX.Name = "OKButtonX"
        Me.OKButtonX.Size = New System.Drawing.Size(87, 27)
        Me.OKButtonX.Style = CType(9, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.OKButtonX.TabIndex = 6
        Me.OKButtonX.Text = "OK"
        '
        'TaggedTextTextBoxX
        '
        Me.TaggedTextTextBoxX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TaggedTextTextBoxX.Border.Class = "TextBoxBorder"
        Me.TaggedTextTextBoxX.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TaggedTextTextBoxX.ContextMenuStrip = Me.TaggedContextMenu
        Me.TaggedTextTextBoxX.Location = New System.Drawing.Point(14, 14)
        Me.TaggedTextTextBoxX.Multiline = True
        Me.TaggedTextTextBoxX.Name = "TaggedTextTextBoxX"
        Me.TaggedTextTextBoxX.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TaggedTextTextBoxX.Size = New System.Drawing.Size(475, 315)
        Me.TaggedTextTextBoxX.TabIndex = 8
        '
        'TaggedContextMenu
        '
        Me.TaggedContextMenu.Name = "TaggedContextMenu"
        Me.TaggedContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'TaggedTextEditor
        '
        Me.AcceptButton = Me.OKButtonX
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.CancelButtonX
        Me.ClientSize = New System.Drawing.Size(503, 376)
        Me.Controls.Add(Me.TaggedTextTextBoxX)
        Me.Controls.Add(Me.CancelButtonX)
        Me.Controls.Add(Me.OKButtonX)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "TaggedTextEditor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "TaggedTextEditor"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CancelButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents OKButtonX As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TaggedTextTextBoxX As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TaggedContextMenu As System.Windows.Forms.ContextMenuStrip

End Class
