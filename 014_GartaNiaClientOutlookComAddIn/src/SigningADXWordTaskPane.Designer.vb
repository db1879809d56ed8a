<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SigningADXWordTaskPane
    Inherits AddinExpress.WD.ADXWordTaskPane

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SigningADXWordTaskPane))
        Me.SigningPanelControl1 = New GartaNia.Client.OutlookComAddIn.SigningPanelControl()
        Me.SuspendLayout()
        '
        'SigningPanelControl1
        '
        Me.SigningPanelControl1.AddinModule = Nothing
        Me.SigningPanelControl1.CurrentDocument = Nothing
        Me.SigningPanelControl1.Location = New System.Drawing.Point(1, 1)
        Me.SigningPanelControl1.Name = "SigningPanelControl1"
        Me.SigningPanelControl1.Size = New System.Drawing.Size(371, 657)
        Me.SigningPanelControl1.TabIndex = 0
        '
        'SigningADXWordTaskPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(392, 681)
        Me.Controls.Add(Me.SigningPanelControl1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "SigningADXWordTaskPane"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.Text = "!Signing"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SigningPanelControl1 As SigningPanelControl
End Class
