' Handles the task-sending ribbon buttons, a lazily loaded task-list cache, a nesting counter that
' suspends ribbon button checks, the recycle-bin button labels, and the enabling and visibility of
' explorer ribbon buttons. Most send handlers pick a Job from how many tasks are selected in
' TaskList or in the notification folder explorer, then pass that Job with the current
' Notification's id and subject to a context-menu Runtime and execute it. The task-list dictionary
' is built on first read and kept until ClearCasheTaskList drops it. Every
' SuspendRibbonButtonChecks call must be balanced by one ResumeRibbonButtonChecks call.
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.Grid
Imports GartaNia.Client.UserInterface.Controls
Imports System.Windows.Forms
Imports GartaNia.Client.UserInterface.Forms
Imports GridEx = DevComponents.DotNetBar.SuperGrid
Imports Functions
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Permission
Imports GartaNia.Client.UserInterface.Menu
Imports GartaNia.Client.Menu.ContextMenu
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Client.Enums


Namespace UserInterface.Forms

    Partial Public Class GartaNiaExplorer
        Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
        Implements IMessageFilter

#Region " Dictionaries "

        ''' <summary>
        ''' Does nothing when no Notification is current.
        ''' </summary>
        Private Sub TaskSendToFileButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSendToFileButtonItem.Click

            If Not Notification Is Nothing Then
                Dim _job As Job
                ' The single-selection test runs first, so if TaskList has 3 selected tasks and
                ' the folder explorer has 1, the single-task job wins. When both counts are zero,
                ' neither branch runs and _job stays at the enum's zero value.
                If Me.TaskList.SelectedTasksCount = 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
                    _job = Job.TaskSendToFileButton
                ElseIf Me.TaskList.SelectedTasksCount > 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 1 Then
                    _job = Job.TaskSendToFileTasksButton
                End If
                ' Only the job, the notification id and the subject come from the current state.
                ' Every other argument is a fixed None, 0, Nothing, empty or False value, and the
                ' same call shape is used by the file, email and clipboard handlers.
                Dim _runtime As New GartaNia.Client.Menu.ContextMenu.Runtime(_job, Notification.NotificationId, Enums.NodeType.None, Enums.TreeType.None, 0, Nothing, Enums.NodeType.None, Notification.Subject, 0, Nothing, FolderTypes.None, "", False, Enums.OfflineState.Unknown, 0, 0, False, False)
                _runtime.Execute()
            End If

        End Sub

        ''' <summary>
        ''' Unlike the other send handlers, this one ignores selection counts. It always sends the
        ''' link job through a MixedObjectsAction wrapped in an Action, rather than through a
        ''' Runtime.
        ''' </summary>
        Private Sub TaskSendToURLButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSendToURLButtonItem.Click
            If Not Notification Is Nothing Then

                Dim actionBase As ActionModel.ActionBase
                actionBase = New ActionModel.MixedObjectsAction()

                actionBase.Id = Notification.NotificationId
                actionBase.Job = Enums.Job.TaskSendToLinkButton
                Dim action As New ActionModel.Action(actionBase)
                action.Execute()
            End If

        End Sub

        ''' <summary>
        ''' Uses the same selection-count rule as the send-to-file handler, but picks the email
        ''' jobs.
        ''' </summary>
        Private Sub TaskSendToEmailButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSendToEmailButtonItem.Click
            If Not Notification Is Nothing Then
                Dim _job As Job
                If Me.TaskList.SelectedTasksCount = 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
                    _job = Job.TaskSendToEmailButton
                ElseIf Me.TaskList.SelectedTasksCount > 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 1 Then
                    _job = Job.TaskSendToEmailTasksButton
                End If
                Dim _runtime As New GartaNia.Client.Menu.ContextMenu.Runtime(_job, Notification.NotificationId, Enums.NodeType.None, Enums.TreeType.None, 0, Nothing, Enums.NodeType.None, Notification.Subject, 0, Nothing, FolderTypes.None, "", False, Enums.OfflineState.Unknown, 0, 0, False, False)
                _runtime.Execute()

            End If
        End Sub

        ''' <summary>
        ''' Uses the same selection-count rule as the send-to-file handler, but picks the clipboard
        ''' jobs.
        ''' </summary>
        Private Sub TaskSendToClipBoardButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSendToClipBoardButtonItem.Click
            If Not Notification Is Nothing Then
                Dim _job As Job
                If Me.TaskList.SelectedTasksCount = 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount = 1 Then
                    _job = Job.TaskSendToClipBoardButton
                ElseIf Me.TaskList.SelectedTasksCount > 1 OrElse Me.NotificationExplorer.NotificationFolderExplorer.SelectedTasksCount > 1 Then
                    _job = Job.TaskSendToClipBoardTasksButton
                End If
                Dim _runtime As New GartaNia.Client.Menu.ContextMenu.Runtime(_job, Notification.NotificationId, Enums.NodeType.None, Enums.TreeType.None, 0, Nothing, Enums.NodeType.None, Notification.Subject, 0, Nothing, FolderTypes.None, "", False, Enums.OfflineState.Unknown, 0, 0, False, False)
                _runtime.Execute()

            End If
        End Sub

        Private Sub TaskSendEmailButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskSendEmailButtonItem.Click
            If Not Notification Is Nothing Then
                Dim runtime As GartaNia.Client.Menu.ContextMenu.Runtime
                ' The button's Tag, converted with CInt, decides the job. A tag equal to
                ' TaskSendMailwithDocumentButton sends the document by mail, and every other value
                ' sends a link.
                If CInt(CType(TaskSendEmailButtonItem, BaseItem).Tag) = Enums.Job.TaskSendMailwithDocumentButton Then
                    runtime = New GartaNia.Client.Menu.ContextMenu.Runtime(Enums.Job.TaskSendMailwithDocumentButton, Notification.NotificationId, Enums.NodeType.None, Enums.TreeType.None, 0, Nothing, Enums.NodeType.None, Notification.Subject, 0, Nothing, FolderTypes.None, "", False, Enums.OfflineState.Unknown, 0, 0, False, False)
                Else
                    runtime = New GartaNia.Client.Menu.ContextMenu.Runtime(Enums.Job.TaskSendLinkButton, Notification.NotificationId, Enums.NodeType.None, Enums.TreeType.None, 0, Nothing, Enums.NodeType.None, Notification.Subject, 0, Nothing, FolderTypes.None, "", False, Enums.OfflineState.Unknown, 0, 0, False, False)
                End If
                runtime.Execute()
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Built on first access by loading all task lists through the application provider and
        ''' keying them by TaskListId. If two lists share an id, the first one loaded is kept. If
        ''' LoadAll returns Nothing, an empty dictionary is cached and is not reloaded until
        ''' ClearCasheTaskList runs.
        ''' </summary>
        Friend ReadOnly Property CasheTaskListDictionary() As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Integer, Fundamentals.Model.Notification.TaskList)
            Get
                If Me._CasheTaskListDictionary Is Nothing Then
                    Me._CasheTaskListDictionary = New Fundamentals.Model.GartaNiaDictionary(Of Integer, Fundamentals.Model.Notification.TaskList)()

                    Dim _taskListCollection As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Notification.TaskList)
                    _taskListCollection = Fundamentals.Model.Notification.TaskList.LoadAll(My.MyApplication.Provider)
                    If Not _taskListCollection Is Nothing Then

                        For Each _taskList As Fundamentals.Model.Notification.TaskList In _taskListCollection
                            If Not Me._CasheTaskListDictionary.ContainsKey(_taskList.TaskListId) Then
                                Me._CasheTaskListDictionary.Add(_taskList.TaskListId, _taskList)
                            End If
                        Next
                    End If
                End If

                Return Me._CasheTaskListDictionary
            End Get
        End Property

        ''' <summary>
        ''' Setting the field to Nothing makes the next read of CasheTaskListDictionary reload every
        ''' task list.
        ''' </summary>
        Friend Sub ClearCasheTaskList()
            Me._CasheTaskListDictionary = Nothing
        End Sub

        Private Property IsNewDocumentButtonEnabled() As Boolean
            Get
                Return Me._IsNewDocumentButtonEnabled
            End Get
            Set(ByVal value As Boolean)
                Me._IsNewDocumentButtonEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Write-only, so this file can set the flag but never reads it back through the property.
        ''' </summary>
        Private WriteOnly Property IsNewFileFolderButtonEnabled() As Boolean
            Set(ByVal value As Boolean)
                Me._IsNewFileFolderButtonEnabled = value
            End Set
        End Property

        Sub SetCurrentPermission(node As NodeBase, ByVal permission As PermissionHashTable)

        End Sub

        ''' <summary>
        ''' Works as a nesting counter. After two suspends and one resume, checks are still
        ''' suspended, because RibbonButtonChecksSuspended is true while the count is above zero.
        ''' </summary>
        Sub SuspendRibbonButtonChecks()
            Me.SuspendRibbonButtonChecksCounter += 1
        End Sub
        Sub ResumeRibbonButtonChecks()
            Me.SuspendRibbonButtonChecksCounter -= 1
            ' A resume without a matching suspend throws. The counter has already been decremented
            ' at that point and stays negative.
            If Me.SuspendRibbonButtonChecksCounter < 0 Then
                Throw New Exception("SuspendRibbonButtonChecksCounter < 0")

            End If
        End Sub
        ReadOnly Property RibbonButtonChecksSuspended As Boolean
            Get
                Return Me.SuspendRibbonButtonChecksCounter > 0
            End Get
        End Property

        ''' <summary>
        ''' With no item, or with an item the current user deleted, the wording depends on the
        ''' user's general permissions. An item deleted by someone else gets fixed wording. Labels
        ''' are only assigned, never reset, so when a condition below is false the texts from an
        ''' earlier call remain.
        ''' </summary>
        Public Sub SetRecycleBinButtonsNames(Optional ouItem As OU.OUItem = Nothing)
            Dim userHasDeleteAll As Boolean = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.DeleteAll)
            Dim userHasRestoreAll As Boolean = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.RestoreAll)
            Dim userHasPermDeleteAll As Boolean = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.PermDeleteAll)
            Dim userHasRestoreOwnerOwn As Boolean = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.RestoreOwnerOwn)
            Dim userHasPermDeleteShortcutAll As Boolean = CommonFunctions.GeneralPermission.HasPermission(Enums.Function.PermDeleteShortcutAll)
            If ouItem Is Nothing OrElse ouItem.DeletedById = My.MyApplication.Provider.UserId Then
                If userHasRestoreOwnerOwn Then
                    CType(Me.RestoreButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@RecycleBin_RestoreOriginalLocation")
                    CType(Me.RestoreNewButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@RecycleBin_RestoreMyDocumentsToNewLocation")
                End If

                ' AndAlso binds tighter than OrElse, so this reads as (PermDeleteShortcutAll and
                ' not PermDeleteAll) or (RestoreOwnerOwn and not all of DeleteAll, RestoreAll and
                ' PermDeleteAll). For example, a user with RestoreOwnerOwn and DeleteAll but
                ' without RestoreAll gets the "my documents" wording.
                If userHasPermDeleteShortcutAll AndAlso Not userHasPermDeleteAll OrElse userHasRestoreOwnerOwn AndAlso Not (userHasDeleteAll And userHasRestoreAll And userHasPermDeleteAll) Then
                    CType(Me.DeletePermanentlyButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@General_Delete")
                    CType(Me.EmptyRecycleBinButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@RecyceBin_DeleteMyDocuments")
                    CType(Me.EmptyRecycleBinButtonItem, DevComponents.DotNetBar.ButtonItem).Tooltip = GartaNia.Client.Label.GetLabel("@Tooltip_EmptyDocumentsDeletedByMe")
                End If
            Else
                CType(Me.RestoreButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@RecycleBin_RestoreOriginalLocation")
                CType(Me.RestoreNewButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@RecycleBin_RestoreNewLocation")
                CType(Me.DeletePermanentlyButtonItem, DevComponents.DotNetBar.ButtonItem).Text = GartaNia.Client.Label.GetLabel("@General_Delete")
            End If

            ' Layout is recalculated after the text changes so the buttons resize to the new
            ' labels, and only then are the ribbon bar and the ribbon repainted.
            Me.MainRibbon.RecalcLayout()


            Me.RecycleBinRibbonBar.RecalcLayout()
            Me.RecycleBinRibbonBar.Refresh()

            Me.MainRibbon.Refresh()

        End Sub

        ''' <summary>
        ''' Runs only on the thread that owns the menu container. When an invoke is required,
        ''' nothing is done and the call is not marshalled to the UI thread.
        ''' </summary>
        Private Sub SetButtonsBeforeCheckRibbon()
            If Not Me.UserMenuOrgItemContainer.InvokeRequired Then
                ' Administrators get the new-document button flagged disabled, and all other users
                ' get it enabled.
                Me.IsNewDocumentButtonEnabled = Not Common.MyApplication.Provider.IsAdmin
                Me.IsNewFileFolderButtonEnabled = True

                Me.CheckGlobalMenu()

                Me.ViewLogButtonItem.Enabled = False

                Me.SendDocumentUsingTemplateButtonItem.Visible = Fundamentals.Model.Email.Email.AdvancedOutlookFeaturesEnabled()

                Me.UploadEmailButton.Visible = True
                ' These three buttons are shown only when the license contains the matching
                ' module.
                Me.CreateAgendaItemButton.Visible = My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.MCMUsingAgenda)
                Me.ComposePdfButtonItem.Visible = My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.ComposePDF)
                Me.ABCreateCompanyFromCVRButtonItem.Visible = My.Application.License.HasModule(Fundamentals.Model.License.LicenseType.SpeedImportCVR)

            End If
        End Sub

        Public Property IgnoreCheckRibbonButtons() As Boolean
            Get
                Return Me._IgnoreCheckRibbonButtons
            End Get
            Set(ByVal value As Boolean)
                Me._IgnoreCheckRibbonButtons = value
            End Set
        End Property

#Region "GridSelectionChanged"

        ''' <summary>
        ''' Handles this event from four explorers and forwards the sender, item and tree node to
        ''' CheckRibbonButtons with True as the final argument.
        ''' </summary>
        Friend Sub GridSelectionChanged(sender As Object, OUitem As OU.OUItem, node As DevComponents.AdvTree.Node) Handles MediaExplorer.GridSelectionChanged, StartUpPage.GridSelectionChanged, OUTreeExplorer.GridSelectionChanged, DailyMailExplorer.GridSelectionChanged
            Me.CheckRibbonButtons(sender, OUitem, node, True)
        End Sub

#End Region

        ''' <summary>
        ''' Always disables the version, check-in/out, sending, PDF and signing buttons. Properties,
        ''' delete and share are disabled only when the flag is False.
        ''' </summary>
        Private Sub DisableExplorerRibbonButtons(disableOnlyDocumentRelatedButtons As Boolean)

            Me.CheckOutButtonItem.Enabled = False
            Me.CheckInButtonItem.Enabled = False
            Me.ShowVersionButtonItem.Enabled = False
            ' The hot-key reset depends on the selected ribbon tab. An unknown tab clears it on
            ' ShowVersionButtonItem, the media tab clears it on Media_ShowButton, and any other
            ' tab leaves hot keys as they are.
            Dim ribbonTabEnumItem As RibbonTabEnumItem = GetRibbonTabEnumItemByMainRibbonSelectedTab()
            If ribbonTabEnumItem = RibbonTabEnumItem.UnKnown Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Me.ShowVersionButtonItem, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.NotSet)
            ElseIf ribbonTabEnumItem = RibbonTabEnumItem.MediaTabItem Then
                HotKeysManager.RewritePseudoHotKeysForGartaNiaRibbonButton(Me.Media_ShowButton, Fundamentals.Model.HotKeys.HotKey.HotKeyAction.NotSet)
            End If
            Me.VersionsButtonItem.Enabled = False
            Me.SendToDigitalMailButtonItem.Enabled = False
            Me.SendToOneDriveButtonItem.Enabled = False
            Me.PdfButtonItem.Enabled = False
            Me.RequestSigningButtonItem.Enabled = False
            If Not disableOnlyDocumentRelatedButtons Then
                Me.PropertiesButtonItem.Enabled = False
                Me.DeleteButtonItem.Enabled = False
                Me.ShareButtonItem.Enabled = False
            End If

        End Sub

        ''' <summary>
        ''' The parent button starts hidden and becomes visible as soon as one sub-item is visible,
        ''' so it is shown only when it has at least one visible entry.
        ''' </summary>
        Public Sub AssertPortLinkButtonVisibility()
            Me.PortalLinkButtonItem.Visible = False
            For Each item As ButtonItem In PortalLinkButtonItem.SubItems
                If item.Visible Then
                    Me.PortalLinkButtonItem.Visible = True
                    Exit For
                End If
            Next
        End Sub


    End Class


End Namespace
