Namespace UserInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaggedHtmlEditor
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
        Me.components = New System.ComponentModel.Container()
        Me.TaggedTextBox = New RtfHtmlTextEditor.RtfHtmlTextEditorControl()
        Me.TaggedContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'TaggedTextBox
        '
        Me.TaggedTextBox.DefaultFontSize = 10.0!
        Me.TaggedTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaggedTextBox.DocumentChanged = True
        Me.TaggedTextBox.EnableEvents = True
        Me.TaggedTextBox.Html = ""
        Me.TaggedTextBox.Location = New System.Drawing.Point(0, 0)
        Me.TaggedTextBox.Name = "TaggedTextBox"
        Me.TaggedTextBox.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\deflang1030{\fonttbl{\f0\fnil\fcharset0 Microsoft Sa" & _
        "ns Serif;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\f0\fs20\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.TaggedTextBox.ShowStatusPanel = True
        Me.TaggedTextBox.SimpleText = ""
        Me.TaggedTextBox.SimpleTextMode = False
        Me.TaggedTextBox.Size = New System.Drawing.Size(600, 289)
        Me.TaggedTextBox.TabIndex = 1
        Me.TaggedTextBox.TextBoxContextMenu = Nothing
        Me.TaggedTextBox.UseOwnContextMenu = True
        '
        'TaggedContextMenu
        '
        Me.TaggedContextMenu.Name = "TaggedContextMenu"
        Me.TaggedContextMenu.Size = New System.Drawing.Size(153, 26)
        '
        'TaggedHtmlEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.Controls.Add(Me.TaggedTextBox)
        Me.Name = "TaggedHtmlEditor"
        Me.Size = New System.Drawing.Size(600, 289)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TaggedTextBox As RtfHtmlTextEditor.RtfHtmlTextEditorControl
    Friend WithEvents TaggedContextMenu As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
