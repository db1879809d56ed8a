' Locates an object requested from outside the explorer, such as a shortcut or command line, and
' brings the matching task, document flow, document, file, folder or OU into view. LocateOuItem
' reads ObjectType and dispatches to a loader. LoadDocumentDNO loads the document, checks view
' permission and picks a route (agenda item, OU tree, daily mail, mail list or shortcut) before
' running PerformDnoActionsAfterLocate. Task and document-flow locating first pass a Check
' function that reports problems with the form hidden. A one-shot timer raises the root form again
' 1500 ms after loading starts, and back/forward navigation records tree selections on stacks.
Imports System.ComponentModel
Imports GartaNia.Client.Common
Imports System.IO
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.Functions
Imports System.Security.Permissions
Imports System.Reflection
Imports Microsoft.Win32
Imports GartaNia.Client.UserInterface.Consolidation
Imports System.Xml.Serialization
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Attributes
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UI.GartaniaTreeView.Helpers
Imports GartaNia.Client.Types
Imports GartaNia.Client.Types.Grid
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Validation
Imports GartaNia.Fundamentals.Utils
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Settings
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Client.UserInterface.Fundamentals.DashboardGroupComponent
Imports GartaNia.Fundamentals.Model.Tasks
Imports System.Linq
Imports GartaNia.Client.UserInterface.ApplicationUser
Imports GartaNia.Fundamentals.Model.ShortedVersionOfInfo
Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.MailList
Imports GartaNia.Client.UserInterface.Fundamentals
Imports Aspose.Pdf.Annotations
Imports GartaNia.Client.UserInterface.FavouriteFolder

Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region " Private Vars "

#End Region ' Private Vars


