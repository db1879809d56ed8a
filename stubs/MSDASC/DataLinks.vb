' Stand-in for MSDASC.DataLinks (the OLE DB Data Link dialog): PromptEdit shows the connection's
' ConnectionString for editing and writes it back on OK.
Namespace MSDASC
    Public Class DataLinks

        ''' <summary>True when the user confirmed; the connection (any object with a ConnectionString) then holds the edited text.</summary>
        Public Function PromptEdit(ByRef connection As Object) As Boolean
            Using form As New System.Windows.Forms.Form() With {.Text = "Data Link Properties", .ClientSize = New System.Drawing.Size(460, 90),
                    .FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog, .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent,
                    .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim box As New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Top, .Text = CStr(connection.ConnectionString)}
                Dim ok As New System.Windows.Forms.Button() With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Dock = System.Windows.Forms.DockStyle.Bottom}
                Dim cancel As New System.Windows.Forms.Button() With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Dock = System.Windows.Forms.DockStyle.Bottom}
                form.Controls.AddRange({box, cancel, ok})
                form.AcceptButton = ok
                form.CancelButton = cancel
                If form.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
                connection.ConnectionString = box.Text
                Return True
            End Using
        End Function

    End Class
End Namespace
