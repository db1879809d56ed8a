Option Strict On

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Common
Imports GartaNia.Client.Common.DataSourceTypes
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.Account
Imports GartaNia.Client.UserInterface.Alert
Imports GartaNia.Client.UserInterface.Document
Imports GartaNia.Client.UserInterface.Project
Imports GartaNia.Client.UserInterface.Task
Imports GartaNia.Client.UserInterface.Utility
Imports GartaNia.Client.UserInterface.Worker
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Account
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Project
Imports GartaNia.Fundamentals.Model.Worker
Imports System.Drawing.Drawing2D

Namespace UserInterface.Forms

Partial Public Class GartaNiaExplorer
    Inherits Global.GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region "IMessageFilter Members"

    ''' <summary>
    ''' Walks the style menu recursively, starting at buttonChangeStyle when no item is passed. An
    ''' entry whose CommandParameter is a Color is always unchecked. Any other entry is checked only
    ''' when its parameter text equals the saved preference style name, so at most the matching
    ''' named-style entries end up checked.
    ''' </summary>
    Private Sub CheckStyleButtons(Optional buttonItemInstance As ButtonItem = Nothing)
        If buttonItemInstance Is Nothing Then
            buttonItemInstance = buttonChangeStyle
        End If

        For Each barItem As BaseItem In buttonItemInstance.SubItems
            If TypeOf barItem Is ButtonItem Then
                ' Tint entries carry a Color rather than a style name, so they can never match the
                ' stored style and are cleared.
                If TypeOf barItem.CommandParameter Is Color Then
                    DirectCast(barItem, ButtonItem).Checked = False
                Else
                    If CStr(barItem.CommandParameter) = MyApplication.ApplicationUserPreferences.Style.ToString Then
                        DirectCast(barItem, ButtonItem).Checked = True
                    Else
                        DirectCast(barItem, ButtonItem).Checked = False
                    End If
                End If
                ' Recursing into every ButtonItem covers nested submenus; an item with no SubItems
                ' ends that branch.
                CheckStyleButtons(DirectCast(barItem, ButtonItem))
            End If
        Next
    End Sub

    ''' <summary>
    ''' StyleManager applies the style and tint. The start button image is dropped for
    ''' Office2010Black and restored for any other style. Each branch only acts when the image is
    ''' not already in the wanted state, so calling this repeatedly with the same style leaves the
    ''' image alone.
    ''' </summary>
    Public Sub ChangeStyle(ByVal newStyle As DevComponents.DotNetBar.eStyle, ByVal colorTint As Color)
        StyleManager.ChangeStyle(newStyle, colorTint)
        If newStyle = DevComponents.DotNetBar.eStyle.Office2010Black AndAlso StartButton.Image IsNot Nothing Then
            StartButton.Image = Nothing
        ElseIf newStyle <> DevComponents.DotNetBar.eStyle.Office2010Black AndAlso StartButton.Image Is Nothing Then
            StartButton.Image = My.Resources.GartaNia_32x32
        End If
    End Sub

#End Region

