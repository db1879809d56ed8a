' Runs the media and signing parts of the explorer form. Ribbon handlers call the shared
' MediaExplorer grid and keep button states matched to the grid, to user preferences and to the
' selected item. The slide show toggle keeps its running state in the Start button's Tag. Sorting
' and view buttons act like radio groups, and the AreEventsAllowed flag stops their CheckedChanged
' handlers from re-entering while buttons are set in code. RefreshMediaExplorerGrid creates the
' grid once and reuses it afterwards. The signing explorer is created lazily by its property
' getter on first access.
#Region "Imports"

Imports CommonClasses
Imports CommonEnums
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Signing
Imports GartaNia.Client.UserControls
Imports DevComponents.DotNetBar
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.ActionModel
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports DevComponents.AdvTree
Imports GartaNia.Fundamentals.Model.HotKeys
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports GartaNia.Fundamentals.Cache
Imports GartaNia.Client.SlideShow

#End Region 'Imports

Namespace UserInterface.Forms

	Partial Public Class GartaNiaExplorer
		Inherits FormBase

		''' <summary>
		''' Open dropdown menu for Media Ribbon tab. We need check if DotNetBar's items can be enabled in this moment. 
		''' </summary>
		Private Sub Media_VersionsButton_PopupOpen(ByVal sender As Object, ByVal e As PopupOpenEventArgs) Handles Media_VersionsButton.PopupOpen

			GartaNia.Client.Common.MyApplication.CloseFeatureAd()

			' Only a selected document gets its version buttons evaluated. Any other item type, or
			' no selection, disables all three buttons. In the document branch
			' Media_VersionsFormButton keeps whatever state it already had.
			If Not OUItem Is Nothing AndAlso OUItem.Type = NodeType.Document Then
				' Document
				Dim oCheckPermission As New Global.GartaNia.Fundamentals.Model.Document.CheckPermission(OUItem.GetDocument)
				' Uploading a new version needs all of these: neither the item nor its parent file
				' is locked, the item is not native, check-out permission is granted, and
				' CheckOutToId is 0, meaning the document is checked out to nobody.
				Me.Media_UploadNewVersionButton.Enabled = Not (OUItem.Locked OrElse OUItem.ParentFileIsLocked) AndAlso Not OUItem.IsNativeDocument AndAlso oCheckPermission.HasPermission_Document_CheckOut AndAlso oCheckPermission.Document.CheckOutToId = 0
				' This is only the base state of the publish/draft toggle. The branch below
				' narrows it with the permissions needed for the current version kind.
				Me.Media_ChangeToPublishDraftButton.Enabled = Not (OUItem.Locked OrElse OUItem.ParentFileIsLocked) AndAlso Not OUItem.IsNativeDocument AndAlso OUItem.PACReferenceId = 0

				' A minor version of 0 makes the button act as convert-to-draft. Any other minor
				' version, for example 3, turns it into publish.
				If OUItem.MinorVersion = 0 Then
					CType(Me.Media_ChangeToPublishDraftButton, ButtonItem).Text = Label.GetLabel("@Document_ConvertToDraft")
					CType(Me.Media_ChangeToPublishDraftButton, ButtonItem).Image = My.Resources.Resources.ConvertToDraft_32x32
					' The result is ANDed with the base state. It also requires unpublish and
					' draft permissions, no check-out, and that the document is not marked
					' UseAsSource.
					Me.Media_ChangeToPublishDraftButton.Enabled = Me.Media_ChangeToPublishDraftButton.Enabled AndAlso oCheckPermission.HasPermission_VersionUnpublish AndAlso oCheckPermission.HasPermission_VersionDraft AndAlso oCheckPermission.Document.CheckOutToId = 0 AndAlso Not oCheckPermission.Document.UseAsSource
				Else
					CType(Me.Media_ChangeToPublishDraftButton, ButtonItem).Text = Label.GetLabel("@General_Publish")
					CType(Me.Media_ChangeToPublishDraftButton, ButtonItem).Image = My.Resources.Resources.Publish_32x32
					' Publishing needs publish and view-draft permissions plus no check-out.
					' UseAsSource is not tested on this path.
					Me.Media_ChangeToPublishDraftButton.Enabled = Me.Media_ChangeToPublishDraftButton.Enabled AndAlso oCheckPermission.HasPermission_VersionPublish AndAlso oCheckPermission.HasPermission_ViewDraftDocument AndAlso oCheckPermission.Document.CheckOutToId = 0
				End If
			Else
				Me.Media_UploadNewVersionButton.Enabled = False
				Me.Media_ChangeToPublishDraftButton.Enabled = False
				Me.Media_VersionsFormButton.Enabled = False
			End If

		End Sub 'Media_VersionsButton_PopupOpen

#Region "Slide Show"

		Private Sub Media_SlideShowPropertiesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Media_SlideShowPropertiesButton.Click

			' A running show is stopped before the modal properties dialog opens. It is restarted
			' afterwards only if it was running when the button was pressed.
			Dim bIsStarteShow As Boolean = Not MediaExplorer Is Nothing AndAlso MediaExplorer.IsStartStopSlideShowAvailable AndAlso (MediaExplorer.SlideShowIsStarted)
			If bIsStarteShow Then
				StopMediaSlideShow()
			End If

			Dim slideShowProperties As New SlideShowPropertiesForm()
			slideShowProperties.ShowDialog()

			If bIsStarteShow Then
				' The simulated click takes the start branch of Media_StartSlideShow. This works
				' because StopMediaSlideShow has already reset the button Tag to Nothing.
				Media_StartSlideShowButton.RaiseClick()
			End If
		End Sub 'Media_SlideShowPropertiesButton_Click

		Private Sub Media_FullScreenSlideShowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Media_FullScreenSlideShowButton.Click

			' Nothing happens unless the media grid exists and is visible. The preview form is
			' hidden before full-screen starts.
			If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible Then
				CommonFunctions.HidePreviewForm()

				Dim applicationAdCollaps As Boolean = MyApplication.CloseFeatureAd()
				Me.MediaExplorer.StartFullScreenSlideShow()
			End If
		End Sub 'Media_FullScreenSlideShowButton_Click

		Private Sub Media_StartSlideShowButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Media_StartSlideShowButton.Click
			Media_StartSlideShow()
		End Sub 'Media_StartSlideShowButton_Click

		Private Sub Media_StartSlideShow()
			If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible Then
				Dim applicationAdCollaps As Boolean = MyApplication.CloseFeatureAd()

				' The button Tag holds the toggle state: Nothing means stopped and "started" means
				' running. Each click flips between the two branches.
				If Me.Media_StartSlideShowButton.Tag Is Nothing Then
					' If starting is not available, the button stays in its stopped state and no
					' tooltip is shown.
					If Me.MediaExplorer.IsStartStopSlideShowAvailable Then
						Me.Media_StartSlideShowButton.Tag = "started"
						Me.Media_StartSlideShowButton.Image = My.Resources.Resources.media_pause_16x16

						' The tooltip and text describe what the next click will do, so a running
						' show shows the stop label.
						ShowSuperTooltipForMediaStartSlideShowButton(Label.GetLabel("@General_StopSlideshow"))

						Me.Media_StartSlideShowButton.Text = Label.GetLabel("@General_StopSlideshow")
						Me.MediaExplorer.StartSlideShow()
					End If
				Else
					StopMediaSlideShow()

					ShowSuperTooltipForMediaStartSlideShowButton(Label.GetLabel("@General_StartFilmstripSlideShow"))
				End If
			End If
		End Sub 'Media_StartSlideShow

		''' <summary>
		''' A new SuperTooltip is built on every call and stored in the form's SuperToolTip member.
		''' The body is the bold Shift + F5 shortcut followed by the given text on a new line. It is
		''' shown at once on the Start button, without the usual position check.
		''' </summary>
		Public Sub ShowSuperTooltipForMediaStartSlideShowButton(ByVal text As String)

			Me.SuperToolTip = New SuperTooltip()

			Me.SuperToolTip.TooltipDuration = 20
			Me.SuperToolTip.DefaultFont = New Drawing.Font("Segoe UI", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
			Me.SuperToolTip.DefaultTooltipSettings = New SuperTooltipInfo

			Me.SuperToolTip.DefaultTooltipSettings.BodyText = "<b>" & "Shift + F5" & "</b>" & "<br/>" & "&nbsp;&nbsp;" & text
			Me.SuperToolTip.PositionBelowControl = False

			SuperToolTip.SetSuperTooltip(Me.Media_StartSlideShowButton, Me.SuperToolTip.DefaultTooltipSettings)
			If Me.SuperToolTip.DefaultTooltipSettings.BodyText.Length > 0 Then
				Me.SuperToolTip.CheckTooltipPosition = False
				Me.SuperToolTip.ShowTooltip(Media_StartSlideShowButton)
			End If

		End Sub

		''' <summary>
		''' Puts the Start button back in its stopped state (Tag cleared, play image, start label),
		''' then stops the grid. If MediaExplorer is Nothing, the button is left untouched.
		''' </summary>
		Public Sub StopMediaSlideShow()

			If Not Me.MediaExplorer Is Nothing Then
				Me.Media_StartSlideShowButton.Tag = Nothing
				Me.Media_StartSlideShowButton.Image = My.Resources.Resources.media_play_16x16
				Me.Media_StartSlideShowButton.Text = Label.GetLabel("@General_StartSlideShow")

				Me.MediaExplorer.StopSlideShow()
			End If

		End Sub 'StopMediaSlideShow

		''' <summary>
		''' When the grid ends a show by itself, the button is reset the same way as a manual stop.
		''' </summary>
		Private Sub OnMediaExplorerSlideshowFinished() Handles MediaExplorer.SlideShowFinished
			StopMediaSlideShow()
		End Sub

		''' <summary>
		''' One handler serves all three view buttons. The pressed button becomes checked and
		''' disabled so it cannot be pressed again, and the other two become unchecked and enabled.
		''' Any running show is stopped first.
		''' </summary>
		Private Sub Media_ViewButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Media_View_MediumIconsButton.Click, Media_View_LargeIconsButton.Click, Media_View_FilmstripButton.Click

			StopMediaSlideShow()

			Me.Media_View_MediumIconsButton.Enabled = Not (sender Is Me.Media_View_MediumIconsButton)
			Me.Media_View_MediumIconsButton.Checked = (sender Is Me.Media_View_MediumIconsButton)
			Me.Media_View_LargeIconsButton.Enabled = Not (sender Is Me.Media_View_LargeIconsButton)
			Me.Media_View_LargeIconsButton.Checked = (sender Is Me.Media_View_LargeIconsButton)
			Me.Media_View_FilmstripButton.Enabled = Not (sender Is Me.Media_View_FilmstripButton)
			Me.Media_View_FilmstripButton.Checked = (sender Is Me.Media_View_FilmstripButton)

			' Medium icons keep the plain View label. Large and filmstrip append their own name in
			' parentheses, for example "View (Filmstrip)".
			If sender Is Me.Media_View_MediumIconsButton Then
				MediaModule_OnDisplayIconTypeChange(PictureExplorerDisplayIconType.Medium)
				CType(Me.Media_ViewButton, ButtonItem).Text = Label.GetLabel("@general_view")
			ElseIf sender Is Me.Media_View_LargeIconsButton Then
				MediaModule_OnDisplayIconTypeChange(PictureExplorerDisplayIconType.Large)
				CType(Me.Media_ViewButton, ButtonItem).Text = Label.GetLabel("@general_view") & " (" & Label.GetLabel("@General_LargeIcons") & ")"
			ElseIf sender Is Me.Media_View_FilmstripButton Then
				MediaModule_OnDisplayIconTypeChange(PictureExplorerDisplayIconType.Filmstrip)
				CType(Me.Media_ViewButton, ButtonItem).Text = Label.GetLabel("@general_view") & " (" & Label.GetLabel("@General_Filmstrip") & ")"
			End If

			' The ribbon panel layout is recalculated after the View button text changes.
			Me.RecalcRibbonPanel(Me.MediaRibbonPanel, Nothing, False, False, True)

			' Every view change also checks whether a full-screen show is still pending for a
			' folder given on the command line.
			MediaExplorer_StartSladeShowByDNO()
		End Sub ' Media_ViewButton_Click

		Private Sub MediaExplorer_StartSladeShowByDNO()

			Try

				' A FolderIdFromDNOCommandLine above 0 marks a pending request. It is reset to 0
				' after one attempt whether or not a show started, so the request fires at most
				' once. An exception before the reset leaves it set; the exception is logged and
				' not rethrown.
				If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible AndAlso Me.MediaExplorer.FolderIdFromDNOCommandLine > 0 Then
					If Not OUTree Is Nothing AndAlso OUTree.Visible AndAlso Not OUTree.SelectedNode Is Nothing AndAlso Not OUTree.SelectedNode.Tag Is Nothing AndAlso TypeOf OUTree.SelectedNode.Tag Is Fundamentals.Model.Nodes.FileFolder Then

						Dim folder As Fundamentals.Model.Nodes.FileFolder = TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.FileFolder)
						' Pending id 42 with folder 42 selected in the tree and at least one
						' eligible image starts full screen. Folder 17 selected, or no images,
						' starts nothing, and the id is still cleared.
						If Not folder Is Nothing AndAlso folder.Id = Me.MediaExplorer.FolderIdFromDNOCommandLine Then
							Dim images = MediaExplorer.GetListOfAvailableForSlideShowImages(True)
							If Not images Is Nothing AndAlso images.Count > 0 Then
								Media_FullScreenSlideShowButton_Click(Media_FullScreenSlideShowButton, EventArgs.Empty)
							End If
						End If

					End If

					Me.MediaExplorer.FolderIdFromDNOCommandLine = 0
				End If

			Catch ex As Exception

				GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(GartaNia.Client.Common.MyApplication.Provider, "136969", ex.ToString(), Fundamentals.Model.Log.ExceptionType.ExceptionWithoutMSG, True, 3)

			End Try
		End Sub

		''' <summary>
		''' The preference is written before RefreshList runs, and the list is refreshed every time.
		''' Selection is cleared only when the icon type actually changed, so re-selecting the same
		''' view keeps the selection.
		''' </summary>
		Private Sub MediaModule_OnDisplayIconTypeChange(ByVal newDisplayIconType As PictureExplorerDisplayIconType)
			If Not MediaExplorer Is Nothing Then
				Dim oldDisplayIconType As PictureExplorerDisplayIconType = MyApplication.ApplicationUserPreferences.PictureExplorerDisplayIconType
				MyApplication.ApplicationUserPreferences.PictureExplorerDisplayIconType = newDisplayIconType
				MediaExplorer.RefreshList()

				If oldDisplayIconType <> newDisplayIconType Then
					MediaExplorer.ClearSelection()
				End If
			End If
		End Sub 'MediaModule_OnDisplayIconTypeChange 

		Private Sub Media_CheckViewButton()
			' This applies only when no view button is checked yet. The button matching the stored
			' preference gets a simulated click, which runs Media_ViewButton_Click. Any other
			' preference value leaves all three unchecked.
			If Not Me.Media_View_MediumIconsButton.Checked AndAlso Not Me.Media_View_LargeIconsButton.Checked AndAlso Not Me.Media_View_FilmstripButton.Checked Then
				Select Case MyApplication.ApplicationUserPreferences.PictureExplorerDisplayIconType
					Case PictureExplorerDisplayIconType.Filmstrip
						Me.Media_View_FilmstripButton.RaiseClick()
					Case PictureExplorerDisplayIconType.Large
						Me.Media_View_LargeIconsButton.RaiseClick()
					Case PictureExplorerDisplayIconType.Medium
						Me.Media_View_MediumIconsButton.RaiseClick()
				End Select
			End If
		End Sub 'Media_CheckViewButton

#End Region ' Slide Show

#Region "Media Sortings"

		''' <summary>
		''' Sets the sort buttons from outside values without triggering Media_UpdateSorting,
		''' because the CheckedChanged handlers bail out while AreEventsAllowed is False. Finally
		''' restores the flag even if an assignment throws. An unknown property name leaves every
		''' sort-by button unchecked.
		''' </summary>
		Public Sub UpdateMediaSortingButtons(ByVal sortProperty As String, ByVal sortDirection As ListSortDirection)

			AreEventsAllowed = False
			Try
				Me.Media_SortAscendingButton.Checked = sortDirection = ListSortDirection.Ascending
				Me.Media_SortDescendingButton.Checked = sortDirection = ListSortDirection.Descending

				Me.Media_SortByNameButton.Checked = (sortProperty = "DisplayName")
				Me.Media_SortByDateTakenButton.Checked = (sortProperty = "DateTaken")
				Me.Media_SortByCreatedButton.Checked = (sortProperty = "Created")
				Me.Media_SortByLastEditedButton.Checked = (sortProperty = "LastEdited")
			Finally
				AreEventsAllowed = True
			End Try
		End Sub

		''' <summary>
		''' The checks run in a fixed priority order. "DisplayName" is returned when the name button
		''' is checked and also when no sort-by button is checked.
		''' </summary>
		Public ReadOnly Property Media_SortProperty() As String
			Get
				If Me.Media_SortByDateTakenButton.Checked Then
					Return "DateTaken"
				ElseIf Me.Media_SortByCreatedButton.Checked Then
					Return "Created"
				ElseIf Me.Media_SortByLastEditedButton.Checked Then
					Return "LastEdited"
				End If

				Return "DisplayName"
			End Get
		End Property

		Public ReadOnly Property Media_SortDirection() As ListSortDirection
			Get
				' Ascending is the default, so a state with both direction buttons unchecked still
				' yields Ascending.
				If Me.Media_SortDescendingButton.Checked Then
					Return ListSortDirection.Descending
				End If

				Return ListSortDirection.Ascending
			End Get
		End Property

		Private Sub Media_SortByButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Media_SortByNameButton.CheckedChanged, Media_SortByDateTakenButton.CheckedChanged, Media_SortByCreatedButton.CheckedChanged, Media_SortByLastEditedButton.CheckedChanged

			' The sender always ends up checked and the others unchecked. Unchecking the active
			' button therefore checks it again. The flag is cleared so the four assignments do not
			' fire this handler recursively.
			If IsLoaded AndAlso AreEventsAllowed AndAlso sender IsNot Nothing Then
				AreEventsAllowed = False
				Try
					Me.Media_SortByNameButton.Checked = (sender Is Me.Media_SortByNameButton)
					Me.Media_SortByDateTakenButton.Checked = (sender Is Me.Media_SortByDateTakenButton)
					Me.Media_SortByCreatedButton.Checked = (sender Is Me.Media_SortByCreatedButton)
					Me.Media_SortByLastEditedButton.Checked = (sender Is Me.Media_SortByLastEditedButton)
				Finally
					AreEventsAllowed = True
				End Try

				Me.Media_UpdateSorting()
			End If
		End Sub 'Media_SortByButton_CheckedChanged

		Private Sub Media_SortOrderButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Media_SortAscendingButton.CheckedChanged, Media_SortDescendingButton.CheckedChanged

			If IsLoaded AndAlso AreEventsAllowed AndAlso sender IsNot Nothing Then
				AreEventsAllowed = False
				Try
					' Keeps the two direction buttons opposite. Unchecking Ascending checks
					' Descending, and checking Descending unchecks Ascending.
					If sender Is Me.Media_SortAscendingButton Then
						Me.Media_SortDescendingButton.Checked = Not Me.Media_SortAscendingButton.Checked
					Else
						Me.Media_SortAscendingButton.Checked = Not Me.Media_SortDescendingButton.Checked
					End If
				Finally
					AreEventsAllowed = True
				End Try

				Me.Media_UpdateSorting()
			End If
		End Sub 'Media_SortOrderButton_CheckedChanged

		''' <summary>
		''' Sort changes reach the grid only while it is visible. Otherwise only the button states
		''' change.
		''' </summary>
		Private Sub Media_UpdateSorting()
			If Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible Then
				Me.MediaExplorer.UpdateSorting(Media_SortProperty, Media_SortDirection)
			End If
		End Sub

#End Region ' Media Sortings

#Region "Refresh"

		Public Sub RefreshMediaExplorerGrid(ByVal oNode As Node, ByVal selectedNodeBase As Fundamentals.Model.Nodes.FileFolder, ByVal childDocumentIdAsCandidateToSelection As Integer)
			' Only media folders are handled. Nothing or any other folder type leaves the grid and
			' the document area untouched.
			If Not selectedNodeBase Is Nothing AndAlso selectedNodeBase.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media Then
				' GRID

				If Me.MediaExplorer Is Nothing Then
					' On first use the grid is created with drag-drop handlers and mouse-down
					' redirection. Later calls reuse it and only swap its node and item node.
					MediaExplorer = New MediaExplorer(selectedNodeBase, oNode, DirectCast(OUTree, Client.UI.GartaniaTreeView.GartaniaTreeView), True, True)
					MediaExplorer.AllowDrop = True
					AddHandler MediaExplorer.DragDrop, AddressOf Controls_DragDrop
					AddHandler MediaExplorer.DragEnter, AddressOf Controls_DragEnter
					SubscribeAllControlsToRedirectMouseDown(MediaExplorer)
				Else
					Me.MediaExplorer.ItemNode = oNode
					Me.MediaExplorer.Node = selectedNodeBase
				End If

				Me.MediaExplorer.Dock = DockStyle.Fill

				' If a MediaExplorer is already hosted in the document area, that control is
				' reloaded. Otherwise the form's grid is added first. In both paths
				' CanGenerateEvent is False during clear and reload and is set back to True after.
				Dim oFolderGridControl As Control = FindOnDocumentArea(Function(control As Control) TypeOf control Is Client.UserInterface.MediaExplorer, "MediaExplorer")
				If Not oFolderGridControl Is Nothing Then
					DirectCast(oFolderGridControl, MediaExplorer).CanGenerateEvent = False
					DirectCast(oFolderGridControl, MediaExplorer).ClearExplorer()
					DirectCast(oFolderGridControl, Control).Refresh()
					DirectCast(oFolderGridControl, MediaExplorer).Node = selectedNodeBase
					' childDocumentIdAsCandidateToSelection is passed to RefreshList along with
					' the True flag.
					DirectCast(oFolderGridControl, MediaExplorer).RefreshList(True, childDocumentIdAsCandidateToSelection)
					HideExplorerInDocumentArea(oFolderGridControl)
					DirectCast(oFolderGridControl, Control).Show()
					DirectCast(oFolderGridControl, MediaExplorer).CanGenerateEvent = True
					' Only in the reuse path, the tree explorer's events are also switched off.
					If Not OUTreeExplorer Is Nothing Then OUTreeExplorer.CanGenerateEvent = False
				Else
					AddExplorerToDocumentArea(MediaExplorer)
					HideExplorerInDocumentArea(MediaExplorer)
					MediaExplorer.CanGenerateEvent = False
					MediaExplorer.ClearExplorer()
					MediaExplorer.Refresh()
					MediaExplorer.Show()
					MediaExplorer.RefreshList(True, childDocumentIdAsCandidateToSelection)
					MediaExplorer.CanGenerateEvent = True
				End If

				' ViewBar visibility simply follows ViewBarIsShown.
				If ViewBarIsShown Then
					Me.ViewBar.Visible = True
				Else
					Me.ViewBar.Visible = False
				End If
			End If ' selectedNodeBase.FolderType = FileFolder.FolderTypes.Media 

		End Sub 'RefreshMediaExplorerGrid

		Public Sub LocateMediaItem(ByVal id As Integer, ByVal type As NodeType, Optional ByVal selectMultiple As Boolean = False)

			' Does nothing without a grid. Otherwise it hides search results, brings the media tab
			' forward and shows the grid before selecting the item.
			If Not Me.MediaExplorer Is Nothing Then
				If Not SearchResults Is Nothing Then SearchResults.Hide()

				MediaTabItem.Visible = True
				MediaTabItem.Checked = True
				MediaExplorer.Visible = True

				' The ContainsKey check keeps the same id from being added to ObjectsToSelect
				' twice.
				If Not Me.MediaExplorer.ObjectsToSelect.ContainsKey(id) Then
					Me.MediaExplorer.ObjectsToSelect.Add(id, type)
				End If

				Me.MediaExplorer.SelectItem(id, type)

				' The ribbon is rechecked only once the grid has an item list.
				If Not Me.MediaExplorer.AllItems Is Nothing Then
					Me.CheckRibbon()
				End If
			End If

		End Sub 'LocateMediaItem

		''' <summary>
		''' Fills the passed ActionBase in place and returns the same instance; Nothing in gives
		''' Nothing out. Tree, explorer and opener type are always set. Id, type, names and parent
		''' come from the grid's selected control only when there is one; otherwise they keep the
		''' caller's values.
		''' </summary>
		Private Function GetActionBaseFromMediaItem(ByVal actionBase As ActionBase) As ActionBase

			If actionBase Is Nothing Then Return Nothing

			actionBase.Tree = OUTree
			actionBase.Explorer = Me.MediaExplorer
			actionBase.OpenerType = ActionModel.Action.OpenerType.PictureExplorer
			If Not Me.MediaExplorer Is Nothing AndAlso Not Me.MediaExplorer.SelectedControl Is Nothing Then
				actionBase.Id = Me.MediaExplorer.SelectedControl.OUItem.Id
				actionBase.Type = Me.MediaExplorer.SelectedControl.OUItem.Type
				actionBase.Name = Me.MediaExplorer.SelectedControl.OUItem.Title
				actionBase.Title = Me.MediaExplorer.SelectedControl.OUItem.Title
				actionBase.ParentId = Me.MediaExplorer.SelectedControl.OUItem.ParentId
				actionBase.ParentType = Me.MediaExplorer.SelectedControl.OUItem.ParentType
			End If
			Return actionBase
		End Function

		''' <summary>
		''' Same as the overload above, but identity fields come from the given item. They are
		''' copied only when the grid exists and the item is not Nothing.
		''' </summary>
		Private Function GetActionBaseFromMediaItem(ByVal actionBase As ActionBase, ByVal mediaItem As OU.OUItem) As ActionBase

			If actionBase Is Nothing Then Return Nothing

			actionBase.Tree = OUTree
			actionBase.Explorer = Me.MediaExplorer
			actionBase.OpenerType = ActionModel.Action.OpenerType.PictureExplorer
			If Not Me.MediaExplorer Is Nothing AndAlso Not mediaItem Is Nothing Then
				actionBase.Id = mediaItem.Id
				actionBase.Type = mediaItem.Type
				actionBase.Name = mediaItem.Title
				actionBase.Title = mediaItem.Title
				actionBase.ParentId = mediaItem.ParentId
				actionBase.ParentType = mediaItem.ParentType
			End If
			Return actionBase
		End Function

		Private Sub MediaExplorer_ControlAdded(ByVal control As ImageControl) Handles MediaExplorer.GridControlAdded
			' Each image control added to the grid gets the same mouse-down redirection the grid
			' received when it was created.
			If Not control Is Nothing Then
				SubscribeAllControlsToRedirectMouseDown(control)
			End If
		End Sub

		Public Function IsMediaExplorerSelected() As Boolean

			' True only when the grid exists, is visible and has a selected item.
			Return (Not Me.MediaExplorer Is Nothing AndAlso Me.MediaExplorer.Visible AndAlso Not Me.MediaExplorer.SelectedItem Is Nothing)

		End Function

#End Region 'Refresh

#Region "Key"

		Private Sub MediaRibbonPanel_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal hotKeyEditedItemKey As Fundamentals.Model.HotKeys.HotKeyEditedItemKey)

			' Each hotkey action calls the matching ribbon handler with Nothing arguments and
			' marks the key handled. Unlisted actions leave e.Handled unchanged.
			Select Case hotKeyEditedItemKey.Action
				Case HotKey.HotKeyAction.OpenLog
					ViewLogButtonItem_Click(Nothing, Nothing)
					e.Handled = True
				Case HotKey.HotKeyAction.ShowProperties
					PropertiesButtonItem_Click(Nothing, Nothing)
					e.Handled = True
				Case HotKey.HotKeyAction.PrintItem
					PrinterButton_Click(Nothing, Nothing)
					e.Handled = True
				Case HotKey.HotKeyAction.UnlockDocument
					CheckOutButtonItem_Click(Nothing, Nothing)
					e.Handled = True
				Case HotKey.HotKeyAction.DeleteDocument
					' Delete goes through the ribbon button when it is enabled and visible.
					' Otherwise it falls back to the tree, but only if the tree is visible,
					' focused and has a selected node. If neither applies, the key stays
					' unhandled.
					If Me.DeleteButtonItem.Enabled And Me.DeleteButtonItem.Visible Then
						DeleteButtonItem_Click(Nothing, Nothing)
						e.Handled = True
					ElseIf Not OUTree Is Nothing AndAlso OUTree.Visible AndAlso OUTree.Focused AndAlso Not OUTree.SelectedNode Is Nothing Then
						DeleteButtonPerformAction()
						e.Handled = True
					End If
			End Select

		End Sub 'MediaRibbonPanel_KeyDown

#End Region ' Key

#Region "ocx"

		''' <summary>
		''' The first Get builds the envelope explorer hidden, docked and added to the document
		''' area, with its selection and filter-update handlers attached. Setting Nothing makes the
		''' next Get build a new one.
		''' </summary>
		Public Property SigningExplorerNew() As Client.UserInterface.Signing.EnvelopeExplorer
			Get
				If Me._SigningExplorerNew Is Nothing Then
					Me._SigningExplorerNew = New Client.UserInterface.Signing.EnvelopeExplorer()
					HideExplorerInDocumentArea(Me._SigningExplorerNew)
					Me._SigningExplorerNew.Dock = DockStyle.Fill
					AddExplorerToDocumentArea(Me._SigningExplorerNew)
					AddHandler Me._SigningExplorerNew.GridSelectionChanged, AddressOf SigningExplorerNew_GridSelectionChanged
					AddHandler Me._SigningExplorerNew.EnvelopeSearchFilterOnUpdateRequest, AddressOf SigningExplorerNew_EnvelopeSearchFilterOnUpdateRequest
				End If
				Return Me._SigningExplorerNew
			End Get
			Set(value As Client.UserInterface.Signing.EnvelopeExplorer)
				Me._SigningExplorerNew = value
			End Set
		End Property


		Private Sub SigningButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SigningButtonItem.Click

			' The tab is checked before the explorer is shown. If it did not stay checked, the tab
			' from GetCheckedTab is processed again through AllTab_CheckedChanged, with the
			' processing flag cleared first.
			Me.SigningRibbonTabItem.Checked = True
			RemovePathSelectorAndViewBar()
			If SigningExplorerNew Is Nothing Then
				SigningExplorerNew = New EnvelopeExplorer()
				SigningExplorerNew.Dock = DockStyle.Fill
				AddExplorerToDocumentArea(SigningExplorerNew)
			Else
				HideExplorerInDocumentArea(SigningExplorerNew)
			End If

			If SigningRibbonTabItem.Checked Then
				SigningExplorerNew.Show()
				SigningExplorerNew.Focus()
			Else
				Dim itemToCheck As RibbonTabItem = GetCheckedTab()
				If Not itemToCheck Is Nothing Then
					AllTab_CheckedChanged_ProcessingFlag = False
					AllTab_CheckedChanged(itemToCheck, Nothing)
				End If
			End If

			' Signing button states are refreshed on both paths.
			SigningExplorer_CheckButtons()

			' Feature tracking errors are ignored, so tracking never stops the tab from opening.
			Try
				FeatureTrack.FeatureTrack.Track(GartaNia.Client.Common.MyApplication.Provider, Fundamentals.Model.Feature.FeatureEnum.Signing)
			Catch
			End Try

		End Sub 'SigningButtonItem_Click

		Private Sub SigningTabItem_CheckedChanged()

			' The button is made visible before the simulated click, so the signing explorer is
			' shown through the same path as a user click. Then the media tab and the recycle bin
			' ribbon are hidden.
			If Not Me.SigningButtonItem.Visible Then Me.SigningButtonItem.Visible = True
			Me.SigningButtonItem.RaiseClick()

			Me.HideMediaTabItemAndRecycleBinRibbon()

			If Not SigningFilterView Is Nothing Then
				SigningFilterView.Focus()

				If SigningFilterView.IsLoaded Then
					' On the explorer's first showing with a loaded filter view, the list is
					' cleared and loaded if the filter view has a query and any filter is defined.
					' Otherwise the update status is just marked complete and nothing is loaded.
					If Not SigningExplorerNew Is Nothing AndAlso SigningExplorerNew.IsFirstShowing Then
						If Not SigningFilterView.GetSearchQuery() Is Nothing AndAlso SigningFilterView.IsDefinedAnyFilter() Then
							Dim oRefresArgs As New EnvelopeExplorerRefreshArgs(SigningFilterView.GetSearchQuery(), Nothing, SourceOfFilter.Filter)
							SigningExplorerNew.ClearPrimaryPanel()
							SigningExplorer_CheckButtons()
							SigningExplorerNew.RefreshList(oRefresArgs)
						Else
							SigningExplorerNew.CurrentStatusOfUpdating = EnvelopeExplorer.StatusOfUpdating.Complete
						End If
					End If
				End If
			End If
		End Sub 'SigningTabItem_CheckedChanged

#End Region ' ocx

	End Class 'GartaNiaExplorer

End Namespace
