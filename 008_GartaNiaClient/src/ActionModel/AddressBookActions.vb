' The jobs of the address book's user groups and letter mailing lists, written from their callers in
' the main window (GartaNiaExplorer.AddressBookGroups.vb, GartaNiaExplorer_Ribbon.vb), and the dialog that asks for
' the name of a new group or list.
Imports System.Windows.Forms

Namespace UserInterface.Contact
    ''' <summary>Asks for a name (of a new group or letter mailing list); Ask gives Nothing on Cancel.</summary>
    Public Class NameDialog
        Inherits OkCancelDialog

        Private ReadOnly _NameBox As New TextBox() With {.Dock = DockStyle.Top}

        Public Sub New(title As String, name As String)
            MyBase.New(title, New Size(360, 130))
            _NameBox.Text = name
            AddFields(New System.Windows.Forms.Label() With {.Dock = DockStyle.Top, .Text = Client.Label.GetLabel("@General_Name")}, _NameBox)
        End Sub

        ''' <summary>
        ''' The name typed that isFree accepts, or Nothing when the user cancelled or typed none, or
        ''' typed one in use (told with the client's message).
        ''' </summary>
        Public Shared Function AskFreeName(owner As IWin32Window, title As String, name As String, isFree As Func(Of String, Boolean)) As String
            Dim typed As String = Ask(owner, title, name)
            If typed Is Nothing OrElse isFree(typed) Then Return typed
            Common.MyApplication.MsgBox(Client.Label.GetLabel("@General_AnItemWithThatNameAlreadyExist"), MsgBoxStyle.Exclamation)
            Return Nothing
        End Function

        ''' <summary>The name typed (trimmed), or Nothing when the user cancelled or typed none.</summary>
        Public Shared Function Ask(owner As IWin32Window, title As String, name As String) As String
            Using dialog As New NameDialog(title, name)
                If dialog.ShowDialog(owner) <> DialogResult.OK OrElse dialog._NameBox.Text.Trim() = "" Then Return Nothing
                Return dialog._NameBox.Text.Trim()
            End Using
        End Function
    End Class
End Namespace

Namespace ActionModel
    Partial Public Class GroupAction
        ''' <summary>
        ''' The user group jobs of the address book: a local group created under the selected group
        ''' or groups root (the name asked, a name in use refused with the client's message), a user
        ''' added to the group Id, the users selected in the explorer removed from the group ParentId,
        ''' the vCard of the user Id opened, the users selected hidden or shown again; the group Id shown
        ''' (its properties), deleted, a group chosen attached under it, or it detached from the group
        ''' ParentId. The tree's groups load again after.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return DialogResult.Cancel
            Dim contactTree As UI.GartaniaTreeView.ContactTypeTreeView = TryCast(Tree, UI.GartaniaTreeView.ContactTypeTreeView)
            Dim contactExplorer As UserInterface.Contact.ContactGroupExplorer = TryCast(Explorer, UserInterface.Contact.ContactGroupExplorer)
            Select Case Job
                Case Fundamentals.Enums.Job.GROUP_CREATE
                    Dim name As String = UserInterface.Contact.NameDialog.AskFreeName(TryCast(Owner, Form), Client.Label.GetLabel("@Generla_CreateLocalGroup"), String.Empty, Function(n) Fundamentals.Model.Users.Group.CheckName(provider, 0, n))
                    If name Is Nothing Then Return DialogResult.Cancel
                    Dim group As Fundamentals.Model.Users.Group = Fundamentals.Model.Users.Group.CreateEmptyGroup(provider)
                    group.Name = name
                    group.GroupType = Fundamentals.Model.Users.Group.GroupTypes.Local
                    If group.Save(If(Type = Fundamentals.Enums.NodeType.Group, Id, -1)) = -1 Then Return DialogResult.Cancel
                    ActionId = group.GroupId
                    If contactTree IsNot Nothing AndAlso contactTree.SelectedNode IsNot Nothing Then
                        contactTree.LoadChildNodes(contactTree.SelectedNode)
                        contactTree.SelectedNode.Expand()
                    End If
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.AddUserToGroup
                    ' A user not yet in the group chosen from all users.
                    Dim members As List(Of Integer) = provider.User.LoadUsersByGroupId(Id, False).Select(Function(u) u.UserId).ToList()
                    Dim users As List(Of Fundamentals.Model.Users.User) = Fundamentals.Model.Users.User.LoadAll(provider).Where(Function(u) Not members.Contains(u.UserId)).ToList()
                    Using picker As New UserInterface.Contact.ContactPickerDialog(Name, users)
                        If picker.ShowDialog(TryCast(Owner, Form)) <> DialogResult.OK Then Return DialogResult.Cancel
                        If Not Fundamentals.Model.Users.Group.AddUser(provider, Id, DirectCast(picker.SelectedItem, Fundamentals.Model.Users.User).UserId) Then Return DialogResult.Cancel
                    End Using
                Case Fundamentals.Enums.Job.DeleteUserFromGroup
                    If contactExplorer Is Nothing Then Return DialogResult.Cancel
                    For Each user As UserInterface.Contact.UserAndGroupItem In contactExplorer.GetSelectedItems().OfType(Of UserInterface.Contact.UserAndGroupItem)().Where(Function(i) i.TableId = Fundamentals.Enums.TableId.User)
                        Fundamentals.Model.Users.Group.RemoveUser(provider, ParentId, user.Id)
                    Next
                Case Fundamentals.Enums.Job.ToggleViewUser
                    ' The users selected in the explorer hidden, or shown again when hidden.
                    If contactExplorer Is Nothing Then Return DialogResult.Cancel
                    For Each item As UserInterface.Contact.UserAndGroupItem In contactExplorer.GetSelectedItems().OfType(Of UserInterface.Contact.UserAndGroupItem)().Where(Function(i) i.TableId = Fundamentals.Enums.TableId.User)
                        Dim user As Fundamentals.Model.Users.User = Fundamentals.Model.Users.User.LoadById(provider, item.Id)
                        If user Is Nothing Then Continue For
                        user.Hidden = Not user.Hidden
                        user.Save()
                    Next
                Case Fundamentals.Enums.Job.LoadUserVcard
                    Dim user As Fundamentals.Model.Users.User = Fundamentals.Model.Users.User.LoadById(provider, Id)
                    If user Is Nothing Then Return DialogResult.Cancel
                    ContactAction.OpenVCard(user.DisplayName, New Fundamentals.Model.Users.VCard(user).ToString())
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.VarSetEdit
                    UserInterface.Forms.LogHelper.ShowGroupInfo(Fundamentals.Model.Users.Group.LoadById(provider, Id), True, TryCast(Owner, IWin32Window))
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.DeleteGroup
                    Fundamentals.Model.Users.Group.Delete(provider, Id)
                    ReloadGroups(contactTree)
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.AttachUserGroup
                    ' A group not yet under the group Id (nor the group itself) chosen from all groups.
                    Dim children As List(Of Integer) = If(contactTree?.SelectedNode Is Nothing, New List(Of Integer), contactTree.SelectedNode.Nodes.Cast(Of DevComponents.AdvTree.Node)().Select(Function(n) TryCast(n.Tag, Fundamentals.Model.Nodes.NodeBase)).Where(Function(n) n IsNot Nothing).Select(Function(n) n.Id).ToList())
                    Dim groups As List(Of Fundamentals.Model.Part.GroupPart) = Fundamentals.Model.Users.Group.LoadAll(provider).Where(Function(g) g.GroupId <> Id AndAlso Not children.Contains(g.GroupId)).Select(AddressOf Fundamentals.Model.Users.Group.GroupToGroupPart).ToList()
                    Using picker As New UserInterface.Contact.ContactPickerDialog(Name, groups)
                        If picker.ShowDialog(TryCast(Owner, Form)) <> DialogResult.OK Then Return DialogResult.Cancel
                        Fundamentals.Model.Users.Group.InsertRelation(provider, Id, DirectCast(picker.SelectedItem, Fundamentals.Model.Part.GroupPart).PartRecordId)
                    End Using
                    ReloadGroups(contactTree)
                    Return DialogResult.OK
                Case Fundamentals.Enums.Job.DetachUserGroup
                    Fundamentals.Model.Users.Group.DeleteRelation(provider, ParentId, Id)
                    ReloadGroups(contactTree)
                    Return DialogResult.OK
                Case Else
                    Return DialogResult.Cancel
            End Select
            If contactExplorer IsNot Nothing Then contactExplorer.RefreshGrid(False, contactExplorer.CurrentChar)
            Return DialogResult.OK
        End Function

        ''' <summary>The groups of the tree's root that holds the selected node load again.</summary>
        Private Shared Sub ReloadGroups(contactTree As UI.GartaniaTreeView.ContactTypeTreeView)
            If contactTree Is Nothing OrElse contactTree.SelectedNode Is Nothing Then Return
            Dim root As DevComponents.AdvTree.Node = contactTree.SelectedNode
            While root.Parent IsNot Nothing
                root = root.Parent
            End While
            contactTree.LoadChildNodes(root)
            root.Expand()
        End Sub
    End Class

    Partial Public Class LetterMailingListAction
        ''' <summary>
        ''' The letter mailing list jobs: a list of the current user created (its name asked, a name
        ''' in use refused with the client's message), the list Id renamed or deleted. The tree's
        ''' letter mailing lists are loaded again after.
        ''' </summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return DialogResult.Cancel
            Dim list As Fundamentals.Model.LetterMailing.LetterMailingList
            Select Case Job
                Case Fundamentals.Enums.Job.CreateLetterMailingList, Fundamentals.Enums.Job.EditLetterMailingList
                    list = If(Job = Fundamentals.Enums.Job.CreateLetterMailingList, Fundamentals.Model.LetterMailing.LetterMailingList.Create(provider), Fundamentals.Model.LetterMailing.LetterMailingList.LoadById(provider, Id))
                    If list Is Nothing Then Return DialogResult.Cancel
                    Dim name As String = UserInterface.Contact.NameDialog.AskFreeName(TryCast(Owner, Form), Client.Label.GetLabel("@Addressbook_LetterMailingLists"), list.Name, Function(n) Fundamentals.Model.LetterMailing.LetterMailingList.CheckName(provider, list.LetterMailingListId, n))
                    If name Is Nothing Then Return DialogResult.Cancel
                    list.Name = name
                    If list.LetterMailingListId = 0 Then list.CreatedBy = provider.CurrentUser.UserId
                    ActionId = list.Save()
                Case Fundamentals.Enums.Job.DeleteLetterMailingList
                    Fundamentals.Model.LetterMailing.LetterMailingList.Delete(provider, Id)
                Case Else
                    Return DialogResult.Cancel
            End Select
            Dim contactTree As UI.GartaniaTreeView.ContactTypeTreeView = TryCast(Tree, UI.GartaniaTreeView.ContactTypeTreeView)
            If contactTree IsNot Nothing Then
                contactTree.LoadChildNodes(contactTree.GetLetterMailingListRootNode())
                contactTree.GetLetterMailingListRootNode().Expand()
            End If
            Return DialogResult.OK
        End Function
    End Class

    Partial Public Class LetterMailingListEntryAction
        ''' <summary>Deletes the entries selected in the explorer (the entry Id when none is) and lists the list's entries again.</summary>
        Protected Overrides Function ExecuteJob() As DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If provider Is Nothing Then Return DialogResult.Cancel
            Dim contactExplorer As UserInterface.Contact.ContactGroupExplorer = TryCast(Explorer, UserInterface.Contact.ContactGroupExplorer)
            Select Case Job
                Case Fundamentals.Enums.Job.DeleteLetterMailingListEntry, Fundamentals.Enums.Job.DeleteLetterMailingListEntries
                    Dim ids As List(Of Integer) = If(contactExplorer Is Nothing, New List(Of Integer), contactExplorer.GetSelectedMailingListEntries().Select(Function(e) e.Id).ToList())
                    If ids.Count = 0 Then ids.Add(Id)
                    For Each entryId As Integer In ids
                        Fundamentals.Model.LetterMailing.LetterMailingListEntry.Delete(provider, entryId)
                    Next
                Case Else
                    Return DialogResult.Cancel
            End Select
            If contactExplorer IsNot Nothing Then contactExplorer.RefreshLetterMailingEntriesGrid()
            Return DialogResult.OK
        End Function
    End Class
End Namespace
