' Builds the node lists that feed the tree views from the database: the address book roots, the
' address book administration levels, agenda committees and folders, automatic file creation
' folders, and archive folders. Most level loaders follow one pattern. A *_DR helper opens a
' SqlConnection, runs a stored procedure and returns a SqlDataReader opened with
' CommandBehavior.CloseConnection. A typed wrapper then reads each row, and a FillProperties
' routine or inline code copies the columns onto a new node. A Finally or Using block closes the
' reader, which releases the connection. The parent id and parent node type passed in are stamped
' onto each child so the tree can place it, and dispatchers pick a loader by casting the parent id
' to a VirtualNodeType.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
	''' <summary>
	''' The database provider, that has to implement all the abstract methods of the base class NodeBase
	''' </summary>
	Partial Public Class NodeBase
		Inherits Nodes.NodeBase

		Private _License As GartaNia.Fundamentals.Model.License.License
		Private _LastArchievedLocationColorSettingValue As Model.Setting.Value

#Region "Tree Loaders"

#Region "AbTree"
		''' <summary>
		''' Returns the address book tree roots in display order. Contact types, search criteria and
		''' mailing lists are always added. Group roots and the user category nodes are added only
		''' when the current user may view groups on contacts. Each user category node is flat
		''' (HasChildren False) and shares the same Parent value, so the nodes appear together under
		''' one heading.
		''' </summary>
		Public Function ABTreee_LoadTreeRoots() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim colNodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			colNodes.Add(Model.Nodes.ContactTypeItemNode.LoadTreeRoot(DatabaseProvider))

			colNodes.Add(Model.Nodes.SearchCriteriaNode.LoadTreeRoot(DatabaseProvider))
			colNodes.Add(Model.Nodes.LetterMailingListNode.LoadTreeRoot(DatabaseProvider))

			If DatabaseProvider.Function.HasPermission(DatabaseProvider.CurrentUser.UserId, Enums.Function.Group_View, Enums.TableId.tp_Contact, Enums.PermissionType.View) Then
				colNodes.Add(Model.Nodes.GroupNode.LoadContactADGroupTreeRoot(DatabaseProvider))
				colNodes.Add(Model.Nodes.GroupNode.LoadTreeRootEntryIdGroup(DatabaseProvider))
				colNodes.Add(Model.Nodes.GroupNode.LoadContactLocalGroupTreeRoot(DatabaseProvider))

				' Parent holds the Users enum value cast to Integer rather than a database row id,
				' which groups these virtual nodes under the Users folder.
				Dim objAllUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.AllUsers)
				objAllUsersNode.Name = Fundamentals.Label.GetLabel("@si_All_user", DatabaseProvider)
				objAllUsersNode.HasChildren = False
				objAllUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
				colNodes.Add(objAllUsersNode)

				Dim objDisabledUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.DisabledUsers)
				objDisabledUsersNode.Name = Fundamentals.Label.GetLabel("@General_DisabledUsers", DatabaseProvider)
				objDisabledUsersNode.HasChildren = False
				objDisabledUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
				colNodes.Add(objDisabledUsersNode)

				Dim objHiddenUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.HiddenUsers)
				objHiddenUsersNode.Name = Fundamentals.Label.GetLabel("@General_HiddenUsers", DatabaseProvider)
				objHiddenUsersNode.HasChildren = False
				objHiddenUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
				colNodes.Add(objHiddenUsersNode)

				Dim objClientUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.ClientUsers)
				objClientUsersNode.Name = Fundamentals.Label.GetLabel("@General_ClientUsers", DatabaseProvider)
				objClientUsersNode.HasChildren = False
				objClientUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
				colNodes.Add(objClientUsersNode)

				' The web users node appears only if at least one web user exists. Its label ends
				' with the usage suffix from GetWebLicenseInfoString, which is empty when no
				' licence figure applies.
				If Model.Users.User.WebUsersExist(Me.Provider) Then
					Dim objWebUserNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.WebUsers)
					objWebUserNode.Name = Fundamentals.Label.GetLabel("@General_WebUsers", DatabaseProvider) & GetWebLicenseInfoString()
					objWebUserNode.HasChildren = False
					objWebUserNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
					colNodes.Add(objWebUserNode)
				End If

				' The mobile users node depends on a licence module being present, and its label
				' gets the suffix from GetMobileLicenseInfoString.
				If License.HasModule(Model.License.LicenseType.AdvancedWordIn) Then
					Dim objMobileUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.MobileUsers)
					objMobileUsersNode.Name = Fundamentals.Label.GetLabel("@General_iPhoneAPI", DatabaseProvider) & GetMobileLicenseInfoString()
					objMobileUsersNode.HasChildren = False
					objMobileUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
					colNodes.Add(objMobileUsersNode)
				End If

				Dim objInternalUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.InternalUsers)
				objInternalUsersNode.Name = Fundamentals.Label.GetLabel("@General_InternalUsers", DatabaseProvider)
				objInternalUsersNode.HasChildren = False
				objInternalUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)
				colNodes.Add(objInternalUsersNode)

				Dim objExternalUsersNode As New Model.Nodes.VirtualNode(Me.Provider, Fundamentals.Enums.VirtualNodeType.ExternalUsers)
				objExternalUsersNode.Name = Fundamentals.Label.GetLabel("@General_ExternalUsers", DatabaseProvider)
				objExternalUsersNode.HasChildren = False
				objExternalUsersNode.Parent = CType(Enums.VirtualNodeType.Users, Integer)

				colNodes.Add(objExternalUsersNode)

			End If
			Return colNodes
		End Function

		Private Function GetMobileLicenseInfoString() As String
			Dim strResult As String = ""
			Dim maxCount As Integer = 0
			If Not License Is Nothing Then
				Dim lic As Fundamentals.Model.License.LicenseModule = License.GetLicenseModule(Model.License.LicenseType.AdvancedWebAccess)
				If Not lic Is Nothing Then
					maxCount = lic.Count
					If maxCount > 0 Then
						Dim currentCount As Integer
						currentCount = Fundamentals.Model.Users.UserMobile.GetCurrentConnectionCount(Me.DatabaseProvider)
						strResult = " (" & Fundamentals.Label.GetLabel("@General_XLicensesUsed", Me.DatabaseProvider, currentCount.ToString(), maxCount.ToString()) & ")"
					End If
				End If
			End If

			Return strResult
		End Function

		''' <summary>
		''' Works like GetMobileLicenseInfoString, but the current figure is the web connection
		''' count from User.GetCurrentWebConnectionCount. It also returns an empty string when no
		''' licence module or positive count exists.
		''' </summary>
		Private Function GetWebLicenseInfoString() As String
			Dim strResult As String = ""
			If Not License Is Nothing Then
				Dim lic As Fundamentals.Model.License.LicenseModule = License.GetLicenseModule(Model.License.LicenseType.AdvancedWebAccess)
				If Not lic Is Nothing Then

					Dim maxCount As Integer = lic.Count
					If maxCount > 0 Then
						Dim currentCount As Integer
						currentCount = Fundamentals.Model.Users.User.GetCurrentWebConnectionCount(Me.DatabaseProvider)
						strResult = " (" & Fundamentals.Label.GetLabel("@General_XLicensesUsed", Me.DatabaseProvider, currentCount.ToString(), maxCount.ToString()) & ")"
					End If
				End If
			End If

			Return strResult
		End Function
#End Region

#End Region


#Region "Service Provider"

		''' <summary>
		''' Handles child requests under module folders, reading parentId as a VirtualNodeType. Each
		''' type folder delegates to its own loader, and the AddressBookAdministration folder itself
		''' yields the five type roots in fixed order. Any other parent type or id returns the empty
		''' list created above rather than Nothing.
		''' </summary>
		Private Function AddressBookAdministrationNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

			If parentType = Enums.NodeType.ModuleFolder Then

				Select Case CType(parentId, Enums.VirtualNodeType)
					Case Enums.VirtualNodeType.AddressBookTypes

						nodeList = AddressTypeNode_LoadTreeLevel(parentId, parentType)

					Case Enums.VirtualNodeType.EmailTypes

						nodeList = EmailTypeNode_LoadTreeLevel(parentId, parentType)

					Case Enums.VirtualNodeType.PhoneTypes

						nodeList = PhoneTypeNode_LoadTreeLevel(parentId, parentType)

					Case Enums.VirtualNodeType.ContactTypes

						nodeList = ContactTypeNode_LoadTreeLevel(parentId, parentType)

					Case Enums.VirtualNodeType.AddressFormatRoot

						nodeList = AddressFormatNode_LoadTreeLevel(parentId, parentType)

					Case Enums.VirtualNodeType.AddressBookAdministration

						Dim addressTypeRoot As Model.Nodes.VirtualNode = Model.Nodes.AddressTypeNode.LoadTreeRoot(DatabaseProvider)
						nodeList.Add(addressTypeRoot)
						Dim emailTypeRoot As Model.Nodes.VirtualNode = Model.Nodes.EmailTypeNode.LoadTreeRoot(DatabaseProvider)
						nodeList.Add(emailTypeRoot)
						Dim phoneTypeRoot As Model.Nodes.VirtualNode = Model.Nodes.PhoneTypeNode.LoadTreeRoot(DatabaseProvider)
						nodeList.Add(phoneTypeRoot)
						Dim contactTypeRoot As Model.Nodes.VirtualNode = Model.Nodes.ContactTypeNode.LoadTreeRoot(DatabaseProvider)
						nodeList.Add(contactTypeRoot)
						Dim addressFormatRoot As Model.Nodes.VirtualNode = Model.Nodes.AddressFormatNode.LoadTreeRoot(DatabaseProvider)
						nodeList.Add(addressFormatRoot)

				End Select

			End If

			Return nodeList
		End Function

		''' <summary>
		''' Answers only for the AddressFormatRoot module folder and returns Nothing otherwise. Each
		''' address format becomes a leaf node with an empty tooltip, in the order LoadAll returns
		''' them.
		''' </summary>
		Private Function AddressFormatNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			If parentType = Enums.NodeType.ModuleFolder AndAlso parentId = Enums.VirtualNodeType.AddressFormatRoot Then
				Dim addressFormats As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.AddressFormat) = DatabaseProvider.AddressFormat.LoadAll
				Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
				For Each objAddressFormat As GartaNia.Fundamentals.Model.AddressBook.AddressFormat In addressFormats
					Dim formatNode As New Model.Nodes.AddressFormatNode(Me.DatabaseProvider)
					formatNode.Id = objAddressFormat.AddressFormatId
					formatNode.Name = objAddressFormat.Name
					formatNode.Parent = parentId
					formatNode.ParentNodeType = parentType
					formatNode.ToolTip = ""
					formatNode.HasChildren = False
					nodeList.Add(formatNode)
				Next
				Return nodeList
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Answers only for the AddressBookTypes module folder and returns Nothing otherwise. The
		''' Finally closes the reader, and with it the connection, even if a row fails to map.
		''' </summary>
		Private Function AddressTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			If parentType = Enums.NodeType.ModuleFolder AndAlso parentId = Enums.VirtualNodeType.AddressBookTypes Then
				Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
				Dim dr As AddressTypeNodeLoadTreeLevel = Nothing
				Try
					dr = New AddressTypeNodeLoadTreeLevel(AddressTypeNodeLoadTreeLevel_DR(parentId, parentType))
					While dr.Read
						Dim typeNode As New Model.Nodes.AddressTypeNode(DatabaseProvider)
						AddressTypeNode_FillProperties(typeNode, dr)
						typeNode.Parent = parentId
						typeNode.ParentNodeType = parentType
						nodeList.Add(typeNode)
					End While
				Finally
					If dr IsNot Nothing Then dr.Close()
				End Try

				' Sorting runs after FillProperties has translated each name through GetLabel, so
				' the order follows the text the user sees rather than the stored label keys.
				nodeList.Sort("Name", ComponentModel.ListSortDirection.Ascending)
				Return nodeList
			End If
			Return Nothing
		End Function

		Private Overloads Sub AddressTypeNode_FillProperties(ByVal ObjectData As Model.Nodes.AddressTypeNode, ByVal dr As AddressTypeNodeLoadTreeLevel)
			' The Name column holds a label key that is resolved to display text, and the Locked
			' column becomes the node's Disabled flag.
			ObjectData.Name = GartaNia.Fundamentals.Label.GetLabel(dr.Name, DatabaseProvider)
			ObjectData.Id = dr.TypeId
			ObjectData.Disabled = dr.Locked
		End Sub

		''' <summary>
		''' The stored procedure is called without parameters. The caller must close the returned
		''' reader, because CloseConnection ties the connection's lifetime to it.
		''' </summary>
		Private Function AddressTypeNodeLoadTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("AddressType_GetAddressTypeRoots", cn)
			cmd.CommandType = CommandType.StoredProcedure
			cn.Open()
			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

