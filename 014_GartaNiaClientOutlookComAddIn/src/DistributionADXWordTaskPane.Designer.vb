<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DistributionADXWordTaskPane
    Inherits AddinExpress.WD.ADXWordTaskPane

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

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DistributionADXWordTaskPane))
        Me.DistributionPane1 = New Client.Common.DistributionPane()
        Me.SuspendLayout()
        '
        'DistributionPane1
        '
        Me.DistributionPane1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DistributionPane1.Location = New System.Drawing.Point(0, 0)
        Me.DistributionPane1.Name = "DistributionPane1"
        Me.DistributionPane1.Size = New System.Drawing.Size(300, 300)
        Me.DistributionPane1.TabIndex = 0
        '
        'DistributionADXWordTaskPane
        '
        Me.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.ClientSize = New System.Drawing.Size(300, 300)
        Me.Controls.Add(Me.DistributionPane1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "DistributionADXWordTaskPane"
        Me.Text = "Phrase library"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DistributionPane1 As Client.Common.DistributionPane
End Class
