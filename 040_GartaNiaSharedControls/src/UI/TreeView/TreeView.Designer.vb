Namespace UI.TreeView
Partial Class TreeView
    Inherits System.Windows.Forms.TreeView

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AllowDrop = False
        Me.Location = New System.Drawing.Point(0, 0)
        Me.FullRowSelect = False
        Me.ShowPlusMinus = True
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