#Region "Private Style"

    ''' <summary>
    ''' Has an event-handler signature. Button styles are fixed first, then the renderer's color
    ''' table is edited. DirectCast fails with an exception for a renderer of another type, so the
    ''' early return below is reached only when GlobalManager.Renderer is Nothing.
    ''' </summary>
    Private Sub ApplyGridBackgroundColor(sender As Object, e As EventArgs)
        Style_FixButtonStyles()

        Dim renderer As Office2007Renderer = DirectCast(GlobalManager.Renderer, Office2007Renderer)
        If renderer Is Nothing Then
            Return
        End If

        Dim colorTable As Office2007ColorTable = renderer.ColorTable

        ' The custom button color table is added only when no table of that name exists yet. This
        ' lets the handler run again after later style changes without adding duplicates.
        If colorTable.ButtonItemColors IsNot Nothing AndAlso Not colorTable.ButtonItemColors.Contains(OUTLOOK_COLOR_STYLE_NAME) Then

            Dim buttonColors As Office2007ButtonItemColorTable = New Office2007ButtonItemColorTable()
            buttonColors.Name = OUTLOOK_COLOR_STYLE_NAME

            ' A single fixed color fills every state except Default, which is white, and text is
            ' black in all states. For example, hovering, pressing and checking all show the same
            ' background, while an idle button stays white.
            Dim standardColor As Color = System.Drawing.Color.FromArgb(205, 230, 247)
            buttonColors.MouseOver = New Office2007ButtonItemStateColorTable()
            buttonColors.MouseOver.TopBackground = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOver.BottomBackground = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOver.OuterBorder = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOver.InnerBorder = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOver.Background = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOver.Text = Color.Black

            buttonColors.Checked = New Office2007ButtonItemStateColorTable()
            buttonColors.Checked.TopBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Checked.Background = New LinearGradientColorTable(standardColor)
            buttonColors.Checked.BottomBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Checked.OuterBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Checked.InnerBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Checked.Text = Color.Black

            buttonColors.Default = New Office2007ButtonItemStateColorTable()
            buttonColors.Default.TopBackground = New LinearGradientColorTable(Color.White)
            buttonColors.Default.Background = New LinearGradientColorTable(Color.White)
            buttonColors.Default.BottomBackground = New LinearGradientColorTable(Color.White)
            buttonColors.Default.OuterBorder = New LinearGradientColorTable(Color.White)
            buttonColors.Default.InnerBorder = New LinearGradientColorTable(Color.White)
            buttonColors.Default.Text = Color.Black

            buttonColors.Disabled = New Office2007ButtonItemStateColorTable()
            buttonColors.Disabled.TopBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Disabled.Background = New LinearGradientColorTable(standardColor)
            buttonColors.Disabled.BottomBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Disabled.OuterBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Disabled.InnerBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Disabled.Text = Color.Black

            buttonColors.MouseOverSplitInactive = New Office2007ButtonItemStateColorTable()
            buttonColors.MouseOverSplitInactive.TopBackground = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOverSplitInactive.Background = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOverSplitInactive.BottomBackground = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOverSplitInactive.OuterBorder = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOverSplitInactive.InnerBorder = New LinearGradientColorTable(standardColor)
            buttonColors.MouseOverSplitInactive.Text = Color.Black

            buttonColors.Pressed = New Office2007ButtonItemStateColorTable()
            buttonColors.Pressed.TopBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Pressed.Background = New LinearGradientColorTable(standardColor)
            buttonColors.Pressed.BottomBackground = New LinearGradientColorTable(standardColor)
            buttonColors.Pressed.OuterBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Pressed.InnerBorder = New LinearGradientColorTable(standardColor)
            buttonColors.Pressed.Text = Color.Black

            If colorTable.ButtonItemColors IsNot Nothing AndAlso Not colorTable.ButtonItemColors.Contains(OUTLOOK_COLOR_STYLE_NAME) Then
                colorTable.ButtonItemColors.Add(buttonColors)
            End If

        End If

        ' The grid background is forced to white on every call, whether or not the button table
        ' was added this time.
        colorTable.DataGridView.BackgroundColor = Color.White

        ' Runs last, after the custom button table and grid color have been written into the color
        ' table.
        RibbonPredefinedColorSchemes.ApplyOffice2007ColorTable()
    End Sub


    ''' <summary>
    ''' Forces each listed navigation button to Office2007 style, assigning only when the style
    ''' differs. Any exception is logged through LogFromClient instead of being raised, so
    ''' ApplyGridBackgroundColor continues with the color table work even if a button fails.
    ''' </summary>
    Private Sub Style_FixButtonStyles()
        Try
            If OrganizationButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                OrganizationButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If AddressBookButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                AddressBookButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If JournalButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                JournalButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If SearchButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                SearchButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If TaskButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                TaskButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If EPButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                EPButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If AgendaButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                AgendaButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If SigningButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                SigningButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If OneDriveButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                OneDriveButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If MailListButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                MailListButtonItem.Style = eDotNetBarStyle.Office2007
            End If

            If DigitalPostButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                DigitalPostButtonItem.Style = eDotNetBarStyle.Office2007
            End If
        Catch ex As Exception
            Log.LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a diagnostic text. It returns "Render is Nothing" when no renderer is set. Otherwise
    ''' it adds a line when SigningButtonItem has no CustomColorName and a line with its style when
    ''' that is not Office2007. An empty result means both checks passed.
    ''' </summary>
    Private Function Debug_CheckColorTable() As String
        Dim debugString As String = String.Empty

        Dim renderer As Office2007Renderer = DirectCast(GlobalManager.Renderer, Office2007Renderer)
        If renderer Is Nothing Then
            Debug_CheckColorTable = "Render is Nothing"
        Else
            Dim colorTable As Office2007ColorTable = renderer.ColorTable

            If String.IsNullOrEmpty(SigningButtonItem.CustomColorName) Then
                debugString &= vbCrLf & "CustomColorName is empty"
            End If
            If SigningButtonItem.Style <> eDotNetBarStyle.Office2007 Then
                debugString &= vbCrLf & String.Format("SigningButtonItem.Style: {0}", SigningButtonItem.Style.ToString)
            End If
            Debug_CheckColorTable = debugString
        End If

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' When True, TaskListTree_AfterNodeSelect ignores selection changes, so explorers and ribbon
    ''' stay as they are while the tree is changed in code.
    ''' </summary>
    Public Property TaskList_IsLocked As Boolean

    ''' <summary>
    ''' Nothing when the tree has not been created; CheckCreateTaskListTree creates it on demand.
    ''' Every Is…Selected property below treats that case as not selected.
    ''' </summary>
    Private ReadOnly Property SelectedTaskTreeNode As NodeBase
        Get
            If TaskListTree IsNot Nothing Then
                Return TaskListTree.SelectedNodeBase
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Agenda counts as selected either for the agenda root node or for a panel-tree button whose
    ''' Id equals PanelTreeButtons.Agenda.
    ''' </summary>
    Private ReadOnly Property IsAgendaTreeNodeSelected() As Boolean
        Get
            If SelectedTaskTreeNode Is Nothing Then
                Return False
            End If
            If SelectedTaskTreeNode.NodeType = NodeType.AgendaRoot Then
                Return True
            ElseIf SelectedTaskTreeNode.NodeType = NodeType.PanelTreeButton AndAlso SelectedTaskTreeNode.Id = PanelTreeButtons.Agenda Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Any of the three alarm root types (active, normal, iceberg) counts as an alert selection and
    ''' routes to the alert explorer.
    ''' </summary>
    Private ReadOnly Property IsAlertTreeNodeSelected() As Boolean
        Get
            If SelectedTaskTreeNode Is Nothing Then
                Return False
            End If
            If SelectedTaskTreeNode.NodeType = NodeType.ActiveAlarmRoot Then
                Return True
            ElseIf SelectedTaskTreeNode.NodeType = NodeType.NormalAlarmRoot Then
                Return True
            ElseIf SelectedTaskTreeNode.NodeType = NodeType.IcebergAlarmRoot Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Narrower than IsAlertTreeNodeSelected: only the active alarm root qualifies.
    ''' UpdateExplorersAccordingToCurrentTreeNode uses it to decide whether alerts are reloaded.
    ''' </summary>
    Private ReadOnly Property IsActiveAlertTreeNodeSelected() As Boolean
        Get
            If SelectedTaskTreeNode Is Nothing Then
                Return False
            End If
            If SelectedTaskTreeNode.NodeType = NodeType.ActiveAlarmRoot Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property IsNotificationFolderTreeNodeSelected As Boolean
        Get
            If SelectedTaskTreeNode Is Nothing Then
                Return False
            End If
            If SelectedTaskTreeNode.NodeType = NodeType.NotificationFolder Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property IsDocumentFlowFolderTreeNodeSelected As Boolean
        Get
            If SelectedTaskTreeNode Is Nothing Then
                Return False
            End If
            If SelectedTaskTreeNode.NodeType = NodeType.DocumentFlowFolder Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' True only when the alert explorer exists and is visible; a created but hidden explorer
    ''' counts as inactive.
    ''' </summary>
    Private ReadOnly Property IsAlertExplorerActive As Boolean
        Get
            If AlertExplorer IsNot Nothing AndAlso AlertExplorer.Visible Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private Sub TaskRibbonPanelLabelRender()
        TaskButtonItem.Text = GetLabel("@Task_Tasks")

        TaskEditRibbonBar.Text = GetLabel("@General_Functions")

        TaskTabItem.Text = GetLabel("@Task_Tasks")

        TaskEditButtonItem.Text = GetLabel("@General_Properties")
        TaskDeleteButtonItem.Text = GetLabel("@General_Delete")
        TaskDeleteButtonItem.Tooltip = GetLabel("@General_Delete")
        TaskMoveButtonItem.Text = GetLabel("@General_Move")
        TaskMoveButtonItem.Tooltip = GetLabel("@General_Move")
        RefreshTasksButtonItem.Text = GetLabel("@General_Refresh")
        RefreshTasksButtonItem.Tooltip = GetLabel("@General_Refresh")
        TaskLocateFileButtonItem.Text = GetLabel("@File_Locate")
        TaskLocateFileButtonItem.Tooltip = GetLabel("@File_Locate")
        TaskLocateFileButtonItem.Image = My.Resources.Locate_General_16x16
        TaskShowRelatedFilePropertiesButtonItem.Text = GetLabel("@File_ShowProperties")
        TaskShowRelatedFilePropertiesButtonItem.Tooltip = GetLabel("@File_ShowProperties")
        TaskLocateDocumentButtonItem.Text = GetLabel("@Document_Locate")
        TaskLocateDocumentButtonItem.Tooltip = GetLabel("@Document_Locate")
        TaskLocateDocumentButtonItem.Image = My.Resources.Locate_Document_16x16
        TaskShowRelatedDocumentPropertiesButtonItem.Text = GetLabel("@Document_ShowDocumentProperties")
        TaskShowRelatedDocumentPropertiesButtonItem.Tooltip = GetLabel("@Document_ShowDocumentProperties")
        TaskShowRelatedDocumentButtonItem.Text = GetLabel("@Document_ShowDocument")
        TaskShowRelatedDocumentButtonItem.Tooltip = GetLabel("@Document_ShowDocument")
    End Sub

#End Region

#Region "Click handler"

    ''' <summary>
    ''' Takes the first root node's Tag as the project NodeBase. It builds a TaskListAction carrying
    ''' that node's id, name and type, the CreateNewNoteObject job, the tree and the TaskList
    ''' explorer, then runs it through Action.Execute.
    ''' </summary>
    Private Sub CreateTaskListButtonItem_Click(sender As Object, e As EventArgs) Handles CreateTaskListButtonItem.Click
        If TaskListTree.Nodes(0) IsNot Nothing Then
            Dim project = TryCast(TaskListTree.Nodes(0).Tag, NodeBase)

            Dim taskListAction As New TaskListAction
            taskListAction.Id = project.Id
            taskListAction.Name = project.Name
            taskListAction.Type = project.NodeType
            taskListAction.Job = Job.CreateNewNoteObject
            taskListAction.OpenerType = Action.OpenerType.UnDefined
            taskListAction.Tree = TaskListTree

            taskListAction.Explorer = TaskList

            Dim actionInstance As New Action(taskListAction)
            actionInstance.Execute()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' When the visible tree gains focus, it replays the grid selection handler with the tree's
    ''' current node. This brings the ribbon and explorer state back in line with the tree.
    ''' </summary>
    Private Sub TaskListTree_GotFocus(sender As Object, e As EventArgs) Handles TaskListTree.GotFocus
        If TaskListTree.Visible Then
            NotificationExplorer_GridSelectionChanged(Nothing, TaskListTree.SelectedNode)
        End If
    End Sub

    ''' <summary>
    ''' Reacts only to a node that carries a Tag, and only while the list is unlocked. Explorers are
    ''' switched first; agenda and alert nodes then refresh the ribbon, and notification folders
    ''' pass focus to the notification grid.
    ''' </summary>
    Private Sub TaskListTree_AfterNodeSelect(sender As Object, e As AdvTreeNodeEventArgs) Handles TaskListTree.AfterNodeSelect
        If e.Node IsNot Nothing AndAlso e.Node.Tag IsNot Nothing AndAlso Not TaskList_IsLocked Then
            UpdateExplorersAccordingToCurrentTreeNode()

            If IsAgendaTreeNodeSelected OrElse IsAlertTreeNodeSelected Then
                GartaNiaExplorerTask_CheckRibbon(Notification, TaskListTree.SelectedNode)
            End If

            If IsNotificationFolderTreeNodeSelected Then
                NotificationExplorer.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The pinned-only toggle is forwarded only to a visible alert explorer; a hidden one keeps its
    ''' previous filter.
    ''' </summary>
    Private Sub TaskListTree_ShowOnlyPinnedAlertsValueChanged(ByVal newValue As Boolean) Handles TaskListTree.ShowOnlyPinnedAlertsValueChanged
        If AlertExplorer IsNot Nothing AndAlso AlertExplorer.Visible Then
            AlertExplorer.UpdateExplorerAfterShowOnlyPinnedAlertsValueChanged(newValue)
        End If
    End Sub

    ''' <summary>
    ''' Maps a folder selected in the notification explorer back to a tree node by position.
    ''' Notification folders sit under root 0 and document-flow folders under root 1, each with
    ''' Inbox at child 0 and Outbox at child 1. Other folder types change nothing. The parent is
    ''' expanded first so the selected child is visible.
    ''' </summary>
    Private Sub SelectTreeEventHandler(ByVal node As NodeBase) Handles NotificationExplorer.SelectTreeEvent
        If TypeOf node Is NotificationFolderNode Then
            Select Case DirectCast(node, NotificationFolderNode).FolderType
                Case NotificationFolder.FolderTypes.Inbox
                    If Not TaskListTree.Nodes(0).Expanded Then
                        TaskListTree.Nodes(0).Expand()
                    End If
                    TaskListTree.SelectedNode = TaskListTree.Nodes(0).Nodes(0)
                    TaskListTree.Refresh()
                Case NotificationFolder.FolderTypes.Outbox
                    If Not TaskListTree.Nodes(0).Expanded Then
                        TaskListTree.Nodes(0).Expand()
                    End If
                    TaskListTree.SelectedNode = TaskListTree.Nodes(0).Nodes(1)
                    TaskListTree.Refresh()
            End Select
        End If
        If TypeOf node Is DocumentFlowFolderNode Then
            Select Case DirectCast(node, DocumentFlowFolderNode).FolderType
                Case DocumentFlowFolder.FolderTypes.Inbox
                    If Not TaskListTree.Nodes(1).Expanded Then
                        TaskListTree.Nodes(1).Expand()
                    End If
                    TaskListTree.SelectedNode = TaskListTree.Nodes(1).Nodes(0)
                    TaskListTree.Refresh()
                Case DocumentFlowFolder.FolderTypes.Outbox
                    If Not TaskListTree.Nodes(1).Expanded Then
                        TaskListTree.Nodes(1).Expand()
                    End If
                    TaskListTree.SelectedNode = TaskListTree.Nodes(1).Nodes(1)
                    TaskListTree.Refresh()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Creates and docks a new tree only when TaskPanel does not already hold one. It returns True
    ''' in that case so the caller knows the tree is new. With Dock set to Fill, the location and
    ''' size values are overridden by the panel layout.
    ''' </summary>
    Private Function CheckCreateTaskListTree() As Boolean
        If Not TaskPanel.Controls.Contains(TaskListTree) Then
            TaskListTree = New UI.GartaniaTreeView.TaskListTree()
            TaskListTree.Dock = DockStyle.Fill
            TaskListTree.Location = New System.Drawing.Point(1, 1)
            TaskListTree.Name = "TaskListTree"
            TaskListTree.Size = New System.Drawing.Size(265, 554)
            TaskListTree.TabIndex = 1
            TaskPanel.Controls.Add(TaskListTree)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the explorer for the selected node after refreshing the task filter state. With
    ''' neither agenda nor alert selected, the notification explorer is shown. With an alert
    ''' selected, the alert explorer is shown. When agenda is selected, neither branch runs and only
    ''' the filter check takes effect. In both branches the other explorers are hidden before the
    ''' chosen one is shown.
    ''' </summary>
    Private Sub UpdateExplorersAccordingToCurrentTreeNode()

        CheckTaskFilterState()

        If IsAgendaTreeNodeSelected = False AndAlso
           IsAlertTreeNodeSelected = False Then

            HideAlertExplorer()
            HideTaskExplorer()

            CreateNotificationExplorerIfNotExists()
            If NotificationExplorer IsNot Nothing Then
                NotificationExplorer.UpdateExplorerTypeAfterTreeSelectionChanged()
            End If

            ShowNotificationExplorer()
            ' Passes the tree's current node straight to the grid selection handler, so the newly
            ' shown notification explorer starts in step with the tree.
            NotificationExplorer_GridSelectionChanged(Nothing, TaskListTree.SelectedNode)

        ElseIf IsAgendaTreeNodeSelected = False AndAlso
               IsAlertTreeNodeSelected = True Then

            HideNotificationExplorer()
            HideTaskExplorer()

            CreateAlertExplorerIfNotExists()
            If AlertExplorer IsNot Nothing Then
                AlertExplorer.UpdateExplorerTypeAfterTreeSelectionChanged()
            End If

            ShowAlertExplorer()

            ' Only the active alarm root triggers a reload of alert data; normal and iceberg roots
            ' just switch the explorer.
            If IsActiveAlertTreeNodeSelected Then
                ReloadAndUpdateAlertsInfo()
            End If

        End If

    End Sub

End Class
End Namespace