#End Region

#Region "Agenda Management"

		''' <summary>
		''' For the publishing tree, or when the parent is the AgendaCommittees folder, returns
		''' every committee as a flat name-sorted list with each node flagged as a publishing node.
		''' Any other request reads the folder and committee hierarchy through Agenda_LoadLevel.
		''' </summary>
		Private Function Agenda_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Fundamentals.Enums.NodeType, ByVal treeType As Fundamentals.Enums.TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			If treeType = Enums.TreeType.AgendaPublishing OrElse parentId = Enums.VirtualNodeType.AgendaCommittees Then
				Dim committees As New GartaNiaObjectList(Of Model.Agenda.Committee)
				committees = Model.Agenda.Committee.LoadAll(Provider)
				committees.Sort("Name", ComponentModel.ListSortDirection.Ascending)
				If Not committees Is Nothing AndAlso committees.Count > 0 Then
					For Each objCommittee As Model.Agenda.Committee In committees
						Dim objNode As Model.Nodes.AgendaCommitteeNode = Model.Nodes.AgendaCommitteeNode.Create(objCommittee)

						objNode.Parent = parentId
						objNode.ParentNodeType = parentType
						objNode.IsAgendaPublishingNode = True  ' Now the Agenda Handling can figure out it's Agenda Publishing
						result.Add(objNode)
					Next
				End If
			Else
				result = Agenda_LoadLevel(parentId, parentType, treeType)
			End If
			Return result
		End Function

		''' <summary>
		''' Reads one level of the agenda hierarchy through the GetLevelOU reader, using the
		''' connection string with the longer timeout. Only AgendaFolder and AgendaCommittee rows
		''' are accepted; any other type throws and aborts the whole level. The Finally closes the
		''' reader before Using disposes the connection.
		''' </summary>
		Private Function Agenda_LoadLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal treeType As Enums.TreeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim dr As GetLevelOU = Nothing
			Dim result As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Using Cn As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
				Try
					' The connection is created by the Using block above and passed in, so this
					' method controls when it is disposed.
					dr = New GetLevelOU(GetLevelOU_DR(parentId, parentType, 0, 0, Nothing, False, False, False, False, False, Cn))
					While dr.Read
						Dim myNodeType As Enums.NodeType = CType(dr.NodeType, Enums.NodeType)
						Dim objNode As Model.Nodes.NodeBase
						Select Case myNodeType
							Case Enums.NodeType.AgendaFolder
								objNode = New Model.Nodes.AgendaFolderNode(DatabaseProvider)
							Case Enums.NodeType.AgendaCommittee
								objNode = New Model.Nodes.AgendaCommitteeNode(DatabaseProvider)
							Case Else
								Throw New Exception("Uh no... Missing implementation in TreeLoaderOU")
						End Select
						objNode.Id = dr.Id
						objNode.Name = dr.Name
						objNode.Parent = parentId
						objNode.ParentNodeType = parentType

						' In the plain Agenda tree committees are always leaves; elsewhere
						' HasChildren follows the row's HasChildNodes flag.
						If treeType = Enums.TreeType.Agenda AndAlso myNodeType = Enums.NodeType.AgendaCommittee Then
							objNode.HasChildren = False
						Else
							objNode.HasChildren = dr.HasChildNodes
						End If
						If objNode.NodeType = Enums.NodeType.AgendaCommittee Then
							Dim objCommitteOU As Model.Nodes.AgendaCommitteeNode = CType(objNode, Model.Nodes.AgendaCommitteeNode)

							' HasContent keeps the row's child flag even when HasChildren was
							' forced False. For example, in the Agenda tree a committee row with
							' HasChildNodes True gets HasChildren False and HasContent True. In
							' the external publishing tree committees are always made expandable,
							' whatever the row says.
							objCommitteOU.HasContent = dr.HasChildNodes
							If treeType = Enums.TreeType.AgendaPublishingExternal Then
								objCommitteOU.HasChildren = True
							End If
							objCommitteOU.ExternalPublishFromYear = dr.ExternalPublishFromYear
							objCommitteOU.ExternalPublishToYear = dr.ExternalPublishToYear
							objCommitteOU.EnableExternalPublishing = dr.EnableExternalPublishing
							objCommitteOU.EnableInternalPublishing = dr.EnableInternalPublishing
							objCommitteOU.EnableFirstAgendaPublishing = dr.EnableFirstAgendaPublishing
						End If
						result.Add(objNode)
					End While
				Finally
					If dr IsNot Nothing Then dr.Close()
				End Try
			End Using
			Return result
		End Function

		''' <summary>
		''' Turns the path computed by PathElement.GetTreePath for the external publishing tree into
		''' nodes, in the order returned. Every node is marked expandable so the tree can open along
		''' the path. Element types other than agenda folder, module folder or committee throw.
		''' </summary>
		Private Function AgendaItemNode_GetTreePath(ByVal id As Integer, ByVal nodeType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim pathElements As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.PathElement) = Model.PathElement.GetTreePath(DatabaseProvider, id, nodeType, Enums.TreeType.AgendaPublishingExternal)
			For Each objPathElement As GartaNia.Fundamentals.Model.PathElement In pathElements
				Dim node As Model.Nodes.NodeBase
				Select Case objPathElement.Type
					Case Enums.NodeType.AgendaFolder
						node = New Model.Nodes.AgendaFolderNode(DatabaseProvider)
					Case Enums.NodeType.ModuleFolder
						node = New Model.Nodes.VirtualNode(DatabaseProvider)
					Case Enums.NodeType.AgendaCommittee
						node = New Model.Nodes.AgendaCommitteeNode(DatabaseProvider)
					Case Else
						Throw New Exception("Not implemented type for Agenda")
				End Select
				node.Id = objPathElement.Id
				node.Name = objPathElement.Name
				node.Parent = objPathElement.ParentId
				node.ParentNodeType = objPathElement.ParentType
				node.ToolTip = ""
				node.HasChildren = True
				nodeList.Add(node)

			Next

			Return nodeList
		End Function
