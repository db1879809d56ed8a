' Runs the mail list tab of the explorer form: it sets the ribbon captions, creates the search
' filter control and the mail list explorer on demand, turns filter searches into grid refreshes,
' and enables or disables the ribbon buttons from permissions and grid contents.
' DocumentMailListSearchFilter1, MailListDocumentExplorer and SearchMailListUserPreferences are
' the state these methods share. The filter control must exist before the explorer reads a filter
' from it, and the explorer must exist before it is shown or refreshed. Other parts cover the
' import wizard, locating a single document in the mail list, saving search preferences, the
' cached document type list, synchronization actions and offline storage.
Option Explicit On

Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports FundamentalsModel = GartaNia.Fundamentals.Model
Imports GartaNia.Client.Common
Imports GartaNia.Client.UserInterface.MailList
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.App
Imports GartaNia.Client.UserInterface.OU
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.ActionModel


Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer
        Inherits FormBase
        Implements IMessageFilter
        Implements IHiddableForm
        Implements IHotKeysDefinable

#Region "DocumentMailListFunctions"

        ''' <summary>
        ''' Each caption and tooltip is looked up by label key, so the ribbon follows the current
        ''' label language. Calling this again after a language change updates every mail list
        ''' caption.
        ''' </summary>
        Private Sub MailListControlLabelRender()
            MailListImportRibbonBar.Text = GartaNia.Client.Label.GetLabel("@MailList_Import")
            MailListImportToMailListButtonItem.Text = GartaNia.Client.Label.GetLabel("@MailList_ImportToMailList")
            MailListImportToMailListButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@MailList_ImportToMailList")
            MailListPrintRibbonBar.Text = GartaNia.Client.Label.GetLabel("@general_print")
            MailListPrintToPDFButtonItem.Text = GartaNia.Client.Label.GetLabel("@MailList_PrintListAsPDF")
            MailListPrintToPDFButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@MailList_PrintListAsPDF")
            MailListRibbonTabItem.Text = GartaNia.Client.Label.GetLabel("@General_MailList")
            MailListButtonItem.Text = GartaNia.Client.Label.GetLabel("@General_MailList")
            MailListButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@General_MailList")
            MailListMessagesRibbonBar.Text = GartaNia.Client.Label.GetLabel("@general_messages")
            MailListMessagesFailedButtonItem.Text = GartaNia.Client.Label.GetLabel("@ML_FailedMessages")
            MailListMessagesFailedButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@ML_FailedMessages")
            MailListHelpButtonItem.Text = GartaNia.Client.Label.GetLabel("@General_Help")
            MailListHelpButtonItem.Tooltip = GartaNia.Client.Label.GetLabel("@General_Help")
            ' The help description is built from a nested label: the mail list type label is
            ' passed in as the argument of the general help description.
            MailListHelpButtonItem.ButtonDescription = GartaNia.Client.Label.GetLabel("@General_Help_Description", {GartaNia.Client.Label.GetLabel("@General_MailListType")})
            MailListHelpRibbonBar.Text = GartaNia.Client.Label.GetLabel("@General_Help")
        End Sub

        ''' <summary>
        ''' The control is created only once. Several paths call this method (the tab button,
        ''' explorer creation and locating a document), and the Nothing check stops a second filter
        ''' control being added to MailListPanel.
        ''' </summary>
        Private Sub InitSearchFilter()
            If DocumentMailListSearchFilter1 Is Nothing Then
                Me.DocumentMailListSearchFilter1 = New UserInterface.MailList.DocumentMailListSearchFilter()
                Me.DocumentMailListSearchFilter1.Caption = ""
                Me.DocumentMailListSearchFilter1.Dock = System.Windows.Forms.DockStyle.Fill
                ' These start and end values are the filter's initial bounds, in place until user
                ' preferences or a located document give it a real period.
                Me.DocumentMailListSearchFilter1.EndDate = New Date(9998, 12, 30, 23, 59, 59, 0)
                Me.DocumentMailListSearchFilter1.Font = New Font("Segoe UI", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Me.DocumentMailListSearchFilter1.Location = New Point(0, 0)
                Me.DocumentMailListSearchFilter1.Name = "DocumentMailListSearchFilter1"
                ' No pending filter yet. MailList_CreateMailListDocumentExplorer and
                ' LocateDocumentAsMailList may set one later, to be applied once the filter has
                ' loaded.
                Me.DocumentMailListSearchFilter1.NeedSetFilterAfterLoadForm = Nothing
                Me.DocumentMailListSearchFilter1.Size = New Size(312, 532)
                Me.DocumentMailListSearchFilter1.StartDate = New Date(1900, 1, 2, 0, 0, 0, 0)
                Me.DocumentMailListSearchFilter1.SupportFutureDiapasons = False
                Me.DocumentMailListSearchFilter1.TabIndex = 0
                Me.MailListPanel.Controls.Add(Me.DocumentMailListSearchFilter1)
            End If
        End Sub

        ''' <summary>
        ''' On the first click the explorer is built with the saved user preferences applied. On
        ''' later clicks the existing explorer is shown again, and its grid is searched again only
        ''' if MailList_SetNeedForceRefreshGrid flagged it.
        ''' </summary>
        Private Sub MailListButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailListButtonItem.Click
            ' The filter control must exist before the explorer is created or refreshed, because
            ' both read their search filter from it.
            InitSearchFilter()
            MailListRibbonTabItem.Checked = True
            MainRibbon.Refresh()
            If MailListDocumentExplorer Is Nothing Then
                MailList_CreateMailListDocumentExplorer(True, False)
            Else
                HideExplorerInDocumentArea(MailListDocumentExplorer)
                MailListDocumentExplorer.Show()
                If MailListDocumentExplorer.NeedForceRefreshGrid Then
                    MailList_ForceRefreshGrid()
                End If
            End If
            ' Runs on both branches, so by this point MailListDocumentExplorer is never Nothing,
            ' which RefreshMailListDocumentExplorer needs.
            RefreshMailListDocumentExplorer()
        End Sub

        ''' <summary>
        ''' Does nothing when the explorer already exists. needSetUserPreferences makes the saved
        ''' search preferences the starting filter. skipLoadingItems creates the explorer without
        ''' filling its grid.
        ''' </summary>
        Private Sub MailList_CreateMailListDocumentExplorer(ByVal needSetUserPreferences As Boolean, ByVal skipLoadingItems As Boolean)
            If MailListDocumentExplorer Is Nothing Then
                ' The default view comes from a setting. If none is found, the explorer is still
                ' created, but its grid is not loaded below.
                Dim explorerView = Fundamentals.Model.Explorers.ExplorerView.GetDefaultViewFromSetting(MyApplication.Provider, Setting.SettingEnum.DocumentMailListExplorerView, True)
                MailListDocumentExplorer = New OU.OUTreeExplorer(BaseClasses.ExplorerBase.ExplorerTypeEnum.DocumentMailList, Nothing, Nothing, Nothing, False, explorerView, True)

                MailListDocumentExplorer.Dock = DockStyle.Fill

                AddExplorerToDocumentArea(MailListDocumentExplorer)
                If needSetUserPreferences Then
                    ' The preferences are stored as a pending filter rather than applied at once,
                    ' because the filter control may not have finished loading its combo boxes
                    ' yet.
                    LoadSearchMailListUserPreferences()
                    If DocumentMailListSearchFilter1 Is Nothing Then
                        InitSearchFilter()
                    End If
                    DocumentMailListSearchFilter1.NeedSetFilterAfterLoadForm = New UserInterface.MailList.MailListSearchFilter(SearchMailListUserPreferences, False)
                End If

                If DocumentMailListSearchFilter1 Is Nothing Then
                    InitSearchFilter()
                    ' A time period is created only when none is set, so that building event args
                    ' from the controls below has a period to read.
                    If DocumentMailListSearchFilter1.CustomTimePeriod Is Nothing Then DocumentMailListSearchFilter1.CustomTimePeriod = New CustomTimePeriod(MyApplication.Provider)
                End If
                If Not Me.DesignMode Then DocumentMailListSearchFilter1.FillMailListTypesComboBox(Nothing, Nothing)

                ' This filter read from the controls is only a starting value. When preferences
                ' are in use, the block below replaces it with the pending preference filter.
                Dim eventArgs As UserInterface.MailList.MailListFilterChangedEventArgs = DocumentMailListSearchFilter1.GetMailListFilterChangedEventArgsFromControls(True)

                If eventArgs IsNot Nothing Then
                    MailListDocumentExplorer.SearchFilter = eventArgs.SearchFilter
                End If

                ' Controls and explorer are both set to the preference filter before the refresh,
                ' so the grid and the filter panel show the same search.
                If Not explorerView Is Nothing AndAlso Not skipLoadingItems Then
                    If needSetUserPreferences Then
                        DocumentMailListSearchFilter1.SetFilterControlsByValues(DocumentMailListSearchFilter1.NeedSetFilterAfterLoadForm)
                        MailListDocumentExplorer.SearchFilter = DocumentMailListSearchFilter1.NeedSetFilterAfterLoadForm
                    End If
                    MailListDocumentExplorer.RefreshGrid(True, True, CommonEnums.FavouritesListFilter.Regardless, True)
                    CheckDocumentMailListRibbon()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets a flag that MailListButtonItem_Click reads the next time the tab is opened, so a
        ''' stale grid is searched again at that point rather than immediately.
        ''' </summary>
        Public Sub MailList_SetNeedForceRefreshGrid(ByVal needForceRefreshGrid As Boolean)
            If MailListDocumentExplorer IsNot Nothing Then MailListDocumentExplorer.NeedForceRefreshGrid = needForceRefreshGrid
        End Sub

        ''' <summary>
        ''' Needs MailListDocumentExplorer to be non-Nothing, since its first line dereferences it
        ''' without a check.
        ''' </summary>
        Public Sub RefreshMailListDocumentExplorer()
            MailListDocumentExplorer.Dock = DockStyle.Fill
            AddExplorerToDocumentArea(MailListDocumentExplorer)

            HideExplorerInDocumentArea(MailListDocumentExplorer)
            ' Events are switched off only while Show runs, so showing the explorer does not fire
            ' its own events back into this form. They are on again afterwards.
            With Me.MailListDocumentExplorer
                .CanGenerateEvent = False
                .Show()
                .CanGenerateEvent = True
            End With
            CheckDocumentMailListRibbon()

        End Sub

        ''' <summary>
        ''' Builds a search from the current control values and sends it through the same handler as
        ''' a user-started search, so the type check there applies here too.
        ''' </summary>
        Public Sub MailList_ForceRefreshGrid()
            Dim eventArgs As UserInterface.MailList.MailListFilterChangedEventArgs = DocumentMailListSearchFilter1.GetMailListFilterChangedEventArgsFromControls(True)

            If eventArgs IsNot Nothing Then
                DocumentMailListSearchFilter1_StartSearch(Me, eventArgs)
            End If
        End Sub

        Private Sub DocumentMailListSearchFilter1_StartSearch(ByVal sender As System.Object, ByVal e As UserInterface.MailList.MailListFilterChangedEventArgs) Handles DocumentMailListSearchFilter1.StartSearch
            ' A search is ignored when there is no filter or its type id is -1, the value this
            ' code uses for no mail list type. Otherwise the grid is reloaded and the button
            ' states are recomputed.
            If e IsNot Nothing AndAlso e.SearchFilter IsNot Nothing AndAlso e.SearchFilter.MailListTypeId <> -1 Then
                MailListDocumentExplorer.SearchFilter = e.SearchFilter
                MailListDocumentExplorer.RefreshGrid(True, True, CommonEnums.FavouritesListFilter.Regardless, False)
                CheckDocumentMailListRibbon()
            End If
        End Sub

        Private Sub MailListPrintToPDFButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailListPrintToPDFButtonItem.Click
            MailListDocumentExplorer.PrintGridToPdf()
        End Sub

        Private Sub MailListMessagesFailedButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailListMessagesFailedButtonItem.Click
            Using failedMessagesForm As New UserInterface.MailList.FailedMessages()
                failedMessagesForm.ShowDialog()
            End Using

        End Sub

        ''' <summary>
        ''' Print and failed-message availability depend on the grid contents, so both are
        ''' recomputed on every selection change.
        ''' </summary>
        Private Sub MailListDocumentExplorer_GridSelectionChanged(ByVal sender As Object, ByVal item As UserInterface.OU.OUItem, ByVal node As DevComponents.AdvTree.Node) Handles MailListDocumentExplorer.GridSelectionChanged
            CheckDocumentMailListRibbon()
        End Sub

        Private Sub CheckDocumentMailListRibbon()
            ' The list counts as non-empty when either the mail list items or the OU item list has
            ' entries. OrElse binds more loosely than AndAlso, so the second line is allowMailList
            ' OrElse (all three checks on OUItemList).
            Dim allowMailList As Boolean = MailListDocumentExplorer IsNot Nothing AndAlso MailListDocumentExplorer.MailListItems IsNot Nothing AndAlso MailListDocumentExplorer.MailListItems.Count > 0
            allowMailList = allowMailList OrElse MailListDocumentExplorer IsNot Nothing AndAlso MailListDocumentExplorer.OUItemList IsNot Nothing AndAlso MailListDocumentExplorer.OUItemList.Count > 0

            ' Printing needs both the distribute permission from the filter and a non-empty list.
            ' While the filter control does not exist, the permission counts as False.
            MailListPrintToPDFButtonItem.Enabled = If(DocumentMailListSearchFilter1 IsNot Nothing, DocumentMailListSearchFilter1.MailListDistributePermission, False) AndAlso allowMailList

            ' The failed messages button does not depend on the grid contents. It needs the
            ' MailListFailedMessages function permission and the distribute permission.
            MailListMessagesFailedButtonItem.Enabled = GeneralPermission.HasPermission(CommonEnums.[Function].MailListFailedMessages) AndAlso If(DocumentMailListSearchFilter1 IsNot Nothing, DocumentMailListSearchFilter1.MailListDistributePermission, False)

        End Sub


        Private Sub MailListImportToMailListButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailListImportToMailListButtonItem.Click
            Dim defaultMailListTypeId As Integer = -1
            ' The default mail list type is read from settings as text. For example, "7" parses to
            ' 7 and the import continues, while "" or "abc" ends as -1 and stops with a
            ' required-setting message.
            Dim defaultMailListTypeIdObj As String = GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.MailListTypeIdDefault).Value.ValueString
            If String.IsNullOrEmpty(defaultMailListTypeIdObj) OrElse Not Integer.TryParse(defaultMailListTypeIdObj, defaultMailListTypeId) Then
                ' TryParse writes 0 when parsing fails, so the value is set back to -1 to mark the
                ' setting as missing.
                defaultMailListTypeId = -1
            End If

            If defaultMailListTypeId = -1 Then
                Dim settingLabel As String = GartaNia.Client.Label.GetLabel(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.MailListTypeIdDefault).Label)
                MsgBox(GartaNia.Client.Label.GetLabel("@Settings_SettingRequired", {settingLabel}), MsgBoxStyle.Critical, GartaNia.Client.Label.GetLabel("@Settings_SettingNeeded", {settingLabel}))
                Exit Sub
            End If

            ' Stays Nothing when the controls give no filter, so the wizard opens without a
            ' preselected type.
            Dim currentMailListTypeId As Nullable(Of Integer) = Nothing

            Dim currentSearchFilter As UserInterface.MailList.MailListSearchFilter = Nothing
            Dim eventArgs As UserInterface.MailList.MailListFilterChangedEventArgs = DocumentMailListSearchFilter1.GetMailListFilterChangedEventArgsFromControls()
            If eventArgs IsNot Nothing Then currentSearchFilter = eventArgs.SearchFilter
            If currentSearchFilter IsNot Nothing Then currentMailListTypeId = CInt(currentSearchFilter.MailListTypeId)

            ' Any search filter update happens only when the wizard returns OK with a type. A
            ' cancelled wizard leaves the filter controls unchanged.
            Using wizardImportToMailList As New UserInterface.MailList.MailImportWizard(currentMailListTypeId)
            If wizardImportToMailList.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim mailListType As Fundamentals.Model.MailList.MailListType = wizardImportToMailList.MailListType
                If Not mailListType Is Nothing Then
                    If Not currentSearchFilter Is Nothing Then
                        'set values from this wizard to DocumentMailListSearchFilter
                        currentSearchFilter.MailListTypeId = mailListType.MailListTypeId
                        currentSearchFilter.MailListTypeName = mailListType.Name
                    Else
                        'no current mail list filter
                        Dim customTimePeriod As New CustomTimePeriod(MyApplication.Provider, Date.Today, Date.Today)
                        currentSearchFilter = New UserInterface.MailList.MailListSearchFilter(customTimePeriod, mailListType.MailListTypeId, mailListType.Name)
                    End If

                    ' Only the filter controls are updated here. The grid is searched again only
                    ' when a search is started from the filter.
                    DocumentMailListSearchFilter1.SetFilterControlsByValues(currentSearchFilter)

                End If
            End If
            End Using
        End Sub


        Private Sub MailListHelpButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailListHelpButtonItem.Click
            CommonFunctions.ShowHelp(MailListHelpButtonItem.HelpPath)
        End Sub


        ''' <summary>
        ''' Holds the preference object last loaded from the preferences cache.
        ''' SaveSearchMailListUserPreferences writes values into it and saves it.
        ''' </summary>
        Public Property SearchMailListUserPreferences As GartaNia.Fundamentals.Model.Preferences.SearchMailListUserPreferences
            Get
                Return _SearchMailListUserPreferences
            End Get
            Set(value As GartaNia.Fundamentals.Model.Preferences.SearchMailListUserPreferences)
                _SearchMailListUserPreferences = value
            End Set
        End Property

        ''' <summary>
        ''' Skipped in design mode. When the cache lookup throws, the exception is caught and the
        ''' previously held preferences stay in place.
        ''' </summary>
        Private Sub LoadSearchMailListUserPreferences()
            If Not Me.DesignMode Then
                Try
                    SearchMailListUserPreferences = Functions.PreferencesCache.GetPreferenceByType(GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum.SearchMailList)
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Returns without saving when there is no explorer, no current search filter, or no
        ''' preference object. The preferences are reloaded first, so the type id and time period
        ''' are written into the cached object before Save. Exceptions are caught here and not
        ''' passed to the caller.
        ''' </summary>
        Public Sub SaveSearchMailListUserPreferences()
            Try
                If MailListDocumentExplorer Is Nothing OrElse MailListDocumentExplorer.SearchFilter Is Nothing Then Exit Sub
                LoadSearchMailListUserPreferences()
                If Me.SearchMailListUserPreferences Is Nothing Then Exit Sub

                With MailListDocumentExplorer.SearchFilter
                    SearchMailListUserPreferences.MailListTypeId = .MailListTypeId
                    SearchMailListUserPreferences.CustomTimePeriod = .CustomTimePeriod
                End With
                SearchMailListUserPreferences.Save()
            Catch ex As System.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns False when the document is not a mail list document or viewing is refused.
        ''' Otherwise the mail list tab is opened, the filter is set to the document's type and
        ''' creation day, and the document is selected. The result is False only if that selection
        ''' throws.
        ''' </summary>
        Private Function LocateDocumentAsMailList(ByVal progress As App.RunningProcess, ByVal document As Fundamentals.Model.Document) As Boolean
            If document Is Nothing OrElse Not document.IsDocumentMailList() Then Return False

            Dim reason As ActionModel.DocumentAction.ReasonForbiddenShow = MailList_CheckAllowShowDocument(progress, document)
            If reason <> 0 Then Return False

            If MailListDocumentExplorer Is Nothing Then
                ' The explorer is created without user preferences, because the filter is about to
                ' be set from the document instead.
                MailList_CreateMailListDocumentExplorer(False, False)
            End If
            MailListButtonItem.RaiseClick()

            With DocumentMailListSearchFilter1
                ' The period runs from midnight of the creation day to midnight of the next day.
                ' For example, a document created at 14:30 is searched across its whole creation
                ' day.
                Dim customTimePeriod = New CustomTimePeriod(MyApplication.Provider, document.Created.Date, document.Created.AddDays(1).Date)
                ' When the filter control has loaded, the values are applied and a search runs
                ' only if a type with an id above zero was resolved. When it has not loaded, the
                ' filter is kept as pending, to be applied after the control loads.
                If .WasLoaded Then
                    .SetFilterControlsByValues(customTimePeriod, document.DocumentMailList.MailListTypeId)
                    If .GetSelectedMailListTypeId(String.Empty) > 0 Then
                        .OnStartSearch(Nothing)
                    End If
                Else

                    Dim mailListTypeName As String = ""
                    .NeedSetFilterAfterLoadForm = New UserInterface.MailList.MailListSearchFilter(customTimePeriod, document.DocumentMailList.MailListTypeId, mailListTypeName, True)
                End If
            End With

            Dim res = True
            If MailListDocumentExplorer IsNot Nothing Then
                Try
                    MailListDocumentExplorer.SelectItem(document.Id, CommonEnums.NodeType.ObjectMailList)
                Catch
                    res = False
                End Try
            End If
            Return res
        End Function

        ''' <summary>
        ''' ReasonForbiddenShow is tested as bit flags in a fixed order: locating-user admin
        ''' permission, then general permission, then not found in mail list. Only the first flag
        ''' that matches picks the message. For example, NoPermission Or CannotFindInMailList shows
        ''' only the permission message.
        ''' </summary>
        Private Function MailList_CheckAllowShowDocument(ByVal progress As App.RunningProcess, ByVal document As Fundamentals.Model.Document) As ActionModel.DocumentAction.ReasonForbiddenShow
            Dim reason As ActionModel.DocumentAction.ReasonForbiddenShow = ActionModel.DocumentAction.CanViewDocument(document)

            Dim errortxt As String = String.Empty
            Dim errortitle As String = String.Empty

            If (reason And ActionModel.DocumentAction.ReasonForbiddenShow.NoAdminPermissionForLocatingUser) = ActionModel.DocumentAction.ReasonForbiddenShow.NoAdminPermissionForLocatingUser Then
                errortxt = GartaNia.Client.Label.GetLabel("@MailList_NoAccessPermission", GartaNia.Client.Label.GetLabel("@MailList_Administrator"))
                errortitle = GartaNia.Client.Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions")

            ElseIf (reason And ActionModel.DocumentAction.ReasonForbiddenShow.NoPermission) = ActionModel.DocumentAction.ReasonForbiddenShow.NoPermission Then
                errortxt = GartaNia.Client.Label.GetLabel(GartaNia.Client.Label.GetLabel("@Explorer_NoPermissionToAccessDoc", document.Number))
                errortitle = GartaNia.Client.Label.GetLabel("@GartaNiaExplorer_ConflictWithPermissions")

            ElseIf (reason And ActionModel.DocumentAction.ReasonForbiddenShow.CannotFindInMailList) = ActionModel.DocumentAction.ReasonForbiddenShow.CannotFindInMailList Then
                errortxt = GartaNia.Client.Label.GetLabel("@General_TabDeactivated", GartaNia.Client.Label.GetLabel("@MailList_ImportToMailList"))
                errortitle = GartaNia.Client.Label.GetLabel("@General_ModuleDeactivated")
            End If

            ' Any result other than NoError shows a message, including flags not matched above,
            ' which leave the text and title empty.
            If reason <> ActionModel.DocumentAction.ReasonForbiddenShow.NoError Then
                ShowErrorMessage(progress, errortxt, errortitle)
            End If

            Return reason
        End Function

        ''' <summary>
        ''' Returns the item only when the mail list tab button is checked, the explorer exists, a
        ''' row is selected and exactly one item is selected. Two selected items give Nothing.
        ''' </summary>
        Private Function MailListExplorerSelectedNodeIfOnlyOne() As UserInterface.OU.OUItem
            If Not MailListButtonItem.Checked OrElse MailListDocumentExplorer Is Nothing OrElse MailListDocumentExplorer.GetSelectedRowIndex = -1 Then Return Nothing

            Dim listSelectedItems As List(Of OU.OUItem) = MailListDocumentExplorer.SelectedItems
            If listSelectedItems Is Nothing OrElse listSelectedItems.Count <> 1 Then Return Nothing
            Return listSelectedItems(0)
        End Function

        Friend Sub MailListShowDocumentProperties()
            Dim item As UserInterface.OU.OUItem = MailListExplorerSelectedNodeIfOnlyOne()

            If item IsNot Nothing Then
                ' Builds a document action that opens the detail view for the single selected
                ' item, with identity and parent copied from the item and the mail list explorer
                ' set as the opener.
                Dim ActionBase As ActionModel.ActionBase = New ActionModel.DocumentAction(Nothing)
                ActionBase.Job = CommonEnums.Job.DocumentShowDetail
                ActionBase.Tree = Nothing
                ActionBase.Explorer = MailListDocumentExplorer
                ActionBase.OpenerType = ActionModel.Action.OpenerType.Explorer
                ActionBase.Id = item.Id
                ActionBase.Type = item.Type
                ActionBase.Name = item.ItemName
                ActionBase.Title = item.ItemName
                ActionBase.ParentId = item.ParentId
                ActionBase.ParentType = item.ParentType
                ActionBase.UserDefinedTag = "LogAction"
                Dim AnAction As New Client.ActionModel.Action(ActionBase)
                AnAction.Execute()
            End If
        End Sub

        ''' <summary>
        ''' Needs exactly one selected item. Because OrElse short-circuits, the document store is
        ''' validated only when it has not already been validated, and the active version is shown
        ''' only if that check passes.
        ''' </summary>
        Friend Sub MailListShowDocumentActiveVersion()
            Dim listSelectedItems As List(Of OU.OUItem) = GetSelectedOUItems()
            If listSelectedItems Is Nothing OrElse listSelectedItems.Count <> 1 Then Exit Sub
            If My.Application.IsDirectoryValidated OrElse My.Application.ValidateDocumentStore() Then
                Document_ShowActiveVersion(listSelectedItems(0))
            End If
        End Sub

        ''' <summary>
        ''' Loads the document types that have mail lists once into the shared cache, with a
        ''' progress form shown while loading, and returns the cached list on later calls.
        ''' </summary>
        Friend ReadOnly Property CasheDocumentTypeListWithMailList As Fundamentals.Model.GartaNiaObjectList(Of FundamentalsModel.DocumentType)
            Get
                If Functions.MailListCache.CasheDocumentTypeListWithMailList Is Nothing Then
                    Dim startTime As DateTime = DateTime.Now
                    Dim progress As App.RunningProcess
                    Try
                        progress = New App.RunningProcess(GartaNia.Client.Label.GetLabel("@MailList_LoadList"), Nothing, True)
                        progress.StartProgress(False)
                        Functions.MailListCache.CasheDocumentTypeListWithMailList = FundamentalsModel.DocumentType.LoadWithMailList(My.MyApplication.Provider)
                    Finally
                        If progress IsNot Nothing AndAlso progress.ProgressForm IsNot Nothing Then
                            progress.EndProgress()
                            progress.ProgressForm = Nothing
                        End If
                    End Try
                End If
                Return Functions.MailListCache.CasheDocumentTypeListWithMailList
            End Get
        End Property

        ''' <summary>
        ''' Clears the shared cache, so the next read of CasheDocumentTypeListWithMailList loads the
        ''' list again.
        ''' </summary>
        Friend Sub ClearCasheDocumentTypeListWithMailList()
            Functions.MailListCache.ClearCasheDocumentTypeListWithMailList()
        End Sub
#End Region

#Region "HelpingFunctions"
        Private Property StartOfflineGartaNia As Boolean
            Get
                Return _StartOfflineGartaNia
            End Get
            Set(value As Boolean)
                _StartOfflineGartaNia = value
            End Set
        End Property

        ''' <summary>
        ''' A SyncDocumentStore action always gives a FileAction, whatever the node type. Otherwise
        ''' the action class is picked by node type, and unlisted types give Nothing, which the
        ''' caller has to handle.
        ''' </summary>
        Private Function GetActionBaseForSynchronize(ByVal nodeType As CommonEnums.NodeType, Optional ByVal typeSyncAction As CommonEnums.SyncronizeAction = CommonEnums.SyncronizeAction.Undefined) As ActionModel.ActionBase
            If typeSyncAction = CommonEnums.SyncronizeAction.SyncDocumentStore Then
                Return New ActionModel.FileAction
            End If

            Select Case nodeType
                Case CommonEnums.NodeType.DocumentFile, CommonEnums.NodeType.ObjectMailList
                    Return New ActionModel.DocumentAction(Nothing)
                Case CommonEnums.NodeType.FileDirectory, CommonEnums.NodeType.DocumentStore
                    Return New ActionModel.FileAction
                Case CommonEnums.NodeType.FileFolder
                    Return New ActionModel.FileFolderAction
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' A Nothing action is ignored. Identity and parent come from nodeBase when it is passed,
        ''' otherwise from OUItem.
        ''' </summary>
        Private Sub SetActionBaseProperties(ByVal actionBase As ActionModel.ActionBase, Optional ByVal nodeBase As Fundamentals.Model.Nodes.NodeBase = Nothing)
            If actionBase IsNot Nothing Then
                With actionBase
                    If nodeBase IsNot Nothing Then
                        .Id = nodeBase.Id
                        .Type = nodeBase.NodeType
                        .Name = nodeBase.Name
                        .ParentId = nodeBase.Parent
                        .ParentType = nodeBase.ParentNodeType
                    Else
                        .Id = OUItem.Id
                        .Type = OUItem.Type
                        .Name = OUItem.ItemName
                        .ParentId = OUItem.ParentId
                        .ParentType = OUItem.ParentType
                    End If
                End With
            End If
        End Sub


        ''' <summary>
        ''' Runs a synchronization of all file directories opened from the tree, then refreshes the
        ''' view through the refresh button handler so the tree shows the result.
        ''' </summary>
        Public Sub GlobalSynchronozationButtonItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GlobalSynchronozationButtonItem.Click
            Dim actionBase As ActionModel.ActionBase = New ActionModel.FileAction()
            actionBase.Tree = OUTree
            actionBase.Explorer = OUTreeExplorer
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            actionBase.Job = CommonEnums.Job.SyncAllFileDirectories

            Dim action = New ActionModel.Action(actionBase)
            action.Execute()

            RefreshButtonItem_Click(Nothing, Nothing)
        End Sub


        ''' <summary>
        ''' The offline user, setting and contract lists are updated in the offline folder first,
        ''' and only then is the offline provider reset. If it has no current user, a message is
        ''' shown and StartOfflineGartaNia is cleared. Otherwise the offline cache is loaded.
        ''' </summary>
        Private Sub OfflineButtonItem_Click() Handles AdministrationPanel.OfflineButtonItemClick
            CheckCreateOfflinePathStorage()

            My.Application.OfflineProvider = Nothing

            If My.Application.OfflineProvider.CurrentUser Is Nothing Then
                Dim msg As String = "User " & Environment.UserName & " in domain " & Environment.UserDomainName & " is not registered as GartaNia user."
                MsgBox(msg, MsgBoxStyle.Exclamation, "GartaNia")
                StartOfflineGartaNia = False

                Exit Sub
            End If

            My.Application.OfflineProvider.LoadOfflineCache()
        End Sub


        ''' <summary>
        ''' Copies four lists (users, settings, user settings and contracts) from the online
        ''' provider into the offline folder, in that order.
        ''' </summary>
        Private Sub CheckCreateOfflinePathStorage()
            Dim offlineFolderPath As String = ActionModel.FileAction.OfflineFolderPath
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineUserList(My.MyApplication.Provider, offlineFolderPath)
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineSettingList(My.MyApplication.Provider, offlineFolderPath)
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineUserSettingList(My.MyApplication.Provider, offlineFolderPath)
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineContarctList(My.MyApplication.Provider, offlineFolderPath)
        End Sub


        Friend Function OfflineContentPresent() As Boolean
            Try
                My.Application.OfflineProvider = Nothing


                OfflineContentPresent = False
            Catch ex As Exception
                OfflineContentPresent = False
            End Try
        End Function
#End Region

    End Class
End Namespace
