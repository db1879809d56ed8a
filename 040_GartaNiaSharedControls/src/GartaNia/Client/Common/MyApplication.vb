Namespace Global.GartaNia.Client.Common
    ''' <summary>
    ''' The client application's shared services as the dialogs call them: the provider and
    ''' MsgBoxCustom (held by My.Application of this library, which this class extends), message
    ''' boxes owned by a window and the application icon.
    ''' </summary>
    Partial Public Class MyApplication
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

        ' ---- members the parts above 040 (003, 008, 014, 015) call; proposed by the 003 helper ----
        Private Shared _ApplicationUserPreferences As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences

        ''' <summary>
        ''' The preferences of the signed-in user (style, preview, ...), loaded on first use unless the program set them;
        ''' a user who has none stored gets them made for the primary monitor's size, and saved.
        ''' </summary>
        Public Shared Property ApplicationUserPreferences As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences
            Get
                If _ApplicationUserPreferences Is Nothing AndAlso Provider IsNot Nothing Then
                    _ApplicationUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.LoadByUserIdNew(Provider, Provider.UserId)
                    If _ApplicationUserPreferences Is Nothing Then
                        _ApplicationUserPreferences = Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences.Create(Provider,
                            System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width, System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height)
                        _ApplicationUserPreferences.Save()
                    End If
                End If
                Return _ApplicationUserPreferences
            End Get
            Set(value As Global.GartaNia.Fundamentals.Model.Preferences.ApplicationUserPreferences)
                _ApplicationUserPreferences = value
            End Set
        End Property

        ''' <summary>The name of this GartaNia installation; names the program's AppData folders.</summary>
        Public Shared Property GartaNiaInstanceName As String = "GartaNia"

        ''' <summary>The signed-in user's GartaNia home folder (created on first use).</summary>
        Public Shared ReadOnly Property CurrentUserHomeDirectory As String
            Get
                Dim folder As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GartaNiaInstanceName)
                System.IO.Directory.CreateDirectory(folder)
                Return folder
            End Get
        End Property

        ''' <summary>A full path for a report file in the program's report folder (created on first use).</summary>
        Public Shared Function GetReportFullPath(fileName As String) As String
            Dim folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), GartaNiaInstanceName, "Reports")
            System.IO.Directory.CreateDirectory(folder)
            Return System.IO.Path.Combine(folder, fileName)
        End Function

        ''' <summary>Replaces the provider by a fresh one for the same session (after a lost connection).</summary>
        Public Shared Sub RecreateProvider()
            If Provider IsNot Nothing Then
                Provider = Provider.Clone()
            End If
        End Sub

        ''' <summary>Closes the feature advertisement window; True when one was open (this build shows none).</summary>
        Public Shared Function CloseFeatureAd() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Shows an object form (a file form) modally; when it closes with OK and afterSave is given,
        ''' afterSave gets the saved file (the form's File) and the tree node it was opened under.
        ''' </summary>
        Public Shared Function OpenGartaniaObjectDocument(controlName As String, innerControl As System.Windows.Forms.Control, controlLabel As String, owner As System.Windows.Forms.Form,
                                                          openerType As Integer, argument1 As Object, argument2 As Object, isModal As Boolean, argument3 As Object,
                                                          parentTreeNode As DevComponents.AdvTree.Node, afterSave As Action(Of Global.GartaNia.Fundamentals.Model.File, DevComponents.AdvTree.Node)) As System.Windows.Forms.DialogResult
            Using host As New System.Windows.Forms.Form() With {.Text = controlLabel, .ShowInTaskbar = False, .StartPosition = System.Windows.Forms.FormStartPosition.CenterParent}
                host.Tag = controlName
                host.ClientSize = New System.Drawing.Size(Math.Max(innerControl.Width, 400), Math.Max(innerControl.Height, 300))
                innerControl.Dock = System.Windows.Forms.DockStyle.Fill
                host.Controls.Add(innerControl)
                Dim result As System.Windows.Forms.DialogResult = host.ShowDialog(If(owner, System.Windows.Forms.Form.ActiveForm))
                host.Controls.Remove(innerControl)
                If result = System.Windows.Forms.DialogResult.OK AndAlso afterSave IsNot Nothing Then
                    afterSave(TryCast(CallByName(innerControl, "File", CallType.Get), Global.GartaNia.Fundamentals.Model.File), parentTreeNode)
                End If
                Return result
            End Using
        End Function
    End Class
End Namespace
