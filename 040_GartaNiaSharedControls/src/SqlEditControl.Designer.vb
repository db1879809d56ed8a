<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SqlEditControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SqlEditControl))
        Me.SqlQueryEditor = New HighlightTextEditor.QueryEditor()
        Me.TaggedContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'SqlQueryEditor
        '
        Me.SqlQueryEditor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SqlQueryEditor.Location = New System.Drawing.Point(0, 0)
        Me.SqlQueryEditor.Margin = New System.Windows.Forms.Padding(0)
        Me.SqlQueryEditor.Name = "SqlQueryEditor"
        Me.SqlQueryEditor.QueryText = ""
        Me.SqlQueryEditor.Size = New System.Drawing.Size(294, 46)
        Me.SqlQueryEditor.TabIndex = 0
        '
        'TaggedContextMenu
        '
        Me.TaggedContextMenu.Name = "TaggedContextMenu"
        Me.TaggedContextMenu.Size = New System.Drawing.Size(61, 4)
        '
        'SqlEditControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.SqlQueryEditor)
        Me.Name = "SqlEditControl"
        Me.Size = New System.Drawing.Size(294, 46)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SqlQueryEditor As HighlightTextEditor.QueryEditor
    Friend WithEvents TaggedContextMenu As ContextMenuStrip
End Class
