' Controls how the main explorer window shuts down, and answers a few questions about which view
' is active. The FormClosing handler acts as a gate. Unless ForceClose is set, it saves the window
' position and lets blocking tools, the document host, settings editors and CanClose veto the
' close. It then saves preferences and hands the application's main-explorer reference to another
' open explorer. FormClosed detaches handlers, decrements the shared instance count, may clear the
' user's clipboard, and exits the application once the count reaches zero. The other members pick
' the active explorer or tree by probing candidates in a fixed priority order, decide
' property-edit rights from node type and permissions, and refresh the view bar buttons.
Imports System.ComponentModel
Imports System.IO
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.UserInterface.ActiveUsers
Imports GartaNia.Client.UserInterface.ExplorerView

Imports GartaNia.Client.UserInterface.Search
Imports GartaNia.Client.UserInterface.Documents
Imports GartaNia.Client.UserInterface.Files
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.OpenXML
Imports GartaNia.Client.UserInterface.Contact
Imports GartaNia.Client.UserInterface.E_Mail
Imports GartaNia.Client.UserInterface.E_Mail.Sign
Imports GartaNia.Client.UserInterface.GartaNiaEvents
Imports GartaNia.Client.UserInterface.ExtendedEvents
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.ItemsGroups
Imports GartaNia.Client.UserInterface.Imports.Email
Imports GartaNia.Client.UserInterface.Imports.Files
Imports GartaNia.Client.UserInterface.Prerequisite
Imports GartaNia.Client.UserInterface.PDF
Imports GartaNia.Client.UserInterface.Reports
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Client.OU
Imports GartaNia.Client.ClientObjects
Imports GartaNia.Client.ClientObjects.EventsOnOpenForm
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.Model

Imports GartaNia.Client.UserInterface.Settings
Imports GartaNia.Client.UserInterface.Forms.WorkingHours
Imports GartaNia.Client.ReportModel
Imports GartaNia.Client.UserInterface.Forms

Imports WebService

Imports GartaNia.Functions
Imports GartaNia.Functions.WindowText
Imports GartaNia.Functions.SharedInformation
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Providers.Offline
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Favourites
Imports GartaNia.Fundamentals.Model.FileFolder
Imports GartaNia.Fundamentals.Model.Permission

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
  Inherits BaseClasses.FormBase
  Implements System.Windows.Forms.IMessageFilter
  Implements IHiddableForm
  Implements IHotKeysDefinable

