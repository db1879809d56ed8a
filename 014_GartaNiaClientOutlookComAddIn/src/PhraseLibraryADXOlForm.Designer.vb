<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PhraseLibraryADXOlForm
  Inherits AddinExpress.OL.ADXOlForm

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso Not components Is Nothing Then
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PhraseLibraryADXOlForm))
    Me.PhraseLibraryPane1 = New GartaNia.Client.PhraseLibraryPane()
    Me.SuspendLayout()
    '
    'PhraseLibraryPane1
    '
    Me.PhraseLibraryPane1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PhraseLibraryPane1.Location = New System.Drawing.Point(0, 0)
    Me.PhraseLibraryPane1.Margin = New System.Windows.Forms.Padding(5)
    Me.PhraseLibraryPane1.Name = "PhraseLibraryPane1"
    Me.PhraseLibraryPane1.Size = New System.Drawing.Size(375, 375)
    Me.PhraseLibraryPane1.SourcePath = Nothing
    Me.PhraseLibraryPane1.TabIndex = 0
    Me.PhraseLibraryPane1.TemplatePermission = Nothing
    '
    'PhraseLibraryADXOlForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.BackColor = System.Drawing.SystemColors.ActiveCaption
    Me.ClientSize = New System.Drawing.Size(375, 375)
    Me.Controls.Add(Me.PhraseLibraryPane1)
    Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
    Me.Location = New System.Drawing.Point(0, 0)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.Name = "PhraseLibraryADXOlForm"
    Me.Text = "PhraseLibraryADXOlForm"
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PhraseLibraryPane1 As GartaNia.Client.PhraseLibraryPane
End Class