#End Region


#Region "Automatic File Creation"
		''' <summary>
		''' Loads one level of the automatic file creation folder tree for the current user. OU rows
		''' and OUFolder rows become nodes, and OU folders also record their owning OU id from
		''' ParentOUId. Any other type leaves nd unassigned, so the check below throws with the type
		''' name. Each node is marked expandable and gets its NodeType from the row, and Using
		''' disposes the reader wrapper when reading ends.
		''' </summary>
		Private Function AutomaticFileCreationRootFolder(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Using dr As New AutomaticFileCreationRootFolderSingleLevel(AutomaticFileCreationRootFolderSingleLevel_DR(parentId, parentType))
				While dr.Read
					Dim currentNodeType As Enums.NodeType = CType(dr.NodeType, Enums.NodeType)

					Dim nd As Model.Nodes.NodeBase
					Select Case currentNodeType
						Case Enums.NodeType.OU
							nd = New Model.Nodes.OU(DatabaseProvider)
						Case Enums.NodeType.OUFolder
							nd = New Model.Nodes.OUFolder(DatabaseProvider)
							CType(nd, Model.Nodes.OUFolder).OUID = dr.ParentOUId
						Case Else
					End Select
					If nd Is Nothing Then Throw New Exception(String.Format("Node is Nothing, called with illegal NodeType {0}", currentNodeType.ToString))

					nd.HasChildren = True
					nd.Name = dr.Name
					nd.Id = dr.Id
					nd.NodeType = currentNodeType
					nodeList.Add(nd)
				End While
			End Using
			Return nodeList
		End Function

		''' <summary>
		''' Sends the parent id, the current user's integer id and the parent node type as integers
		''' to the stored procedure.
		''' </summary>
		Private Function AutomaticFileCreationRootFolderSingleLevel_DR(ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("AutomaticFileCreation_RootFolderSingleLevel", cn)
			cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
			cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
			cmd.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CType(parentType, Integer)
			cmd.CommandType = CommandType.StoredProcedure
			cn.Open()
			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function
#End Region

#Region "Archive"

		''' <summary>
		''' Loads the archive folder list for the current user. It takes no parent arguments, so the
		''' same list is returned wherever it is requested. Each row supplies the document count and
		''' the folder type.
		''' </summary>
		Private Function ArchiveFolderNode_LoadTreeLevel() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim dr As ArchiveFolderNodeLoadTreeLevel = Nothing
			Try
				dr = New ArchiveFolderNodeLoadTreeLevel(ArchiveFolderNodeLoadTreeLevel_DR)
				While dr.Read
					Dim folderNode As New Model.Nodes.ArchiveFolderNode(DatabaseProvider)
					ArchiveFolderNode_FillProperties(folderNode, dr)
					nodeList.Add(folderNode)
				End While
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try
			Return nodeList
		End Function

		Private Overloads Sub ArchiveFolderNode_FillProperties(ByVal ObjectData As Model.Nodes.ArchiveFolderNode, ByVal dr As ArchiveFolderNodeLoadTreeLevel)
			ObjectData.DocumentCount = dr.Count
			' The FolderType column is cast to the ArchiveFolder.FolderTypes enum; CType performs
			' no range check, so an unknown number still converts.
			ObjectData.FolderType = CType(dr.FolderType, Model.ArchiveFolder.FolderTypes)
		End Sub

		Private Function ArchiveFolderNodeLoadTreeLevel_DR() As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("ArchiveFolder_LoadFolders", cn) With {.CommandType = CommandType.StoredProcedure}
			' The user id here is DatabaseProvider.UserId, sent as NVarChar of length 30. The file
			' creation procedure instead receives the integer CurrentUser.UserId.
			cmd.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
			cn.Open()
			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

		''' <summary>
		''' Follows the same reader pattern as ArchiveFolderNode_LoadTreeLevel, but for automatic
		''' discarding folders, which also carry a file count.
		''' </summary>
		Private Function AutomaticDiscardingArchiveFolderNode_LoadTreeLevel() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
			Dim dr As AutomaticDiscardingArchiveFolderNodeLoadTreeLevel = Nothing
			Try
				dr = New AutomaticDiscardingArchiveFolderNodeLoadTreeLevel(AutomaticDiscardingArchiveFolderNodeLoadTreeLevel_DR)
				While dr.Read
					Dim folderNode As New Model.Nodes.AutomaticDiscardingArchiveFolderNode(DatabaseProvider)
					AutomaticDiscardingArchiveFolderNode_FillProperties(folderNode, dr)
					nodeList.Add(folderNode)
				End While
			Finally
				If dr IsNot Nothing Then dr.Close()
			End Try
			Return nodeList
		End Function

		Private Overloads Sub AutomaticDiscardingArchiveFolderNode_FillProperties(ByVal ObjectData As Model.Nodes.AutomaticDiscardingArchiveFolderNode, ByVal dr As AutomaticDiscardingArchiveFolderNodeLoadTreeLevel)
			ObjectData.DocumentCount = dr.DocumentCount
			ObjectData.FileCount = dr.FileCount
			' The FolderType column is cast to the AutomaticDiscardingArchiveFolder.FolderTypes
			' enum rather than the archive folder enum.
			ObjectData.FolderType = CType(dr.FolderType, Model.AutomaticDiscardingArchiveFolder.FolderTypes)
		End Sub

		Private Function AutomaticDiscardingArchiveFolderNodeLoadTreeLevel_DR() As SqlDataReader
			Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
			Dim cmd As New SqlCommand("AutomaticDiscardingArchiveFolder_LoadFolders", cn) With {.CommandType = CommandType.StoredProcedure}
			' Like the archive procedure, this one receives DatabaseProvider.UserId as NVarChar of
			' length 30.
			cmd.Parameters.Add("@UserId", SqlDbType.NVarChar, 30).Value = DatabaseProvider.UserId
			cn.Open()
			Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
		End Function

#End Region


	End Class


End Namespace
