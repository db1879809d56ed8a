' Adds the explorer form's external publish features, sends a selected item by mail, reacts to
' color scheme and setting changes, and saves and restores the window position. Documents are
' republished or unpublished either singly, from a hot key and the one selected OU item, or in
' batches from the elements marked in the lazily created published-elements explorer. That
' explorer's reload and selection events feed EnableEPViewButtons, which keeps the ribbon buttons
' in step with what is loaded. The window position travels as one "x|y|screenindex" line in a file
' under the offline cache storage path: SaveScreenPosition writes it and ShowOnScreen reads it
' back.
#Region "Imports"

Imports DevComponents.DotNetBar
Imports GartaNia.Client.UserInterface.Part
Imports GartaNia.UserInterface.Forms

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Convert
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.ExternalPublish
Imports GartaNia.Fundamentals.Model.HotKeys
Imports GartaNia.Fundamentals.Model.License

Imports System.IO

#End Region

Namespace UserInterface.Forms

	Partial Public Class GartaNiaExplorer
		Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase

#Region "Member Variables"

		' Explorer panels

#End Region

#Region "External Repbulish"
		''' <summary>
		''' Runs only for the Republish action or for input keys, and only for a Document node with
		''' a positive RecordId and exactly one selected OU item. The site permission is looked up
		''' by the record id. The published element is then loaded by the OU item id, the Document
		''' table and the record id, so a document that was never published yields Nothing and the
		''' method does nothing.
		''' </summary>
		Private Sub ExternalRepublishDocument(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey)
			If hotKeyEditedItemKey.Action = HotKey.HotKeyAction.Republish OrElse hotKeyEditedItemKey.IsInput Then
				If hotKeyEditedItemKey.NodeType = Fundamentals.Enums.NodeType.Document AndAlso
				   hotKeyEditedItemKey.RecordId > 0 Then
					Dim oUItems = GetSelectedOUItems()
					If oUItems.Count = 1 Then
						Dim permissions = CommonFunctions.ExternalPublishSitePermission(hotKeyEditedItemKey.RecordId)
						If permissions.HasPermission([Function].CT_PublishSite_A_Element_S) Then
							Dim publishedElement = ExternalPublishedElement.LoadByElement(My.MyApplication.Provider, oUItems(0).Id, Enums.TableId.Document, hotKeyEditedItemKey.RecordId)
							If publishedElement IsNot Nothing Then
								UserInterface.Forms.ExternalPublish.ExternalPublishHelper.Republish(publishedElement)
							End If
						End If
					End If
				End If
			End If
		End Sub
#End Region

#Region "External Unpublish"

		Private Sub ExternalUnpublishGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
			' Both casts throw if the sender is not a ButtonItem or its Tag holds another type; a
			' Tag of Nothing simply does nothing. The method has no Handles clause, so it runs
			' only where it is attached as a handler.
			Dim publishedElement As ExternalPublishedElement = DirectCast(DirectCast(sender, ButtonItem).Tag, ExternalPublishedElement)
			If publishedElement IsNot Nothing Then
				UserInterface.Forms.ExternalPublish.ExternalPublishHelper.Unpublish(publishedElement)
				' Raising the refresh button's click reloads the view, so the unpublished state
				' shows without a manual refresh.
				RefreshButtonItem.RaiseClick()
			End If
		End Sub

		''' <summary>
		''' Uses the same guards and lookup as ExternalRepublishDocument, but checks for the
		''' Unpublish action, and unlike republish it refreshes the view afterwards.
		''' </summary>
		Private Sub ExternalUnpublishDocument(ByVal hotKeyEditedItemKey As HotKeyEditedItemKey)
			If hotKeyEditedItemKey.Action = HotKey.HotKeyAction.Unpublish OrElse hotKeyEditedItemKey.IsInput Then
				If hotKeyEditedItemKey.NodeType = Fundamentals.Enums.NodeType.Document AndAlso
				   hotKeyEditedItemKey.RecordId > 0 Then
					Dim oUItems = GetSelectedOUItems()
					If oUItems.Count = 1 Then
						Dim permissions = CommonFunctions.ExternalPublishSitePermission(hotKeyEditedItemKey.RecordId)
						If permissions.HasPermission([Function].CT_PublishSite_A_Element_S) Then
							Dim publishedElement = ExternalPublishedElement.LoadByElement(My.MyApplication.Provider, oUItems(0).Id, Enums.TableId.Document, hotKeyEditedItemKey.RecordId)
							If publishedElement IsNot Nothing Then
								UserInterface.Forms.ExternalPublish.ExternalPublishHelper.Unpublish(publishedElement)
								RefreshButtonItem.RaiseClick()
							End If
						End If
					End If
				End If
			End If
		End Sub

#End Region

#Region "External Publish Workflow"

		Private Sub ExternalPublishWorkflowGeneral_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
			' The workflow comes from the clicked button's Tag. It starts only when exactly one OU
			' item is selected; zero or several selected items do nothing.
			Dim selectedWorkflow As Fundamentals.Model.Workflow.Workflow = DirectCast(DirectCast(sender, ButtonItem).Tag, Fundamentals.Model.Workflow.Workflow)
			If selectedWorkflow IsNot Nothing Then
				Dim selectedOUItems = GetSelectedOUItems()
				If selectedOUItems.Count = 1 Then
					' The node type is mapped to its table id, and the current provider user is
					' passed as the starter, with an empty string and Nothing for the last two
					' arguments.
					selectedWorkflow.Start(selectedOUItems(0).Id, NodeTypeToTableId(selectedOUItems(0).Type, True), My.MyApplication.Provider.UserId, "", Nothing)
				End If
			End If
		End Sub

#End Region

		''' <summary>
		''' Show ExternalPublish Viewer
		''' </summary>
		''' <param name="sender"></param>
		''' <param name="e"></param>
		''' <remarks></remarks>
		Private Sub EPButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EPButtonItem.Click
			' AddExternalPublishControl runs before any license or permission check, so it is
			' called on every click. The tab is checked only when any one of the three listed
			' modules is licensed and the general publish-site permission is granted.
			AddExternalPublishControl()
			If My.Application.License.HasModule(LicenseType.Module_CommunicationPortal) OrElse My.Application.License.HasModule(LicenseType.ExternalPublish) OrElse My.Application.License.HasModule(LicenseType.Module_DocumentRouting) Then
				If CommonFunctions.GeneralPermission.HasPermission([Function].CT_PublishSite_A) Then
					Me.EPRibbonTabItem.Checked = True
					' The explorer is created on the first successful click and reused afterwards.
					' Both branches end with HideExplorerInDocumentArea followed by Show, so a
					' newly created explorer ends up in the same state as a reused one.
					If EPElementsExplorer Is Nothing Then
						EPElementsExplorer = New UserInterface.Forms.ExternalPublish.ExternalPublishedElementsExplorer()
						EPElementsExplorer.Dock = DockStyle.Fill
						AddExplorerToDocumentArea(EPElementsExplorer)
						AddHandler EPElementsExplorer.SelectionChanged, AddressOf OnEPElementsExplorerSelectionChanged
						HideExplorerInDocumentArea(EPElementsExplorer)
						EPElementsExplorer.Show()
					Else
						HideExplorerInDocumentArea(EPElementsExplorer)
						EPElementsExplorer.Show()
					End If
				End If
			End If
		End Sub

		Private Sub ExternalPublishFilter_SearchClicked(ByVal sender As Object, ByVal e As ExternalPublish.FilterView.ExternalPublishViewFilterEventArgs) Handles ExternalPublishFilter.SearchClicked
			EPElementsExplorer.SearchQuery = e.SearchQuery
		End Sub

		Private Sub EPPrintAsPDFButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPPrintAsPDFButtonItem.Click
			' The report covers the elements currently loaded in the explorer, with the site name
			' taken from the active search query. It is generated into a freshly created
			' GUID-named temp folder each time.
			Dim report As New ExternalPublish.ExternalPublishReport(EPElementsExplorer.ExternalPublishedElements, GetEPElementsExplorerSiteName())
			report.Generate(Fundamentals.Functions.IO.Path.CreateGUIDTempFolder(), Nothing, False)
		End Sub

		Private Sub EPHelpButtonItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EPHelpButtonItem.Click
			CommonFunctions.ShowHelp(EPHelpButtonItem.HelpPath)
		End Sub

		Private Sub EPRepublishMarkedButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPRepublishMarkedButtonItem.Click
			' With nothing marked, a warning is shown and nothing is republished. Otherwise each
			' marked element is republished in turn, and the explorer reloads once after the loop
			' rather than once per element.
			If EPElementsExplorer.GetMarkedElements.Length < 1 Then
				MsgBox(Label.GetLabel("@ExternalPublish_NoItemsMarked"), MsgBoxStyle.Exclamation, Nothing, Nothing)
				Exit Sub
			End If
			Dim externalPublishedElements As ExternalPublishedElement()
			externalPublishedElements = EPElementsExplorer.GetMarkedElements
			For Each publishedElement In externalPublishedElements
				UserInterface.Forms.ExternalPublish.ExternalPublishHelper.Republish(publishedElement)
			Next
			EPElementsExplorer.Reload()
		End Sub

		Private Sub EPUnpublishMarkedButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPUnpublishMarkedButtonItem.Click
			' The marked elements are read once and then reused for both the empty check and the
			' loop. The explorer reloads once after all of them are unpublished.
			Dim externalPublishedElements As ExternalPublishedElement()
			externalPublishedElements = EPElementsExplorer.GetMarkedElements
			If externalPublishedElements.Length < 1 Then
				MsgBox(Label.GetLabel("@ExternalPublish_NoItemsMarked"), MsgBoxStyle.Exclamation, Nothing, Nothing)
				Exit Sub
			End If
			For Each publishedElement In externalPublishedElements
				UserInterface.Forms.ExternalPublish.ExternalPublishHelper.Unpublish(publishedElement)
			Next
			EPElementsExplorer.Reload()
		End Sub

		''' <summary>
		''' Unlike the unpublish button, this calls Delete on each marked element directly instead
		''' of going through ExternalPublishHelper. It does so only after the user answers Yes;
		''' answering No changes nothing and skips the reload.
		''' </summary>
		Private Sub EPMakeUnpublishedMarkedButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPMakeUnpublishedMarkedButtonItem.Click
			Dim markedElements As ExternalPublishedElement()
			markedElements = EPElementsExplorer.GetMarkedElements
			If markedElements.Length < 1 Then
				MsgBox(Label.GetLabel("@ExternalPublish_NoItemsMarked"), MsgBoxStyle.Exclamation, Nothing, Nothing)
				Exit Sub
			End If
			' Adding Exclamation and YesNo gives a combined Integer, so it is cast back to
			' MsgBoxStyle to produce a warning dialog with Yes and No buttons.
			If MsgBox(Label.GetLabel("@ExternalPublish_NotRemovedFromRemoteServer") & vbNewLine & vbNewLine & Label.GetLabel("@General_AreYouSure"), CType(MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, MsgBoxStyle), Label.GetLabel("@ExternalPublish_MakeMarkedUnpublished"), Nothing) = MsgBoxResult.Yes Then
				For Each ObjectExternalPublishedElement In markedElements
					ObjectExternalPublishedElement.Delete()
				Next
				EPElementsExplorer.Reload()
			End If
		End Sub

		Private Sub EPElementsExplorer_Reloaded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPElementsExplorer.Reloaded
			' A reload can change whether any elements exist, so the button states are recomputed
			' after each one.
			EnableEPViewButtons()
		End Sub

		Private Sub EnableEPViewButtons()
			Dim enabled As Boolean
			' The base flag is true only when the publish tab is the selected ribbon tab, the
			' explorer exists, and it holds at least one element. If no elements are loaded, all
			' of these buttons are disabled.
			enabled = MainRibbon.SelectedRibbonTabItem Is EPRibbonTabItem AndAlso Not EPElementsExplorer Is Nothing AndAlso EPElementsExplorer.ExternalPublishedElements IsNot Nothing AndAlso EPElementsExplorer.ExternalPublishedElements.Count > 0
			EPPrintAsPDFButtonItem.Enabled = enabled
			EPRepublishMarkedButtonItem.Enabled = EPPrintAsPDFButtonItem.Enabled
			EPUnpublishMarkedButtonItem.Enabled = EPPrintAsPDFButtonItem.Enabled
			' Make-unpublished additionally needs the separate CT_PublishSite_AD_Element
			' permission, so it can be disabled while print, republish and unpublish are enabled.
			EPMakeUnpublishedMarkedButtonItem.Enabled = EPPrintAsPDFButtonItem.Enabled AndAlso CommonFunctions.GeneralPermission.HasPermission([Function].CT_PublishSite_AD_Element)
			Dim selectedItemIsDocument As Boolean = False
			' Locate is enabled only when the selected object is an ElementFormattingWrapper whose
			' element is a Document with a positive RecordId. For example, a wrapped element with
			' TableId Document but RecordId 0 leaves the button disabled.
			If enabled Then
				Dim selectedItem As Object = EPElementsExplorer.SelectedObject
				If selectedItem IsNot Nothing Then
					If TypeOf selectedItem Is ExternalPublish.ElementFormattingWrapper Then
						Dim ePElementFormatWrapper As ExternalPublish.ElementFormattingWrapper = TryCast(selectedItem, ExternalPublish.ElementFormattingWrapper)
						If ePElementFormatWrapper IsNot Nothing AndAlso
						   ePElementFormatWrapper.Element IsNot Nothing AndAlso
						   ePElementFormatWrapper.Element.RecordId > 0 AndAlso
						   ePElementFormatWrapper.Element.TableId = Enums.TableId.Document Then
							selectedItemIsDocument = True
						End If
					End If
				End If
			End If
			EPLocateDocumentGartaNiaRibbonButton.Enabled = selectedItemIsDocument
		End Sub

		Private Function GetEPElementsExplorerSiteName() As String
			' With no search query, or a site id of 0, the report is labelled as covering all
			' sites. Otherwise the site is loaded by its id and its name is used.
			If EPElementsExplorer.SearchQuery Is Nothing OrElse EPElementsExplorer.SearchQuery.ExternalPublishSiteId = 0 Then
				Return Label.GetLabel("@ExternalPublish_AllSites")
			Else
				Return ExternalPublishSite.LoadById(My.MyApplication.Provider, EPElementsExplorer.SearchQuery.ExternalPublishSiteId).Name
			End If
		End Function

		Private Sub OnEPElementsExplorerSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EPElementsExplorer.SelectionChanged
			EnableEPViewButtons()
		End Sub

		Private Sub EPLocateDocumentGartaNiaRibbonButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EPLocateDocumentGartaNiaRibbonButton.Click
			' Repeats the tab, explorer and element-count checks from EnableEPViewButtons but not
			' the document-selection check, so it guards the call even if the button state is
			' stale.
			If MainRibbon.SelectedRibbonTabItem Is EPRibbonTabItem AndAlso
				Not EPElementsExplorer Is Nothing AndAlso
				EPElementsExplorer.ExternalPublishedElements IsNot Nothing AndAlso
				EPElementsExplorer.ExternalPublishedElements.Count > 0 Then
				EPElementsExplorer.LocateDocument()
			End If
		End Sub

		Private Sub MailToContactButtonItem_Click(sender As Object, e As EventArgs)
			Dim selectednodeBase As Fundamentals.Model.Nodes.NodeBase
			' The selection is resolved to a node. File and FileFolder nodes are used directly. An
			' OUItem of type File or WingateJobRun is converted with GetFileNode, and one of type
			' FileFolder with GetFileFolderNode. Any other type leaves the node unset, and nothing
			' is sent.
			Dim selecteditem As Object = Common.MyApplication.ExplorerManager.GetSelectedItem(Nothing)
			If selecteditem IsNot Nothing Then
				If TypeOf selecteditem Is Fundamentals.Model.Nodes.File Then
					selectednodeBase = selecteditem
				ElseIf TypeOf selecteditem Is Fundamentals.Model.Nodes.FileFolder Then
					selectednodeBase = selecteditem
				ElseIf TypeOf selecteditem Is OU.OUItem Then
					If DirectCast(selecteditem, OU.OUItem).Type = Enums.NodeType.File Then
						selectednodeBase = DirectCast(selecteditem, OU.OUItem).GetFileNode
					ElseIf DirectCast(selecteditem, OU.OUItem).Type = Enums.NodeType.WingateJobRun Then
						selectednodeBase = DirectCast(selecteditem, OU.OUItem).GetFileNode
					ElseIf DirectCast(selecteditem, OU.OUItem).Type = Enums.NodeType.FileFolder Then
						selectednodeBase = DirectCast(selecteditem, OU.OUItem).GetFileFolderNode
					End If
				End If
				If selectednodeBase IsNot Nothing Then
					Dim actionItem As ActionModel.ActionBase
					' A File or WingateJobRun node gets a FileAction with the contact-send job,
					' and a FileFolder node gets a FileFolderAction. Any other node type exits
					' without running an action.
					If selectednodeBase.NodeType = Fundamentals.Enums.NodeType.File OrElse selectednodeBase.NodeType = Fundamentals.Enums.NodeType.WingateJobRun Then
						actionItem = New ActionModel.FileAction
						actionItem.Job = Enums.Job.SendGartaNiaFile_contact
					ElseIf selectednodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder Then
						actionItem = New ActionModel.FileFolderAction
						actionItem.Job = Enums.Job.SendGartaNiaFileFolder_contact
					Else
						Exit Sub
					End If
					actionItem.Tree = OUTree
					actionItem.Explorer = OUTreeExplorer
					' The opener type records where the command came from: Tree when the OU tree
					' has focus, and Explorer otherwise.
					If OUTree.Focused Then
						actionItem.OpenerType = ActionModel.Action.OpenerType.Tree
					Else
						actionItem.OpenerType = ActionModel.Action.OpenerType.Explorer
					End If
					' Identity and parent data are copied from the resolved node, and the action
					' is then run through an Action wrapper.
					actionItem.Id = selectednodeBase.Id
					actionItem.Type = selectednodeBase.NodeType
					actionItem.Name = selectednodeBase.Name
					actionItem.ParentId = selectednodeBase.Parent
					actionItem.ParentType = selectednodeBase.ParentNodeType
					Dim actionRunner As New ActionModel.Action(actionItem)
					actionRunner.Execute()
				End If
			End If
		End Sub

		Private Sub MailUsingTemplate(ByVal sender As Object, ByVal e As EventArgs)
			Dim selectedNodeBase As Fundamentals.Model.Nodes.NodeBase

			' Resolves the selection in the same way as MailToContactButtonItem_Click, but also
			' accepts Document and Attachment OU items, which are resolved through
			' GetDocumentNode.
			Dim selectedItem As Object = Common.MyApplication.ExplorerManager.GetSelectedItem(Nothing)
			If selectedItem IsNot Nothing Then
				If TypeOf selectedItem Is Fundamentals.Model.Nodes.File Then
					selectedNodeBase = selectedItem
				ElseIf TypeOf selectedItem Is Fundamentals.Model.Nodes.FileFolder Then
					selectedNodeBase = selectedItem
				ElseIf TypeOf selectedItem Is OU.OUItem Then
					If DirectCast(selectedItem, OU.OUItem).Type = Enums.NodeType.File Then
						selectedNodeBase = DirectCast(selectedItem, OU.OUItem).GetFileNode
					ElseIf DirectCast(selectedItem, OU.OUItem).Type = Enums.NodeType.WingateJobRun Then
						selectedNodeBase = DirectCast(selectedItem, OU.OUItem).GetFileNode
					ElseIf DirectCast(selectedItem, OU.OUItem).Type = Enums.NodeType.FileFolder Then
						selectedNodeBase = DirectCast(selectedItem, OU.OUItem).GetFileFolderNode
					ElseIf DirectCast(selectedItem, OU.OUItem).Type = Enums.NodeType.Document Then
						selectedNodeBase = DirectCast(selectedItem, OU.OUItem).GetDocumentNode
					ElseIf DirectCast(selectedItem, OU.OUItem).Type = Enums.NodeType.Attachment Then
						selectedNodeBase = DirectCast(selectedItem, OU.OUItem).GetDocumentNode
					End If
				End If
				If selectedNodeBase IsNot Nothing Then
					Dim actionItem As ActionModel.ActionBase
					If selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.File OrElse selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.WingateJobRun Then
						actionItem = New ActionModel.FileAction
						actionItem.Job = Enums.Job.SendGartaNiaFile_template
					ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.FileFolder Then
						actionItem = New ActionModel.FileFolderAction
						actionItem.Job = Enums.Job.SendGartaNiaFileFolder_template
					ElseIf selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.Attachment OrElse selectedNodeBase.NodeType = Fundamentals.Enums.NodeType.Document Then
						actionItem = New ActionModel.DocumentAction(Nothing)
						actionItem.Job = Enums.Job.SendAsEmailWithGartaNiaAttachmentUsingTemplate
					Else
						Exit Sub
					End If
					actionItem.Tree = OUTree
					actionItem.Explorer = OUTreeExplorer
					If OUTree.Focused Then
						actionItem.OpenerType = ActionModel.Action.OpenerType.Tree
					Else
						actionItem.OpenerType = ActionModel.Action.OpenerType.Explorer
					End If
					actionItem.Id = selectedNodeBase.Id
					actionItem.Type = selectedNodeBase.NodeType
					actionItem.Name = selectedNodeBase.Name
					actionItem.ParentId = selectedNodeBase.Parent
					actionItem.ParentType = selectedNodeBase.ParentNodeType
					Dim actionRunner As New ActionModel.Action(actionItem)
					actionRunner.Execute()
				End If
			End If
		End Sub

		''' <summary>
		''' Open form for select if and item from any contact group
		''' </summary>
		''' <remarks></remarks>
		Public Sub ShowSendMailForm()
			Dim selectContactForm As New SelectContactForm()
			' Outlook is brought to the foreground only when the contact dialog returns OK;
			' cancelling does nothing more.
			If selectContactForm.ShowDialog(My.Application.GartaNiaExplorer) = DialogResult.OK Then
				' set foreground, when outlook is available
				ActionModel.Action.SetOutlookInForeground()
			End If
		End Sub

		''' <summary>
		''' Change the Color Scheme of SearchFilterFlowControl and DocumentAreaTableLayoutPanel.
		''' </summary>
		''' <param name="colorScheme"></param>
		''' <param name="styleCommandExist"></param>
		''' <remarks></remarks>
		Public Sub ChangeColorScheme(ByVal colorScheme As DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme, Optional ByVal styleCommandExist As Boolean = True)
			' The search filter control is restyled only once it exists and the first search-tab
			' click is over. The document area background below is updated in every case.
			If Not IsFirstSearchTabClick AndAlso Not SearchFilterFlowControl Is Nothing Then
				SearchFilterFlowControl.ParentColorScheme = colorScheme
				SearchFilterFlowControl.StyleCommandExist = styleCommandExist
				SearchFilterFlowControl.UpdateColorScheme()
			End If
			' The Black scheme gets a LightGray document area, and every other scheme copies the
			' search layout panel's background color.
			Select Case colorScheme
				Case DevComponents.DotNetBar.Rendering.eOffice2007ColorScheme.Black
					Me.DocumentAreaTableLayoutPanel.BackColor = Color.LightGray
				Case Else
					Me.DocumentAreaTableLayoutPanel.BackColor = SearchLayoutPanel.BackColor
			End Select
		End Sub

		Private Sub UserPreferencesForm_ColorSchemeChanged(ByVal ColorScheme As Rendering.eOffice2007ColorScheme) Handles UserPreferencesForm.ColorSchemeChanged
			' Passes the form's current StyleCommandExist value, so the optional parameter's
			' default of True is not used here.
			ChangeColorScheme(ColorScheme, StyleCommandExist)
		End Sub

		Private Sub SettingExplorer_SettingsChanged(ByVal sender As Object, ByVal e As SettingsChangedArgs) Handles SettingExplorer.SettingsChanged, UserPreferencesForm.SettingsChanged
			' The event is ignored when its args are EventArgs.Empty, when the user answered No,
			' or when no settings changed.
			If e IsNot EventArgs.Empty Then
				If e.ResultConfirm <> MsgBoxForm.Jobs.No AndAlso e.ChangedSettingsDict IsNot Nothing AndAlso e.ChangedSettingsDict.Count <> 0 Then
					' For a restart answer, the start menu is collapsed first, then the form is
					' closed and the application is asked to exit.
					If e.ResultConfirm = MsgBoxForm.Jobs.RestartGartaNia Then
						If StartButton.Expanded Then
							StartButton.Expanded = False
						End If
						CloseGartaNia()
						My.Application.ExitApplication(False, False)
					End If
					' Each changed setting triggers only its own refresh, so unrelated views are
					' not reloaded.
					With e.ChangedSettingsDict
						If .IsSettingValueChanged(Setting.SettingEnum.Local_CT_Module_OUTG) Then
							If ContactGroupExplorer IsNot Nothing Then
								If ContactGroupExplorer.Visible Then
									' The contact group list is refreshed only when its explorer
									' exists and is currently visible.
									ABRefreshButtonItem_Click(Nothing, Nothing)
								End If
							End If
						End If

						If .IsSettingValueChanged(Setting.SettingEnum.Local_CT_Mru_max) Then
							StartUpPage.NumberOfMru = NumberOfMRU
						End If

						If .IsSettingValueChanged(Setting.SettingEnum.Local_SC_functions_extra_colored_expand_HO_AU) Then
							' Explorer list values are force-reloaded before the views are
							' updated, so the views redraw with the new values.
							Common.MyApplication.ExplorerManager.ForceReloadExplorerListViewValue()
							Common.MyApplication.ExplorerManager.UpdateExplorersView()
						End If


						If .IsSettingValueChanged(Setting.SettingEnum.Local_BE_Search_Preview) Then
							SyncronizeSearchPreviewButtonState()
						End If

						If .IsSettingValueChanged(Setting.SettingEnum.Local_CT_OU_with_tree) Then
							Common.MyApplication.ExplorerManager.TreeViewIndentSynchronizeWithSettings()
						End If

						If .IsSettingValueChanged(Setting.SettingEnum.Local_SC_Check_filename_for_uniqueness) Then
							' Clearing the cache makes later file name checks follow the new
							' uniqueness setting instead of cached results.
							Functions.OrganizationalUnit_CheckDocumentName_Cache.ClearCache()
						End If

						If .IsSettingValueChanged(Setting.SettingEnum.Cnt_WindowsDrive) Then
							GartaniaDriveWorkerStart()
						End If


					End With
				End If
			End If

		End Sub

		Private Sub ManageTabsButtonItem_Click(sender As Object, e As EventArgs) Handles ManageTabsButtonItem.Click
			' The preview form is hidden before the modal favourite tab dialog opens.
			CommonFunctions.HidePreviewForm()
			Dim favouriteTabForm As New UserInterface.Favourite.FavouriteTabForm
			favouriteTabForm.ShowDialog()
		End Sub

