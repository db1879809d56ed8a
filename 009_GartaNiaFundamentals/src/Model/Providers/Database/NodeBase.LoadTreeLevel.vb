' Builds the list of nodes shown at one level of a navigation tree by choosing a loader from the
' node type being expanded and from the tree type. LoadTreeLevel works in two phases that share
' one local result list. The first phase picks a loader by node type, and for the root node type
' it adds root entries chosen by tree type. The second phase picks a loader by tree type alone,
' and for most tree types it names it replaces whatever the first phase built. Each branch calls a
' loader of this class or a static LoadTreeRoot or Create factory on a node class, passing
' DatabaseProvider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Request
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.IconAssignments
Imports GartaNia.Fundamentals.Model.JournalItems
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.Providers.Database.CommonQueries

Namespace Model.Providers.Database
	Partial Public Class NodeBase
		Inherits Providers.Nodes.NodeBase

#Region "8"

#Region " Methods "

#Region "Tree"

		''' <summary>
		''' Returns the children of the node given by parentId and parentType for the tree kind in
		''' treeType. Most optional arguments are only forwarded to the single loader their branch
		''' calls. nextNodeId also carries a FormKind value for designer form nodes. The returned
		''' list is either the starting list with root entries added or a list handed back by a
		''' loader.
		''' </summary>
		Public Overrides Function LoadTreeLevel(parentId As Integer, parentType As NodeType, _
		   nodeType As NodeType, _
		   Optional treeType As TreeType = TreeType.Undefined, _
		   Optional fileViewId As Integer = 0, Optional nextNodeId As Integer = 0, Optional nextNodeType As NodeType = NodeType.Undefined, Optional isOfflineNode As Boolean = False, Optional searchText As String = "", Optional partId As Integer = -2,
		   Optional destinationFolderId As Integer = 0, Optional destinationFolderType As NodeType = NodeType.Undefined, Optional numberOfMru As Integer = 0, Optional showFormFolders As Boolean = True,
		   Optional showShortCuts As Boolean = True, Optional showFavouriteContentInTree As Boolean = False,
		   Optional showDocuments As Boolean = False, Optional recordIdString As String = "",
		   Optional skipRootNode As Boolean = False, Optional loadAll As Boolean = False, Optional skipPermissions As Boolean = False) As GartaNiaObjectList(Of Model.Nodes.NodeBase)


			' Starts empty so that root cases can Add to it and unhandled node or tree types yield
			' an empty list rather than Nothing. The first phase runs when isTreeForLoad returns
			' False for the tree type, or when the root level is requested without skipRootNode.
			' With skipRootNode set and isTreeForLoad False, a root request still reaches the
			' RootNode case below, and the second phase runs as well.
			Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			'add tree root for all not lazy loading trees, lazy loading relevant trees (filetype,...)
			If Not isTreeForLoad(treeType) OrElse (nodeType = NodeType.RootNode AndAlso Not skipRootNode) Then
				' Node types without a case leave result as the empty starting list.
				Select Case nodeType
					Case Enums.NodeType.AddressFormat
						result = AddressFormatNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.AddressType
						result = AddressTypeNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.ArchiveFolder
						result = ArchiveFolderNode_LoadTreeLevel()
					Case Enums.NodeType.ContactMenu
						result = ContactMenuNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.ContactTypeItem
						result = ContactTypeItemNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.ContactType
						result = ContactTypeNode_LoadTreeLevel(parentId, parentType)
					' Designer fields and designer system fields share one loader.
					Case Enums.NodeType.DesignerField, Enums.NodeType.DesignerSystemField
						result = DesignerFieldNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.DocumentMenu
						result = DocumentMenuNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.DocumentStore
						result = DocumentStoreNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.DocumentType
						result = DocumentTypeNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.EmailType
						result = EmailTypeNode_LoadTreeLevel(parentId, parentType)
					Case NodeType.FileMenu
						result = FileMenuNode_LoadTreeLevel(parentId, parentType)
					' All file type variants share one loader, which alone among these also
					' receives treeType.
					Case Enums.NodeType.FileType, Enums.NodeType.FileTypeFolder, Enums.NodeType.FileTypeGroup, Enums.NodeType.FileTypeFilter,
						 Enums.NodeType.FileTypeCategory, Enums.NodeType.FileTypeArchive, Enums.NodeType.FileTypeAgenda, Enums.NodeType.FileTypeDocumentFlow
						result = FileTypeNode_LoadTreeLevel(parentId, parentType, treeType)
					Case Enums.NodeType.GeneralNotificationType
						result = GeneralNotificationTypeNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.Group
						' Only the Outlook my-files tree uses FillMyOrganizationalUnitFiles. The
						' Groups tree passes False as the third argument, and every other tree
						' type passes True, AddressFormat included.
						If treeType = TreeType.OutlookLoadOnlyMyFiles Then
							result = FillMyOrganizationalUnitFiles(parentId)
							' A Nothing from FillMyOrganizationalUnitFiles is replaced by an empty
							' list, so this branch never returns Nothing.
							If result Is Nothing Then
								result = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
							End If
						ElseIf treeType = TreeType.Groups Then
							result = GroupNode_LoadTreeLevel(parentId, parentType, False)
						ElseIf treeType = TreeType.AddressFormat Then
							result = GroupNode_LoadTreeLevel(parentId, parentType, True)
						Else
							result = GroupNode_LoadTreeLevel(parentId, parentType, True)
						End If
					Case Enums.NodeType.IconFolder
						result = IconFolder_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.Journal
						result = JournalItemNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.NumberSeries
						result = NumberSeriesNode_LoadTreeLevel(parentId, parentType)
					' Files, folders, OUs, forms, shortcuts and agendas all expand through
					' OU_LoadTreeLevel. That call gets the file view, the next-node pair, the
					' offline flag and the visibility flags for form folders, shortcuts and
					' documents.
					Case Enums.NodeType.File, NodeType.FileFolder, Enums.NodeType.PhysicalFolder,
						 Enums.NodeType.ModelForm, Enums.NodeType.ModelFormDocumentPreview, Enums.NodeType.PublicFolder, Enums.NodeType.OU, Enums.NodeType.Agenda,
						 Enums.NodeType.GartaNiaShortCut, Enums.NodeType.OUFolder, Enums.NodeType.FormFolder, Enums.NodeType.SharedFolder
						result = OU_LoadTreeLevel(parentId, parentType, fileViewId, nextNodeId, nextNodeType, isOfflineNode, showFormFolders, showShortCuts, showDocuments)
					Case Enums.NodeType.PhoneType
						result = PhoneTypeNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.TaskType
						result = TaskTypeNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.Profile
						result = Profile_LoadTreeLevel(parentId, parentType)
					' ProfileLight expands exactly like Profile.
					Case Enums.NodeType.ProfileLight
						result = Profile_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.DesignerModelForm, Enums.NodeType.DesignerModelFormDiagramMode
						' For designer form nodes, nextNodeId holds a FormKind converted with
						' CType, so callers must pass the form kind in that argument.
						result = Forms_LoadTreeLevel(parentId, parentType, CType(nextNodeId, FormKind))
					Case Enums.NodeType.AddressBookAdministrationNode
						result = AddressBookAdministrationNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.DocumentsAndFilesAdministrationNode
						result = DocumentsAndFilesAdministrationNode_LoadTreeLevel(parentId, parentType, treeType)
					Case Enums.NodeType.UserDefinedMenu
						result = UserDefinedMenuNode_LoadTreeLevel(parentId, parentType)
					Case Enums.NodeType.VirtualNode
						' Virtual nodes forward most display arguments to GetVirtualNodeLevel, and
						' they are the only node type that receives loadAll here besides
						' favourites.
						result = GetVirtualNodeLevel(parentId, parentType, showFormFolders, showShortCuts, treeType, fileViewId, nextNodeId, nextNodeType, isOfflineNode, loadAll)
					Case Enums.NodeType.CommunicationMenu
						' The method returns Nothing here unless the second phase assigns a list
						' for the tree type, so callers must allow for Nothing.
						result = Nothing
					Case Enums.NodeType.DocumentFlowFolder
						result = DocumentFlowFolderNode_LoadDocumentFlowFolders(parentId, parentType)
					Case Enums.NodeType.FavouritesFolder
						' The favourites list is built in up to three steps: folders from
						' Favourites_LoadTreeLevel, then their HasChildren adjustment, then
						' appended folder content.
						result = Favourites_LoadTreeLevel(parentId, parentType, loadAll)
						If showDocuments Or showFavouriteContentInTree Then
							' The typed loop variable needs every returned item to be a
							' FavouriteFolderNode. A folder that holds only documents becomes
							' expandable: HasChildren False with HasChildDocuments True gives
							' True.
							For Each folder As FavouriteFolderNode In result
								folder.HasChildren = folder.HasChildren Or folder.HasChildDocuments
							Next
						End If
						If showFavouriteContentInTree Then
							' Loads the folder's content through the organisation hierarchy with
							' fixed filter values. The parent type passed is nodeType, which in
							' this branch is always FavouritesFolder.
							Dim hierarchyItems As GartaNiaObjectList(Of HierarchyItem) = DatabaseProvider.OrganizationHierachy.LoadByParent(parentId, nodeType, 0, fileViewId, nextNodeId,
																											 nextNodeType, False, True, False, False,
																											 False, 0, 0, "", "", 0, 0, "",
																											 GartaNia.Fundamentals.Model.FileFolder.FolderTypes.Regular, EmailGroupType.Undefined, "", False, False,
																											 False, False,
																											 False, "", False, False, FavouritesListFilter.All, False, 0)
							If hierarchyItems IsNot Nothing Then
								For Each childItem As HierarchyItem In hierarchyItems
									' A child that does not convert comes back as Nothing and is
									' skipped.
									Dim item As Model.Nodes.NodeBase = HierarchyItem.ConvertHierarchyItemToNodeBase(DatabaseProvider, childItem)
									If item IsNot Nothing Then
										' The path is looked up once per child item, so large
										' folders cost one lookup per entry.
										item.Path = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, item.Id, item.NodeType, False, False)
										'shortcuts should not be expandable to avoid an infinite loop
										If item.NodeType <> NodeType.GartaNiaShortCut Then
											' A file folder is expandable when the hierarchy
											' reports children or the folder holds documents. The
											' DirectCast relies on the FileFolder node type always
											' being a Model.Nodes.FileFolder instance.
											If item.NodeType = NodeType.FileFolder Then
												item.HasChildren = childItem.HasChilds OrElse DirectCast(item, Model.Nodes.FileFolder).HasChildDocuments
											Else
												' Shortcuts skip this assignment and keep the
												' HasChildren value set during conversion.
												item.HasChildren = childItem.HasChilds
											End If
										End If
										' Content items are appended after the favourite folders,
										' so the folders always come first in the list.
										result.Add(item)
									End If
								Next
							End If
						End If
						' Filtering for the my-files tree runs on the combined list of folders and
						' content items.
						If treeType = TreeType.OutlookLoadOnlyMyFiles Then FilterFavouriteNodes(result)
					Case Enums.NodeType.AgendaFolder
						result = Agenda_LoadTreeLevel(parentId, parentType, treeType)
					Case Enums.NodeType.AgendaCommitteeFolder
						' This loader receives Provider instead of DatabaseProvider, with all five
						' flags set to True.
						result = AgendaCommitteeChildNode.LoadChildNodes(Provider, parentId, True, True, True, True, True)
					' For the root level the tree type chooses the roots. Most cases Add one root
					' to the empty list. Cases that assign result instead, such as Journal, the
					' move trees and the template selection trees, return the loader's whole list
					' as the root level. Tree types without a case return an empty list.
					Case NodeType.RootNode
						'add tree root
						Select Case treeType
							Case TreeType.OU
								result.Add(OU.LoadTreeRoot(DatabaseProvider))
							Case TreeType.AdministrationDocumentsAndFiles
								result.Add(DocumentsAndFilesAdministrationNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.AdministrationAddressBook
								result.Add(AddressBookAdministrationNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.AddressType
								result.Add(AddressTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.AddressFormat
								' The address format tree can have several roots, so AddRange is
								' used.
								result.AddRange(ABTreee_LoadTreeRoots())
							Case TreeType.ContactType
								result.Add(ContactTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.DesignerField
								result.Add(DesignerFieldNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.DesignerModelForm
								result.Add(DesignerModelFormNode.LoadTreeRoot(DatabaseProvider))
								' The Dnwe root is added whenever AllowWebForms is True. The
								' mobile and tablet roots also need the ApplicationBuilder2
								' module. The resulting order is designer root, mobile, tablet,
								' Dnwe.
								If DesignerModelFormNode.AllowWebForms Then
									'only add mobile and webui root if License B2 is available
									If License.HasModule(GartaNia.Fundamentals.Model.License.LicenseType.ApplicationBuilder2) Then
										result.Add(DesignerModelFormNode.CreateMobileTreeRoot(DatabaseProvider))
										result.Add(DesignerModelFormNode.CreateTabletTreeRoot(DatabaseProvider))
									End If
									result.Add(DesignerModelFormNode.CreateDnweTreeRoot(DatabaseProvider))
								End If
							Case TreeType.DocumentStore
								result.Add(DocumentStoreNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.DocumentType
								result.Add(DocumentTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.DocumentFlowType
								result.Add(DocumentFlowTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.EmailType
								result.Add(EmailTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.FileType
								result.Add(FileTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.OutlookLoadAll, TreeType.Groups
								result.Add(GroupNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.IconFolder
								result.Add(IconFolderNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.IconAssign
								result.Add(IconFolderNode.LoadIconAssignTreeRoot(DatabaseProvider))
							Case TreeType.IconFolderMove
								result.Add(IconFolderNode.LoadMoveTreeRoot(DatabaseProvider))
							Case TreeType.Journal
								' Replaces the list instead of adding to it, so the journal root
								' level is whatever JournalItemNode.LoadTreeRoot returns.
								result = JournalItemNode.LoadTreeRoot(DatabaseProvider)
							Case TreeType.MoveOU
								result.Add(OU.LoadTreeRoot(DatabaseProvider))
							Case TreeType.PhoneType
								result.Add(PhoneTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.Profiles
								result.Add(ProfileBaseNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.Template, TreeType.TemplateDocument, TreeType.TemplateMail, TreeType.TemplateReporting, TreeType.DocumentFlowTemplate, TreeType.TemplateAgenda
								result.Add(TemplateBase.LoadTreeRoot(DatabaseProvider))
							Case TreeType.UserDefinedMenu
								result.Add(UserDefinedMenu.LoadTreeRoot(DatabaseProvider))
							Case TreeType.OutlookMove
								' Move trees start at parent 0 with NodeType.OU. Expanding a node
								' later reaches the second phase, which makes the same call with
								' the real parent.
								result = FileMove(0, NodeType.OU)
							Case TreeType.OutlookMoveFolder
								result = FileFolderMove(0, NodeType.OU)
							Case TreeType.FormUIMoveFolder
								result = FormFolderMove(0, NodeType.OU)
							Case TreeType.OutlookShortCutMove
								result = DocumentShortCut_Move(0, NodeType.OU)
							Case TreeType.ContactTypeItemMove
								result.Add(ContactTypeItemNode.LoadMoveTreeRoot(DatabaseProvider))
							Case TreeType.ContactTypeItemCreate
								result.Add(ContactTypeItemNode.LoadCreateTreeRoot(DatabaseProvider))
							Case TreeType.ContactTypeItemMerge
								result.Add(ContactTypeItemNode.LoadMergeTreeRoot(DatabaseProvider))
							Case TreeType.ContactTypeItem
								result.Add(ContactTypeItemNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.OUFolderMove
								result = OUFolderMove(0, NodeType.OU)
							Case TreeType.OUMove
								result = OUMove(0, NodeType.OU)
							Case TreeType.TemplateAdministration
								result.Add(TemplateBase.LoadTreeRoot(DatabaseProvider))
							Case TreeType.OutlookDocumentMove
								result = DocumentCreateLocation(0, NodeType.OU)
							Case TreeType.FormUISelectTemplates
								' Each template selection tree starts from parent id 3 of type
								' VirtualNode, and only the LoadType differs between these cases.
								' The second phase repeats the same call with the expanded parent
								' and the same LoadType.
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadOnlyGlobalTemplates, treeType, skipPermissions)
							Case TreeType.DokumentAuswahl
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadOnlyDocumentTemplates, treeType, skipPermissions)
							Case TreeType.MailTemplateSelectFolder
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadMailOnly, treeType, skipPermissions)
							Case TreeType.ReportSelectFolder
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadOnlyReportTemplates, treeType, skipPermissions)
							Case TreeType.TemplateTree
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadMeetingRequests, treeType, skipPermissions)
							Case TreeType.LoadPhraseTemplates
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadPhraseTemplates, treeType, skipPermissions)
							Case TreeType.FormUISelectTasks
								result = Template_CreateLocationTree(3, NodeType.VirtualNode, LoadType.LoadTasks, treeType, skipPermissions)
							Case TreeType.NotificationMove
								' Setting IsOverrideExpanded to True together with Expanded False
								' keeps both the alert folder and the document flow folder
								' collapsed.
								Dim alertFolderNode As Model.Nodes.NodeBase = NotificationFolderNode.LoadTreeRoot(DatabaseProvider)
								alertFolderNode.IsOverrideExpanded = True
								alertFolderNode.Expanded = False
								result.Add(alertFolderNode)
								Dim flowFolderNode As Model.Nodes.NodeBase = DocumentFlowFolderNode.LoadTreeRoot(DatabaseProvider)
								flowFolderNode.IsOverrideExpanded = True
								flowFolderNode.Expanded = False
								result.Add(flowFolderNode)
								' The separator sits between the two folders and the three alert
								' list nodes that follow.
								result.Add(SeparatorNode.Create(DatabaseProvider))
								Dim alertsNode As ActiveAlertsNode = ActiveAlertsNode.Create(DatabaseProvider)
								' With 3 new alerts, the node's name becomes the "@Alert_AlertsX"
								' label filled with "3" and is shown bold. With zero, it keeps the
								' name and weight from Create.
								Dim newAlertCount As Integer = GartaNia.Fundamentals.Model.Alert.Alert.GetNewAlertsCount(DatabaseProvider)
								If newAlertCount > 0 Then
									alertsNode.Name = Label.GetLabel("@Alert_AlertsX", DatabaseProvider, newAlertCount.ToString)
									alertsNode.Bold = True
								End If
								result.Add(alertsNode)
								result.Add(SnoozedAlertsNode.Create(DatabaseProvider))
								result.Add(CompletedAlertsNode.Create(DatabaseProvider))
							Case TreeType.TaskMove
								result.Add(TaskListNode.LoadTreeMoveRoot(DatabaseProvider))
							Case TreeType.MailArchiving
								' Mail archiving reuses the file move tree from parent 0.
								result = FileMove(0, NodeType.OU)
							Case TreeType.MailListType
								result.Add(MailListTypeNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.OutlookLoadOnlyMyFiles
								' The my-files root entries depend on the search text, part,
								' destination folder, MRU count and record id string, and are
								' appended with AddRange.
								result.AddRange(Outlook_LoadTreeLevel(searchText, partId, destinationFolderId, destinationFolderType, numberOfMru, recordIdString))


							Case TreeType.AutomaticFileCreationRootFolder
								result = AutomaticFileCreationRootFolder(0, NodeType.OU)
							Case TreeType.Country
								result.AddRange(Country_LoadTreeLevel())
							Case TreeType.AgendaMove, TreeType.AgendaFolderMove
								' Both agenda move trees show the same two roots, published
								' agendas first.
								result.Add(AgendaPublishedNode.LoadTreeRoot(DatabaseProvider))
								result.Add(AgendaNode.LoadTreeRoot(DatabaseProvider))
							Case TreeType.Currency
								result.Add(CurrencyNode.LoadTreeRoot(DatabaseProvider))
						End Select
				End Select
			End If
			' The second phase runs for every non-root request and for root requests with
			' skipRootNode. Tree types with no case keep the first-phase list. Cases that assign
			' discard it, so any loader the first phase ran is wasted work.
			If nodeType <> NodeType.RootNode OrElse skipRootNode Then
				'add tree level
				Select Case treeType
					' These tree types rely entirely on the first phase: a non-root request
					' returns what it built, or the empty list when it was skipped.
					Case TreeType.AgendaCommitteeGroups, TreeType.ContactType, TreeType.AddressFormat, TreeType.Groups, TreeType.SendMailGroups, TreeType.IconAssign, TreeType.IconFolder, TreeType.MailListType, TreeType.UserDefinedMenu, TreeType.OutlookLoadOnlyMyFiles, TreeType.NotificationMove, TreeType.OutlookLoadAll, TreeType.Country, TreeType.AgendaMove, TreeType.AgendaFolderMove, TreeType.AgendaCommitteeMembers
						'do nothing
					Case TreeType.Template
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadAll, skipPermissions, treeType)
					Case TreeType.TemplateReporting
						' Reporting templates load with LoadIncludingDocuments and always pass
						' False in the skipPermissions position, whatever the caller supplied.
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadIncludingDocuments, False, treeType)
					Case TreeType.TemplateMail
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadMailOnly, skipPermissions, treeType)
					Case TreeType.DocumentFlowTemplate, TreeType.TemplateAgenda
						' Document flow templates and agenda templates share LoadAgendaTemplates.
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadAgendaTemplates, skipPermissions, treeType)

					Case TreeType.TemplatePhrase
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadPhraseTemplates, skipPermissions, treeType)
					Case TreeType.TemplateDocument
						result = Template_LoadTreeLevel(parentId, parentType, LoadType.LoadOnlyDocumentTemplates, skipPermissions, treeType)
					Case TreeType.FormUISelectTemplates
						' Uses the same LoadType as the matching root case, but with the parent
						' actually being expanded.
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadOnlyGlobalTemplates, treeType, skipPermissions)
					Case TreeType.DokumentAuswahl
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadOnlyDocumentTemplates, treeType, skipPermissions)
					Case TreeType.MailTemplateSelectFolder
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadMailOnly, treeType, skipPermissions)
					Case TreeType.ReportSelectFolder
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadOnlyReportTemplates, treeType, skipPermissions)
					Case TreeType.LoadPhraseTemplates
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadPhraseTemplates, treeType, skipPermissions)
					Case TreeType.TemplateTree
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadMeetingRequests, treeType, skipPermissions)
					Case TreeType.FormUISelectTasks
						result = Template_CreateLocationTree(parentId, parentType, LoadType.LoadTasks, treeType, skipPermissions)
					Case TreeType.ContactTypeItemMove
						result = Contact_Move(parentId, parentType)
					Case TreeType.ContactTypeItemCreate
						' The contact create tree is the only one here that forwards searchText,
						' with False as its last argument.
						result = Contact_Create(parentId, parentType, searchText, False)
					Case TreeType.ContactTypeItemMerge
						result = Contact_Merge(parentId, parentType)
					Case TreeType.ContactTypeItem
						result = Contact_AttachPerson(parentId, parentType)
					Case TreeType.OutlookDocumentMove
						result = DocumentCreateLocation(parentId, parentType)
					Case TreeType.OutlookMove
						result = FileMove(parentId, parentType)
					Case TreeType.OutlookMoveFolder
						result = FileFolderMove(parentId, parentType)
					Case TreeType.FormUIMoveFolder
						result = FormFolderMove(parentId, parentType)
					Case TreeType.OutlookShortCutMove
						result = DocumentShortCut_Move(parentId, parentType)
					Case TreeType.OUMove
						result = OUMove(parentId, parentType)
					Case TreeType.OUFolderMove
						result = OUFolderMove(parentId, parentType)
					Case TreeType.TaskMove
						result = TaskListNode_LoadTreeLevel(parentId, parentType)
					Case TreeType.DocumentReminder
						result = SelectTemplate_LoadTreeLevel(parentId, parentType)
					Case TreeType.IconFolderMove
						' Expanding in the icon folder move tree uses the same loader as the
						' IconFolder node type in the first phase.
						result = IconFolder_LoadTreeLevel(parentId, parentType)
					Case TreeType.AutomaticFileCreationRootFolder
						result = AutomaticFileCreationRootFolder(parentId, parentType)
				End Select
			End If

			' Returns the last list assigned. Loader results are not checked for Nothing, except
			' in the my-files group branch.
			Return result
		End Function

#End Region

#End Region

#End Region

	End Class
End Namespace