#Region "FormClosing Event"

  ''' <summary>
  ''' Every early exit sets e.Cancel so the window stays open; with ForceClose set, none of the
  ''' checks below run and the close goes ahead.
  ''' </summary>
  Private Sub GartaNiaExplorer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    If Not ForceClose Then
      ' The position is stored before any veto, so it is saved even when the close is cancelled
      ' further down.
      SaveScreenPosition()

      ' The import wizard and PDF composer block the close only when this is the single running
      ' instance; with two instances open the close proceeds.
      If Common.MyApplication.ImportWizardIsOpened AndAlso Common.MyApplication.NumberOfGartaNiaInstances = 1 Then
        MsgBox(Label.GetLabel("@ImportWizardIsRunning"))
        e.Cancel = True
        Exit Sub
      ElseIf Common.MyApplication.PDFComposerIsOpened AndAlso Common.MyApplication.NumberOfGartaNiaInstances = 1 Then
        MsgBox(Label.GetLabel("@DNExplorer_RunningPDFProcess"))
        e.Cancel = True
        Exit Sub
      End If

      ' Any exception raised while closing the document host is swallowed, so a failure there
      ' never stops this window from closing.
      Try
        If Not Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew Is Nothing Then
          ' The host is closed first so it can veto; it signals the veto through
          ' CancelClosingWithGartaNiaExe, and the reference is re-checked because closing may
          ' clear it.
          CType(Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew, Form).Close()
          If Not Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew Is Nothing Then
            If Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.CancelClosingWithGartaNiaExe Then
              ' The flag is reset so that the next close attempt does not inherit this veto.
              Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.CancelClosingWithGartaNiaExe = False
              e.Cancel = True
              Exit Sub
            End If
          End If
        End If
      Catch ex As Exception
      End Try

      ' Checks and close actions run only when the form is visible or not in hidden mode; a hidden
      ' form in hidden mode closes without saving anything.
      If Not IsHiddenMode OrElse Visible Then
        If NeedPerformCloseActions Then
          Dim instance As Form = Nothing
          ' An open settings editor with unsaved changes is asked to close itself and this close
          ' is cancelled, so the user has to close the explorer again afterwards.
          If FormClosing_IsExistsISettingsEditorWithUnsavedData(instance) Then
            If instance IsNot Nothing Then
              instance.Close()
            End If
            ' IsBeingClosed is reset on every cancelled path so the window is not left marked as
            ' closing.
            IsBeingClosed = False
            e.Cancel = True
            Exit Sub
          End If

          If Not CanClose() Then
            IsBeingClosed = False
            e.Cancel = True
            Exit Sub
          End If

          MinimizeToTray = False

          ' The resize-related preferences are updated before PerformCloseActions, which is where
          ' preferences get persisted.
          UpdateApplicationUserPreferencesOnResize()
          PerformCloseActions()

          ' If this window is the application's main explorer, the role passes to the first other
          ' GartaNiaExplorer in OpenForms; with none found, the reference stays on this form.
          If My.Application.GartaNiaExplorer Is Me Then
            For Each frm As Form In My.Application.OpenForms
              If Not frm Is Me AndAlso TypeOf frm Is GartaNiaExplorer Then
                My.Application.GartaNiaExplorer = DirectCast(frm, GartaNiaExplorer)
                Exit For
              End If
            Next
          End If

          ' In hidden mode with a single instance, the main window is hidden and the close
          ' cancelled, so the application keeps running.
          If IsHiddenMode AndAlso My.MyApplication.InstancesCount = 1 Then
            'Application is not closed
            My.Application.HideMainWindow(False)
            IsBeingClosed = False
            e.Cancel = True
            Exit Sub
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Only one editor is examined: SettingExplorer is looked up first, and UserPreferences only if
  ''' it is absent. The ByRef form is returned even when it has no changes or is not an
  ''' ISettingsEditor, so callers must rely on the Boolean result.
  ''' </summary>
  Private Function FormClosing_IsExistsISettingsEditorWithUnsavedData(ByRef iSettingsEditorform As Form) As Boolean
    iSettingsEditorform = CommonFunctions.OpenFormsGetByTypeFullName("GartaNia.Client.UserInterface.Forms.SettingExplorer")
    If iSettingsEditorform Is Nothing Then
      iSettingsEditorform = CommonFunctions.OpenFormsGetByTypeFullName("GartaNia.Client.UserInterface.Forms.UserPreferences")
    End If

    Return iSettingsEditorform IsNot Nothing AndAlso TypeOf iSettingsEditorform Is ISettingsEditor AndAlso DirectCast(iSettingsEditorform, ISettingsEditor).IsChanged()
  End Function

#End Region

  ''' <summary>
  ''' When True, FormClosing skips every check and CanClose returns True without consulting
  ''' GeneralActions.
  ''' </summary>
  Public Property ForceClose As Boolean
    Get
      Return _ForceClose
    End Get
    Set(ByVal value As Boolean)
      _ForceClose = value
    End Set
  End Property

#Region "CanClose"
  Public Function CanClose() As Boolean Implements IHiddableForm.CanClose
    ' Offline start or an ongoing logout is passed on so the application-level check can treat
    ' those cases differently.
    Return If(ForceClose, True, Common.MyApplication.GeneralActions.CanCloseMainFormApplication(StartOfflineGartaNia OrElse IsBeingLoggedOut))
  End Function
#End Region

#Region "PerformCloseActions"
  ''' <summary>
  ''' InstancesCount is decremented only later, in FormClosed, so here a value of 1 means this is
  ''' the last window. For example, with two windows open the first close saves nothing and the
  ''' second one saves. Exceptions are logged rather than thrown so the close continues.
  ''' </summary>
  Public Sub PerformCloseActions() Implements IHiddableForm.PerformCloseActions
    Try

      If My.MyApplication.InstancesCount <= 1 Then
        SavePrefernces()

        Dim sharedInformation As SharedGartaniaInformation = SharedGartaniaInformation.Initialize(OfflineStorage.GartaniaSharedInformationPath)
        ' The selected file in the shared information store is reset to 0 and written back.
        sharedInformation.SelectedFileId = 0
        sharedInformation.Save()
      End If
    Catch ex As Exception
      LogException.LogFromClient(My.MyApplication.Provider, ex, True)
    End Try
  End Sub
  ''' <summary>
  ''' Application preferences are always saved; address-book, signing and digital-post preferences
  ''' are saved only if their views were instantiated.
  ''' </summary>
  Private Sub SavePrefernces()

    SaveApplicationUserPreferences()

    If Not ContactGroupExplorer Is Nothing Then
      ' The user's existing address-book record is reused; if there is none, a new one is created
      ' and bound to the current user id.
      AddressBookPreferences = AddressBookUserPreferences.LoadByUserId(My.MyApplication.Provider, My.MyApplication.Provider.UserId)
      If AddressBookPreferences Is Nothing Then
        AddressBookPreferences = AddressBookUserPreferences.Create(My.MyApplication.Provider)
        AddressBookPreferences.UserId = My.MyApplication.Provider.UserId
      End If

      Dim filterTableId As TableId
      ' Company wins if both buttons are checked. If neither is checked, a message is shown and
      ' filterTableId keeps its default enum value, which is what gets saved.
      If ContactGroupExplorer.ShowCompanyButtonItem.Checked Then
        filterTableId = TableId.Company
      ElseIf ContactGroupExplorer.ShowPersonButtonItem.Checked Then
        filterTableId = TableId.Person
      Else
        MsgBox("Wrong tableId with save AddressBookPreferences")
      End If
      AddressBookPreferences.FilterOption = filterTableId

      ' A Nothing or empty search text is stored as String.Empty.
      If String.IsNullOrEmpty(ContactGroupExplorer.SearchContactTextBoxItem.ControlText) Then
        AddressBookPreferences.SearchFor = String.Empty
      Else
        AddressBookPreferences.SearchFor = ContactGroupExplorer.SearchContactTextBoxItem.ControlText
      End If
      AddressBookPreferences.LetterMailingFilter = ContactGroupExplorer.LetterMailingFilter
      AddressBookPreferences.Save()
    End If
    SaveSearchMailListUserPreferences()

    If Not _SigningFilterView Is Nothing Then
      SigningFilterView.SavePreferences()
    End If

    If Not _DigitalPostFilterView Is Nothing Then
      DigitalPostFilterView.SavePreferences()
    End If
  End Sub
  ''' <summary>
  ''' Copies the ribbon state, view ids, navigation pane width and corrected layout into the shared
  ''' preferences and persists them. Splitter values are written only when the daily mail explorer
  ''' exists; otherwise the stored values are kept.
  ''' </summary>
  Public Sub SaveApplicationUserPreferences()
    'Save user preferences for the application 
    Common.MyApplication.ApplicationUserPreferences.RibbonExpanded = MainRibbon.Expanded
    Common.MyApplication.ApplicationUserPreferences.DocumentViewId = OrganizationItem.DocumentViewId
    Common.MyApplication.ApplicationUserPreferences.FileViewId = OrganizationItem.FileViewId
    Common.MyApplication.ApplicationUserPreferences.OutlookPanelWidth = MainNavigationPane.Size.Width
    Common.MyApplication.ApplicationUserPreferences.MainNavigationPaneLayoutDefinition = CorrectLayoutDefinition(DirectCast(OrganizationButtonItem.ContainerControl, NavigationBar).LayoutDefinition)
    If DailyMailExplorer IsNot Nothing Then
      Common.MyApplication.ApplicationUserPreferences.DailyMailSplitterPosition = DailyMailExplorer.SplitterPosition
      Common.MyApplication.ApplicationUserPreferences.DailyMailSplitterExpanded = DailyMailExplorer.SplitterExpanded
    End If
    Common.MyApplication.ApplicationUserPreferences.Save()
  End Sub
#End Region

#Region "FormClosed Event"
  ''' <summary>
  ''' Runs only after a close that was not cancelled. Handlers are removed and the timer stopped
  ''' first so that no events reach the closing form.
  ''' </summary>
  Private Sub GartaNiaExplorer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Call ControlsHelper.RemoveAllHandlersFromControlAndSubControls(Me)
    If Not MouseOutOfDNTimer Is Nothing Then
      MouseOutOfDNTimer.Enabled = False
      MouseOutOfDNTimer.Stop()
    End If
    Try
      If Common.MyApplication.GartaNiaOpenForms.Contains(Me) Then
        Common.MyApplication.GartaNiaOpenForms.Remove(Me)
      End If

      ' On logout, the method returns before InstancesCount is decremented and before any exit
      ' logic runs.
      If IsBeingLoggedOut Then
        Exit Sub
      End If

      ' The decrement happens after PerformCloseActions, which therefore saw the count from before
      ' this close.
      My.MyApplication.InstancesCount -= 1
      ' Offline sessions skip the clipboard check entirely.
      If StartOfflineGartaNia Then

      Else

        ' The clipboard is checked only when no security login is needed and the application type
        ' is not Portable.
        If Not My.Application.SecurityLoginNeeded Then
          If My.Application.ApplicationTypeWork = ApplicationTypeWork.Portable Then

          Else
            CheckClibboardOnExit()

          End If
        End If

        ' When the last instance closes, the tray icon is disposed, with any failure logged. The
        ' form's own IsHiddenMode decides the first exit path; otherwise Application.Exit runs
        ' only if the application is not in hidden mode. While other instances remain,
        ' UpdateMainFrom is called instead.
        If My.MyApplication.InstancesCount = 0 Then
          Try
            Common.MyApplication.ExplorerManager.GartaNiaNotifyIcon.Dispose()
          Catch ex As Exception
            LogException.LogFromClient(My.MyApplication.Provider, ex, False)
          End Try
          If IsHiddenMode Then
            ' Application is closed
            If Visible Then
              My.Application.ExitApplication(False, False)
            End If
            Application.Exit()
          ElseIf Not My.Application.IsHiddenMode Then
            Application.Exit()
          End If
        Else
          My.Application.UpdateMainFrom()
        End If
      End If
    Catch ex As Exception
    End Try
  End Sub
#End Region

  ''' <summary>
  ''' Runs after the decrement, so an InstancesCount of 0 means the last window is closing. Any
  ''' exception is swallowed so the clipboard check never blocks shutdown.
  ''' </summary>
  Private Sub CheckClibboardOnExit()
    Try

      ' Without a provider, nothing can be loaded or cleared.
      If My.MyApplication.Provider Is Nothing Then
        Exit Sub
      End If
      Dim lastApplicationExit As Boolean = My.MyApplication.InstancesCount = 0
      Dim clipboardCount As Integer = 0

      If lastApplicationExit Then
        ' Counts the items stored under the clipboard virtual node; only this count matters here.
        clipboardCount = OrganizationItem.LoadByParent(My.MyApplication.Provider,
                                CInt(Fundamentals.Enums.VirtualNodeType.Clipboard),
                                NodeType.ClipboardFolder,
                                0,
                                0,
                                0,
                                NodeType.BaseFolder,
                                False,
                                True, False, False, False, 0, 0,
                                My.Application.Culture.DateTimeFormat.ShortDatePattern,
                                My.Application.Culture.DateTimeFormat.LongTimePattern,
                               0, 0, My.Application.Culture.Name,
                               FolderTypes.None, EmailGroupType.None, "",
                               False, False, False, False, False).Count
        ' The variable now means "last window and clipboard not empty". For example, three
        ' clipboard items on the last exit make it True, and zero items make it False.
        lastApplicationExit = clipboardCount > 0
      End If

      If lastApplicationExit Then
        Dim proceed As Boolean = False
        ' The general-level value of the exit-with-clipboard setting chooses between clearing
        ' silently, asking the user, or keeping the items.
        Select Case DirectCast(Fundamentals.Model.Settings.AllSettings(SettingEnum.DocuSafeExitWithNotEmptyClipboard).Value, DropDownValueNew).Value(TypeSetting.General)
          Case SettingDropDownItemNew.NotEmptyClipboardYes
            proceed = True
          Case SettingDropDownItemNew.NotEmptyClipboardNo
            ' The item count is passed into the label text; the clipboard is cleared only if the
            ' user answers Yes.
            If MsgBox(Label.GetLabel("@General_EmptyClipboard", clipboardCount.ToString), MsgBoxStyle.YesNo + MsgBoxStyle.Question, Label.GetLabel("@general_gartaniaclipboard")) = MsgBoxResult.Yes Then
              proceed = True
            End If
          ' Never leaves proceed False, so the clipboard is kept.
          Case SettingDropDownItemNew.NotEmptyClipboardNever

        End Select
        If proceed Then
          ' Clears the clipboard items of the current user only.
          Fundamentals.Model.Favourites.Clipboard.Clear(My.MyApplication.Provider, My.MyApplication.Provider.UserId)

        End If
      End If
    Catch ex As Exception

    End Try

  End Sub

#Region "PropertiesAllowed"

  ''' <summary>
  ''' Mirrors the Properties button's enabled state, so whatever enables that button also governs
  ''' this check.
  ''' </summary>
  Public Overrides Function OpenPropertiesAllowed() As Boolean
    Return PropertiesButtonItem.Enabled
  End Function

  ''' <summary>
  ''' Decides by node type; types not listed return False. A permission passed in is used as-is in
  ''' place of the type-specific lookup, so it must match the item's kind. Documents: deleted or
  ''' locked items are never editable; non-journalized daily mail documents always are; agenda items
  ''' are delegated to DocumentAction; everything else uses the document permission.
  ''' </summary>
  Public Function CanEditPropertiesOfItem(ByVal ouItem As OUItem, Optional ByVal permission As ClientObjects.Permission = Nothing) As Boolean
    Dim result As Boolean = False
    Select Case ouItem.Type
      Case NodeType.OuFolder
        If permission Is Nothing Then
          permission = CommonFunctions.OuPermission(ouItem.Id)
        End If
        result = permission.HasPermission(Fundamentals.Enums.[Function].FileSystemEditOuItemProperties)
      Case NodeType.OuSubFolder
        If permission Is Nothing Then
          permission = CommonFunctions.OuFolderPermission(ouItem.Id)
        End If
        result = permission.HasPermission(Fundamentals.Enums.[Function].FileSystemEditOuFolderProperties)
      Case NodeType.Document, NodeType.FormDocument

        If ouItem.Deleted OrElse ouItem.Locked Then
          result = False
        ElseIf ouItem.IsNotJournalizedDailyMailDocument Then
          result = True
        ElseIf ouItem.IsItemWithAgendaPermissions Then
          result = DocumentAction.CanEditAgendaItem(ouItem.GetDocument)
        Else
          If permission Is Nothing Then
            permission = CommonFunctions.DocumentPermission(ouItem.Id)
          End If
          result = permission.HasPermission(Fundamentals.Enums.[Function].FileSystemEditDocumentProperties)
        End If
      Case NodeType.File, NodeType.Project
        If permission Is Nothing Then
          permission = CommonFunctions.FilePermission(ouItem.Id)
        End If
        ' Files and projects need both the edit permission and an unlocked item.
        If permission.HasPermission(Fundamentals.Enums.[Function].File_EditProperties) AndAlso
         Not ouItem.Locked Then
          result = True
        Else
          result = False
        End If
      Case NodeType.FileSubFolder
        If permission Is Nothing Then
          permission = CommonFunctions.FileFolderPermission(ouItem.Id)
        End If
        result = permission.HasPermission(Fundamentals.Enums.[Function].File_EditFolderProperties)
      Case NodeType.FormFolder
        If permission Is Nothing Then
          permission = CommonFunctions.FormFolderPermission(ouItem.Id)
        End If
        result = permission.HasPermission(Fundamentals.Enums.[Function].FileSystemEditFormFolderProperties)
      Case NodeType.FormSubFolder
        If permission Is Nothing Then
          ' Subfolder permission is resolved from the parent form folder, not from the item
          ' itself.
          permission = CommonFunctions.FormFolderPermission(ouItem.ParentId)
        End If
        result = permission.HasPermission(Fundamentals.Enums.[Function].FileSystemEditFormSubFolderProperties)
      Case NodeType.ReminderFolder
        ' Reminder folders are always editable, with no permission check.
        result = True
    End Select
    Return result
  End Function

#End Region

  ''' <summary>
  ''' Mirrors the Delete button's enabled state.
  ''' </summary>
  Public Function DeleteAllowed() As Boolean
    Return DeleteButtonItem.Enabled
  End Function

  ''' <summary>
  ''' Does nothing when there is no node or no OU tree; otherwise the tree node matching the id and
  ''' type is updated.
  ''' </summary>
  Public Overrides Sub UpdateOuTreeNode(ByVal nodeBase As NodeBase)
    If nodeBase Is Nothing OrElse OUTree Is Nothing Then
      Exit Sub
    End If
    OUTree.UpdateNode(nodeBase.Id, nodeBase.NodeType, nodeBase)
  End Sub

