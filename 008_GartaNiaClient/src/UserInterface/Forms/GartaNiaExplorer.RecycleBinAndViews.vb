' Keeps the explorer's cached users, contacts, permissions and settings fresh by running
' BackgroundWorker loops that clear or replace them after fixed sleeps, and wires the recycle-bin
' and view ribbon commands. UserStart, ContactStart and GeneralPermissionStart clear their data at
' once and start a worker only if none is busy; the DoWork loops then repeat the clear, and the
' Disposed handler cancels the per-form workers. Recycle-bin buttons build a DocumentAction from
' the selected OUItem and run it through Action. RefreshViews fills the view menus and replays the
' saved choice through ViewClick, which stores the preference, pins the view bar and refreshes the
' tree or grid.
Imports System.ComponentModel
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar

Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.Watchers
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Functions
Imports Gartania.CacheHelperFunctions
Imports GartaNia.Client.UI.TreeView
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UI.ListView
Imports GartaNia.Client.Common
Imports GartaNia.Client.Common.ApplicationTreeStripMenuRibbonTabItems
Imports GartaNia.Fundamentals.Model.Nodes

Imports GartaNia.Client.UserInterface.Dialogs
Imports GartaNia.Client.UserInterface.Dialogs.Document
Imports GartaNia.Client.UserInterface.Dialogs.AddressBook
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.UserInterface.Dialogs.Languages
Imports GartaNia.Client.UserInterface.BusinessProcessActivity
Imports GartaNia.Client.UserInterface.BusinessProcessActivity.MemorandaAndWorkflow
Imports GartaNia.Client.UserInterface.MediaExplorer
Imports GartaNia.Client.UserInterface.StartUp
Imports GartaNia.Client.Dialogs
Imports GartaNia.Client.UserInterface.Dialogs.Document.Search

Imports GartaNia.Client.UserInterface.Dialogs.Settings

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
	Inherits FormBase

	''' <summary>
	''' Declared WithEvents so the Handles clause on Contact_DoWork follows whichever worker
	''' ContactStart last assigned; reassigning the field moves the handler to the new instance.
	''' </summary>
	Private WithEvents ContactBackgroundWorker As BackgroundWorker
	''' <summary>
	''' WithEvents for the same reason: GeneralPermission_DoWork is attached to each worker that
	''' GeneralPermissionStart assigns here.
	''' </summary>
	Private WithEvents GeneralPermissionBackgroundWorker As BackgroundWorker

#Region " Setting BackgroundWorker"

	''' <summary>
	''' Starts the shared settings loop; a new worker is created only when none exists or the last
	''' one has finished, so calls made while it runs do nothing.
	''' </summary>
	Public Shared Sub SettingStart()
		If (SettingBackgroundWorker Is Nothing OrElse Not SettingBackgroundWorker.IsBusy) Then
			SettingBackgroundWorker = New BackgroundWorker
			SettingBackgroundWorker.WorkerReportsProgress = False
			SettingBackgroundWorker.RunWorkerAsync()
		End If
	End Sub
	Private Shared Sub SettingPermission_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles SettingBackgroundWorker.DoWork

		' The loop has no exit condition and no cancellation check, so once started the worker
		' keeps running until the process ends.
		While True
			' Sleeps 600000 ms (10 minutes) before the first refresh, so settings are first
			' replaced ten minutes after SettingStart rather than immediately.
			Threading.Thread.Sleep(600000)
			' When the flag is off the loop sleeps a second 10 minutes, so the flag is rechecked
			' every 20 minutes.
			If SettingBackgroundWorker_CanWork Then
				Try
					' Replaces the shared provider with a clone of the application provider, then
					' clears Setting.Value so values cached before this point are dropped.
					Gartania.Fundamentals.Model.Settings.SharedProvider = My.MyApplication.Provider.Clone

					Gartania.Fundamentals.Model.Setting.Value.Clear()
				Catch ex As Exception
					MyApplication.MsgBox(ex.Message)
				End Try
			Else
				Threading.Thread.Sleep(600000)
			End If
		End While
	End Sub
#End Region

