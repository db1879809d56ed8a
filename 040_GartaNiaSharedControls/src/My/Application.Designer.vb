Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports Microsoft.WindowsAPICodePack.Dialogs

Namespace My
    Public Class Application

        Private Shared WithEvents _Provider As Provider

        Public Shared Property Provider As Provider
            Get
                Return _Provider
            End Get
            Set(value As Provider)
                _Provider = value
            End Set
        End Property
#Region "Public xtensible Methods"
        Public Shared Function MsgBoxCustom(ByVal prompt As String, Optional ByVal title As String = "GartaNia", Optional ByVal yesButtonText As String = "", Optional ByVal noButtonText As String = "", Optional ByVal cancelButtonText As String = "", Optional ByVal owner As IntPtr = Nothing) As System.Windows.Forms.DialogResult
            Using taskDialog As New TaskDialog() With {.Icon = TaskDialogStandardIcon.Information, .Caption = title, .Text = prompt, .Cancelable = True, .OwnerWindowHandle = owner}

                If Not String.IsNullOrEmpty(yesButtonText) Then
                    Dim yesButton As New TaskDialogButton("save", yesButtonText) With {.[Default] = True}

                    AddHandler yesButton.Click, Sub(sender, e)
                                                    CType(CType(sender, TaskDialogButton).HostingDialog, TaskDialog).Close(TaskDialogResult.Ok)
                                                End Sub

                    taskDialog.Controls.Add(yesButton)
                End If


                If Not String.IsNullOrEmpty(noButtonText) Then
                    Dim noButton As New TaskDialogButton("close", noButtonText)
                    AddHandler noButton.Click, Sub(sender, e)
                                                   CType(CType(sender, TaskDialogButton).HostingDialog, TaskDialog).Close(TaskDialogResult.Close)
                                               End Sub
                    taskDialog.Controls.Add(noButton)
                End If

                If Not String.IsNullOrEmpty(cancelButtonText) Then
                    Dim cancelButton As New TaskDialogButton("cancel", cancelButtonText)
                    AddHandler cancelButton.Click, Sub(sender, e)
                                                       CType(CType(sender, TaskDialogButton).HostingDialog, TaskDialog).Close(TaskDialogResult.Cancel)
                                                   End Sub
                    taskDialog.Controls.Add(cancelButton)
                End If


                Dim res As TaskDialogResult = taskDialog.Show()

                Select Case res

                    Case TaskDialogResult.Ok
                        Return System.Windows.Forms.DialogResult.Yes
                    Case TaskDialogResult.Close
                        Return System.Windows.Forms.DialogResult.No
                    Case TaskDialogResult.Cancel
                        Return System.Windows.Forms.DialogResult.Cancel
                End Select
            End Using
            Return System.Windows.Forms.DialogResult.Cancel

        End Function
#End Region
    End Class
End Namespace