#Region "VisibleChange Event"
  ''' <summary>
  ''' Setting Visible to False raises this event again, and the second pass sees the form invisible.
  ''' </summary>
  Private Sub GartaNiaExplorer_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
    If My.Application.IsMainFormHidden Then
      Visible = False
    End If

    If My.Application.IsHiddenMode Then
      Call My.Application.CheckNotifyIconContextMenu()
    End If

    ' Deferred load tasks run once, on the first time the form becomes visible; the flag is
    ' cleared before the call so a nested visibility change cannot run them twice.
    If Visible AndAlso NeedPerformHiddenOnLoadActions Then
      NeedPerformHiddenOnLoadActions = False
      NotHiddableTasksForOnLoad()
    End If
  End Sub
#End Region

#Region "AdministrationPanel Events"

  Private Sub ActiveUsersButtonItem_Click() Handles AdministrationPanel.ActiveUsersButtonItemClick
    ' The preview form is hidden before the modal dialog opens, and Using disposes the dialog
    ' after it closes.
    CommonFunctions.HidePreviewForm()
    Using unlockForm As New ActiveUsersForm()
      unlockForm.ShowDialog()
    End Using
  End Sub

  Private Sub ActiveMobileUsersButtonItem_Click() Handles AdministrationPanel.ActiveMobileUsersButtonItemClick
    CommonFunctions.HidePreviewForm()
    Using unlockForm As New ActiveMobileUsers()
      unlockForm.ShowDialog()
    End Using
  End Sub
#End Region

  ''' <summary>
  ''' The first match wins, in this order: the document host's explorer (only when the host is
  ''' visible and focused), media, OU tree, hierarchy, search results, task list, mail list, the
  ''' start page's recent document and file lists (tested by IsActive), contact group, then daily
  ''' mail. The chain is re-evaluated on every access.
  ''' </summary>
  Public ReadOnly Property CurrentExplorer As ExplorerBase
    Get
      Dim documentExplorer As ExplorerBase = Nothing
      If Not Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew Is Nothing AndAlso Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Visible AndAlso Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.Focused Then
        documentExplorer = Common.MyApplication.DocumentMultipleBaseHostWithoutCreateNew.FindDocumentExplorerOfSelectedPropertyHandler()
      End If

      If Not documentExplorer Is Nothing Then
        Return documentExplorer
      ElseIf Not MediaExplorer Is Nothing AndAlso MediaExplorer.Visible Then
        Return MediaExplorer
      ElseIf Not CurrentOUTreeExplorer Is Nothing AndAlso CurrentOUTreeExplorer.Visible Then
        Return CurrentOUTreeExplorer
      ElseIf Not CurrentHierarchyItemExplorer Is Nothing AndAlso CurrentHierarchyItemExplorer.Visible Then
        Return CurrentHierarchyItemExplorer
      ElseIf Not _ListSearchResults Is Nothing AndAlso _ListSearchResults.Visible Then
        Return _ListSearchResults
      ElseIf Not TaskList Is Nothing AndAlso TaskList.Visible Then
        Return TaskList
      ElseIf Not MailListDocumentExplorer Is Nothing AndAlso MailListDocumentExplorer.Visible Then
        Return MailListDocumentExplorer
      ElseIf Not StartUpPage Is Nothing AndAlso Not StartUpPage.MostRecentlyUsedDocument Is Nothing AndAlso StartUpPage.MostRecentlyUsedDocument.IsActive Then
        Return StartUpPage.MostRecentlyUsedDocument
      ElseIf Not StartUpPage Is Nothing AndAlso Not StartUpPage.MostRecentlyUsedFile Is Nothing AndAlso StartUpPage.MostRecentlyUsedFile.IsActive Then
        Return StartUpPage.MostRecentlyUsedFile
      ElseIf Not CurrentContactGroupExplorer Is Nothing AndAlso CurrentContactGroupExplorer.Visible Then
        Return CurrentContactGroupExplorer
      ElseIf Not DailyMailExplorer Is Nothing AndAlso DailyMailExplorer.Visible Then
        Return DailyMailExplorer
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Chosen by keyboard focus in a fixed order, so this returns Nothing while focus is outside all
  ''' four trees.
  ''' </summary>
  Public ReadOnly Property CurrentTree As GartaniaTreeView
    Get
      If Not OUTree Is Nothing AndAlso OUTree.Focused Then
        Return OUTree
      ElseIf Not JournalTree Is Nothing AndAlso JournalTree.Focused Then
        Return JournalTree
      ElseIf Not TaskListTree Is Nothing AndAlso TaskListTree.Focused Then
        Return TaskListTree
      ElseIf Not ContactTree Is Nothing AndAlso ContactTree.Focused Then
        Return ContactTree
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Same order as CurrentTree but tested by visibility, so it can return a tree that lacks focus.
  ''' </summary>
  Public ReadOnly Property VisibleTree As GartaniaTreeView
    Get
      If Not OUTree Is Nothing AndAlso OUTree.Visible Then
        Return OUTree
      ElseIf Not JournalTree Is Nothing AndAlso JournalTree.Visible Then
        Return JournalTree
      ElseIf Not TaskListTree Is Nothing AndAlso TaskListTree.Visible Then
        Return TaskListTree
      ElseIf Not ContactTree Is Nothing AndAlso ContactTree.Visible Then
        Return ContactTree
      Else
        Return Nothing
      End If
    End Get
  End Property

