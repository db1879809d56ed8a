Namespace Global.GartaNia.Client.UserInterface.Forms
    ''' <summary>
    ''' A task dialog with a title, a header, a text and one command button per choice. Each button
    ''' carries the name of a MsgBoxForm.Jobs member in its ExecutionTag; the dialog returns that
    ''' member for the button pressed, or Jobs.Cancel when it is closed without a choice.
    ''' </summary>
    Public Class GartaNiaTaskDialog

        Public Class DialogButton
            Public Property MainText As String = String.Empty
            Public Property SubText As String = String.Empty
            Public Property Image As System.Drawing.Image
            Public Property ExecutionTag As String = String.Empty
        End Class

        Private ReadOnly _CommandButtons As New List(Of DialogButton)

        Public Property Title As String = String.Empty
        Public Property Header As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property TaskDialogIcon As DevComponents.DotNetBar.eTaskDialogIcon = DevComponents.DotNetBar.eTaskDialogIcon.None

        Public Sub SetCommandButtons(buttons As List(Of DialogButton))
            _CommandButtons.Clear()
            If buttons IsNot Nothing Then
                _CommandButtons.AddRange(buttons)
            End If
        End Sub

        Public Function ShowTaskDialogAndReturnResult(Optional owner As System.Windows.Forms.IWin32Window = Nothing) As Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs
            Dim result As Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs = Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs.Cancel
            Using dialogForm As New System.Windows.Forms.Form()
                dialogForm.Text = Title
                dialogForm.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
                dialogForm.StartPosition = If(owner Is Nothing, System.Windows.Forms.FormStartPosition.CenterScreen, System.Windows.Forms.FormStartPosition.CenterParent)
                dialogForm.MinimizeBox = False
                dialogForm.MaximizeBox = False
                dialogForm.ShowInTaskbar = False
                dialogForm.AutoSize = True
                dialogForm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink

                Dim panel As New System.Windows.Forms.FlowLayoutPanel() With {
                    .FlowDirection = System.Windows.Forms.FlowDirection.TopDown,
                    .AutoSize = True,
                    .AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink,
                    .WrapContents = False,
                    .Padding = New System.Windows.Forms.Padding(10)}
                dialogForm.Controls.Add(panel)

                panel.Controls.Add(New System.Windows.Forms.Label() With {
                    .Text = Header, .AutoSize = True, .MaximumSize = New System.Drawing.Size(460, 0),
                    .Font = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 11.0F, System.Drawing.FontStyle.Bold)})
                panel.Controls.Add(New System.Windows.Forms.Label() With {
                    .Text = Text, .AutoSize = True, .MaximumSize = New System.Drawing.Size(460, 0), .Margin = New System.Windows.Forms.Padding(3, 6, 3, 10)})

                For Each commandButton As DialogButton In _CommandButtons
                    Dim button As New System.Windows.Forms.Button() With {
                        .Text = commandButton.MainText & If(String.IsNullOrEmpty(commandButton.SubText), String.Empty, Environment.NewLine & commandButton.SubText),
                        .Image = commandButton.Image,
                        .ImageAlign = System.Drawing.ContentAlignment.MiddleLeft,
                        .TextAlign = System.Drawing.ContentAlignment.MiddleLeft,
                        .TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText,
                        .Width = 460,
                        .Height = 52,
                        .Tag = commandButton.ExecutionTag}
                    AddHandler button.Click, Sub(sender As Object, e As EventArgs)
                                                 Dim job As Global.GartaNia.UserInterface.Forms.MsgBoxForm.Jobs
                                                 If [Enum].TryParse(CStr(DirectCast(sender, System.Windows.Forms.Button).Tag), job) Then
                                                     result = job
                                                 End If
                                                 dialogForm.DialogResult = System.Windows.Forms.DialogResult.OK
                                             End Sub
                    panel.Controls.Add(button)
                Next

                dialogForm.ShowDialog(owner)
            End Using
            Return result
        End Function
    End Class
End Namespace
