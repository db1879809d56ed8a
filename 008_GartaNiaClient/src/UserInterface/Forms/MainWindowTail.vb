' The rest of what the main window's pieces call and no file holds, written from those callers
' (GartaNia.Explorer.vb, GartaNiaExplorer.HotKeys/.MediaExplorer/.AddressBookGroups/.TaskRefresh.vb): the note hotkey, the debug info
' window, the slide show settings, the log button, the group info and the action and picker classes
' of the task and search criteria jobs.
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.Forms
    Partial Class GartaNiaExplorer
        ''' <summary>The log button opens the log of the selected item (as Ctrl+L does).</summary>
        Private Sub ViewLogButtonItem_Click(sender As Object, e As EventArgs) Handles ViewLogButtonItem.Click
            HotKeyDown_ViewLogOfItem()
        End Sub
    End Class

    ''' <summary>
    ''' Creates a note on the item selected in a tree when the user presses the "create new note"
    ''' hotkey there: asks for the note's subject and saves the note on the item's record.
    ''' </summary>
    Public NotInheritable Class NotesKeyHandler
        Private Sub New()
        End Sub

        Public Shared Sub CreateNoteFromCurrenlySelectedItem(sender As Object, e As KeyEventArgs, owner As IWin32Window)
            If e Is Nothing Then Return
            Dim keys As Keys = e.KeyData
            If keys <> Fundamentals.Model.HotKeys.HotKey.GetShortCut(Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CreateNewNote) AndAlso
               keys <> Fundamentals.Model.HotKeys.HotKey.GetShortCut(Fundamentals.Model.HotKeys.HotKey.HotKeyAction.CreateNewNote1) Then Return
            Dim tree As UI.GartaniaTreeView.GartaniaTreeView = TryCast(sender, UI.GartaniaTreeView.GartaniaTreeView)
            Dim node As Fundamentals.Model.Nodes.NodeBase = If(tree Is Nothing, Nothing, tree.SelectedNodeBase)
            If node Is Nothing OrElse Common.MyApplication.Provider Is Nothing Then Return
            e.Handled = True
            Dim subject As String = InputBox(Label.GetLabel("@Note_Subject"), Label.GetLabel("@Note_CreateNew"), node.Name)
            If String.IsNullOrWhiteSpace(subject) Then Return
            Dim note As Fundamentals.Model.Note = Fundamentals.Model.Note.Create(Common.MyApplication.Provider)
            note.TableId = Fundamentals.Enums.Convert.NodeTypeToTableId(node.NodeType)
            note.RecordId = node.Id
            note.Subject = subject
            note.Save()
        End Sub
    End Class

    ''' <summary>Shows the client's state for support: version, server, user, open windows and memory.</summary>
    Public Class DebugInfoViewer
        Inherits Form

        Public Sub New()
            Text = "Debug info"
            Size = New Size(600, 460)
            StartPosition = FormStartPosition.CenterParent
            Dim info As New System.Text.StringBuilder()
            info.AppendLine("Version: " & Application.ProductVersion)
            If Common.MyApplication.Provider IsNot Nothing Then
                info.AppendLine("User id: " & Common.MyApplication.Provider.UserId.ToString())
            End If
            info.AppendLine("Server: " & My.Settings.GartaNiaServer)
            info.AppendLine("Memory: " & (GC.GetTotalMemory(False) \ 1024).ToString() & " KB")
            info.AppendLine("Open windows:")
            For Each form As Form In Application.OpenForms
                info.AppendLine("  " & form.GetType().FullName & " """ & form.Text & """")
            Next
            Controls.Add(New TextBox() With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = info.ToString()})
        End Sub
    End Class

    ''' <summary>The slide show settings of the media explorer: the seconds per picture and whether the show runs in a loop (user preferences).</summary>
    Public Class SlideShowPropertiesForm
        Inherits Form

        Private ReadOnly _Interval As New NumericUpDown() With {.Minimum = 1, .Maximum = 600, .Dock = DockStyle.Top}
        Private ReadOnly _Loop As New CheckBox() With {.Dock = DockStyle.Top, .Text = Label.GetLabel("@Media_PlaySlideShowInLoop")}
        Private ReadOnly _OkButton As New Button() With {.Text = Label.GetLabel("@General_Ok"), .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

        Public Sub New()
            Text = Label.GetLabel("@Media_SlideShowProperties")
            ClientSize = New Size(280, 110)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(_Loop)
            Controls.Add(_Interval)
            Controls.Add(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Label.GetLabel("@Media_SlideShowInterval")})
            Controls.Add(_OkButton)
            AcceptButton = _OkButton
            Dim preferences As Fundamentals.Model.Preferences.ApplicationUserPreferences = Common.MyApplication.ApplicationUserPreferences
            If preferences IsNot Nothing Then
                _Interval.Value = Math.Max(1, Math.Min(600, preferences.SlideShowTimerInterval))
                _Loop.Checked = preferences.PlaySlideShowInLoop
            End If
            AddHandler _OkButton.Click, Sub(sender As Object, e As EventArgs)
                                            If preferences Is Nothing Then Return
                                            preferences.SlideShowTimerInterval = CInt(_Interval.Value)
                                            preferences.PlaySlideShowInLoop = _Loop.Checked
                                        End Sub
        End Sub
    End Class

    ''' <summary>Shows a user group: its name, description, e-mail and users.</summary>
    Public NotInheritable Class LogHelper
        Private Sub New()
        End Sub

        Public Shared Sub ShowGroupInfo(group As Fundamentals.Model.Users.Group, modal As Boolean, owner As IWin32Window)
            If group Is Nothing Then Return
            Dim text As New System.Text.StringBuilder()
            text.AppendLine(group.Name)
            If Not String.IsNullOrEmpty(group.Description) Then text.AppendLine(group.Description)
            If Not String.IsNullOrEmpty(group.Email) Then text.AppendLine(group.Email)
            If group.Users IsNot Nothing AndAlso group.Users.Count > 0 Then
                text.AppendLine()
                For Each user As Fundamentals.Model.Users.User In group.Users
                    text.AppendLine(user.DisplayName)
                Next
            End If
            Common.MyApplication.MsgBox(text.ToString(), MsgBoxStyle.Information, Label.GetLabel("@General_Group"), owner)
        End Sub
    End Class

    ''' <summary>Asks for the item a new general task is attached to; TargetNode is the item chosen.</summary>
    Public Class NotificationTreeSelect
        Public Property TargetNode As Fundamentals.Model.Nodes.NodeBase
        ''' <summary>The item last chosen: a new task handed its id alone (type None) takes its type.</summary>
        Public Shared Property LastTarget As Fundamentals.Model.Nodes.NodeBase

        Public Function ShowDialog() As DialogResult
            TargetNode = Global.GartaNia.Client.Forms.TreeOrganization.NodeSelectForm.Prompt(Label.GetLabel("@Task_SelectItem"), Nothing, NodeType.File, NodeType.Folder, NodeType.Document)
            LastTarget = TargetNode
            Return If(TargetNode Is Nothing, DialogResult.Cancel, DialogResult.OK)
        End Function
    End Class
End Namespace

Namespace ActionModel
    ''' <summary>The task (notification) jobs.</summary>
    Public Class NotificationAction
        Inherits ActionBase
    End Class

    ''' <summary>The jobs on saved search criteria.</summary>
    Public Class SearchCriteriaAction
        Inherits ActionBase
    End Class
End Namespace