#Region "Exit Application Click"
  Private Sub ExitNewButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitNewButtonItem.Click
    ' The button closes through CloseGartaNia instead of closing the form directly.
    CloseGartaNia()
  End Sub
#End Region

  ''' <summary>
  ''' The permission result is stored in the button's Tag. There are three cases. When favourite
  ''' tabs are shown, the button is hidden and the preview buttons are checked unless the
  ''' recent-items view is active. When an explorer is active, the button is shown only for an OU
  ''' tree explorer on an OU folder, OU subfolder, file, file subfolder or project node that
  ''' supports custom views. Otherwise visibility follows the permission alone.
  ''' </summary>
  Private Sub CheckCustomExplorerViewButton_ViewBarRefresh()
    Dim customExplorerStateNew As Boolean = GetCustomExplorerViewButtonState()
    CustomExplorerViewButton.Tag = customExplorerStateNew

    If Not FavouriteTabsHolder Is Nothing AndAlso FavouriteTabsHolder.Visible Then
      CustomExplorerViewButton.Visible = False
      If Not FavouriteTabsHolder.IsMruActive Then
        If Not CurrentOUTreeExplorer Is Nothing Then
          CheckPreviewButtons()
        Else
          CheckPreviewButtons()
        End If
      End If
    ElseIf Not CurrentExplorer Is Nothing Then
      CustomExplorerViewButton.Visible = False
      Dim oUTreeExplorer As OUTreeExplorer = TryCast(CurrentExplorer, OUTreeExplorer)
      If oUTreeExplorer IsNot Nothing AndAlso oUTreeExplorer.Node IsNot Nothing Then
        If oUTreeExplorer.Node.NodeType = NodeType.OuFolder Or oUTreeExplorer.Node.NodeType = NodeType.OuSubFolder Or
           oUTreeExplorer.Node.NodeType = NodeType.File Or oUTreeExplorer.Node.NodeType = NodeType.FileSubFolder Or
           oUTreeExplorer.Node.NodeType = NodeType.Project Then

          CustomExplorerViewButton.Visible = customExplorerStateNew AndAlso CurrentExplorer.CustomExplorerViewSupported
        End If

      End If

      CheckPreviewButtons()
    Else
      CustomExplorerViewButton.Visible = customExplorerStateNew
      CheckPreviewButtons()
    End If

    ' Dependent panel and preview buttons are updated before the single ViewBar.Refresh at the
    ' end.
    AdministrationPanel.CheckExplorerViewButtonItem()
    CheckDocumentPreviewButtons()

    ViewBar.Refresh()
  End Sub

  Private Function GetCustomExplorerViewButtonState() As Boolean
    ' Custom explorer views depend only on this general client permission.
    Return CommonFunctions.GeneralPermission.HasPermission(Fundamentals.Enums.[Function].ClientApplicationFunctions_UseCustomExplorerView)
  End Function

  Public Sub SetupExplorerViewControls()
    ' Public entry point that re-runs the full view bar evaluation.
    CheckCustomExplorerViewButton_ViewBarRefresh()
  End Sub

#Region "FavouriteTab Events"

#Region "ExplorerType Changed"
  Private Sub FavouriteTabsHolder_ExplorerTypeChanged() Handles FavouriteTabsHolder.ExplorerTypeChanged
    ' The favourite view filter visibility is updated before the buttons are evaluated for the new
    ' explorer type.
    CheckFavFiewFilterVisibility()

    CheckCustomExplorerViewButton_ViewBarRefresh()
  End Sub
#End Region

#Region "SelectedTabChanged Event"
  Private Sub FavouriteTabControl_SelectedTabChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.TabStripTabChangedEventArgs) Handles FavouriteTabsHolder.SelectedTabChanged
    ' Switching tabs removes any flying control shown for the previous tab.
    RemoveFlyingControl()
  End Sub
#End Region

#Region "VisibleChanged Event"
  Private Sub FavouriteTabsHolder_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FavouriteTabsHolder.VisibleChanged
    ' The buttons are refreshed only when the holder becomes visible; the feature ad closes on
    ' every visibility change.
    If FavouriteTabsHolder.Visible Then
      CheckCustomExplorerViewButton_ViewBarRefresh()
    End If

    Common.MyApplication.CloseFeatureAd()
  End Sub
#End Region

#Region "OuExplorerAdded Event"
  Private Sub FavouriteTabsHolder_OuExplorerAdded(OUExplorer As OUTreeExplorer) Handles FavouriteTabsHolder.OuExplorerAdded
    ' Each OU explorer added to the tabs gets the same drag handlers as the main OU explorer, and
    ' AllowDrop is set so that drag events are raised.
    AddHandler OUExplorer.DragOver, AddressOf OUTreeExplorer_DragOver
    AddHandler OUExplorer.DragDrop, AddressOf OUTreeExplorer_DragDrop
    OUExplorer.AllowDrop = True
  End Sub
#End Region

#End Region

#Region "ExplorerViewButtonItem Click Event"
  Private Sub ExplorerViewButtonItem_Click() Handles AdministrationPanel.ExplorerViewButtonItemClick
    ' Same modal pattern as the administration dialogs: the preview is hidden first and the dialog
    ' is disposed after it closes.
    CommonFunctions.HidePreviewForm()
    Using explorerViewForm As New ExplorerViewForm()
      explorerViewForm.ShowDialog()
    End Using
  End Sub
#End Region

End Class
End Namespace
