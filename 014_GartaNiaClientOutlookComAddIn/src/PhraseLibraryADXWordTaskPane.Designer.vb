<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhraseLibraryADXWordTaskPane
    Inherits AddinExpress.WD.ADXWordTaskPane

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PhraseLibraryADXWordTaskPane))
        Me.PhraseLibraryPane1 = New GartaNia.Client.PhraseLibraryPane()
        Me.SuspendLayout()
        '
        'PhraseLibraryPane1
        '
        Me.PhraseLibraryPane1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PhraseLibraryPane1.Location = New System.Drawing.Point(0, 0)
        Me.PhraseLibraryPane1.Name = "PhraseLibraryPane1"
        Me.PhraseLibraryPane1.Size = New System.Drawing.Size(300, 300)
        Me.PhraseLibraryPane1.SourcePath = Nothing
        Me.PhraseLibraryPane1.TabIndex = 3
        Me.PhraseLibraryPane1.TemplatePermission = Nothing
        '
        'PhraseLibraryADXWordTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(300, 300)
        Me.Controls.Add(Me.PhraseLibraryPane1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "PhraseLibraryADXWordTaskPane"
        Me.Text = "Phrase library"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PhraseLibraryPane1 As Client.PhraseLibraryPane
End Class
