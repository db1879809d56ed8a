' Lets the user view and edit six search noise lists, one per tab, and save each one separately.
' The constructor fills the text boxes from the server. A six-slot flag array then tracks unsaved
' edits for each tab: TextChanged sets the slot for the selected tab, SaveList clears it after a
' confirmed save, and tab switches copy the slot into the Save button. When the form closes, each
' tab that is still flagged is offered for saving, and the close is cancelled if that save does
' not go through.
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.dtSearch

Namespace UserInterface.dtSearch
Public Class DtSearchNoiseListEditor


#Region "Private Variables"
	''' <summary>
	''' Holds the object built by the most recent SaveList call. LoadAllFromServer never fills it.
	''' </summary>
	Private DtSearchNoiseList As DtSearchNoiseList
	''' <summary>
	''' Every noise list loaded from the server. It is used only to fill the text boxes.
	''' </summary>
	Private DtSearchNoiseListList As GartaNiaObjectList(Of DtSearchNoiseList)
	''' <summary>
	''' Has six slots, indexes 0 to 5, one per tab. SelectedTabIndex picks the slot, and the order
	''' matches the Select Case in SaveList: 0 Documents, 1 Files, 2 Contacts, 3 Users, 4
	''' UserGroups, 5 FileFolders.
	''' </summary>
	Private SaveButtonIsEnabled(5) As Boolean
	''' <summary>
	''' Setting Text on a box during loading raises TextChanged. This flag keeps those loading
	''' events from marking tabs as unsaved.
	''' </summary>
	Private TextBoxesArePopulated As Boolean
#End Region

#Region "Constructor"

	Public Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
		' Set icon
		Me.Icon = Common.MyApplication.GetGartaNiaIcon

		SetLabels()
		TabControl1.SelectedTab = DocumentsTabItem
		TextBoxesArePopulated = False
		If Not LoadAllFromServer() Then
			Dim MyButtonStyle As MsgBoxStyle = (MsgBoxStyle.Critical)
			MsgBox(Label.GetLabel("@NoiseList_ErrorsWhenLoading"), MyButtonStyle, Label.GetLabel("@NoiseListLoad from database"))
			Exit Sub
		End If
		TextBoxesArePopulated = True
		' Nothing has been edited right after loading, so Save starts disabled.
		SaveToolStripButton.Enabled = False

	End Sub

	Private Sub SetLabels()
		Me.Text = Label.GetLabel("@Document_NoiseListEditor")
		DocumentsTabItem.Text = Label.GetLabel("@General_Documents")
		FilesTabItem.Text = Label.GetLabel("@File_Files")
		ContactsTabItems.Text = Label.GetLabel("@AddressBook_Contacts")
		UsersTabItem.Text = Label.GetLabel("@Users_Users")
		FileFoldersTabItem.Text = Label.GetLabel("@General_Folders")
		UserGroupsTabItem.Text = Label.GetLabel("@Users_UserGroups")
		DocumentsLabel.Text = Label.GetLabel("@NoiseList_DocumentsNoiseList")
		SaveToolStripButton.Text = Label.GetLabel("@General_Save")
		FilesLabel.Text = Label.GetLabel("@NoiseList_FilesNoiseList")
		ContactsLabel.Text = Label.GetLabel("@NoiseList_ContactsNoiseList")
		UsersLabel.Text = Label.GetLabel("@noiselist_usersnoiselist")
		UserGroupsLabel.Text = Label.GetLabel("@NoiseList_UserGroupsNoiseList")
		FileFoldersLabel.Text = Label.GetLabel("@NoiseList_DocumentFolderNoiseList")
		HelpButtonItem.Text = Label.GetLabel("@General_Help")
	End Sub

	''' <summary>
	''' Load all lists from Server
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function LoadAllFromServer() As Boolean
		Try
			DtSearchNoiseListList = DtSearchNoiseList.LoadAll(My.MyApplication.Provider)
			' Each list is routed to a box by its TableId. An id that matches no case is ignored.
			' If the same id appears twice, the later list wins. A tab with no stored list keeps
			' its designer text.
			For i As Integer = 0 To DtSearchNoiseListList.Count - 1 Step 1
				Select Case DtSearchNoiseListList.Item(i).TableId
					Case TableId.DocumentsNoiseList
						DocumentsTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
					Case TableId.FilesNoiseList
						FilesTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
					Case TableId.ContactsNoiseList
						ContactsTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
					Case TableId.UsersNoiseList
						UsersTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
					Case TableId.UserGroupsNoiseList
						UserGroupsTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
					Case TableId.FileFoldersNoiseList
						FileFoldersTextBox.Text = DtSearchNoiseListList.Item(i).NoiseList
				End Select
			Next
			Return True
		Catch ex As Exception
			' Any exception turns into False. Boxes filled before the failure keep the text they
			' were given.
			Return False
		End Try

	End Function


#End Region



	Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DocumentsTextBox.TextChanged, FilesTextBox.TextChanged, ContactsTextBox.TextChanged, UsersTextBox.TextChanged, UserGroupsTextBox.TextChanged, FileFoldersTextBox.TextChanged
		If TextBoxesArePopulated Then
			EnableButton(True)
		End If
	End Sub

	Private Sub TabControl1_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles TabControl1.SelectedTabChanged
		' Shows the saved-state of the tab being switched to. For example, an edited Files tab
		' turns Save on, and an unedited Users tab turns it off.
		SaveToolStripButton.Enabled = SaveButtonIsEnabled(TabControl1.SelectedTabIndex)
	End Sub

	Private Sub EnableButton(ByVal Enable As Boolean)
		' Only the selected tab's slot is set, because the user can only type in the visible tab's
		' box.
		SaveButtonIsEnabled(TabControl1.SelectedTabIndex) = Enable
		' Enable buttons
		SaveToolStripButton.Enabled = SaveButtonIsEnabled(TabControl1.SelectedTabIndex)
	End Sub

#Region "Save noiselist"

	Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click
		SaveList(TabControl1.SelectedTabIndex)
	End Sub

	Private Sub SaveList(ByVal selectedTabIndex As Integer)
		Dim ListTitle As String
		Dim NameOfTados As String
		Dim MyButtonStyle As MsgBoxStyle
		Try
			' A new object is built on every save from the tab's TableId and text. The loaded
			' objects in DtSearchNoiseListList are not reused.
			DtSearchNoiseList = DtSearchNoiseList.Create(My.MyApplication.Provider)
			Select Case selectedTabIndex
				Case 0
					DtSearchNoiseList.TableId = TableId.DocumentsNoiseList
					DtSearchNoiseList.NoiseList = DocumentsTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_DocumentsNoiseList")
					NameOfTados = Label.GetLabel("@NoiseList_Documents")
				Case 1
					DtSearchNoiseList.TableId = TableId.FilesNoiseList
					DtSearchNoiseList.NoiseList = FilesTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_FilesNoiseList")
					NameOfTados = Label.GetLabel("@NoiseList_Files")
				Case 2
					DtSearchNoiseList.TableId = TableId.ContactsNoiseList
					DtSearchNoiseList.NoiseList = ContactsTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_ContactsNoiseList")
					NameOfTados = Label.GetLabel("@NoiseList_Contacts")
				Case 3
					DtSearchNoiseList.TableId = TableId.UsersNoiseList
					DtSearchNoiseList.NoiseList = UsersTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_UsersNoiseList")
					NameOfTados = Label.GetLabel("@NoiseList_Users")
				Case 4
					DtSearchNoiseList.TableId = TableId.UserGroupsNoiseList
					DtSearchNoiseList.NoiseList = UserGroupsTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_UserGroupsNoiseList")
					NameOfTados = Label.GetLabel("@NoiseList_UserGroups")
				Case 5
					DtSearchNoiseList.TableId = TableId.FileFoldersNoiseList
					DtSearchNoiseList.NoiseList = FileFoldersTextBox.Text
					ListTitle = Label.GetLabel("@NoiseList_DocumentFolderNoiseList")
					NameOfTados = Label.GetLabel("@General_Folders")
			End Select
			MyButtonStyle = (MsgBoxStyle.Question + MsgBoxStyle.YesNo)
			' The list is saved only when the user answers Yes. On No, the tab's flag stays set
			' and the tab remains unsaved.
			If MsgBox(Label.GetLabel("@Index_ConfirmSaveChanges", NameOfTados, vbNewLine, NameOfTados), MyButtonStyle, ListTitle) = MsgBoxResult.Yes Then
				DtSearchNoiseList.Save(My.MyApplication.Provider, DtSearchNoiseList)
				SaveButtonIsEnabled(selectedTabIndex) = False
				' Refreshes the button from the selected tab, not from selectedTabIndex. When
				' FormClosing saves tab 2 while tab 0 is visible, this keeps the button matched to
				' tab 0.
				SaveToolStripButton.Enabled = SaveButtonIsEnabled(TabControl1.SelectedTabIndex)
			End If
		Catch ex As Exception
			Dim MyButtonStyle2 As MsgBoxStyle = (MsgBoxStyle.Critical)
			MsgBox(Label.GetLabel("@General_SavedWithErrors"), MyButtonStyle2, ListTitle)
		End Try

	End Sub

#End Region

	Private Sub CloseToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripButton.Click
		Me.Close()
	End Sub

	Private Sub DtSearchNoiseListEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim ListName As String
		' Checks the tabs in order from 0 to 5, with one prompt for each unsaved tab.
		For TabIndex As Integer = 0 To 5
			If SaveButtonIsEnabled(TabIndex) Then
				Select Case TabIndex
					Case 0
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_DocumentsNoiseList"))
					Case 1
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_FilesNoiseList"))
					Case 2
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_ContactsNoiseList"))
					Case 3
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_UsersNoiseList"))
					Case 4
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_UserGroupsNoiseList"))
					Case 5
						ListName = Label.GetLabel("@NoiseList_UnsavedItems", Label.GetLabel("@NoiseList_FileFoldersNoiseList"))
				End Select

				' On Cancel, closing is aborted. On Yes, the tab is saved. On No, that tab's edits
				' are dropped and the loop goes on to the next tab.
				Select Case BaseClasses.GartaNiaObjectDocumentBase.GetAction(ListName, "", Me)
					Case DialogResult.Cancel
						e.Cancel = True
						Exit For
					Case DialogResult.Yes
						SaveList(TabIndex)
						' The flag is still set if the user declined the confirmation in SaveList
						' or the save threw an error. In both cases the form stays open.
						If SaveButtonIsEnabled(TabIndex) Then
							e.Cancel = True
							Exit For
						End If
					Case DialogResult.No
				End Select
			End If
		Next

	End Sub

	''' <summary>
	''' Like the toolbar Close, this runs FormClosing, so unsaved tabs are still offered for saving.
	''' </summary>
	Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
		Me.Close()
	End Sub

	Private Sub DtSearchNoiseListEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		' Havent found a way to disable escape closing. Dirty fix, make cancel button so small it wont be seen and the escape wont close the window.
		CloseButton.Size = New Size(0, 0)
	End Sub


#Region "Help"

	Private Sub HelpButtonItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpButtonItem.Click
		' The help topic comes from the button's own HelpPath.
		CommonFunctions.ShowHelp(HelpButtonItem.HelpPath)
	End Sub

#End Region

End Class
End Namespace
