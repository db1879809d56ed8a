Namespace Global.GartaNia.Client.Common
    ''' <summary>
    ''' The client application's shared services as the dialogs call them: the provider and
    ''' MsgBoxCustom (held by My.Application of this library, which this class extends), message
    ''' boxes owned by a window and the application icon.
    ''' </summary>
    Public Class MyApplication
        Inherits Global.GartaNia.SharedControls.My.Application

        ''' <summary>
        ''' A message box over owner (or the active window). An exception shows its message.
        ''' helpFilePath, when given, adds a Help button that opens that file.
        ''' </summary>
        Public Shared Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing,
                                      Optional owner As System.Windows.Forms.IWin32Window = Nothing, Optional helpFilePath As String = "") As MsgBoxResult
            Dim messageButtons As System.Windows.Forms.MessageBoxButtons
            Select Case buttons And &HF
                Case MsgBoxStyle.OkCancel : messageButtons = System.Windows.Forms.MessageBoxButtons.OKCancel
                Case MsgBoxStyle.AbortRetryIgnore : messageButtons = System.Windows.Forms.MessageBoxButtons.AbortRetryIgnore
                Case MsgBoxStyle.YesNoCancel : messageButtons = System.Windows.Forms.MessageBoxButtons.YesNoCancel
                Case MsgBoxStyle.YesNo : messageButtons = System.Windows.Forms.MessageBoxButtons.YesNo
                Case MsgBoxStyle.RetryCancel : messageButtons = System.Windows.Forms.MessageBoxButtons.RetryCancel
                Case Else : messageButtons = System.Windows.Forms.MessageBoxButtons.OK
            End Select

            Dim icon As System.Windows.Forms.MessageBoxIcon
            Select Case buttons And &H70
                Case MsgBoxStyle.Critical : icon = System.Windows.Forms.MessageBoxIcon.Error
                Case MsgBoxStyle.Question : icon = System.Windows.Forms.MessageBoxIcon.Question
                Case MsgBoxStyle.Exclamation : icon = System.Windows.Forms.MessageBoxIcon.Exclamation
                Case MsgBoxStyle.Information : icon = System.Windows.Forms.MessageBoxIcon.Information
                Case Else : icon = System.Windows.Forms.MessageBoxIcon.None
            End Select

            Dim defaultButton As System.Windows.Forms.MessageBoxDefaultButton
            Select Case buttons And &H300
                Case MsgBoxStyle.DefaultButton2 : defaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button2
                Case MsgBoxStyle.DefaultButton3 : defaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button3
                Case Else : defaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1
            End Select

            Dim text As String = If(TypeOf prompt Is Exception, DirectCast(prompt, Exception).Message, Convert.ToString(prompt))

            If String.IsNullOrEmpty(title) Then
                title = "GartaNia"
            End If

            Dim result As System.Windows.Forms.DialogResult
            If String.IsNullOrEmpty(helpFilePath) Then
                result = System.Windows.Forms.MessageBox.Show(owner, text, title, messageButtons, icon, defaultButton)
            Else
                result = System.Windows.Forms.MessageBox.Show(owner, text, title, messageButtons, icon, defaultButton, 0, helpFilePath)
            End If

            Select Case result
                Case System.Windows.Forms.DialogResult.OK : Return MsgBoxResult.Ok
                Case System.Windows.Forms.DialogResult.Cancel : Return MsgBoxResult.Cancel
                Case System.Windows.Forms.DialogResult.Abort : Return MsgBoxResult.Abort
                Case System.Windows.Forms.DialogResult.Retry : Return MsgBoxResult.Retry
                Case System.Windows.Forms.DialogResult.Ignore : Return MsgBoxResult.Ignore
                Case System.Windows.Forms.DialogResult.Yes : Return MsgBoxResult.Yes
                Case Else : Return MsgBoxResult.No
            End Select
        End Function

        ''' <summary>
        ''' The icon of the running program; the standard application icon where it has none.
        ''' </summary>
        Public Shared Function GetGartaNiaIcon() As System.Drawing.Icon
            Try
                Dim entryAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly()
                If entryAssembly IsNot Nothing AndAlso Not String.IsNullOrEmpty(entryAssembly.Location) Then
                    Dim programIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(entryAssembly.Location)
                    If programIcon IsNot Nothing Then
                        Return programIcon
                    End If
                End If
            Catch ex As Exception
                Trace.WriteLine("GetGartaNiaIcon: " & ex.Message)
            End Try
            Return System.Drawing.SystemIcons.Application
        End Function
    End Class
End Namespace