#Region "Save/load screen location closed from to GartaNia"

		Private Sub CloseGartaNia()
			' The flag is set before Close, so it is already true while the form's closing
			' handlers run.
			IsBeingClosed = True
			Me.Close()
		End Sub

		''' <summary>
		''' Save ScreenSetting in One String value, example 100|200|0 (x | y | screennumber) 
		''' </summary>
		''' <param name="data">
		''' </param>
		''' <remarks></remarks>
		Public Sub SaveScreenSetting(ByVal data As String)
			' FileMode.Create overwrites any earlier file, so the file holds only the latest
			' position as a single line.
			Dim CompleteFileName As String = System.IO.Path.Combine(Common.MyApplication.OfflineProvider.GetCacheStoragePath, ScreenPositionInfoFile)

			Dim FileStream As FileStream
			Dim StreamWriter As StreamWriter

			FileStream = New FileStream(CompleteFileName, FileMode.Create)
			StreamWriter = New StreamWriter(FileStream)

			StreamWriter.WriteLine(data)
			StreamWriter.Close()
			FileStream.Close()
		End Sub

		Public Function GetScreenSetting() As String
			Dim CompleteFileName As String = System.IO.Path.Combine(Common.MyApplication.OfflineProvider.GetCacheStoragePath, ScreenPositionInfoFile)

			Dim Result As String

			' A missing file returns an empty string. Otherwise only the first line is returned,
			' which matches the single line that SaveScreenSetting writes.
			If Fundamentals.Model.File.Exists(CompleteFileName) = False Then
				Result = ""
			Else
				Dim FileStream As FileStream
				Dim StreamReader As StreamReader

				FileStream = New FileStream(CompleteFileName, FileMode.Open)
				StreamReader = New StreamReader(FileStream)

				Result = StreamReader.ReadLine
				StreamReader.Close()
				FileStream.Close()
			End If
			Return Result
		End Function

		Public Sub SaveScreenPosition()
			Try
				' Stores the form's top-left corner and the index of its screen in
				' Screen.AllScreens. For example, a form at (100,200) on the first screen saves
				' "100|200|0". Any exception is logged instead of being thrown.
				Dim currentScreen As Screen = System.Windows.Forms.Screen.FromControl(Me)

				Dim x As Integer = Me.Location.X
				Dim y As Integer = Me.Location.Y

				Dim index As Integer = System.Array.IndexOf(Screen.AllScreens, currentScreen)

				SaveScreenSetting(x.ToString & "|" & y.ToString & "|" & index.ToString)
			Catch Ex As Exception
				Fundamentals.Model.Log.LogException.LogFromClient(My.MyApplication.Provider, Ex, True)
			End Try
		End Sub

		Private Sub ShowOnScreen()
			Try
				Dim Data As String

				Data = GetScreenSetting()

				' In Visual Basic a Nothing string also compares equal to "", so a missing file
				' and an empty first line both keep the default start position.
				If Data = "" Then
					Exit Sub
				End If

				' The fields are read by position. Malformed or short data makes CInt or the
				' indexing throw, which the Catch logs, and the form then keeps its default
				' position.
				Dim x As Integer = CInt(Data.Split("|"c)(0))
				Dim y As Integer = CInt(Data.Split("|"c)(1))

				Dim index As Integer = CInt(Data.Split("|"c)(2))

				Dim targetScreen As Screen = Nothing
				' A screen index that no longer exists, for example after a monitor was removed,
				' falls back to the primary screen.
				If index >= 0 AndAlso index < Screen.AllScreens.Length Then
					targetScreen = Screen.AllScreens(index)
				End If
				If targetScreen Is Nothing Then
					targetScreen = Screen.PrimaryScreen
				End If

				Dim savedPoint As Point = New Point(x, y)

				' The saved point is used only when it lies inside the target screen's bounds.
				' Otherwise the form is centered in that screen's working area using integer
				' division: a 0,0,1920x1040 area and a 1000x600 form give (460,220).
				If targetScreen.Bounds.Contains(savedPoint) Then
					Me.StartPosition = FormStartPosition.Manual
					Me.Location = savedPoint
				Else
					Me.StartPosition = FormStartPosition.Manual
					Dim area = targetScreen.WorkingArea
					Me.Location = New Point(area.Left + (area.Width - Me.Width) \ 2, area.Top + (area.Height - Me.Height) \ 2)
				End If
			Catch Ex As Exception
				Fundamentals.Model.Log.LogException.LogFromClient(My.MyApplication.Provider, Ex, True)
			End Try
		End Sub

#End Region

	End Class
End Namespace
