' Decides which explorer column view each organizational unit, OU folder, file or physical
' file-folder node shows, and writes the result into its ColumnView. UpdateColumnViewProperty
' loads the document explorer views once. For each node it tries the user's own view (only with
' the manual-change permission), then the node's current ColumnView, then a configured setting
' resolved by GetSettingValue. CheckExplorerView is the shared test that a view id is in the
' loaded list and allows the node's type. Resolved settings are cached in locals for the rest of
' the call.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Functions
	Public Class NodeBase

		''' <summary>
		''' Nodes of any other type keep their ColumnView unchanged. ExplorerList is only filled
		''' when ChangeColumnByFolderSetting is true, and that flag is set to True here.
		''' </summary>
		Public Shared Sub UpdateColumnViewProperty(Nodes As GartaNiaObjectList(Of Model.Nodes.NodeBase), provider As Model.Provider)

			' A value of -1 means the setting has not been fetched yet. Once fetched, the view id
			' is reused for every later node of the same kind in this call.
			Dim settingUserFolder As Integer = -1
			Dim settingUserOU As Integer = -1
			Dim settingUserFile As Integer = -1
			Dim settingUserFileFolder As Integer = -1
			Dim settingUserFileFolderEmail As Integer = -1

			' Without this permission, a node's UserColumnView is ignored even when it points to a
			' valid view.
			Dim ChangeColumnViewManually As Boolean = Model.Permission.AdministrativeFunction.HasPermission(provider, provider.UserId, Enums.[Function].Explorer_ChangeColumnsManually)
			Dim ChangeColumnByFolderSetting As Boolean = True
			Dim ExplorerList As Model.GartaNiaObjectList(Of Model.Explorers.ExplorerView)
			If ChangeColumnByFolderSetting Then
				ExplorerList = provider.ExplorerView.LoadByTypeWithoutColumnData(Model.Explorers.ExplorerView.ExplorerViewType.DocumentExplorer, False, True)
			End If


			' Detect column changes and marking relevant nodes
			' ------------------------------------------------
			' 
			' Important: The user settings should not be changed here, which is why it is 
			' necessary to check if it was done manually before.

			For Each nodeItem As Model.Nodes.NodeBase In Nodes


				If nodeItem.NodeType = NodeType.OrganizationalUnit Or
					 nodeItem.NodeType = NodeType.OrganizationalUnitFolder Or
					 nodeItem.NodeType = NodeType.File Or
					 nodeItem.NodeType = NodeType.PhysicalFileFolder Then

					' Zero stands for "no column view". It stays zero unless a candidate view
					' passes CheckExplorerView or a setting supplies one.
					Dim changedNewColView As Integer = 0


					If ChangeColumnByFolderSetting Then

						' Views are checked against the extended type, so a URL file node is
						' tested against AllowOnFile.
						Dim extendedType As Enums.NodeType = nodeItem.ExtendedNodeType
						If extendedType = NodeType.UrlFile Then
							extendedType = NodeType.UrlFile
						End If

						' Take into account lists that may was deleted:
						If nodeItem.UserColumnView > 0 AndAlso ChangeColumnViewManually AndAlso CheckExplorerView(ExplorerList, extendedType, nodeItem.UserColumnView) Then
							changedNewColView = nodeItem.UserColumnView
						Else

							' Each type-specific check keeps the node's existing ColumnView only
							' if that view still exists and allows the type. Otherwise the node
							' falls through to the configured settings.
							If nodeItem.NodeType = Enums.NodeType.File AndAlso nodeItem.ColumnView > 0 AndAlso CheckExplorerView(ExplorerList, extendedType, nodeItem.ColumnView) Then
								changedNewColView = nodeItem.ColumnView
							End If
							If nodeItem.NodeType = NodeType.PhysicalFileFolder AndAlso nodeItem.ColumnView > 0 AndAlso CheckExplorerView(ExplorerList, extendedType, nodeItem.ColumnView) Then
								changedNewColView = nodeItem.ColumnView
							End If
							If nodeItem.NodeType = NodeType.OrganizationalUnit AndAlso nodeItem.ColumnView > 0 AndAlso CheckExplorerView(ExplorerList, extendedType, nodeItem.ColumnView) Then
								changedNewColView = nodeItem.ColumnView
							End If
							If nodeItem.NodeType = NodeType.OrganizationalUnitFolder AndAlso nodeItem.ColumnView > 0 AndAlso CheckExplorerView(ExplorerList, extendedType, nodeItem.ColumnView) Then
								changedNewColView = nodeItem.ColumnView
							End If

							If changedNewColView = 0 Then

								' OrganizationalUnit nodes read Explorer_ColumnLayoutFolder into
								' settingUserFolder. OrganizationalUnitFolder nodes read
								' Explorer_ColumnLayoutOU into settingUserOU.
								If nodeItem.NodeType = NodeType.OrganizationalUnit Then
									If settingUserFolder = -1 Then
										settingUserFolder = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutFolder, ExplorerList, nodeItem.NodeType, provider)
									End If
									changedNewColView = settingUserFolder
								ElseIf nodeItem.NodeType = NodeType.OrganizationalUnitFolder Then
									If settingUserOU = -1 Then
										settingUserOU = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutOU, ExplorerList, nodeItem.NodeType, provider)
									End If
									changedNewColView = settingUserOU
								ElseIf nodeItem.NodeType = NodeType.File Then
									If settingUserFile = -1 Then
										settingUserFile = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutFile, ExplorerList, nodeItem.NodeType, provider)
									End If
									changedNewColView = settingUserFile
								ElseIf nodeItem.NodeType = NodeType.UrlFile Then
									If settingUserFile = -1 Then
										settingUserFile = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutFile, ExplorerList, nodeItem.NodeType, provider)
									End If
									changedNewColView = settingUserFile
								ElseIf nodeItem.NodeType = NodeType.PhysicalFileFolder Then
									' The cast requires physical file-folder nodes to be
									' Model.Nodes.FileFolder instances. Email folders get their
									' own layout setting and cache.
									If CType(nodeItem, Model.Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Email Then
										If settingUserFileFolderEmail = -1 Then
											settingUserFileFolderEmail = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutFolderEMail, ExplorerList, nodeItem.NodeType, provider)
										End If
										changedNewColView = settingUserFileFolderEmail
									Else
										If settingUserFileFolder = -1 Then
											settingUserFileFolder = GetSettingValue(Model.Setting.SettingEnum.Explorer_ColumnLayoutFolderWinExplorer, ExplorerList, nodeItem.NodeType, provider)
										End If
										changedNewColView = settingUserFileFolder
									End If
								Else
									changedNewColView = 0
								End If

							End If

						End If

						' ColumnView is overwritten even when the result is 0, which clears a view
						' that no longer applies.
						nodeItem.ColumnView = changedNewColView

					Else
						nodeItem.ColumnView = 0
					End If

				End If

			Next


		End Sub

		''' <summary>
		''' Tries the user setting first, then the admin setting. User 0 or 10000 falls back to
		''' admin. So does a user id that CheckExplorerView rejects. For example, user 42 not
		''' allowed with admin 7 allowed returns 7. An admin id above zero that fails the check
		''' returns 0. An admin id of zero or less is returned unchanged.
		''' </summary>
		Private Shared Function GetSettingValue(setting As Model.Setting.SettingEnum, ExplorerList As GartaNiaObjectList(Of Model.Explorers.ExplorerView), itemNodeType As Enums.NodeType, provider As Model.Provider) As Integer
			Dim ColViewId As Integer

			Dim settingValue = provider.Setting.LoadById(setting)

			Dim UseNext As Boolean = False

			If settingValue.IsUserSetting Then
				' The loaded setting is cast to a list value and indexed by TypeSetting to pick
				' the user or admin view id.
				ColViewId = CType(settingValue, Model.Setting.GartaNiaObjectListValue(Of Model.Explorers.ExplorerView))(Model.Setting.TypeSetting.UserSetting)
				If ColViewId = 99999 Then ' alle Spalten deselektiert
					Return 0
				ElseIf ColViewId = 0 Or ColViewId = 10000 Then
					UseNext = True
				Else
					If Not CheckExplorerView(ExplorerList, itemNodeType, ColViewId) Then
						' Solution: use next setting
						UseNext = True

					End If
				End If

			Else
				UseNext = True
			End If

			If UseNext Then
				ColViewId = CType(settingValue, Model.Setting.GartaNiaObjectListValue(Of Model.Explorers.ExplorerView))(Model.Setting.TypeSetting.AdminSetting)
				If (ColViewId > 0) Then
					If Not CheckExplorerView(ExplorerList, itemNodeType, ColViewId) Then
						' Not available, so take 0 (no columns)
						Return 0
					End If
				End If
			End If

			Return ColViewId

		End Function

		''' <summary>
		''' Returns the permission flag of the first view whose id matches. It returns False when no
		''' id matches or when the type is none of those handled. For example, File and UrlFile both
		''' use AllowOnFile, and both physical folder types use AllowOnFileFolder.
		''' </summary>
		Private Shared Function CheckExplorerView(ExplorerViewList As GartaNiaObjectList(Of Model.Explorers.ExplorerView), itemNodeType As Enums.NodeType, ExplorerViewId As Integer) As Boolean
			For Each ev As Model.Explorers.ExplorerView In ExplorerViewList
				If ev.ExplorerViewId = ExplorerViewId Then
					If itemNodeType = NodeType.OrganizationalUnit Then
						Return ev.AllowOnOU
					ElseIf itemNodeType = NodeType.OrganizationalUnitFolder Then
						Return ev.AllowOnOUFolder
					ElseIf itemNodeType = NodeType.File Or itemNodeType = NodeType.UrlFile Then
						Return ev.AllowOnFile
					ElseIf itemNodeType = NodeType.PhysicalFileFolder OrElse itemNodeType = NodeType.PhysicalFileFolderNTFS Then
						Return ev.AllowOnFileFolder
					End If
				End If
			Next

			Return False

		End Function

	End Class
End Namespace