#Region "User"
	''' <summary>
	''' Clears both user caches synchronously first, so the caller gets the clear even when the
	''' worker is already running; a failure while clearing is swallowed and the worker is still
	''' started.
	''' </summary>
	Public Sub UserStart()
		Try
			Gartania.CacheHelperFunctions.UserCache.Clear()
			Gartania.CacheHelperFunctions.UserCache.UserInformationCache.Clear()
		Catch
		End Try
		' The loop ends only when the form is disposed, so a running worker is reused and repeated
		' calls only clear the caches.
		If (UserBackgroundWorker Is Nothing OrElse Not UserBackgroundWorker.IsBusy) Then
			UserBackgroundWorker = New BackgroundWorker
			UserBackgroundWorker.WorkerReportsProgress = False
			UserBackgroundWorker.WorkerSupportsCancellation = True
			UserBackgroundWorker.RunWorkerAsync()
		End If
	End Sub
	Private Sub User_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles UserBackgroundWorker.DoWork
		' Cancellation is checked only once per pass, after the sleep, so after CancelAsync the
		' loop can take up to 10 minutes to stop.
		While Not DirectCast(sender, BackgroundWorker).CancellationPending
			' The first pass clears the caches again at once, right after UserStart did; while the
			' form is hidden nothing is cleared and the loop only waits.
			If MyBase.Visible Then
				Try
					Gartania.CacheHelperFunctions.UserCache.Clear()
					Gartania.CacheHelperFunctions.UserCache.UserInformationCache.Clear()
				Catch ex As Exception
					MyBase.MsgBox(ex.Message)
				Finally
					' Sleeping in Finally keeps the 10-minute period even when clearing throws, so
					' an error is reported at most once per period.
					Threading.Thread.Sleep(600000) 'sleep 10 minutes
				End Try
			Else
				Threading.Thread.Sleep(600000) 'sleep 10 minutes
			End If
		End While
	End Sub
#End Region


#Region "_Contact"

	''' <summary>
	''' Same pattern as UserStart for the contact cache: clear now, then start a worker only if none
	''' is busy.
	''' </summary>
	Public Sub ContactStart()
		Try
			ContactCache.ContactCache.Clear()
		Catch
		End Try
		If (ContactBackgroundWorker Is Nothing OrElse Not ContactBackgroundWorker.IsBusy) Then
			ContactBackgroundWorker = New BackgroundWorker
			ContactBackgroundWorker.WorkerReportsProgress = False
			ContactBackgroundWorker.WorkerSupportsCancellation = True
			ContactBackgroundWorker.RunWorkerAsync()
		End If
	End Sub
	Private Sub Contact_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles ContactBackgroundWorker.DoWork

		While Not DirectCast(sender, BackgroundWorker).CancellationPending
			' Visible form: contacts are cleared every 240000 ms (4 minutes); hidden form: the
			' loop waits 10 minutes between checks and clears nothing.
			If MyBase.Visible Then
				Try

					ContactCache.ContactCache.Clear()
				Catch ex As Exception
					MyBase.MsgBox(ex.Message)
				Finally
					Threading.Thread.Sleep(240000)
				End Try
			Else
				Threading.Thread.Sleep(600000)
			End If
		End While

	End Sub
#End Region

	''' <summary>
	''' Drops GeneralPermission only when the provider reports LoggedUserUsed; otherwise the current
	''' value stays until the worker's first visible pass clears it.
	''' </summary>
	Public Sub GeneralPermissionStart()
		Try
			If Common.MyApplication.Provider.LoggedUserUsed Then
				GeneralPermission = Nothing
			End If

		Catch
		End Try
		If (GeneralPermissionBackgroundWorker Is Nothing OrElse Not GeneralPermissionBackgroundWorker.IsBusy) Then
			GeneralPermissionBackgroundWorker = New BackgroundWorker
			GeneralPermissionBackgroundWorker.WorkerReportsProgress = False
			GeneralPermissionBackgroundWorker.WorkerSupportsCancellation = True
			GeneralPermissionBackgroundWorker.RunWorkerAsync()
		End If
	End Sub
	Private Sub GeneralPermission_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles GeneralPermissionBackgroundWorker.DoWork

		While Not DirectCast(sender, BackgroundWorker).CancellationPending
			' UpdateRunningStatus runs on every pass, visible or not, so it is called once at
			' start and then every 10 minutes for the life of the worker.
			MyApplication.UpdateRunningStatus()
			If MyBase.Visible Then
				Try
					' Each visible pass sets GeneralPermission to Nothing, so the permission set
					' held by the form is discarded every 10 minutes.
					GeneralPermission = Nothing
				Catch ex As Exception
					MyBase.MsgBox(ex.Message)
				Finally
					Threading.Thread.Sleep(600000)
				End Try
			Else
				Threading.Thread.Sleep(600000)
			End If
		End While

	End Sub


	''' <summary>
	''' Requests cancellation of the per-form workers when the form is disposed; the
	''' null-conditional skips workers that were never started. The shared settings worker is not in
	''' this list, and because the loops in this file check cancellation only after sleeping, they
	''' may run for up to 10 minutes after disposal.
	''' </summary>
	Private Sub GartaNiaExplorer_DisposedStopWorkers(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
		UserBackgroundWorker?.CancelAsync()
		ContactBackgroundWorker?.CancelAsync()
		GeneralPermissionBackgroundWorker?.CancelAsync()
		DesktopAlertsWorker?.CancelAsync()
		AlertBackgroundWorker?.CancelAsync()
	End Sub

#Region "EmptyRecycleBinItem"

	''' <summary>
	''' Empties the whole recycle bin: unlike the restore and delete handlers, no item Id, Type or
	''' parent is set, only the tree, explorer, ribbon opener and job.
	''' </summary>
	Private Sub EmptyRecycleBinButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmptyRecycleBinButtonItem.Click
		Dim selectedJob As Job = Job.EMPTY_RECYCLEBIN
		Dim documentAction As ActionBase = New DocumentAction(Nothing)
		documentAction.Tree = OUTree
		documentAction.Explorer = OUTreeExplorer
		documentAction.OpenerType = Action.OpenerType.Ribbon

		documentAction.Job = selectedJob

		Dim nNote As New Action(documentAction)
		nNote.Execute()
	End Sub

#End Region

#Region "ChangeStatusDoc"
	Private Sub RestoreButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RestoreButtonItem.Click
		Dim selectedJob As Job
		' More than one selected document switches to the DAILYMAIL job variant: 3 selected gives
		' RESTORE_DOCUMENT_DAILYMAIL, while 1 selected, none, or a missing explorer gives
		' RESTORE_DOCUMENT.
		If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.SelectedDocumentsCount(True) > 1 Then
			selectedJob = Job.RESTORE_DOCUMENT_DAILYMAIL
		Else
			selectedJob = Job.RESTORE_DOCUMENT
		End If

		Dim documentAction As ActionBase = New DocumentAction(Nothing)
		documentAction.Tree = OUTree
		documentAction.Explorer = OUTreeExplorer
		documentAction.OpenerType = Action.OpenerType.Ribbon

		' The current OUItem supplies identity and parent and is read without a null check, so
		' OUItem has to be set whenever this button can be clicked.
		documentAction.Id = OUItem.Id
		documentAction.Type = OUItem.Type

		documentAction.Name = OUItem.ItemName
		documentAction.ParentId = OUItem.ParentId
		documentAction.ParentType = OUItem.ParentType

		documentAction.Job = selectedJob

		Dim nNote As New Action(documentAction)
		nNote.Execute()
	End Sub

	Private Sub RestoreNewButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RestoreNewButtonItem.Click
		Dim selectedJob As Job
		' Same selection rule as RestoreButtonItem_Click, choosing between the two new-version
		' restore jobs.
		If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.SelectedDocumentsCount(True) > 1 Then
			selectedJob = Job.RESTORE_NEW_DOCUMENT_VERSION_DAILYMAIL
		Else
			selectedJob = Job.RESTORE_NEW_DOCUMENT_VERSION
		End If

		Dim documentAction As ActionBase = New DocumentAction(Nothing)
		documentAction.Tree = OUTree
		documentAction.Explorer = OUTreeExplorer
		documentAction.OpenerType = Action.OpenerType.Ribbon

		documentAction.Id = OUItem.Id
		documentAction.Type = OUItem.Type

		documentAction.Name = OUItem.ItemName
		documentAction.ParentId = OUItem.ParentId
		documentAction.ParentType = OUItem.ParentType

		documentAction.Job = selectedJob

		Dim nNote As New Action(documentAction)
		nNote.Execute()
	End Sub

	Private Sub DeletePremanantlyButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeletePermanentlyButtonItem.Click
		Dim selectedJob As Job
		' Same rule for permanent deletion: more than one selected document uses
		' DELETE_DOCUMENT_FROM_RECYCLEBIN_DAILYMAIL.
		If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.SelectedDocumentsCount(True) > 1 Then
			selectedJob = Job.DELETE_DOCUMENT_FROM_RECYCLEBIN_DAILYMAIL
		Else
			selectedJob = Job.DELETE_DOCUMENT_FROM_RECYCLEBIN
		End If

		Dim documentAction As ActionBase = New DocumentAction(Nothing)
		documentAction.Tree = OUTree
		documentAction.Explorer = OUTreeExplorer
		documentAction.OpenerType = Action.OpenerType.Ribbon

		documentAction.Id = OUItem.Id
		documentAction.Type = OUItem.Type

		documentAction.Name = OUItem.ItemName
		documentAction.ParentId = OUItem.ParentId
		documentAction.ParentType = OUItem.ParentType
		documentAction.Job = selectedJob

		Dim nNote As New Action(documentAction)
		nNote.Execute()
	End Sub
#End Region

#Region "RecycleBinTab Accessibility"
	Private Sub RecycleBinRibbonTabItem_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecycleBinRibbonTabItem.VisibleChanged
		If RecycleBinRibbonTabItem.Visible Then
			' The empty button is enabled when either the administration permission or the
			' administration-and-user-only permission is held, and this is re-evaluated each time
			' the tab becomes visible.
			EmptyRecycleBinButtonItem.Enabled = GeneralPermission.HasPermission([Function].EMPTY_RECYCLE_BIN_ADMINISTRATION) OrElse GeneralPermission.HasPermission([Function].EMPTY_RECYCLE_BIN_ADMINISTRATION_AND_USER_ONLY)
			' Checking the tab lets the CheckedChanged handler below enable the shortcuts of the
			' recycle bin panel's ribbon bars when the state changes.
			RecycleBinRibbonTabItem.Checked = True
			RecycleBinRibbonTabItem.RecalcSize()
			RecycleBinRibbonTabItem.Refresh()
		End If
		' The main ribbon is refreshed on both show and hide so its layout follows the tab's
		' visibility.
		MainRibbon.Refresh()
	End Sub

	Private Sub RecycleBinRibbonTabItem_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RecycleBinRibbonTabItem.CheckedChanged
		' Shortcuts are enabled only on checking; unchecking leaves them untouched here.
		If RecycleBinRibbonTabItem.Checked Then
			RibbonPanel_SetAllChildRibbonBarsShortcutsEnabled(RecycleBinRibbonPanel)
		End If
	End Sub

#End Region

#Region "MySubs for VIEW"
	''' <summary>
	''' Rebuilds both view menus from scratch: each starts with a built-in default entry (ViewId 0,
	''' localised default name), followed by the loaded default or shared views of its table; views
	''' of any other table are not added.
	''' </summary>
	Friend Sub RefreshViews()
		Dim views As Gartania.Fundamentals.Model.GartaNiaObjectList(Of Gartania.Fundamentals.Model.View) = Gartania.Fundamentals.Model.View.LoadAll(My.MyApplication.Provider, Gartania.Fundamentals.Model.View.TypeLoadAll.OnlyDefaultOrShared)
		DocumentViewButtonItem.SubItems.Clear()
		Dim v As Gartania.Fundamentals.Model.View = Gartania.Fundamentals.Model.View.Create(My.MyApplication.Provider)
		v.ViewId = 0
		v.Name = Label.GetLabel("@General_DefaultView")
		v.TableId = Fundamentals.Enums.TableId.DOCUMENT_VIEW

		Dim bi As New ButtonItem
		bi.Tag = v
		bi.Text = v.Name
		DocumentViewButtonItem.SubItems.Add(bi)
		' Handlers go on fresh ButtonItems because SubItems were cleared above; every entry shares
		' ViewClick, which reads the View back from Tag.
		AddHandler bi.Click, AddressOf Me.ViewClick

		FileViewButtonItem.SubItems.Clear()
		v = Gartania.Fundamentals.Model.View.Create(My.MyApplication.Provider)
		v.ViewId = 0
		v.Name = Label.GetLabel("@General_DefaultView")
		v.TableId = Fundamentals.Enums.TableId.FILE_VIEW

		Dim bi_file As New ButtonItem
		bi_file.Tag = v
		bi_file.Text = v.Name
		FileViewButtonItem.SubItems.Add(bi_file)
		AddHandler bi_file.Click, AddressOf Me.ViewClick

		Dim bi2 As ButtonItem
		Dim vdoc, vfile As Boolean
		Dim vdocId As Integer = MyApplication.ApplicationUserPreferences.DocumentViewId
		Dim vfileId As Integer = MyApplication.ApplicationUserPreferences.FileViewId
		FileViewButtonItem.Text = Label.GetLabel("@General_FileView")
		DocumentViewButtonItem.Text = Label.GetLabel("@General_DocumentView")
		' A loaded view whose ViewId equals the saved preference is added first and then clicked,
		' so ViewClick finds it in Parent.SubItems when it unchecks the siblings and checks it.
		If views IsNot Nothing AndAlso views.Count > 0 Then
			For Each vv As Gartania.Fundamentals.Model.View In views
				bi2 = New ButtonItem
				bi2.Tag = vv
				bi2.Text = Label.GetLabelIfIsLabel(vv.Name)
				AddHandler bi2.Click, AddressOf Me.ViewClick
				If vv.TableId = Fundamentals.Enums.TableId.DOCUMENT_VIEW Then
					DocumentViewButtonItem.SubItems.Add(bi2)
					If vv.ViewId = vdocId Then
						bi2.RaiseClick(eEventSource.Mouse)

						vdoc = True
						' A non-zero saved id puts the view name into a red caption, e.g. saved id
						' 7 matched gives the @General_DocumentView_WithParam text with that
						' view's name; a loaded view with id 0 keeps the plain caption.
						If vdocId <> 0 Then
							DocumentViewButtonItem.Text = Label.GetLabel("@General_DocumentView_WithParam", bi2.Text)
							DocumentViewButtonItem.ForeColor = Color.Red
						Else
							DocumentViewButtonItem.Text = Label.GetLabel("@General_DocumentView")
							DocumentViewButtonItem.ForeColor = Nothing
						End If
					End If
				ElseIf vv.TableId = Fundamentals.Enums.TableId.FILE_VIEW Then
					FileViewButtonItem.SubItems.Add(bi2)
					If vv.ViewId = MyApplication.ApplicationUserPreferences.FileViewId Then
						bi2.RaiseClick(eEventSource.Mouse)
						vfile = True
						If vfileId <> 0 Then
							FileViewButtonItem.Text = Label.GetLabel("@General_FileViewWithParam", bi2.Text)
							FileViewButtonItem.ForeColor = Color.Red
						Else
							FileViewButtonItem.Text = Label.GetLabel("@General_FileView")
							FileViewButtonItem.ForeColor = Nothing
						End If
					End If
				End If
			Next
		End If
		' RefreshTree is false only while the fallback defaults are clicked, and Finally restores
		' it even if a click throws.
		Try
			RefreshTree = False

			' The built-in default is clicked only when the saved id is 0 and no loaded view with
			' id 0 was clicked; a saved non-zero id with no matching view clicks nothing.
			If vdocId = 0 And Not vdoc Then
				bi.RaiseClick(eEventSource.Mouse)
			End If

			If vfileId = 0 And Not vfile Then
				bi_file.RaiseClick(eEventSource.Mouse)
			End If
		Finally
			RefreshTree = True
		End Try
	End Sub

	''' <summary>
	''' View id 0 is the default. Each table keeps its own flag and the bar is pinned while either
	''' is non-default: file view 5 with document view 0 pins the bar, with an active file icon and
	''' an inactive document icon. ShowViewBar is only called when pinned; the bar is not hidden
	''' here.
	''' </summary>
	Public Sub AssertViewBarPin(ByVal view As Gartania.Fundamentals.Model.View)
		Dim id As Integer = 0
		If view.TableId = Fundamentals.Enums.TableId.FILE_VIEW Then
			FileViewNonDefaultSelected = view.ViewId <> id
		End If
		If view.TableId = Fundamentals.Enums.TableId.DOCUMENT_VIEW Then
			DocumentViewNonDefaultSelected = view.ViewId <> id
		End If
		ViewTabIsPined = FileViewNonDefaultSelected OrElse DocumentViewNonDefaultSelected

		If ViewTabIsPined Then
			ShowViewBar()
		End If
		If FileViewNonDefaultSelected Then
			FileViewButtonItem.Image = My.Resources.ICON_Filter_Active_16x16
		Else
			FileViewButtonItem.Image = My.Resources.ICON_Filter_Inactive_16x16
		End If
		If DocumentViewNonDefaultSelected Then
			DocumentViewButtonItem.Image = My.Resources.ICON_Filter_Active_16x16
		Else
			DocumentViewButtonItem.Image = My.Resources.ICON_Filter_Inactive_16x16
		End If
	End Sub

	Private Sub ViewClick(ByVal sender As Object, ByVal e As EventArgs)
		' Clears NextNode and NextPathElement and captures the selected node before anything is
		' refreshed.
		My.MyApplication.NextNode = Nothing
		My.MyApplication.NextPathElement = Nothing
		Dim currentNode As DevComponents.AdvTree.Node = OUTree.SelectedNode
		If TypeOf sender Is ButtonItem Then
			Dim selectedView As Gartania.Fundamentals.Model.View = DirectCast(DirectCast(sender, ButtonItem).Tag, Gartania.Fundamentals.Model.View)
			Try
				OUTree.SuspendLayout()
				' set properties before refresh ou grid
				If selectedView.TableId = Fundamentals.Enums.TableId.DOCUMENT_VIEW Then
					' OrganizationItem gets the view id on every click; the preference and caption
					' change only when the id differs from the saved one, so clicks replayed by
					' RefreshViews keep the caption it set.
					OrganizationItem.DocumentViewId = selectedView.ViewId
					If MyApplication.ApplicationUserPreferences.DocumentViewId <> selectedView.ViewId Then
						MyApplication.ApplicationUserPreferences.DocumentViewId = selectedView.ViewId
						If selectedView.ViewId <> 0 Then
							DocumentViewButtonItem.Text = Label.GetLabel("@General_DocumentView_WithParam", DirectCast(sender, ButtonItem).Text)
							DocumentViewButtonItem.ForeColor = Color.Red
						Else
							DocumentViewButtonItem.Text = Label.GetLabel("@General_DocumentView")
							DocumentViewButtonItem.ForeColor = Nothing
						End If
					End If
				ElseIf selectedView.TableId = Fundamentals.Enums.TableId.FILE_VIEW Then
					OrganizationItem.FileViewId = selectedView.ViewId
					If MyApplication.ApplicationUserPreferences.FileViewId <> selectedView.ViewId Then
						MyApplication.ApplicationUserPreferences.FileViewId = selectedView.ViewId
						If selectedView.ViewId <> 0 Then
							FileViewButtonItem.Text = Label.GetLabel("@General_FileViewWithParam", DirectCast(sender, ButtonItem).Text)
							FileViewButtonItem.ForeColor = Color.Red
						Else
							FileViewButtonItem.Text = Label.GetLabel("@General_FileView")
							FileViewButtonItem.ForeColor = Nothing
						End If
					End If
				End If

				AssertViewBarPin(selectedView)

				' Unchecks every sibling in the same dropdown and then checks the sender, so
				' exactly one view per menu ends up checked.
				For Each item As ButtonItem In DirectCast(sender, ButtonItem).Parent.SubItems
					item.Checked = False
				Next
				DirectCast(sender, ButtonItem).Checked = True

				' A checked media tab is replaced by the organisation tab before the refresh
				' below.
				If MediaTabItem IsNot Nothing AndAlso MediaTabItem.Checked Then
					OrganisationTab.Checked = True
				End If

				' A file view reloads every open tree branch and the node it returns replaces
				' currentNode for the steps below; a document view only reloads the current node's
				' grid, using the daily mail grid for daily mail nodes.
				If selectedView.TableId = Fundamentals.Enums.TableId.FILE_VIEW Then
					currentNode = Me.RefreshAllOpenedNodes(True)
				ElseIf selectedView.TableId = Fundamentals.Enums.TableId.DOCUMENT_VIEW AndAlso currentNode IsNot Nothing Then
					If currentNode.Tag IsNot Nothing AndAlso TypeOf currentNode.Tag Is NodeBase AndAlso DirectCast(currentNode.Tag, NodeBase).IsDailyMailNode Then
						Me.RefreshDailyMailGrid()
					Else
						RefreshOUGrid(currentNode, False, True, FavouritesListFilter.All)
					End If
				End If
			Finally
				' ResumeLayout runs in Finally so the tree layout resumes even if a refresh
				' throws.
				OUTree.ResumeLayout()
			End Try

			If OUTree IsNot Nothing AndAlso currentNode IsNot Nothing Then
				If StartUpPage Is Nothing OrElse Not StartUpPage.Visible Then
					If selectedView.TableId = Fundamentals.Enums.TableId.FILE_VIEW Then
						Dim docNode As NodeBase = Nothing
						Dim selectedNodeBase As NodeBase = Nothing
						If currentNode.Tag IsNot Nothing AndAlso TypeOf currentNode.Tag Is NodeBase Then
							selectedNodeBase = TryCast(currentNode.Tag, NodeBase)
						End If
						If selectedNodeBase IsNot Nothing Then
							' For a file view, AllowedByView yields a node to locate for the
							' current selection; when it returns Nothing the current grid is
							' refreshed instead.
							docNode = Gartania.Fundamentals.Model.View.AllowedByView(MyApplication.Provider, selectedNodeBase, selectedView)
						End If
						If docNode IsNot Nothing Then
							Me.LocateItem(docNode.NodeType, docNode.Id, True, -1, False, 0, Nothing)
						Else
							If Me.OUTree.IsDailyMailNodeSelected Then
								Me.RefreshDailyMailGrid()
							Else
								RefreshOUGrid(OUTree.SelectedNode, False, True, FavouritesListFilter.All)
							End If
						End If
					End If
				End If
			End If
			' With no node selected after the refresh, both explorers are emptied unless the
			' start-up page is showing.
			If currentNode Is Nothing Then
				If StartUpPage Is Nothing OrElse Not StartUpPage.Visible Then
					If OUTreeExplorer IsNot Nothing Then
						OUTreeExplorer.ClearExplorer()
					End If
					If Me.MediaExplorer IsNot Nothing Then
						Me.MediaExplorer.ClearExplorer()
					End If
				End If
			End If
		End If
	End Sub
