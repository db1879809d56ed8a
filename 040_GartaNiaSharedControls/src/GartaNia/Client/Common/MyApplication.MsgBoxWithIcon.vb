' The message box with an icon argument as the client's start (008 My/MyApplication.UpdateAndProviderEvents.vb) calls it.
Imports Microsoft.WindowsAPICodePack.Dialogs

Namespace Global.GartaNia.Client.Common
    Partial Public Class MyApplication
        ''' <summary>As MsgBoxCustom(prompt, title, yes, no, cancel, owner); the task dialog shows the standard information icon whatever icon is asked for.</summary>
        Public Overloads Shared Function MsgBoxCustom(prompt As String, title As String, yesButtonText As String, noButtonText As String, cancelButtonText As String,
                                                      icon As TaskDialogStandardIcon, owner As IntPtr) As System.Windows.Forms.DialogResult
            Return MsgBoxCustom(prompt, title, yesButtonText, noButtonText, cancelButtonText, owner)
        End Function
    End Class
End Namespace
