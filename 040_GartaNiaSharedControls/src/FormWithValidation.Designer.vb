Partial Class FormWithValidation

#Region "Private Sub form"

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'FormWithValidation
        '
        Me.ClientSize = New System.Drawing.Size(284, 261)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormWithValidation"
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