#End Region

#Region "RefreshChildren"
	''' <summary>
	''' Walks the whole subtree depth first. Only expanded nodes are refreshed, but collapsed nodes
	''' are still descended, so an expanded node below a collapsed parent is refreshed too.
	''' </summary>
	Private Sub RefreshAllOpenedNodesRecursive(ByVal node As Node, ByVal removeChildren As Boolean)
		If node.Expanded Then
			Dim nb As NodeBase = TryCast(node.Tag, NodeBase)
			' Attribute groups and media nodes are not refreshed, yet their children are still
			' visited.
			If nb IsNot Nothing AndAlso nb.NodeType <> NodeType.AttributeGroup AndAlso nb.NodeType <> NodeType.Media Then 'media  not refresh
				' removeChildren is passed on only for nodes with non-zero Id and Parent: a root
				' with Parent 0 gets False even when removeChildren is True.
				GartaniaTreeNodeWatcher.Instance.RefreshChildren(nb.Id, nb.NodeType, node.TreeControl, Not (nb.Parent = 0 Or nb.Id = 0) And removeChildren, Nothing, False, 0, Nothing, -1, True)
			End If
			For Each child As Node In node.Nodes
				RefreshAllOpenedNodesRecursive(child, removeChildren)
			Next
		Else
			For Each child As Node In node.Nodes
				RefreshAllOpenedNodesRecursive(child, removeChildren)
			Next
		End If
	End Sub

#End Region
End Class
End Namespace
