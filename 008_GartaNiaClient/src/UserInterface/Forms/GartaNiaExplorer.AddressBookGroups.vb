' Turns the address book selection in the explorer into ActionModel.Action commands for user
' groups, letter mailing lists and their entries, and saved search criteria. Each command method
' reads the current selection and returns quietly when the selection does not fit the command.
' Otherwise it fills a fresh ActionBase subclass with ContactTree, ContactGroupExplorer, an opener
' type, the target's id, name and parent, a node type and a Job, wraps it in an Action and calls
' Execute. The opener type is Tree only while ContactTree exists and has focus, and Explorer in
' every other case. Two ByRef helpers fill a caller's ActionBase from the OU explorer or from the
' contact grid, and set it to Nothing when nothing usable is selected. A mapping function folds
' CurrentTypeNode values into the private TreeItemType enumeration.
#Region " Imports "

Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Web.Services
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.Editors
Imports DevComponents.Tree
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UI.GartaniaTreeView.ContactTypeTreeView
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.Forms.Log
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Documents
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Settings
Imports GartaNia.Fundamentals.SimpleClasses
Imports Functions
Imports Document = GartaNia.Fundamentals.Model.Documents.Document
Imports GartaNia.Fundamentals.Model.Nodes.DocuTreeView
Imports GartaNia.Fundamentals.Model.Properties

#End Region

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits BaseClasses.FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable

