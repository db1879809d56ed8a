' Finds and selects items in the organisation explorer's data grid, and decides what
' double-clicking a document item does. LocateAttachment and LocateGridItem share one pattern:
' hide the search results, switch to the organisation tab, scan the grid rows for a matching type
' and id, then scroll to and select that row. When the target is an attachment, the owning
' document's row is expanded with ExploreAttachments before the second scan, so the attachment row
' exists to be found. OUItem_Document_DoubleClick first settles which action applies, then which
' permission source to trust, then opens, checks out, shows a version or locates the document.
' LocateGridItem is the locating step it calls at the end.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.UserInterface.Forms

Namespace UserInterface.Forms

	Partial Public Class GartaNiaExplorer
		Inherits FormBase
		Implements IMessageFilter, IHiddableForm, IHotKeysDefinable

		''' <summary>
		''' Returns True when at least one grid row is selected at the end, so the caller learns
		''' whether the attachment was actually reached. Nothing happens and False is returned when
		''' the organisation grid explorer does not exist.
		''' </summary>
		Public Function LocateAttachment(ByVal id As Integer, ByVal type As Fundamentals.Enums.NodeType, ByVal parentNode As NodeBase) As Boolean
			If OUTreeExplorer Is Nothing Then
				Return False
			End If

			' The search results panel is hidden first so the organisation grid is the view the
			' user sees being updated.
			If SearchResults IsNot Nothing Then
				SearchResults.Hide()
			End If

			ActivateOrgTab()

			MainRibbon.Refresh()

			' Records whether the parent row was already in the grid. If it was not, a slower path
			' below locates the parent through the explorer before expanding it.
			Dim parentNodeFound As Boolean = False
			For i As Integer = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
				Dim item As OUItem = OUTreeExplorer.GetOuItemByRowIndex(i)
				' A row matches on both node type and id, because ids alone can repeat across node
				' types.
				If item IsNot Nothing AndAlso item.Type = parentNode.NodeType AndAlso item.Id = parentNode.Id Then
					parentNodeFound = True
					' Any exception from setting the scroll position is swallowed, so the row is
					' still selected and expanded even if scrolling fails.
					Try
						OUTreeExplorer.FirstDisplayedScrollingRowIndex = OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Index
					Catch ex As Exception
					End Try
					OUTreeExplorer.ClearSelection()
					' Scans cells from index 1 up to at most index 4 for the first visible one;
					' cell 0 is never used. For example, if cells 1 and 2 are hidden and cell 3 is
					' visible, the loop stops with n = 3. If cells 1 to 4 are all hidden, n ends
					' at 4 and the visibility check below leaves the current cell unchanged.
					Dim n As Integer = 1
					'find first visible cell in row: 
					While OUTreeExplorer.OUTreeExplorerDataGridView.Rows.Item(i).Cells.Item(n).Visible = False AndAlso n < 4
						n += 1
					End While
					'if first visible cell in row been found, set to current cell:
					If OUTreeExplorer.OUTreeExplorerDataGridView.Rows.Item(i).Cells.Item(n).Visible Then
						OUTreeExplorer.OUTreeExplorerDataGridView.CurrentCell = OUTreeExplorer.OUTreeExplorerDataGridView.Rows.Item(i).Cells.Item(n)
					End If

					' The parent must be expanded before its attachment is searched for, because
					' the attachment row only enters the grid after ExploreAttachments.
					OUTreeExplorer.ExploreAttachments(parentNode, True, False)
					OUTreeExplorer.LocateGridItem(id, type, False, -1)
					Exit For
				End If
			Next

			' Fallback when the parent row was not in the grid: the explorer locates the parent
			' first, then the same expand-then-locate sequence runs.
			If Not parentNodeFound Then
				OUTreeExplorer.LocateGridItem(parentNode.Id, parentNode.NodeType, False, -1)
				OUTreeExplorer.ExploreAttachments(parentNode, True, False)
				OUTreeExplorer.LocateGridItem(id, type, False, -1)
			End If

			' Success is judged only by whether any row is selected, not by which row it is.
			Return OUTreeExplorer.SelectedRowsCount > 0

		End Function

		''' <summary>
		''' Matches on the id column only, without checking node type, and stops at the first row
		''' with that id. When needScroll is False the row is selected in place and the view does
		''' not move.
		''' </summary>
		Public Sub SelectOUGridItem(ByVal ItemId As Integer, ByVal needScroll As Boolean)
			If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.OUTreeExplorerDataGridView IsNot Nothing Then
				OUTreeExplorer.ClearSelection()
				For i As Integer = 0 To OUTreeExplorer.OUItemListBindingSource.Count - 1
					' The id is read from the grid cell's displayed value rather than the bound
					' item, so it relies on that column's name staying the same.
					If CInt(OUTreeExplorer.OUTreeExplorerDataGridView.Rows(i).Cells("IdDataGridViewTextBoxColumn").Value) = ItemId Then
						OUTreeExplorer.OUTreeExplorerDataGridView.Rows.Item(i).Selected = True
						If Not needScroll Then
							Exit For
						End If
						GridSelectAndScroll(OUTreeExplorer.OUTreeExplorerDataGridView, i)
						Exit For
					End If
				Next
			End If
		End Sub


		''' <summary>
		''' Returns at once for a null or empty list. Otherwise the organisation grid is preferred
		''' whenever it exists, and the media grid is used only when the organisation grid is absent
		''' and the media explorer is visible.
		''' </summary>
		Public Sub SelectOUItems(items As List(Of OUItem), Optional scrollToSelectedObject As Boolean = False)
			If items Is Nothing OrElse items.Count = 0 Then Exit Sub
			'OU grid is active
			If OUTreeExplorer IsNot Nothing AndAlso OUTreeExplorer.OUTreeExplorerDataGridView IsNot Nothing Then
				' Focus is moved to the grid after selecting so that keyboard navigation continues
				' from the selected items.
				OUTreeExplorer.SelectItems(items, scrollToSelectedObject)
				OUTreeExplorer.FocusGrid()
			Else
				'Media grid is active
				If MediaExplorer IsNot Nothing AndAlso MediaExplorer.Visible Then
					MediaExplorer.SelectItems(items)
					MediaExplorer.FocusGrid()
				End If
			End If
		End Sub

		''' <summary>
		''' Locates a grid item based on the normal id, type and list. Could be an attachment as well.
		''' </summary>
		''' <param name="id">The normal id.</param>
		''' <param name="type">The nodetype</param>
		''' <param name="nodeList">list containing an id and type, last type-id pair having the same id and type are the ones we look for.</param>
		Public Sub LocateGridItem(ByVal id As Integer, ByVal type As Fundamentals.Enums.NodeType, ByVal nodeList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.PathElement), Optional selectMultiple As Boolean = False, Optional ByVal explorer As OU.OUTreeExplorer = Nothing)
			'Temporary, while converting OU-explorer to explorer-base we get all types.
			Dim exp As OU.OUTreeExplorer = CurrentOUTreeExplorer
			' The current organisation explorer takes precedence; the explorer argument is used
			' only when there is no current one. Nothing happens unless the chosen explorer is
			' visible.
			If exp Is Nothing Then
				exp = explorer
			End If
			If Not exp Is Nothing AndAlso exp.Visible Then
				If SearchResults IsNot Nothing Then
					SearchResults.Hide()
				End If

				ActivateOrgTab()
				MainRibbon.Refresh()

				'If attachment
				If nodeList IsNot Nothing AndAlso nodeList.Count > 2 AndAlso
				  nodeList(nodeList.Count - 2).Type = Fundamentals.Enums.NodeType.Document Then

					' Attachment path: the path list must have more than two elements, and the
					' second-to-last must be a document, which is taken as the owner of the
					' target. That document's row is selected and expanded first. For example,
					' with a path of folder, file, document 42, attachment 7, the document 42 row
					' is expanded so that attachment 7 appears for the loop further below.
					For i = 0 To exp.OUItemListBindingSource.Count - 1
						If CType(exp.OUItemListBindingSource(i), OUItem).Type = nodeList(nodeList.Count - 2).Type AndAlso
							CInt(exp.OUTreeExplorerDataGridView.Rows(i).Cells("IdDataGridViewTextBoxColumn").Value) = nodeList(nodeList.Count - 2).Id Then
							' With selectMultiple set, the existing selection is kept and neither
							' the scroll position nor the current cell is moved; the matching row
							' is only added to the selection.
							If Not selectMultiple Then
								exp.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = exp.OUTreeExplorerDataGridView.Rows(i).Index
								exp.ClearSelection()
							End If
							If Not selectMultiple Then
								exp.OUTreeExplorerDataGridView.CurrentCell = exp.OUTreeExplorerDataGridView.Rows(i).Cells(exp.ItemTypeColumnIndex)
							End If
							exp.OUTreeExplorerDataGridView.Rows(i).Selected = True
							' A document object is built from the path element only as far as
							' ExploreAttachments needs it (id, type, parent, parent type and
							' name), rather than being loaded in full.
							Dim doc As Document = Document.Create(My.MyApplication.Provider)
							doc.Id = nodeList(nodeList.Count - 2).Id
							doc.NodeType = nodeList(nodeList.Count - 2).Type
							doc.Parent = nodeList(nodeList.Count - 2).ParentId
							doc.ParentNodeType = nodeList(nodeList.Count - 2).ParentType
							doc.Name = nodeList(nodeList.Count - 2).Name
							exp.ExploreAttachments(doc, True, False)
							Exit For
						End If
					Next
				End If

				' Main search for the target row, matched on both bound item type and displayed
				' id. Only the first match is selected.
				For i = 0 To exp.OUItemListBindingSource.Count - 1
					If CType(exp.OUItemListBindingSource(i), OUItem).Type = type AndAlso CInt(exp.OUTreeExplorerDataGridView.Rows(i).Cells("IdDataGridViewTextBoxColumn").Value) = id Then
						If Not selectMultiple Then
							exp.OUTreeExplorerDataGridView.FirstDisplayedScrollingRowIndex = exp.OUTreeExplorerDataGridView.Rows(i).Index
							exp.ClearSelection()
						End If
						' Setting the current cell is guarded against exceptions, so a failure
						' there does not stop the row from being selected and focused.
						Try
							If Not selectMultiple AndAlso exp.OUTreeExplorerDataGridView.Rows(i).Cells.Count > 0 Then
								exp.OUTreeExplorerDataGridView.CurrentCell = exp.OUTreeExplorerDataGridView.Rows(i).Cells(exp.ItemTypeColumnIndex)
							End If
						Catch ex As Exception

						End Try

						exp.OUTreeExplorerDataGridView.Rows(i).Selected = True
						'Since some code may call LocateGridItem and still expect ability to scroll with keyboard
						exp.FocusGrid()
						Exit For
					End If
				Next
			End If
		End Sub

		''' <summary>
		''' Asks the user whether to open a document read-only when it cannot be edited. The job
		''' named in the chosen button's ExecutionTag comes back, either ShowDocument or DoNothing.
		''' </summary>
		Public Function AskUserToShowDocument(ByVal documentExtension As String) As MsgBoxForm.Jobs

			Dim docExtensionIsImage As Boolean = False
			' Image extensions get picture wording in the title and text; both buttons stay the
			' same either way.
			docExtensionIsImage = Gartania.StringHelperFunctions.ExtensionHelper.IsExtensionImage(documentExtension)
			Dim dialogTitle, dialogText As String
			dialogTitle = String.Empty
			dialogText = String.Empty
			Dim dialogButtons As New List(Of GartaNiaTaskDialog.DialogButton)
			Dim yes As New GartaNiaTaskDialog.DialogButton With {
					.MainText = Label.GetLabel("@General_Yes"),
			.SubText = Label.GetLabel("@General_OpenDocumentAsReadOnly"),
			.Image = Images.GetBitmap(Fundamentals.Enums.Images.DocumentCheckOut, Fundamentals.Enums.ImageResolution.DefaultResolution),
			.ExecutionTag = MsgBoxForm.Jobs.ShowDocument.ToString()}
			Dim no = New GartaNiaTaskDialog.DialogButton With {
			.MainText = Label.GetLabel("@General_No"),
			.SubText = Label.GetLabel("@General_DoNotOpenDocument"),
			.Image = Images.GetBitmap(Fundamentals.Enums.Images.DocumentVersionEnable, Fundamentals.Enums.ImageResolution.DefaultResolution),
			.ExecutionTag = MsgBoxForm.Jobs.DoNothing.ToString()}

			If Not docExtensionIsImage Then
				dialogTitle = Label.GetLabel("@General_OpenDoc")
				dialogText = Label.GetLabel("@Document_NoPermissionToEditDocumentWantToView")
			Else
				dialogTitle = Label.GetLabel("@general_openpicture")
				dialogText = Label.GetLabel("@General_NoPermissionToEditPictureWantToView")
			End If

			dialogButtons.AddRange({yes, no})

			Dim dialog As New GartaNiaTaskDialog
			Dim showDoc As New GartaNiaTaskDialog With {
						.Title = dialogTitle,
						.Header = dialogTitle,
						.Text = dialogText,
						.TaskDialogIcon = DevComponents.DotNetBar.eTaskDialogIcon.Help
		   }

			showDoc.SetCommandButtons(dialogButtons)
			Return showDoc.ShowTaskDialogAndReturnResult(Nothing)
		End Function

		''' <summary>
		''' Loads an OUItem from favourite tab
		''' </summary>
		Private Sub LoadOUItemFromFavouriteTab()
			' Takes the first selected item of the favourite tab, and only while that tab holder
			' is visible. Otherwise the shared OUItem field keeps its previous value.
			If Not FavouriteTabsHolder Is Nothing Then
				If FavouriteTabsHolder.Visible Then
					Dim tempOUItemSelection As List(Of OU.OUItem) = FavouriteTabsHolder.OUItemSelection
					If Not tempOUItemSelection Is Nothing AndAlso tempOUItemSelection.Count > 0 Then
						OUItem = tempOUItemSelection.Item(0)
					End If
				End If
			End If
		End Sub

		''' <summary>
		''' Handelar vad som händer med ett dokuemnt vid ett dubbelklick
		''' </summary>
		''' <param name="document">The dokument.</param>
		''' <param name="documentDoubleClickAction">The document double click action.</param>
		Public Sub OUItem_Document_DoubleClick(ByVal document As OUItem, ByVal documentDoubleClickAction As Fundamentals.Model.Setting.SettingDropDownItemNew, ByVal explorer As BaseClasses.ExplorerBase)
			' Documents in the daily report panel skip every permission and action check below.
			' They are always opened read-only, by id alone, through a document action.
			If CType(explorer, BaseClasses.ExplorerBase).ExplorerType = BaseClasses.ExplorerBase.ExplorerTypeEnum.DocumentsInDailyReportPanel Then
				Dim documentAction As New ActionModel.DocumentAction
				documentAction.Job = Fundamentals.Enums.Job.OpenReadOnlyDocumentInDailyBriefingPanel
				documentAction.Tree = Nothing 'Don't send tree view - we want to load the document explorer below
				documentAction.Explorer = explorer
				documentAction.OpenerType = ActionModel.Action.OpenerType.Explorer
				documentAction.Id = document.Id
				documentAction.Type = Fundamentals.Enums.NodeType.Document
				documentAction.Name = document.Title
				documentAction.ParentId = 0 'Don't send parent details. This document is loaded only by its Id
				documentAction.ParentType = Fundamentals.Enums.NodeType.None
				Dim action As New ActionModel.Action(documentAction)
				action.Execute()
				Exit Sub
			End If

			Dim documentPermissions As ClientObjects.Permission
			Dim parentHasPermission = False

			' For a case item, parentHasPermission is set from the inherit-from-case document
			' permission setting, by comparing its standard value with 10017. Later checks accept
			' this as a substitute for the document's own read rights.
			If document.Type = Fundamentals.Enums.NodeType.Case Then
				parentHasPermission = CType(Fundamentals.Model.Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.DocumentPermissionInheritFromCase).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.Standard) = 10017
			End If

			' Linked documents can never be checked out or edited from here, so those two actions
			' are turned into a read-only open.
			If document.IsLinkedDocument Then
				If documentDoubleClickAction = Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_CheckOutDocument OrElse
			 documentDoubleClickAction = Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_EditDocument Then
					documentDoubleClickAction = Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_OpenDocumentReadOnly
				End If
			End If

			' Document converted to suspect have not ability to check-out 
			If document.PACReferenceId <> 0 Then
				documentDoubleClickAction = Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_OpenDocumentReadOnly
			End If

			LoadOUItemFromFavouriteTab()

			' Agenda item rules replace document rules when the item belongs to an agenda item and
			' either has no file id or the agenda explorer is active. In that case
			' documentPermissions is not loaded, and the agenda checks decide instead.
			Dim agendaItemPermissionsNeeded = document.AgendaItemId > 0 AndAlso (document.FileId <= 0 OrElse Common.MyApplication.ExplorerManager.IsAgendaExplorerActive)
			If Not agendaItemPermissionsNeeded Then
				documentPermissions = CommonFunctions.DocumentPermission(document.Id)
			End If

			' Each branch first sends registration documents to the properties view, gated by the
			' view-info permission or the agenda show check.
			Select Case documentDoubleClickAction
				Case Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_CheckOutDocument

					If Fundamentals.Model.Document.IsDocumentRegistration(document.DocumentType) Then
						'Document is registration - check if user can view document info (as a registration)
						If If(agendaItemPermissionsNeeded, Not ActionModel.DocumentAction.CanShowAgendaItem(document.GetDocument), Not documentPermissions.HasPermission(Fundamentals.Enums.Function.ViewDocumentInfo)) Then Exit Sub
						PropertiesButtonPerformAction(False)
						Exit Sub
					End If

					' A document already held in the opened-documents map cannot be checked out a
					' second time; the user is only told that it is open for editing.
					If Common.MyApplication.OpenedDocuments.ContainsKey(document.Id) Then
						'this document is already checked out and opened modally.
						MsgBox(Label.GetLabel("@Document_AlreadyOpenedForEditing"), MsgBoxStyle.Information, Label.GetLabel("@document_checkout"), Nothing)
					Else

						Dim documentCanEditCurrentVersion As Boolean

						If agendaItemPermissionsNeeded Then
							documentCanEditCurrentVersion = ActionModel.DocumentAction.CanEditAgendaItem(document.GetDocument)
						Else
							documentCanEditCurrentVersion = documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditActiveVersion)
						End If

						' Checkout needs edit rights on the active version, an extension that is
						' not read-only, and neither the parent file nor the document locked.
						' Letter-merge sources qualify only when they are uploaded ones.
						If documentCanEditCurrentVersion AndAlso Not document.ReadOnlyExtension AndAlso
				   Not document.ParentFileIsLocked AndAlso Not document.Locked Then
							If Not document.IsLetterMergeSource OrElse document.DocumentType = Fundamentals.Enums.DocumentType.UploadedLetterMergeSource Then
								'letters only permits showing documents
								Document_CheckOut(document, OUTree, explorer, False)
								Exit Sub
							End If
						End If

						' When checkout is not possible, the user is offered a read-only view
						' instead. Accepting re-enters this method with the read-only action,
						' which runs the full read permission checks.
						If AskUserToShowDocument(document.Extension) = MsgBoxForm.Jobs.ShowDocument Then
							OUItem_Document_DoubleClick(document, Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_OpenDocumentReadOnly,
					explorer)
						End If

					End If

				Case Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_OpenDocument,
			   Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_OpenDocumentReadOnly
					If Fundamentals.Model.Document.IsDocumentRegistration(document.DocumentType) Then
						'Document is registration - check if user can view document info (as a registration)
						If If(agendaItemPermissionsNeeded, Not ActionModel.DocumentAction.CanShowAgendaItem(document.GetDocument), Not documentPermissions.HasPermission(Fundamentals.Enums.Function.ViewDocumentInfo)) Then Exit Sub
						PropertiesButtonPerformAction(False)
					Else
						Dim canSeeCurrentVersion As Boolean
						If agendaItemPermissionsNeeded Then
							canSeeCurrentVersion = ActionModel.DocumentAction.CanShowAgendaItem(document.GetDocument)
						Else
							canSeeCurrentVersion = documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentReadActiveVersion)
						End If

						' canSeeVersion starts as True and is restricted only for a document that
						' has minor versions but no major version. It then needs parent permission
						' or an edit right, and only when document permissions were loaded.
						Dim canSeeVersion = True
						If document.MajorVersion = 0 And
						  document.MinorVersion > 0 Then

							If documentPermissions IsNot Nothing Then
								canSeeVersion = parentHasPermission OrElse
								 documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditActiveVersion) OrElse
									 documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditAnyVersion)
							End If

						End If

						' The version shown depends on the raw action value. Value 10015 with a
						' major version shows the major version. Value 10088 with a minor version
						' shows the minor version when allowed. Any other case shows the active
						' version.
						If canSeeCurrentVersion OrElse parentHasPermission OrElse document.IsDailyMail Then
							Dim onlyShowVersion As Boolean = False
							Dim actionTypeVersion As Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion
							If documentDoubleClickAction = 10015 And document.MajorVersion > 0 Then
								actionTypeVersion = Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.Major
								onlyShowVersion = True
							ElseIf documentDoubleClickAction = 10088 And document.MinorVersion > 0 Then
								' Worked case: action value 10088, version 0.3, no agenda rules,
								' and canSeeVersion False. The user gets the denial message and
								' nothing opens. With version 1.2 instead, the next branch shows
								' the minor version when canSeeVersion is True.
								If Not agendaItemPermissionsNeeded AndAlso document.MajorVersion = 0 And
								 document.MinorVersion > 0 Then
									If Not canSeeVersion Then
										MsgBox(Label.GetLabel("@Document_NoPermissionForViewOrEditDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
										Exit Sub
									Else
										actionTypeVersion = Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.Minor
										onlyShowVersion = True
									End If
								ElseIf Not agendaItemPermissionsNeeded AndAlso canSeeVersion Then
									actionTypeVersion = Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion.Minor
									onlyShowVersion = True
								Else
									onlyShowVersion = False
								End If
							ElseIf (documentDoubleClickAction = 10088 And document.MajorVersion = 0 And
					   document.MinorVersion > 0) Then
								If Not agendaItemPermissionsNeeded Then
									canSeeCurrentVersion = canSeeCurrentVersion AndAlso
					 (documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditActiveVersion) OrElse
					 documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditAnyVersion))
								End If
							Else
								onlyShowVersion = False
							End If

							' Version 0.0 means nothing has been checked in yet, so there is no
							' content to show and the action is refused.
							Dim documentNotCheckedInYet = document.MajorVersion = 0 And document.MinorVersion = 0
							If documentNotCheckedInYet Then
								MsgBox(Label.GetLabel("@Document_NoVersionsCreatedYetToViewDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
								Exit Sub
							End If

							If onlyShowVersion Then
								Document_ShowSpecVersion(document, actionTypeVersion, explorer)
							Else
								Document_ShowActiveVersion(document)
							End If
						Else
							MsgBox(Label.GetLabel("@Document_NoPermissionForViewDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
						End If
					End If

				' Edit flow: when the user can both see and edit the document, the choice of
				' action is passed to Document_AskAction. A user who can only see it gets the
				' active version. A user who can only edit it gets a direct checkout. Anyone else
				' is denied.
				Case Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_EditDocument
					If Fundamentals.Model.Document.IsDocumentRegistration(document.DocumentType) Then
						'Document is registration - check if user can view document info (as a registration)
						If If(agendaItemPermissionsNeeded, Not ActionModel.DocumentAction.CanShowAgendaItem(document.GetDocument), Not documentPermissions.HasPermission(Fundamentals.Enums.Function.ViewDocumentInfo)) Then Exit Sub
						PropertiesButtonPerformAction(False)
					Else
						Dim canSeeCurrentVersion As Boolean
						Dim canEditCurrentVersion As Boolean
						If agendaItemPermissionsNeeded Then
							canEditCurrentVersion = ActionModel.DocumentAction.CanEditAgendaItem(document.GetDocument)
							canSeeCurrentVersion = ActionModel.DocumentAction.CanShowAgendaItem(document.GetDocument)
						Else
							canEditCurrentVersion = documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditActiveVersion)
							canSeeCurrentVersion = documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentReadActiveVersion)
							' For a document with only minor versions, viewing also needs an edit
							' right or parent permission. Without either, the user is refused at
							' once, before any edit path is tried.
							If document.MajorVersion = 0 AndAlso document.MinorVersion > 0 Then
								canSeeCurrentVersion = canSeeCurrentVersion AndAlso
						   (documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditActiveVersion) OrElse
						   documentPermissions.HasPermission(Fundamentals.Enums.Function.DocumentEditAnyVersion)) OrElse
							 parentHasPermission
								If Not canSeeCurrentVersion Then
									MsgBox(Label.GetLabel("@Document_NoPermissionForViewOrEditDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
									Exit Sub
								End If
							End If
						End If

						If canSeeCurrentVersion OrElse parentHasPermission Then
							If canEditCurrentVersion AndAlso Not document.ReadOnlyExtension AndAlso
					 Not document.ParentFileIsLocked AndAlso
					Not Common.MyApplication.OpenedDocuments.ContainsKey(document.Id) Then
								If Not document.IsLetterMergeSource OrElse document.DocumentType = Fundamentals.Enums.DocumentType.UploadedLetterMergeSource Then
									'letters only permits showing documents
									Document_AskAction(document, explorer)
									Exit Sub
								End If
							End If
						End If

						' Reached when the edit path did not apply. A visible document opens
						' read-only, provided at least one version exists.
						If canSeeCurrentVersion OrElse parentHasPermission Then
							If document.MajorVersion <> 0 OrElse document.MinorVersion <> 0 Then
								Document_ShowActiveVersion(document)
							Else
								MsgBox(Label.GetLabel("@Document_NoVersionsCreatedYetToViewDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
							End If
						Else
							' The user cannot see the document but may edit it, so a checkout is
							' tried when nothing blocks it. Otherwise the denial message follows.
							If canEditCurrentVersion AndAlso Not document.ParentFileIsLocked AndAlso
					 Not document.ReadOnlyExtension AndAlso
					Not Common.MyApplication.OpenedDocuments.ContainsKey(document.Id) Then
								If Not document.IsLetterMergeSource OrElse document.DocumentType = Fundamentals.Enums.DocumentType.UploadedLetterMergeSource Then
									'letters only permits showing documents
									Document_CheckOut(document, OUTree, explorer, False)
									Exit Sub
								End If
							End If
							MsgBox(Label.GetLabel("@Document_NoPermissionForViewOrEditDocument"), MsgBoxStyle.Exclamation, Label.GetLabel("@General_ActionIsDenied"), Nothing)
						End If
					End If
				' Locating builds the tree path from the document id, moves the tree to the parent
				' file, and then selects the document in either the media grid or the organisation
				' grid.
				Case Fundamentals.Model.Setting.SettingDropDownItemNew.GartaNia_ucOUItems_LocateDocumentInMyTree
					Dim ouNodeList As New Fundamentals.Model.GartaNiaObjectList(Of NodeBase)
					' The path returned here is also passed to LocateGridItem, which uses its
					' second-to-last element to detect attachments.
					ouNodeList = NodeBase.GetTreePath(My.MyApplication.Provider, document.Id, Fundamentals.Enums.NodeType.Document, Fundamentals.Enums.NodeType.Document)
					If OUTree IsNot Nothing Then
						OUTree.LocateNode(ouNodeList, Fundamentals.Enums.NodeType.File, document.ParentId)
						Dim parentFileFolder As Fundamentals.Model.FileFolder = Nothing
						If document.ParentType = Fundamentals.Enums.NodeType.FileFolder Then
							parentFileFolder = Fundamentals.Model.FileFolder.LoadById(My.MyApplication.Provider, document.ParentId, False)
						End If
						' The media grid is used only when the parent is a media-type file folder
						' and the media explorer is visible. Every other case goes to the
						' organisation grid.
						If parentFileFolder IsNot Nothing AndAlso
				 parentFileFolder.FolderType = Fundamentals.Model.FileFolder.FolderTypes.Media AndAlso
		   MediaExplorer IsNot Nothing AndAlso
		   MediaExplorer.Visible Then
							LocateMediaItem(document.Id, Fundamentals.Enums.NodeType.Document, False)
						Else
							If OUTreeExplorer IsNot Nothing Then
								OUTreeExplorer.Focus()
								LocateGridItem(document.Id, Fundamentals.Enums.NodeType.Document, ouNodeList, False, -1)
							End If
						End If

					End If
					' The media explorer refreshes its selected item after every locate, whichever
					' grid was used.
					If MediaExplorer IsNot Nothing Then
						MediaExplorer.UpdateSelectedItem()
					End If

			End Select
		End Sub

		''' <summary>
		''' Tab in either grid moves focus back to the organisation tree, but only when the tree is
		''' visible.
		''' </summary>
		Private Sub OUTreeExplorer_TabKeyPressed() Handles MediaExplorer.TabKeyPressed, OUTreeExplorer.TabKeyPressed
			If OUTree IsNot Nothing AndAlso OUTree.Visible Then OUTree.Focus()
		End Sub

		Private Sub ContactExplorer_TabKeyPressed() Handles ContactGroupExplorer.TabKeyPressed
			If ContactTree IsNot Nothing AndAlso ContactTree.Visible Then ContactTree.Focus()
		End Sub

		''' <summary>
		''' Refreshes the ribbon for the tree's selected node unless the current explorer was opened
		''' from a favourite tab. The organisation tab is activated only when both the media tab and
		''' the recycle bin tab are hidden and unchecked.
		''' </summary>
		Private Sub OUTree_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OUTree.GotFocus
			If CurrentExplorer Is Nothing OrElse Not CurrentExplorer.IsOpenedFromFavouriteTab Then
				If OUTree.Visible Then
					If MediaTabItem IsNot Nothing AndAlso Not MediaTabItem.Visible AndAlso Not MediaTabItem.Checked AndAlso
					  RecycleBinRibbonTabItem IsNot Nothing AndAlso Not RecycleBinRibbonTabItem.Visible AndAlso Not RecycleBinRibbonTabItem.Checked Then
						ActivateOrgTab()
					End If
					' The debug flag is set only while CheckRibbonButtons runs from this focus
					' handler, and cleared right after it.
					GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = True
					CheckRibbonButtons(Nothing, Nothing, OUTree.SelectedNode, False)
					GartaNiaRibbonButton.DebugGotLostFocusHandlerExecuting = False
				End If
			End If
		End Sub

		''' <summary>
		''' After a tree node is removed, the ribbon buttons are re-evaluated with no node, so
		''' actions tied to the removed node are refreshed.
		''' </summary>
		Private Sub OUTree_RemoveNode(ByVal nodeData As GartaNia.Fundamentals.Model.Nodes.NodeBase) Handles OUTree.RemoveNode
			CheckRibbonButtons(Nothing, Nothing, Nothing, False)
		End Sub


	End Class
End Namespace