#Region " Functions "

        ''' <summary>
        ''' notificationId carries several meanings. A positive value is a notification id. -1 means
        ''' the Unread filter. -999 to -2 are negated DocumentFlowFolder types, so -5 becomes type
        ''' 5. Only values strictly below -1000 are offset NotificationFolder types, so -1003 gives
        ''' (-1003 + 1000) * -1 = 3. The values 0 and -1000 match no branch and do nothing.
        ''' </summary>
        Public Sub LocateTaskItem(notificationId As Integer)
            Dim filters As Notification.FilterType
            Dim locatedTask As Notification

            '>= 1 - NotificationId
            '= -1 - All statuses
            '-999..-2 - DocumentFlowFolderType
            '<= -1000 - NotificationFolderType
            If (notificationId > 0) Then
                ' The result may be Nothing. CheckTaskItemForLocation turns that case into a user
                ' message and stops the locate.
                locatedTask = Notification.LoadById(My.MyApplication.Provider, notificationId, False, False, False) 'transaction not needed
                If (CheckTaskItemForLocation(locatedTask) = False) Then
                    Exit Sub
                End If

                ' Collapses the start menu so the task pane opened next is not hidden behind it.
                If (Me.StartButton.Expanded = True) Then
                    Me.StartButton.Expanded = False
                End If

                ' Raising the task button's click is how the notification explorer gets shown or
                ' created. This is why NotificationExplorer is tested for Nothing again after the
                ' click.
                If (Me.NotificationExplorer Is Nothing) OrElse (Me.NotificationExplorer.Visible = False) Then
                    If (TaskButtonItem.Visible = False) Then
                        TaskButtonItem.Visible = True
                    End If
                    TaskButtonItem.RaiseClick()
                End If

                Dim success As Boolean = False
                If (Not Me.NotificationExplorer Is Nothing) Then
                    success = Me.NotificationExplorer.FindAndLocateTask(locatedTask)
                End If
                ' Falls back to a wider status filter and retries. Unread, Read and Informed are
                ' always included. Tasks in the AssignedByYou folder also get Moved and Deleted,
                ' and Archive tasks get Deleted. The result of the retry is not checked.
                If success = False Then ' Let's try to find the record with show all document types
                    filters = Notification.FilterType.Unread
                    filters = filters Or Notification.FilterType.Read
                    filters = filters Or Notification.FilterType.Informed
                    If Not Me.NotificationExplorer Is Nothing Then

                        ' The folder type is resolved for the current user id, and the cast
                        ' expects the loaded notification to be a TaskNotification.
                        Select Case CType(locatedTask, TaskNotification).NotificationFolderType(Common.MyApplication.Provider.UserId)
                            Case NotificationFolder.FolderTypes.AssignedByYou
                                filters = filters Or Notification.FilterType.Moved
                                filters = filters Or Notification.FilterType.Deleted
                            Case NotificationFolder.FolderTypes.Archive
                                filters = filters Or Notification.FilterType.Deleted
                        End Select

                        ' The status filter must be set before the second FindAndLocateTask so the
                        ' reloaded list contains tasks in those statuses.
                        Me.NotificationExplorer.NotificationFolderExplorer.StatusFilterType = filters
                        Me.NotificationExplorer.FindAndLocateTask(locatedTask)
                    End If
                End If

            ElseIf (notificationId <= -1) Then
                ' Only the task list is checked here. Clicking the task button is expected to
                ' create it before the folder lookups below run.
                If (Me.TaskList Is Nothing) Then
                    If (TaskButtonItem.Visible = False) Then
                        TaskButtonItem.Visible = True
                    End If
                    TaskButtonItem.RaiseClick()
                End If

                Select Case notificationId
                    Case -1
                        ' For -1 the filter is reset to Unread only.
                        filters = Notification.FilterType.Unread
                        If (Not Me.TaskList Is Nothing) Then
                            Me.TaskList.TaskFilter.FillFilter(filters)
                        End If
                    Case -999 To -2
                        If (Not Me.TaskList Is Nothing) Then
                            ' Negating turns -5 into 5. IsDefined stops undefined numbers from
                            ' being used as folder types, and None is skipped as well.
                            If (System.Enum.IsDefined(GetType(GartaNia.Fundamentals.Model.Notification.DocumentFlowFolder.FolderTypes), notificationId * -1)) Then
                                Dim fldType As DocumentFlowFolder.FolderTypes = CType(notificationId * -1, DocumentFlowFolder.FolderTypes)

                                If (fldType <> DocumentFlowFolder.FolderTypes.None) Then
                                    Me.TaskList.FindAndLocateFolderByFolderTypes(fldType)
                                End If
                            End If
                        End If
                    Case Is < -1000
                        ' The cast runs before the IsDefined check below. VB allows casting any
                        ' integer to an enum, so the later guard still filters out undefined
                        ' values.
                        Dim fldType As NotificationFolder.FolderTypes = CType((notificationId + 1000) * -1, NotificationFolder.FolderTypes)

                        If (Not Me.TaskList Is Nothing) Then
                            If (System.Enum.IsDefined(GetType(GartaNia.Fundamentals.Model.Notification.NotificationFolder.FolderTypes), fldType)) Then
                                If (fldType <> NotificationFolder.FolderTypes.None) Then
                                    Me.TaskList.FindAndLocateFolderByFolderTypes(fldType)
                                End If
                            End If
                        End If
                End Select
            End If
        End Sub

        ''' <summary>
        ''' Follows the same steps as the positive branch of LocateTaskItem, but has no
        ''' filter-widening retry when the flow is not found.
        ''' </summary>
        Private Sub LocateDocumentFlowItem(documentFlowId As Integer)
            Dim locatedDocumentFlow = DocumentFlow.LoadById(My.MyApplication.Provider, documentFlowId)

            If (CheckDocumentFlowItemForLocation(locatedDocumentFlow) = False) Then Exit Sub

            If (Me.StartButton.Expanded = True) Then
                Me.StartButton.Expanded = False
            End If

            If (Me.NotificationExplorer Is Nothing) OrElse (Me.NotificationExplorer.Visible = False) Then
                If (TaskButtonItem.Visible = False) Then
                    TaskButtonItem.Visible = True
                End If
                ' Here the click is raised as a mouse event, while LocateTaskItem uses the
                ' parameterless RaiseClick.
                TaskButtonItem.RaiseClick(eEventSource.Mouse)
            End If

            Dim success As Boolean = False
            If (Not Me.NotificationExplorer Is Nothing) Then
                success = Me.NotificationExplorer.FindAndLocateDocumentFlow(locatedDocumentFlow)
            End If
        End Sub

        ''' <summary>
        ''' Returns False and shows a critical message when the notification is missing or its
        ''' folder type for the current user is Unknown. The shortcut file name is passed into the
        ''' message text when it is known.
        ''' </summary>
        Private Function CheckTaskItemForLocation(locatedItem As Notification) As Boolean
            Dim success As Boolean = True
            Dim Message As String
            Dim fileName As String = String.Empty

            ' fileName stays empty when there is no shortcut document or the BaseURI lookup
            ' throws, so the message is then built with an empty name.
            If XmlDocumentFromShortcut IsNot Nothing Then
                Try
                    fileName = Path.GetFileName(XmlDocumentFromShortcut.BaseURI)
                Catch ex As Exception
                    ' sometimes we get exceptions when we try to access filename in case of copied task
                End Try
            End If

            If (locatedItem Is Nothing) Then
                success = False
                ' This check uses Provider.CurrentUser.UserId, while LocateTaskItem reads
                ' Provider.UserId for the same folder-type lookup.
                Message = Label.GetLabel("@GartaNiaExplorer_TaskMovedOrDeleted", fileName)
            ElseIf CType(locatedItem, TaskNotification).NotificationFolderType(Common.MyApplication.Provider.CurrentUser.UserId) = NotificationFolder.FolderTypes.Unknown Then
                ' If the task is a copy that was assigned to the other TG, 
                ' a user cannot open this task because it must be unlocked and 
                ' therefore opened via his Task list
                success = False
                Message = Label.GetLabel("@GartaNiaExplorer_TaskWasNotAssignedOrCreatedByYou", fileName)
            End If

            If (success = False) Then
                ' The form is hidden while the modal message box is up and shown again once it is
                ' dismissed.
                Me.Visible = False
                MsgBox(Message, MsgBoxStyle.Critical, Label.GetLabel("@GartaNiaExplorer_ConflictWithTask"))
                Me.Visible = True
            End If

            Return success
        End Function

        ''' <summary>
        ''' Applies the same two checks as CheckTaskItemForLocation to document flows, using DocFlow
        ''' labels: missing flow, or Unknown folder type for the current user.
        ''' </summary>
        Private Function CheckDocumentFlowItemForLocation(locatedItem As DocumentFlow) As Boolean
            Dim success As Boolean = True
            Dim Message As String
            Dim fileName As String = String.Empty

            If XmlDocumentFromShortcut IsNot Nothing Then
                Try
                    fileName = Path.GetFileName(XmlDocumentFromShortcut.BaseURI)
                Catch ex As Exception
                    ' sometimes we get exceptions when we try to access filename in case of copied task
                End Try
            End If

            If (locatedItem Is Nothing) Then
                success = False
                Message = Label.GetLabel("@DocFlow_ShortcutNotValid", fileName)
            ElseIf locatedItem.DocumentFlowFolderType(Common.MyApplication.Provider.CurrentUser.UserId) = DocumentFlowFolder.FolderTypes.Unknown Then
                ' If the DocumentFlow is a copy that was assigned to the other TG, 
                ' a user cannot open this DocumentFlow because it must be unlocked and 
                ' therefore opened via his DocumentFlow list
                success = False
                Message = Label.GetLabel("@DocFlow_UnknownFlowFolderType", fileName)
            End If

            If (success = False) Then
                Me.Visible = False
                MsgBox(Message, MsgBoxStyle.Critical, Label.GetLabel("@DocFlow_Conflict"))
                Me.Visible = True
            End If

            Return success
        End Function

        ''' <summary>
        ''' Handler for timerFront, which LocateOuItem starts. It brings the root form forward once
        ''' more. If the multiple-document host is visible and the action is not "locate", it then
        ''' raises that host so it ends up above the main form. The Finally block stops the timer,
        ''' so each Start gives one tick.
        ''' </summary>
        Private Sub Timer_Tick(sender As Object, e As EventArgs)
            Common.MyApplication.Track("LocateOuItem_06")
            Dim root As Form = GetRootForm(Me)
            If Not root Is Nothing Then
                Try
                    Common.MyApplication.Track("LocateOuItem_07")
                    BringMainFormFront(root)
                    If (Not Common.MyApplication.DocumentMultipleBaseHost Is Nothing AndAlso Common.MyApplication.DocumentMultipleBaseHost.Visible) Then
                        If String.IsNullOrEmpty(ActionType) OrElse (ActionType <> "locate") Then
                            Common.MyApplication.Track("LocateOuItem_08")
                            BringMainFormFront(Common.MyApplication.DocumentMultipleBaseHost)
                        End If
                    End If
                Finally
                    Common.MyApplication.Track("LocateOuItem_09")
                    timerFront.Stop()
                    Common.MyApplication.Track("LocateOuItem_10")
                End Try
            End If
            Common.MyApplication.Track("LocateOuItem_11")
        End Sub

        ''' <summary>
        ''' Setting TopMost briefly lets BringToFront and Activate lift the window above other
        ''' applications. The original TopMost value is then restored so the form does not stay
        ''' pinned on top.
        ''' </summary>
        Public Sub BringMainFormFront(mainForm As Form)
            Dim topMost As Boolean = mainForm.TopMost
            mainForm.TopMost = True
            mainForm.BringToFront()
            mainForm.Activate()
            mainForm.TopMost = topMost
        End Sub

        ''' <summary>
        ''' Minimized windows are restored, while normal and maximized windows keep their state
        ''' through the matching ShowWindow command. SetForegroundWindow then gives the window
        ''' focus.
        ''' </summary>
        Public Sub BringToFrontRespectingState()
            Select Case Me.WindowState
                Case FormWindowState.Minimized
                    ShowWindow(Me.Handle.ToInt32, SW_RESTORE)
                Case FormWindowState.Normal
                    ShowWindow(Me.Handle.ToInt32, SW_NORMAL)
                Case FormWindowState.Maximized
                    ShowWindow(Me.Handle.ToInt32, SW_SHOWMAXIMIZED)
            End Select
            SetForegroundWindow(Me.Handle.ToInt32)
        End Sub

        ''' <summary>
        ''' Entry point for locating the requested object. ObjectType is compared case-insensitively
        ''' and decides which loader runs. An unknown type shows an error, and the form is made
        ''' visible at the end on every path.
        ''' </summary>
        Private Sub LocateOuItem()

            ' During loading, the root form is raised immediately and again by the timer 1500 ms
            ' later. The timer and its Tick handler are created only once, so repeated calls
            ' restart the same timer without adding more handlers.
            If LoadingDNO Then
                Common.MyApplication.Track("LocateOuItem_01")
                Dim root As Form = GetRootForm(Me)
                If Not root Is Nothing Then
                    Common.MyApplication.Track("LocateOuItem_02")
                    BringMainFormFront(root)
                    Common.MyApplication.Track("LocateOuItem_03")
                    If timerFront Is Nothing Then
                        Common.MyApplication.Track("LocateOuItem_04")
                        timerFront = New System.Windows.Forms.Timer()
                        timerFront.Interval = 1500
                        AddHandler timerFront.Tick, AddressOf Me.Timer_Tick
                    End If
                    Common.MyApplication.Track("LocateOuItem_05")
                    timerFront.Start()
                End If
            End If

            Dim shortcutFileName As String = String.Empty

            If XmlDocumentFromShortcut IsNot Nothing Then
                Try
                    shortcutFileName = Path.GetFileName(XmlDocumentFromShortcut.BaseURI)
                Catch ex As Exception
                    ' sometimes we get exceptions when we try to access filename in case of copied task
                End Try
            End If

            ' An empty RecordId leaves portfolioRecordId at 0, which makes LoadDocumentDNO look
            ' the document up by number. A non-numeric RecordId makes CInt throw.
            Dim portfolioRecordId As Integer
            If Not String.IsNullOrEmpty(RecordId) Then
                portfolioRecordId = CInt(RecordId)
            End If
            If ObjectType.ToLower() = "document" Then
                If IsItemShortcut Then
                    ' The shortcut id is passed only for shortcut items. Otherwise the optional
                    ' parameter defaults to 0, and the shortcutId > 0 branches are skipped.
                    LoadDocumentDNO(ItemNumber, shortcutFileName, portfolioRecordId, CurrShortcutId)
                Else
                    LoadDocumentDNO(ItemNumber, shortcutFileName, portfolioRecordId)
                End If

            ElseIf ObjectType.ToLower() = "file" Then
                If IsItemShortcut Then
                    LoadFileDNO(ItemNumber, shortcutFileName, portfolioRecordId, CurrShortcutId)
                Else
                    LoadFileDNO(ItemNumber, shortcutFileName, portfolioRecordId)
                End If
            ElseIf ObjectType.ToLower() = "filefolder" Then
                Dim pFileFldId As Integer
                ' Folder and OU ids must parse as integers. When they do not, nothing is loaded
                ' and no message is shown.
                If Integer.TryParse(ItemNumber, pFileFldId) Then
                    LoadFileFolderDNO(pFileFldId, shortcutFileName)
                End If
            ElseIf ObjectType.ToLower() = "oufolder" Then
                Dim pOuFldId As Integer
                If Integer.TryParse(ItemNumber, pOuFldId) Then
                    LoadOUFolderDNO(pOuFldId, shortcutFileName)
                End If
            ElseIf ObjectType.ToLower() = "ou" Then
                Dim pOuId As Integer
                If Integer.TryParse(ItemNumber, pOuId) Then
                    LoadOUDNO(pOuId, shortcutFileName)
                End If
            ElseIf ObjectType.ToLower() = "CreateDocumentFromTemplate".ToLower() Then
                ' Creating a document from a template uses the DNO parent and template fields
                ' rather than ItemNumber.
                LoadCreateDocumentFromTemplateDNO(DNOParentId, DNOParentType, DNOTemplateId)
            Else
                Dim message As String = Label.GetLabel("@General_IncorrectObjectType")
                MsgBox(message, MsgBoxStyle.Critical, Label.GetLabel("@General_GartaNia"))
            End If

            Me.Visible = True
        End Sub

        ''' <summary>
        ''' Before the selection changes, the currently selected node is pushed onto the back stack.
        ''' The push is skipped while the tree's ignore flag is set.
        ''' </summary>
        Private Sub OUTree_BeforeNodeSelect(ByVal sender As Object, ByVal e As DevComponents.AdvTree.AdvTreeNodeCancelEventArgs) Handles OUTree.BeforeNodeSelect
            If (Not OUTree.IgnoreSelectedNodeToBackStackPushNode) Then BackForwardNavigationControl.BackStackPushNode(OUTree.SelectedNode)
        End Sub

        ''' <param name="nodeTree">Taken from BackForward Back or Forward button sender</param>
        Private Sub BackForwardNavigationControl_NavigationClicked(ByVal sender As Object, ByVal nodeTree As DevComponents.AdvTree.Node) Handles BackForwardNavigationControl.NavigationClicked

            ' In search-results mode, back/forward leaves the search and restores the earlier view
            ' instead of changing the tree selection.
            If ParentFileControl.IsSearchResultsMode Then
                ' Remove New TabChildGroupSearchResults and go back to the state which was before the search
                ParentFileControl.RemoveNecassaryControlsAndGoBack(True, True, True, True)
            Else
                If nodeTree IsNot Nothing Then
                    ' A node with no TreeControl is no longer attached to the tree. It is removed
                    ' from both stacks so navigation cannot return to it.
                    If nodeTree.TreeControl Is Nothing Then
                        BackForwardNavigationControl.RemoveNodeFromStack(BackForwardNavigationControl.BackStack, nodeTree)
                        BackForwardNavigationControl.RemoveNodeFromStack(BackForwardNavigationControl.ForwardStack, nodeTree)
                    Else
                        ' Exceptions from selecting a stale node are swallowed, so navigation
                        ' simply does nothing in that case.
                        Try
                            OUTree.SelectedNode = nodeTree
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns True when the document was located and its follow-up actions succeeded. Every
        ''' early exit jumps to exitSub, where the result is assigned to the function name.
        ''' </summary>
        Private Function LoadDocumentDNO(fileNumber As String, shortcutFileName As String, recordId As Integer, Optional shortcutId As Integer = Nothing) As Boolean
            Dim success As Boolean = True
            Dim doc As GartaNia.Fundamentals.Model.Document
            Dim isDocExistsInSelectedNodes As Boolean = False

            ' A document already held in DocumentByDNO takes precedence. Otherwise a positive
            ' recordId loads by id, and the number lookup reads the form's ItemNumber property.
            If Not My.MyApplication.DocumentByDNO Is Nothing Then
                doc = My.MyApplication.DocumentByDNO
            Else
                If recordId > 0 Then
                    doc = GartaNia.Fundamentals.Model.Document.LoadById(My.MyApplication.Provider, recordId, False, False, False, False, False, False, False)
                Else
                    doc = GartaNia.Fundamentals.Model.Document.LoadDocumentsByNumber(My.MyApplication.Provider, Me.ItemNumber, True)
                End If
            End If

            ' Missing and deleted documents are reported together. The shortcut-specific message
            ' is used only when a shortcut file name is known, and doc may still be Nothing when
            ' it is passed.
            If (doc Is Nothing) OrElse (doc.Deleted) Then
                If String.IsNullOrEmpty(shortcutFileName) Then
                    MsgBox(Label.GetLabel("@DNExplorerCommandLine_NotFoundDoc"), MsgBoxStyle.OkOnly, "GartaNia")
                Else
                    ShowMessageForNotFoundOrDeletedDocument(doc, shortcutFileName)
                End If

                success = False
                GoTo exitSub
            End If

            ' Templates are handed to LocateTemplate and count as success without the
            ' view-permission check below.
            If doc.Type = Fundamentals.Enums.DocumentType.Template Then
                LocateTemplate(doc, Nothing, False, Nothing)
                success = True
                GoTo exitSub
            End If

            ' PermissionNeedFailed_Ignore is treated as viewable for locating, but it suppresses
            ' the follow-up actions in the agenda-item branch.
            Dim reasonForbiddenShow As DocumentAction.ReasonForbiddenShow = DocumentAction.CanViewDocument(doc)

            If reasonForbiddenShow = DocumentAction.ReasonForbiddenShow.None OrElse reasonForbiddenShow = DocumentAction.ReasonForbiddenShow.PermissionNeedFailed_Ignore Then
                ' Agenda-item documents that have no file are located through their agenda item.
                ' success is still True at this point.
                If doc.AgendaItemId > 0 AndAlso doc.FileId <= 0 Then
                    LocateAgendaItem(doc)

                    If success AndAlso reasonForbiddenShow <> DocumentAction.ReasonForbiddenShow.PermissionNeedFailed_Ignore Then
                        success = PerformDnoActionsAfterLocate(doc, shortcutFileName)
                    End If
                ElseIf (doc.IsDocumentMailList = False AndAlso doc.IsNotJournalizedDailyMailDocument = False) Then
                    ' When the parent folder is an email group, its saved open state for this
                    ' document is reset before locating.
                    If doc.ParentType = NodeType.FileFolder Then
                        Dim fldr As GartaNia.Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(GartaNia.Client.Common.MyApplication.Provider, doc.ParentId, False)
                        If Not fldr Is Nothing AndAlso fldr.FolderType = Fundamentals.Model.FileFolder.FolderTypes.EmailGroup Then
                            ' Reset Email Group if it is open for this document
                            Fundamentals.Model.FileFolder.SaveEmailGroupStateByParentAndDocumentId(GartaNia.Client.Common.MyApplication.Provider, fldr.Id, doc.Id.ToString, GartaNia.Client.Common.MyApplication.ApplicationUserPreferences.EmailGroup, True)
                        End If
                    End If

                    ' Shortcut requests go through LocateShortcut. Otherwise "properties" and
                    ' "view" locate without the virtual-root fallback, and every other action
                    ' allows it.
                    If shortcutId > 0 Then
                        success = LocateShortcut(shortcutId, doc, shortcutFileName)
                        If success Then
                            success = PerformDnoActionsAfterLocate(doc, shortcutFileName)
                        End If
                    Else
                        If ActionType = "properties" OrElse ActionType = "view" Then
                            success = LocateDocumentInOuTreeExplorer(doc, False, False)
                        Else
                            success = LocateDocumentInOuTreeExplorer(doc, False, True)
                        End If

                        If success Then
                            success = PerformDnoActionsAfterLocate(doc, shortcutFileName)
                        End If
                    End If
                ElseIf doc.IsNotJournalizedDailyMailDocument Then
                    success = LocateDocumentInDailyMailExplorer(doc)
                    If success Then
                        success = PerformDnoActionsAfterLocate(doc, shortcutFileName)
                    End If
                ElseIf doc.IsDocumentMailList Then
                    ' Mail-list documents skip PerformDnoActionsAfterLocate and keep success True.
                    ' The ByRef flag decides whether the grid row is selected further down.
                    LocateDocumentInMailListExplorer(doc, isDocExistsInSelectedNodes, True)
                End If
            Else
                ' A document the user may not view can still be shown through a shortcut when the
                ' implicit shortcut permission setting is ShowDocument. In that case success comes
                ' from the follow-up actions.
                If shortcutId > 0 AndAlso GetImplicitDocShortcutPermissionFromSettings() = SettingDropDownItemNew.ShowDocument Then
                    LocateShortcut(shortcutId, doc, shortcutFileName)
                    success = PerformDnoActionsAfterLocate(doc, shortcutFileName)
                Else
                    ShowMessageForNotAllowedDocument(doc, reasonForbiddenShow)
                    success = False
                End If
            End If

            If success Then
                ' The row can only be selected after LocateDocumentInMailListExplorer has started
                ' or queued a search and set the flag.
                If isDocExistsInSelectedNodes AndAlso Not MailListDocumentExplorer Is Nothing Then
                    ' if doc exists in selectednodes- mailgroup's items(folders+docs)
                    ' select row-document in Mail list explorer
                    MailListDocumentExplorer.LocateGridItem(doc.Id, NodeType.Document, False, -1)
                End If
            End If

exitSub:
            LoadDocumentDNO = success
        End Function

        ''' <summary>
        ''' Returns the default value of the ShortcutsAndEmailBehavior setting, read as a drop-down
        ''' item.
        ''' </summary>
        Public Function GetBehaviorFromSettings() As SettingDropDownItemNew
            Dim dropDownValue As DropDownValueNew = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.ShortcutsAndEmailBehavior).Value, DropDownValueNew)

            Return dropDownValue.Value(TypeSetting.DefaultValue)
        End Function

        ''' <summary>
        ''' Reads the Implicit_Document_Shortcut_Permissions setting the same way. LoadDocumentDNO
        ''' compares it with ShowDocument.
        ''' </summary>
        Public Function GetImplicitDocShortcutPermissionFromSettings() As SettingDropDownItemNew
            Dim dropDownValue As DropDownValueNew = CType(GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.Implicit_Document_Shortcut_Permissions).Value, DropDownValueNew)
            Return dropDownValue.Value(TypeSetting.DefaultValue)
        End Function

        ''' <summary>
        ''' Maps a behavior setting to the ActionType string that LoadDocumentDNO and Timer_Tick
        ''' check. Any other value leaves ActionType unchanged.
        ''' </summary>
        Public Sub SetAfterActionType(behavior As SettingDropDownItemNew)
            If behavior = SettingDropDownItemNew.Properties Then
                ActionType = "properties"
            ElseIf behavior = SettingDropDownItemNew.View Then
                ActionType = "view"
            ElseIf behavior = SettingDropDownItemNew.Locate Then
                ActionType = "locate"
            End If
        End Sub

        ''' <summary>
        ''' Locate Document In OU Tree Explorer
        ''' </summary>
        ''' <param name="locateInVirtualNodeIfNoParent">Put TRUE if you want to locate this Document in the top virtual combiner node "GartaNia". It might be this Document's Folder from "Coordination" / "General" which is now in Deleted, or it might be the Coordination or General node itself</param>
        Private Function LocateDocumentInOuTreeExplorer(document As GartaNia.Fundamentals.Model.Document, showErrorMessage As Boolean, locateInVirtualNodeIfNoParent As Boolean) As Boolean
            ' Builds the document's tree path, selects its parent in OUTree, checks that the
            ' selection matches, and then selects the document row in the grid. The function
            ' returns False only when OUTree is Nothing. A failed match still returns True after
            ' the fallback handling.
            Try
                ' new locating is starting, so set IsDNOBeingLoaded=true to attach custom sort in Interwrite nodes (set sort order)
                Common.MyApplication.IsDNOBeingLoaded = True
                If OUTree Is Nothing Then Return False

                ' GetTreePath replaces the new list and may return Nothing or an empty list.
                Dim path As GartaNiaObjectList(Of NodeBase) = New GartaNiaObjectList(Of NodeBase)  ' Need to declare to recognize items that have NotificationFolder nodes as the root instead of the user tasks combiner node
                path = NodeBase.GetTreePath(My.MyApplication.Provider, document.Id, NodeType.Document, NodeType.Document)

                ' In the non-journalized daily-mail view, the document's CustomData is copied onto
                ' the matching last path node.
                If (Common.MyApplication.ApplicationUserPreferences.EmailGroup = EmailGroupType.NotJounalizedDailyMail) AndAlso (path IsNot Nothing) AndAlso (path.Count > 0) Then
                    Dim lastPathItem As NodeBase = path.Last()
                    If (lastPathItem.NodeType = NodeType.Document) Then
                        If (lastPathItem.Id = document.Id) Then
                            ' this is a shortcut to the Document and the CustomData has been mapped to the lastPathItem.CustomData - we need to backmap the document's CustomData to this instance
                            CType(lastPathItem, GartaNia.Fundamentals.Model.Nodes.Document).CustomData = document.CustomData
                        End If
                    End If
                End If

                Dim success As Boolean = False

                If (path Is Nothing) OrElse (path.Count = 0) Then
                    success = False
                Else
                    ' A path counts as locatable only if it contains at least one node with
                    ' MinimumCombiner set.
                    Dim existedRootCount As Integer = path.Where(Function(n) n.MinimumCombiner = True).Count
                    If existedRootCount > 0 Then success = True
                End If

                If (success) Then
                    OUTree.LocateNode(path, document.ParentType, document.ParentId)

                    If (OUTree.SelectedNodeBase IsNot Nothing) Then
                        ' When the parent is itself a document or notebook, the tree stops at the
                        ' container above it. For a document inside document 5 inside folder 3,
                        ' the selection must be node 3 with item 5's ParentNodeType.
                        Select Case document.ParentType
                            Case NodeType.Document, NodeType.EverNoteNotebook
                                Dim item As NodeBase = Nothing
                                If (path IsNot Nothing) AndAlso (path.Count > 0) Then
                                    item = path.Where(Function(v) v.Id = document.ParentId AndAlso v.NodeType = document.ParentType).FirstOrDefault
                                End If

                                If (item IsNot Nothing) Then
                                    success = OUTree.SelectedNodeBase.Id = item.Parent AndAlso OUTree.SelectedNodeBase.NodeType = item.ParentNodeType
                                Else
                                    success = False
                                End If

                            Case Else
                                ' In every other case, the selected node must equal the document's
                                ' own parent id and type.
                                success = OUTree.SelectedNodeBase.Id = document.ParentId AndAlso OUTree.SelectedNodeBase.NodeType = document.ParentType
                        End Select
                    Else
                        success = False
                    End If
                End If

                If (success = False) Then
                    If showErrorMessage Then
                        Dim message As String = Label.GetLabel("@General_ParentObjectDeleted")
                        MsgBox(message, MsgBoxStyle.Exclamation, Label.GetLabel("@General_GartaNia"))
                    End If

                    ' On failure, the document can be placed under a virtual root for objects
                    ' without a parent. The grid is refreshed and the row selected there.
                    If locateInVirtualNodeIfNoParent Then
                        OUTree.SelectedNode = OUTree.CheckCreateDnoObjectWithoutParentRootNode()
                        If Not OUTreeExplorer Is Nothing Then
                            OUTreeExplorer.AddDnoObjectWithoutParentRoot(document)
                            OUTreeExplorer.RefreshGrid(False, False, FavouritesListFilter.All, False)
                            LocateGridItem(document.Id, NodeType.Document, path, False, -1)
                            FocusOUTreeExplorer = True
                        End If
                    Else
                        ' Without the fallback, the current node's after-select handling is re-run
                        ' to refresh the grid. If nothing is selected, the first root node is
                        ' selected instead.
                        If (OUTree.SelectedNode IsNot Nothing) Then
                            OU_AfterNodeSelect(OUTree, New AdvTreeNodeEventArgs(eTreeAction.Code, OUTree.SelectedNode))
                        ElseIf (OUTree.Nodes IsNot Nothing) AndAlso (OUTree.Nodes.Count > 0) Then
                            OUTree.SelectedNode = OUTree.Nodes(0)
                        End If
                    End If

                    ' Returns True even though the parent did not match, so callers still run
                    ' their follow-up actions.
                    Return True
                End If

                Common.MyApplication.IsDNOBeingLoaded = False

                Dim isMediaItem As Boolean = False
                ' Documents whose parent folder is of the MediaItem type are located through
                ' LocateMediaItem instead of the grid.
                If document.ParentType = NodeType.FileFolder Then
                    Dim parentFlr As GartaNia.Fundamentals.Model.FileFolder = Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, document.ParentId, False)

                    If parentFlr IsNot Nothing Then
                        isMediaItem = parentFlr.FolderType = Fundamentals.Model.FileFolder.FolderTypes.MediaItem
                    End If
                End If

                If isMediaItem Then
                    LocateMediaItem(document.Id, NodeType.Document, False)
                    Return True
                End If

                ' Selects the document row in the grid. FocusOUTreeExplorer marks that focus
                ' should move to the explorer.
                LocateGridItem(document.Id, NodeType.Document, path, False, -1)
                FocusOUTreeExplorer = True
                Return True

            Finally
                ' the new locating is finished, so set IsDNOBeingLoaded=false to prevent custom sort in Interwrite nodes (set sort order)
                Common.MyApplication.IsDNOBeingLoaded = False
            End Try
        End Function

        ''' <summary>
        ''' Creates the mail-list explorer when needed and shows its controls. It then filters to
        ''' the document's creation day and mail-list type. If the filter is already loaded it
        ''' searches immediately; otherwise it stores the filter to apply after the form loads.
        ''' Either path tells the caller through the ByRef flag to select the row.
        ''' </summary>
        Private Sub LocateDocumentInMailListExplorer(document As GartaNia.Fundamentals.Model.Document, ByRef needSelectRowInMailListDocumentExplorer As Boolean, ByVal skipLoadingItems As Boolean)
            If (Me.MailListDocumentExplorer Is Nothing) Then
                MailList_CreateMailListDocumentExplorer(False, skipLoadingItems)
            End If
            Me.MailListButtonItem.RaiseClick() ' show additional controls for DocumentMailListExplorer

            Dim filter As DocumentMailListSearchFilter = Me.DocumentMailListSearchFilter1
            Dim period As CustomTimePeriod = New CustomTimePeriod(Common.MyApplication.Provider, document.Created.Date, document.Created.Date)
            If filter.WasLoaded Then
                ' set selected Time Interval to show this document
                filter.SetFilterControlsByValues(period, document.DocumentMailList.MailListTypeId)
                ' The search is started and the flag set only when a mail-list type id greater
                ' than 0 ended up selected.
                If (filter.GetSelectedMailListTypeId > 0) Then
                    filter.OnStartSearch(Nothing)
                    needSelectRowInMailListDocumentExplorer = True
                End If
            Else
                Dim searchValue As String = String.Empty ' no need to search document after loading
                ' An empty search value queues the filter without a text search.
                filter.NeedSetFilterAfterLoadForm = New GartaNia.Client.UserInterface.MailList.MailListSearchFilter(period, document.DocumentMailList.MailListTypeId, searchValue, True)
                needSelectRowInMailListDocumentExplorer = True
            End If
            ' This only clears the local variable. The filter control itself is left untouched.
            filter = Nothing
        End Sub

#End Region ' Functions

    End Class
End Namespace