#Region " Classes and Enums "

    ''' <summary>
    ''' An enumeration holds the type of the anyOpener that used to perform an operation from.
    ''' </summary>
    Private Enum TreeItemType
        ''' <summary>
        ''' Contacts
        ''' </summary>
        Contact
        ''' <summary>
        ''' Letter Mailing List
        ''' </summary>
        LetterMailing
        ''' <summary>
        ''' Users
        ''' </summary>
        User
        ''' <summary>
        ''' Search Criteria
        ''' </summary>
        SearchCriteria
    End Enum

#End Region

#Region " Functions "
#Region "Groups"

    ''' <summary>
    ''' Goes ahead when GetSelectedGroup returns a group, or when exactly one selected object is a
    ''' GroupNode; any other selection does nothing. The chosen group's id, name and parent are sent
    ''' with Job AddUserToGroup. No user ids are placed on the action base here.
    ''' </summary>
    Private Sub AddUserToGroup()

        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If GetSelectedGroup() IsNot Nothing OrElse
            (selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
             TypeOf selectedObjects.Item(0) Is GroupNode) Then
            Dim selectedGroupNode As GroupNode

            ' A GroupNode at the head of the selected objects wins over GetSelectedGroup. This
            ' test only needs Count > 0, so when GetSelectedGroup let the call through, a leading
            ' GroupNode is still taken even if several objects are selected.
            If (selectedObjects.Count > 0 AndAlso TypeOf selectedObjects.Item(0) Is GroupNode) Then

                selectedGroupNode = CType(selectedObjects.Item(0), GroupNode)

            Else
                selectedGroupNode = GetSelectedGroup()
            End If

            ' A new GroupAction is built on every call, so no field carries over from an earlier
            ' command.
            Dim actionBase As ActionBase = New GroupAction


            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            ' The opener type records where the command came from. It is Tree only when
            ' ContactTree is not Nothing and holds focus; a missing or unfocused tree gives
            ' Explorer.
            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            ' Id, name, parent id and parent type are read through NodeBase, so the group's
            ' position in the tree travels with the request.
            actionBase.Id = CType(selectedGroupNode, NodeBase).Id
            actionBase.Name = CType(selectedGroupNode, NodeBase).Name
            actionBase.ParentId = CType(selectedGroupNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedGroupNode, NodeBase).ParentNodeType

            ' Type is fixed to UserGroupNode, so the Job value alone selects the add operation.
            actionBase.Type = NodeType.UserGroupNode
            actionBase.Job = Job.AddUserToGroup



            ' Building the Action from the filled base and calling Execute is the only hand-off.
            ' Nothing in this method reads a result afterwards.
            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one selected user id and a group selected in ContactTree. With no ids it
    ''' returns before the tree is read. The ids only gate the call and are not put on the action
    ''' base here.
    ''' </summary>
    Private Sub RemoveUserFromGroup()
        Dim userIds As List(Of Integer) = AB_GetSelectedUsersIds()

        If userIds.Count = 0 Then Exit Sub

        Dim groupNode As GroupNode = ContactTree.GetSelectedGroupNode

        If groupNode IsNot Nothing Then

            Dim actionBase As ActionBase = New GroupAction

            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            ' Here the group is the parent rather than the target: Id stays 0, ParentId is the
            ' group's own Id and ParentType is UserGroupNode. For a group with Id 7, the action
            ' gets Id 0 and ParentId 7.
            actionBase.Id = 0
            actionBase.Name = CType(groupNode, NodeBase).Name
            actionBase.ParentId = CType(groupNode, NodeBase).Id
            actionBase.ParentType = NodeType.UserGroupNode
            actionBase.Type = NodeType.UserGroupNode
            actionBase.Job = Job.DeleteUserFromGroup

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()

        End If

    End Sub

    ''' <summary>
    ''' Uses the same selection rule and group choice as AddUserToGroup. It sends the group's own id
    ''' and parent, and differs only in Job DeleteGroup.
    ''' </summary>
    Private Sub DeleteGroup()

        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If GetSelectedGroup() IsNot Nothing OrElse
           (selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is GroupNode) Then
            Dim selectedGroupNode As GroupNode

            If (selectedObjects.Count > 0 AndAlso TypeOf selectedObjects.Item(0) Is GroupNode) Then

                selectedGroupNode = CType(selectedObjects.Item(0), GroupNode)

            Else
                selectedGroupNode = GetSelectedGroup()
            End If

            Dim actionBase As ActionBase = New GroupAction


            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedGroupNode, NodeBase).Id
            actionBase.Name = CType(selectedGroupNode, NodeBase).Name
            actionBase.ParentId = CType(selectedGroupNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedGroupNode, NodeBase).ParentNodeType


            actionBase.Type = NodeType.UserGroupNode
            actionBase.Job = Job.DeleteGroup

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same selection rule and group choice as the other group commands, and sends Job
    ''' AttachUserGroup. The only extra step is the parent fallback below.
    ''' </summary>
    Private Sub AttachGroup()
        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If GetSelectedGroup() IsNot Nothing OrElse
           (selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is GroupNode) Then
            Dim selectedGroupNode As GroupNode

            If (selectedObjects.Count > 0 AndAlso TypeOf selectedObjects.Item(0) Is GroupNode) Then

                selectedGroupNode = CType(selectedObjects.Item(0), GroupNode)

            Else
                selectedGroupNode = GetSelectedGroup()
            End If

            Dim actionBase As ActionBase = New GroupAction


            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedGroupNode, NodeBase).Id
            actionBase.Name = CType(selectedGroupNode, NodeBase).Name
            actionBase.ParentId = CType(selectedGroupNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedGroupNode, NodeBase).ParentNodeType

            'when dragged to somewhere in the to the pane, the id will be zero
            If CType(selectedGroupNode, NodeBase).Parent = 0 Then
                ' Example: a group whose Parent is 0, dropped while tree group 12 is selected, is
                ' sent with ParentId 12 and ParentType UserGroupNode. The group selected in
                ' ContactTree thus becomes the new parent in place of the empty one.
                actionBase.ParentId = CType(ContactTree.GetSelectedGroupNode, NodeBase).Id
                actionBase.ParentType = NodeType.UserGroupNode
            End If

            actionBase.Type = NodeType.UserGroupNode
            actionBase.Job = Job.AttachUserGroup

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors AttachGroup step for step, including the fallback to the tree's selected group when
    ''' Parent is 0. It differs only in Job DetachUserGroup.
    ''' </summary>
    Private Sub DetachGroup()

        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If GetSelectedGroup() IsNot Nothing OrElse
           (selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is GroupNode) Then
            Dim selectedGroupNode As GroupNode

            If (selectedObjects.Count > 0 AndAlso TypeOf selectedObjects.Item(0) Is GroupNode) Then

                selectedGroupNode = CType(selectedObjects.Item(0), GroupNode)

            Else
                selectedGroupNode = GetSelectedGroup()
            End If

            Dim actionBase As ActionBase = New GroupAction


            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedGroupNode, NodeBase).Id
            actionBase.Name = CType(selectedGroupNode, NodeBase).Name
            actionBase.ParentId = CType(selectedGroupNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedGroupNode, NodeBase).ParentNodeType

            'when dragged to somewhere in the to the pane, the id will be zero
            If CType(selectedGroupNode, NodeBase).Parent = 0 Then
                ' Same fallback as in AttachGroup: a zero parent is replaced by the group
                ' currently selected in ContactTree.
                actionBase.ParentId = CType(ContactTree.GetSelectedGroupNode, NodeBase).Id
                actionBase.ParentType = NodeType.UserGroupNode
            End If

            actionBase.Type = NodeType.UserGroupNode
            actionBase.Job = Job.DetachUserGroup

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If

    End Sub

    ''' <summary>
    ''' After the one-user check, only the tree, explorer, opener type, Type UserGroupNode and Job
    ''' ShowUserProperties are set. Neither the user id nor any node id is placed on the action
    ''' base.
    ''' </summary>
    Private Sub ShowUserProperties()
        ' Try to get the user ids.
        Dim userIds As List(Of Integer) = AB_GetSelectedUsersIds()

        ' Only show the properties when exactly one user is selected
        If userIds.Count <> 1 Then
            Exit Sub
        End If

        Dim actionBase As ActionBase = New GroupAction

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer

        If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
        Else
            actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        End If


        actionBase.Type = NodeType.UserGroupNode
        actionBase.Job = Job.ShowUserProperties

        Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


        action.Execute()
    End Sub

    ''' <summary>
    ''' Show the user group properites
    ''' </summary>
    ''' <param name="group"></param>
    ''' <remarks></remarks>
    Public Sub UserGroup_ShowProperties(ByVal group As GartaNia.Fundamentals.Model.Users.Group)

        ' A group whose GroupId is 0 is treated like no group, so neither Nothing nor such a group
        ' opens the info view. LogHelper.ShowGroupInfo receives this form as its last argument.
        If group IsNot Nothing AndAlso group.GroupId <> 0 Then

            LogHelper.ShowGroupInfo(group, True, Me)
        End If
    End Sub

#End Region


#Region "MailingList"
    ''' <summary>
    ''' Needs no selection. The action base carries only the tree, explorer, opener type and Job
    ''' CreateLetterMailingList, with no id, name, parent or node type.
    ''' </summary>
    Private Sub CreateLetterMailingList()

        Dim actionBase As ActionBase = New ActionModel.LetterMailingListAction

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer

        If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
        Else
            actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        End If

        actionBase.Job = Job.CreateLetterMailingList

        Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


        action.Execute()

    End Sub


    ''' <summary>
    ''' Acts only when exactly one object is selected and it is a LetterMailingListNode. Two
    ''' selected lists, or a single contact, make the method do nothing.
    ''' </summary>
    Private Sub EditLetterMailingList()

        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso _
            TypeOf selectedObjects.Item(0) Is LetterMailingListNode Then

            Dim selectedLetterMailingListNode As LetterMailingListNode = _
                    CType(selectedObjects.Item(0), LetterMailingListNode)

            Dim actionBase As ActionBase = New ActionModel.LetterMailingListAction

            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            ' The list's id, name and parent identify it to the action. Type LetterMailingListNode
            ' together with Job EditLetterMailingList picks the edit path.
            actionBase.Id = CType(selectedLetterMailingListNode, NodeBase).Id
            actionBase.Name = CType(selectedLetterMailingListNode, NodeBase).Name
            actionBase.ParentId = CType(selectedLetterMailingListNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedLetterMailingListNode, NodeBase).ParentNodeType

            actionBase.Type = NodeType.LetterMailingListNode
            actionBase.Job = Job.EditLetterMailingList

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If

    End Sub

    ''' <summary>
    ''' Uses the same one-list rule and the same fields as EditLetterMailingList, and differs only
    ''' in Job DeleteLetterMailingList.
    ''' </summary>
    Private Sub DeleteLetterMailingList()
        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is LetterMailingListNode Then

            Dim selectedLetterMailingListNode As LetterMailingListNode = _
                    CType(selectedObjects.Item(0), LetterMailingListNode)


            Dim actionBase As ActionBase = New ActionModel.LetterMailingListAction

            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedLetterMailingListNode, NodeBase).Id
            actionBase.Name = CType(selectedLetterMailingListNode, NodeBase).Name
            actionBase.ParentId = CType(selectedLetterMailingListNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedLetterMailingListNode, NodeBase).ParentNodeType

            actionBase.Type = NodeType.LetterMailingListNode
            actionBase.Job = Job.DeleteLetterMailingList

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()
        End If
    End Sub
#End Region

#Region "SearchCriteria"

    ''' <summary>
    ''' Deletes one saved search criteria node. Any selection other than exactly one
    ''' SearchCriteriaNode does nothing.
    ''' </summary>
    Private Sub DeleteSearchCriteria()
        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is SearchCriteriaNode Then

            Dim selectedSearchCriteriaNode As SearchCriteriaNode = CType(selectedObjects.Item(0), SearchCriteriaNode)


            Dim actionBase As ActionBase = New SearchCriteriaAction

            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedSearchCriteriaNode, NodeBase).Id
            actionBase.Name = CType(selectedSearchCriteriaNode, NodeBase).Name
            actionBase.ParentId = CType(selectedSearchCriteriaNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedSearchCriteriaNode, NodeBase).ParentNodeType

            actionBase.Type = NodeType.SearchCriteriaNode
            actionBase.Job = Job.DeleteSearchCriteria

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)


            action.Execute()

            ' After the delete, the root grid may be left with rows but no selected row. In that
            ' case the last row is selected and the grid is redrawn. For example, with three rows
            ' left and none selected, row index 2 becomes selected; an empty grid is left alone.
            If ContactGroupExplorer.RootItemsGridView.SelectedRows.Count = 0 And ContactGroupExplorer.RootItemsGridView.Rows.Count > 0 _
            Then
                ContactGroupExplorer.RootItemsGridView.Rows(ContactGroupExplorer.RootItemsGridView.Rows.Count - 1).Selected = True
                ContactGroupExplorer.RootItemsGridView.Refresh()
            End If

        End If
    End Sub

#End Region


    ''' <summary>
    ''' Works on exactly one selected LetterMailingListNode and sends its id, name and parent with
    ''' Job ModifyLetterMailingListContactProperties. Entries selected in the explorer grid play no
    ''' part here.
    ''' </summary>
    Private Sub SetPropertiesOnLetterMailingListContacts()
        Dim selectedObjects As List(Of Object) = GetSelectedObjects()

        If selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso _
            TypeOf selectedObjects.Item(0) Is LetterMailingListNode Then


            Dim selectedLetterMailingListNode As LetterMailingListNode = _
                    CType(selectedObjects.Item(0), LetterMailingListNode)


            ' Create a new ActionBase object.
            Dim actionBase As ActionBase = New ActionModel.LetterMailingListAction


            ' Fill the actionBase.
            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedLetterMailingListNode, NodeBase).Id
            actionBase.Name = CType(selectedLetterMailingListNode, NodeBase).Name
            actionBase.ParentId = CType(selectedLetterMailingListNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedLetterMailingListNode, NodeBase).ParentNodeType

            actionBase.Type = NodeType.LetterMailingListNode
            actionBase.Job = Job.ModifyLetterMailingListContactProperties

            ' Create a new Action object representing the execution of the command.
            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)

            action.Execute()

        End If

    End Sub

    ''' <summary>
    ''' Uses the same one-list rule and sends the list's own identity with Job
    ''' SendMailToContactsOfLetterMailingList. SendMailToLetterMailingListEntry, by contrast, sends
    ''' a single entry.
    ''' </summary>
    Private Sub SendMailToContactsOfLetterMailingList()
        Dim selectedObjects As List(Of Object) = GetSelectedObjects()
        If selectedObjects IsNot Nothing AndAlso selectedObjects.Count = 1 AndAlso
            TypeOf selectedObjects.Item(0) Is LetterMailingListNode Then


            Dim selectedLetterMailingListNode As LetterMailingListNode =
                    CType(selectedObjects.Item(0), LetterMailingListNode)


            Dim actionBase As ActionBase = New ActionModel.LetterMailingListAction

            actionBase.Tree = ContactTree
            actionBase.Explorer = ContactGroupExplorer

            If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
                actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            Else
                actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
            End If

            actionBase.Id = CType(selectedLetterMailingListNode, NodeBase).Id
            actionBase.Name = CType(selectedLetterMailingListNode, NodeBase).Name
            actionBase.ParentId = CType(selectedLetterMailingListNode, NodeBase).Parent
            actionBase.ParentType = CType(selectedLetterMailingListNode, NodeBase).ParentNodeType

            actionBase.Type = NodeType.LetterMailingListNode
            actionBase.Job = Job.SendMailToContactsOfLetterMailingList

            Dim action As ActionModel.Action = New ActionModel.Action(actionBase)
            action.Execute()

        End If

    End Sub

#Region "MailingList (Entries)"


    ''' <summary>
    ''' Create a letter to the selected mailing list entries.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SendMailToLetterMailingListEntry()

        ' Entries come from the explorer grid, not from GetSelectedObjects. Nothing, an empty list
        ' or more than one entry all end the method.
        Dim entries As List(Of LetterMailinigListEntryItem) = ContactGroupExplorer.GetSelectedMailingListEntries()

        If entries Is Nothing OrElse entries.Count <> 1 Then
            Exit Sub
        End If


        Dim actionBase As ActionBase = New ActionModel.LetterMailingListEntryAction

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer

        If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
        Else
            actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        End If

        ' The entry's id is the target and the mailing list holding it is the parent. ParentId
        ' therefore comes from the wrapped LetterMailinigListEntry rather than from a tree node.
        actionBase.Id = entries.Item(0).Id
        actionBase.ParentId = entries.Item(0).LetterMailinigListEntry.LetterMailingListId
        actionBase.ParentType = NodeType.LetterMailingListNode

        actionBase.Type = NodeType.LetterMailingListNode
        actionBase.Job = Job.SendMailToLetterMailingListEntry

        Dim action As ActionModel.Action = New ActionModel.Action(actionBase)
        action.Execute()

    End Sub

    ''' <summary>
    ''' Edit the properies of the selected mailing list entry.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub EditLetterMailingListEntry()

        ' The selection check lives in this overload and the work in the public one, so other code
        ' that already holds an entry can call the public overload directly.
        Dim entries As List(Of LetterMailinigListEntryItem) = ContactGroupExplorer.GetSelectedMailingListEntries()

        If entries Is Nothing OrElse entries.Count <> 1 Then
            Exit Sub
        End If


        EditLetterMailingListEntry(entries.Item(0))

    End Sub

    ''' <summary>
    ''' Edit the properies of the selected mailing list entry.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EditLetterMailingListEntry(entry As LetterMailinigListEntryItem)
        ' A Nothing entry returns at once. The entry's LetterMailinigListEntry is read below
        ' without a further check.
        If entry Is Nothing Then
            Exit Sub
        End If

        Dim actionBase As ActionBase = New ActionModel.LetterMailingListEntryAction

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer

        If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
        Else
            actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        End If

        ' Fills the same fields as SendMailToLetterMailingListEntry: entry id as Id, owning list
        ' as parent. Only Job EditLetterMailingListEntry differs.
        actionBase.Id = entry.Id
        actionBase.ParentId = entry.LetterMailinigListEntry.LetterMailingListId
        actionBase.ParentType = NodeType.LetterMailingListNode

        actionBase.Type = NodeType.LetterMailingListNode
        actionBase.Job = Job.EditLetterMailingListEntry

        Dim action As ActionModel.Action = New ActionModel.Action(actionBase)
        action.Execute()
    End Sub


    ''' <summary>
    ''' Delete the selected mailing list entries.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteLetterMailingListEntry()

        Dim entries As List(Of LetterMailinigListEntryItem) = ContactGroupExplorer.GetSelectedMailingListEntries()

        ' Unlike the send and edit commands, any number of entries above zero is accepted here.
        If entries Is Nothing OrElse entries.Count = 0 Then
            Exit Sub
        End If


        Dim actionBase As ActionBase = New ActionModel.LetterMailingListEntryAction

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer

        If ContactTree IsNot Nothing AndAlso ContactTree.Focused Then
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
        Else
            actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        End If

        ' Only the first entry's id and list id are put on the action base, even when several
        ' entries are selected.
        actionBase.Id = entries.Item(0).Id
        actionBase.ParentId = entries.Item(0).LetterMailinigListEntry.LetterMailingListId
        actionBase.ParentType = NodeType.LetterMailingListNode

        actionBase.Type = NodeType.LetterMailingListNode

        ' The count picks the Job: one entry gives DeleteLetterMailingListEntry, and two or more
        ' give DeleteLetterMailingListEntries. For example, with three entries selected, the
        ' plural job is sent carrying the first entry's id.
        If entries.Count = 1 Then
            actionBase.Job = Job.DeleteLetterMailingListEntry
        Else
            actionBase.Job = Job.DeleteLetterMailingListEntries
        End If

        ' Create a new Action object representing the execution of the command.
        Dim action As ActionModel.Action = New ActionModel.Action(actionBase)

        action.Execute()
    End Sub

#End Region

#Region "Contact Types"

    ''' <summary>
    ''' Convert the current type of the selected node, to the item type of the object/node which are selected in the tree.
    ''' </summary>
    ''' <param name="cureentTypeND"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertCurrentTypeNodeToTreeItemType(ByVal cureentTypeND As CurrentTypeNode) As TreeItemType
        Dim treeItemType As TreeItemType

        ' Folds the CurrentTypeNode values into four TreeItemType values. Mailing list nodes map
        ' to LetterMailing. Employee, group (including local, AD and Entra ID groups), role,
        ' project, company, job, department and changer or proceeder nodes map to User. The two
        ' search criteria nodes map to SearchCriteria.
        Select Case cureentTypeND

            Case CurrentTypeNode.ALLLetterMailingList, CurrentTypeNode.ClassLetterMailingList, CurrentTypeNode.LetterMailingLists, CurrentTypeNode.LetterMailingList
                treeItemType = TreeItemType.LetterMailing
                Exit Select
            Case CurrentTypeNode.BasicEmployeesUser, CurrentTypeNode.AnEmployeeUser, CurrentTypeNode.ALLEmployeesUser, CurrentTypeNode.AGroupUser, _
                    CurrentTypeNode.Roles, CurrentTypeNode.Projects, CurrentTypeNode.ShowChangers, CurrentTypeNode.EmployeeTreeShowChangers, _
                    CurrentTypeNode.ShowProceeders, CurrentTypeNode.EmployeeTreeShowProceeders, _
                    CurrentTypeNode.ProjectShowChangers, CurrentTypeNode.ProjectShowProceeders, CurrentTypeNode.Company, CurrentTypeNode.Jobs, _
                    CurrentTypeNode.Departments, CurrentTypeNode.AllUsers, CurrentTypeNode.Groups, CurrentTypeNode.Users, CurrentTypeNode.LocalGroup, CurrentTypeNode.ADGroup, CurrentTypeNode.EntraIdGroup
                treeItemType = TreeItemType.User
                Exit Select
            Case CurrentTypeNode.ALLSearchCriteria, CurrentTypeNode.ClassSearchCriteria
                treeItemType = TreeItemType.SearchCriteria
                Exit Select

            ' Any value not named in a case above, including values added to CurrentTypeNode
            ' later, is reported as Contact. A new user or mailing list type must therefore be
            ' added to its case explicitly.
            Case Else
                treeItemType = TreeItemType.Contact
                Exit Select
        End Select


        Return treeItemType
    End Function

#End Region

    ''' <summary>
    ''' Fills the caller's ActionBase from the first item selected in the OU explorer, or sets it to
    ''' Nothing. Callers must test the reference after the call. They must also pass a non-null
    ''' instance, because the success path writes into it.
    ''' </summary>
    Private Sub GetActionBaseFromABRelateProjectsExplorer(ByRef actionBase As ActionBase)
        ' Gives up in three cases: the OU explorer is not selected and focused, it has no
        ' selection list, or its explorer type is not Person.
        If Not IsOUExplorerSelectedAndFocused() OrElse _
            CurrentOUTreeExplorer.SelectedItems Is Nothing OrElse _
             CurrentOUTreeExplorer.ExplorerType <> OUTreeExplorer.ExplorerTypeEnum.Person Then

            actionBase = Nothing
            Return
        End If

        ' FirstOrDefault yields Nothing for an empty selection list, which is handled just below
        ' the same way as the failed checks.
        Dim selectedOuItem As OUItem = CurrentOUTreeExplorer.SelectedItems.FirstOrDefault()

        If selectedOuItem Is Nothing Then
            actionBase = Nothing
            Return
        End If

        ' Tree and explorer come from the currently visible tree and hierarchy explorer, not from
        ' ContactTree and ContactGroupExplorer. On this path the opener type is always Explorer.
        actionBase.Tree = VisibleTree
        actionBase.Explorer = CurrentHierarchyItemExplorer


        actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
        actionBase.Id = selectedOuItem.Id
        actionBase.Type = selectedOuItem.Type
        ' Name and Title both take the item's Title, and type and parent come straight from the OU
        ' item.
        actionBase.Name = selectedOuItem.Title
        actionBase.Title = selectedOuItem.Title
        actionBase.ParentId = selectedOuItem.ParentId
        actionBase.ParentType = selectedOuItem.ParentType

    End Sub

    ''' <summary>
    ''' Get the actionbae from the contact group explorer.
    ''' We will use this actionbase when we executing command from eg. toolbar,
    ''' so we will not get actionbase from the commands.
    ''' </summary>
    ''' <param name="actionBase">The actionBase we want to get the info from contact explorer.</param>
    ''' <remarks></remarks>
    Private Sub GetActionBaseFromContactGroupExplorer(ByRef actionBase As ActionBase)
        ' Starts as Nothing, so a missing or hidden explorer, or an unfocused ItemsGridView, ends
        ' in the same Nothing result as an empty selection.
        Dim selectedRows As ContactItemList = Nothing

        If ContactGroupExplorer IsNot Nothing AndAlso _
                ContactGroupExplorer.Visible AndAlso ContactGroupExplorer.ItemsGridView.Focused Then

            ' Rows are read only when the explorer is visible and its item grid has focus.
            selectedRows = ContactGroupExplorer.GetSelected(True)

        End If


        If selectedRows Is Nothing OrElse selectedRows.Count = 0 Then
            actionBase = Nothing
            Return
        End If

        actionBase.Tree = ContactTree
        actionBase.Explorer = ContactGroupExplorer


        actionBase.OpenerType = ActionModel.Action.OpenerType.Explorer

        ' Only the first selected row is used; any further rows are ignored.
        Dim selectedRow As ContactItem = selectedRows(0)

        actionBase.Id = selectedRow.ContactId
        ' The node type is derived from the row's table id through Converting.TableIdToNodeType.
        ' The shortcut parent table and contact ids are copied from the row as they are.
        actionBase.Type = Converting.TableIdToNodeType(selectedRow.TableId)
        actionBase.Name = selectedRow.DisplayName
        actionBase.ShortcutParentTableId = selectedRow.ShortcutParentTableId
        actionBase.ShortcutParentContactId = selectedRow.ShortcutParentContactId

        ' Parent information
        actionBase.ParentId = selectedRow.ContactTypeId
        ' The contact's type acts as its parent: ParentId holds ContactTypeId, and ParentType is
        ' ContactTypeNode.
        actionBase.ParentType = NodeType.ContactTypeNode

        ' Clearing the local only drops this method's reference. The action base keeps the values
        ' already copied into it.
        selectedRow = Nothing

    End Sub

#End Region
End Class
End Namespace
